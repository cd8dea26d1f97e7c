' Stand-in for the CAD host's automation enums. The joints spell one meaning in several ways;
' such spellings share one value (VB names are case-insensitive, so BEAM = Beam).
Namespace AstSTEELAUTOMATIONLib

    ' IsKindOf compares the kind: 203 beams, 406 bolts, 1001 holes, 300 plates, 500 welds, 600 notches.
    Public Enum eClassType
        BEAM = 203 : StraightBeam = 203 : ClassBeam = 203 : ASTSTRAIGHTBEAM = 203 : AS_BEAM = 203
        AS_STRAIGHT_BEAM = 203 : SPR_BEAM = 203 : StraightBeam_SC = 203 : BeamRole = 203
        STL_CLASSTYPE_SUB_PROFILE = 203 : ecl_Roof = 203 : SAG_BAR_CLASS = 203 : atCrossBeam = 203
        Assemble = 203 : SteelAssemblerPart = 203
        BOLT_CLASS = 406 : BOLTGROUP_CLASS = 406 : ASTBOLT = 406 : AstBoltInfinitEnd = 406
        AstBoltInfinitMid = 406 : SH_Bolt = 406 : SH_LabeledBolt = 406 : ClassBolt = 406 : MinorBolt = 406
        BoltPattern = 406 : STTubeObject = 406
        HOLE = 1001 : HOLE_CLASS = 1001 : HOLE_FEATURE_CLASS = 1001 : ecl_hole = 1001
        STL_CLASSTYPE_FEATURE = 1001 : SPR_HOLE = 1001 : AS_HOLE = 1001 : AS_HOLE_CLASS = 1001
        EndPointConnectionRoleClass = 1001
        Plate = 300 : SH_EndPlate = 300
        ASTFILLETWELD = 500 : STWeldedJoint = 500
        BEAM_MULTI_CONTOUR_NOTCH_CLASS = 600 : AugmentedPolygonRole = 600 : ComplexStringCourse = 600
        Contour = 600 : atAuxiliaryObject = 600
        BeamShortening = 601
        SpecialPart = 700
    End Enum

    Public Enum eBodyContext
        eNormal = 0 : kNormal = 0 : AS_MODEL_CONTEXT = 0 : eBodyContext_Undefined = 0
        AS_REAL_BODY_CONTEXT = 3
    End Enum

    ' 0 = no particular end, 1 = start, 2 = end.
    Public Enum eBeamEnd
        eNoExtremity = 0 : eUnknown = 0 : BEGIN_END = 0 : NoneEnd = 0 : ebeBackOrMid = 0 : EndE2 = 0
        CREND_NONE = 0 : AS_NO_END_OF_BEAM = 0 : eNone = 0
        eBeginExtremity = 1 : eStartPoint = 1 : BEGIN_PNT = 1 : eBeamStartPt = 1 : BEGIN = 1
        BBE_BEAM_START = 1 : eSTARTBeam = 1 : ebeStart = 1 : BE_Start = 1 : CREND_CENTERLINE_START = 1
        eBeamEnd_START = 1 : AS_END_1 = 1 : AS_START_OF_BEAM = 1 : START_POINT = 1 : eStart = 1
        eEndExtremity = 2 : eEndPoint = 2 : END_PNT = 2 : eBeamEndPt = 2 : MY_END = 2 : BBE_BEAM_END = 2
        eENDBeam = 2 : ebeEnd = 2 : CREND_CENTERLINE_END = 2 : eBeamEnd_END = 2 : AS_END_2 = 2
        AS_END_OF_BEAM = 2 : END_POINT = 2 : eEnd = 2 : END_AT_END = 2
    End Enum

    ' 0 undefined, 1 on site, 2 in the shop; the rest say how parts are joined.
    Public Enum eAssembleLocation
        aAL_undefined = 0 : AL_UNDEFINED = 0 : None_Assembly_Location = 0 : eUnknown = 0 : eal_Automatic = 0
        eAssembleOnSite = 1 : AS_SITE_LOC = 1 : AS_ERECTION_ASSEMBLY = 1
        eAssembleFac = 2 : eAssembleAtWorkshop = 2 : AS_FACTORY_LOC = 2 : AS_SHOP_ASSEMBLY = 2
        Shop_Assembly_Location = 2
        eSelected = 3 : PRIMARY = 3 : STL_CONNECTION = 3 : onWeb = 3 : eTOP_ASSEMBLY = 3
        alInPart1TwdPart2 = 3 : eAssemble_P2 = 3
        eSecondary = 4 : SECONDARY = 4 : STL_SUPPORTED = 4 : onOtherPart = 4 : eBOTTOM_ASSEMBLY = 4
        alInPart2TwdPart1 = 4 : eAssemble_21 = 4 : eBtmDown = 4
    End Enum

    Public Enum eWeldSeam
        eFirstSeam = 0 : UPPER_WELD_SEAM = 0 : TOP = 0 : eUPPER_SEAM = 0 : eWeldSeam_01 = 0
        AS_UPPER_WELD = 0 : AS_AUXILIARY_SEAM = 0 : eWeldSeamTraceBegin = 0
        eSecondSeam = 1 : LOWER_WELD_SEAM = 1 : BOTTOM = 1 : eLOWER_SEAM = 1 : eWeldSeam_02 = 1
        AS_LOWER_WELD = 1 : AS_CUT_SIDE_SEAM = 1 : eWeldSeamTraceEnd = 1
    End Enum

    Public Enum eWeldType
        eFillet = 0 : Neck = 0
    End Enum

    Public Enum eWeldSurface
        Undefined = 0
    End Enum

    Public Enum eWeldSeamExecType
        Undefined = 0
    End Enum

    Public Enum eHoleType
        eRound = 0 : eHoleRound = 0 : HTYPE_CHAMBER = 0 : CIRCULAR = 0 : eht_Circular = 0
        STL_DRILL_HOLE = 0 : eCIRCULAR = 0 : eHoleType_Circular = 0 : AS_HT_ROUND = 0 : AS_ROUND_HOLE = 0
        HO_NON_SLOTTED = 0 : eCircleCS = 0 : PseudoCircularHole = 0 : eReisslochHole = 0
        e6Points_Slot = 1 : eHoleSlot = 1 : HTYPE_SLOTTED = 1 : SlottedHole = 1 : HO_SLOTTED_HOLE = 1
        AS_SLOT_CR = 1 : SLOT = 1
        SunkenHole = 2
    End Enum

    Public Enum ePatternArranger
        PATTERN_CIRCLE = 1 : CircularArranger = 1
        eRectangular = 2 : eRectangularArrangement = 2 : PATTERN_RECTANGLE = 2 : RECTANGULAR_ARRANGER = 2
        STL_RECTANGULAR_ARRANGER = 2 : RectangularArranger = 2 : PAT_RECTANGULAR = 2
        _4 = 2 : AS_PA_RECTANGULAR = 2 : AS_RECTANGULAR_ARRANGER = 2 : eRectangularArrangerID = 2
    End Enum

    Public Enum eArrangerType
        Rectangular = 2
    End Enum

    Public Enum eAxisDirection
        AS_XAXIS_ANGLE_DIR = 0 : eYDirection = 1 : AXIS_DIR_Z = 2 : eXYAxisDirection = 3 : WORKING_AXIS = 4
    End Enum

    ' Where the system line sits on the section (see Profile.RefPoint).
    Public Enum eProfRefAxis
        eCenter_CenterOfProfile = 0 : eProfRefAxis_Web = 0 : SECTION_REFAXIS_AUTO = 0 : STL_SHAFT_CENTER = 0
        AXIS_REF_DEFAULT = 0 : PRA_CENTER = 0 : AS_POSITIVE_WEB_CENTER = 0 : eMiddle = 0
        aTop_center = 1 : eUpperMiddle = 1
        aLeft_center = 2 : aboveZaxis = 2
        RRightBottom = 3 : BOTTOM_RIGHT = 3
        SECTION_REFAXIS_SW_CORNER = 4
        SECTION_REFAXIS_BOTTOM_OF_PIPE = 5 : SECTION_REFAXIS_RADIUS_BOTTOM = 5 : aboveXaxis = 5
        AS_RA_right = 6
        AS_TOP_FLANGE_TOP_LEFT_VERTEX = 7 : eLeft_InnerToe = 7
        eProfRefAxis_TopFlangeToe = 8 : REFAXIS_OS_FLANGE_TIP = 8
    End Enum

    Public Enum eProfCommonData
        eComBeamDepth = 0 : PARAM_Big3y = 0 : ebcd_Rep_H = 0 : H = 0 : VERTICALSIZE = 0 : COMMON_PROF_HEIGHT = 0
        prfData_B1 = 1 : PCD_Width = 1 : AS_PD_B = 1
        TWb = 2 : PROF_DATA_THICKNESS = 2 : aThickness = 2 : PCD_WebThickness = 2 : AS_WEB_THICKNESS = 2
    End Enum

    Public Enum eAttributeCodes
        at_Bolt_CSK = 1 : at_Weld_BF = 2 : at_Weld_Height = 3 : at_Weld_Length = 4
        eAC_SteelCover_Steel_CC = 5 : eAC_SteelCover_CC = 6 : eAC_SteelCover_Steel_H = 7 : eAC_SteelCover_Plate_Thickness = 8
        eAC_SteelCover_H = 9 : eAC_SteelCover_Size = 10 : STRoof_Bolt_Part_of_Fin_Plate_Fixing = 11 : STWeld_Continuous = 12
        STWeld_From_Annotations = 13 : STWeld_Is_Shop_Weld = 14 : STWeld_Is_Site_weld = 15
    End Enum

    Public Enum MemberWeldType
        ftFilletWeld = 0
    End Enum

    Public Enum MemberWeldSurfaceShape
        ssUndefined = 0
    End Enum

    Public Enum MemberWeldPreparation
        psUndefined = 0
    End Enum

End Namespace
