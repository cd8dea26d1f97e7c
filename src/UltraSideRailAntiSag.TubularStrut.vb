' Builds one strut between the current side rail and the rail above it, or the eaves beam, at a
' set-out distance along the system X axis. It then trims both strut ends, drills hole patterns in
' the rails, and in some cases adds a set-screw bolt. For an eaves hanger it also adds a dropped
' end cleat with a slotted hole and a bolt into the eaves beam. It reads the row and rail
' counters, the SideRails and per-row cleat arrays, and writes m_TSRole, m_StrutEndCleatRole and
' m_EavesHangerBolt. Every created object goes into ResultObjects, and HCS and MoveVector are
' reset before each reuse.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary

Imports System.Math
Imports System.Reflection
Imports System.Windows.Forms

Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' IsTubular only affects whether the lower set-screw bolt is created for an eaves hanger.
    ''' </summary>
    Private Sub CreateUltraSideTubularStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False, Optional ByVal IsTubular As Boolean = True)
        Dim ThisCS As CS3d = New CS3dClass
        ThisCS.setFrom(Me.SystemCS)

        Dim MoveVector As Vector3d = New Vector3dClass
        Dim TempPoint As Point3d = New Point3dClass

        ' MoveVector is normalized before scaling, so SettingOut is a true distance: a SettingOut
        ' of 1500 moves the origin 1500 along the system X axis.
        MoveVector.setFrom(ThisCS.XAxis)
        MoveVector.Normalize()
        MoveVector.Multiply(SettingOut)

        TempPoint.setFrom(ThisCS.Origin)
        TempPoint.Add(MoveVector)
        ThisCS.Origin = TempPoint


        Dim PointA As Point3d = New Point3dClass
        Dim PointB As Point3d = New Point3dClass
        Dim Beam1 As StraightBeam = SideRails(m_RailCount)
        Dim Beam2 As StraightBeam

        If IsEavesHanger Then
            Beam2 = EavesBeam
            ' The start point sits far back along Y so that an axis running in +Y from it meets
            ' both members. Its Z is GaugeLine1 plus GaugeLine2; for example, 20 and 40 give 60.
            PointA.Create(0, -999999, (RailData.GaugeLine1 + RailData.GaugeLine2))

        Else
            Beam2 = SideRails(m_RailCount + 1)
            ' Division binds before addition here, so with GaugeLine1 20 and GaugeLine2 40 the
            ' height is 40, midway between the two gauge lines.
            PointA.Create(0, -999999, (RailData.GaugeLine1 + RailData.GaugeLine2 / 2))
        End If

        PointA.TransformBy(ThisCS.Matrix3d)

        ' PointA becomes the axis hit on the lower rail and PointB the hit on Beam2. If either is
        ' missed, CancelRuleException stops the whole rule.
        Dim TS As New Axis()
        TS.Direction.setFrom(ThisCS.YAxis)
        TS.Origin.setFrom(PointA)

        Dim TempPoint3D As Point3d = New Point3dClass
        If Not TS.IntersectWithBeam(Beam1, TempPoint3D) Then Throw New CancelRuleException("No intersection point was found.")

        PointA.setFrom(TempPoint3D)
        If Not TS.IntersectWithBeam(Beam2, TempPoint3D) Then Throw New CancelRuleException("No intersection point was found.")
        PointB.setFrom(TempPoint3D)

        If IsEavesHanger Then
            ' For the eaves case, both hit points drop by half of GaugeLine2 along Z before any
            ' later offsets are applied.
            MoveVector.setFrom(ThisCS.ZAxis)
            MoveVector.Normalize()
            MoveVector.Multiply(-(RailData.GaugeLine2) / 2)
            PointA.Add(MoveVector)
            PointB.Add(MoveVector)
        End If

        Dim TempPoint1 As Point3d = New Point3dClass
        Dim TempPoint2 As Point3d = New Point3dClass
        TempPoint1.setFrom(PointA)

        ' The strut's end points are PointA and PointB raised by half of GaugeLine2. PointA and
        ' PointB stay unshifted because the trims, holes and bolts below are placed from them.
        MoveVector.setFrom(ThisCS.ZAxis)
        MoveVector.Normalize()
        MoveVector.Multiply((RailData.GaugeLine2) / 2)
        TempPoint1.Add(MoveVector)

        TempPoint2.setFrom(PointB)
        TempPoint2.Add(MoveVector)

        Dim HCS As New CS3d
        HCS.setFrom(ThisCS)

        'construct new role and create beam
        m_TSRole = ConstructionHelpers.ConstructRole(TubularStrutModelRoleName & "#9" & m_RailCount & m_RowCount)
        ' The role name joins "#9" with the rail and row counters; rail 2 and row 3 give "#923".
        RoofAntiSagBase1.EnableBeamAttributes(m_TSRole)

        Dim TSBeam As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_TSRole, TempPoint1, TempPoint2, HCS)

        ' DropLen is negative, combining the end gap and the rail thickness. For example, an end
        ' gap of 10 and a thickness of 2 give -12, which sets the start trim plane back from
        ' PointA.
        Dim DropLen As Double = -(StrutData.EndGap) - GetRailThickness(Beam1, ManufacturerName)
        Dim TS_Setout As Double


        'end trimming
        If IsEavesHanger Then

            TS_Setout = -(StrutData.EndGap)
            ' The eaves strut end is pulled back along -Y by Cleat.Rotation. The slotted cleat
            ' hole below uses the same Y shift, so the two line up.
            TempPoint.setFrom(TempPoint2)

            MoveVector.setFrom(ThisCS.YAxis)
            MoveVector.Normalize()
            MoveVector.Multiply(-1 * (StrutData.Cleat.Rotation))

            TempPoint.Add(MoveVector)
            TSBeam.EndPoint = TempPoint
        Else

            TS_Setout = -(StrutData.EndGap)

        End If

        'now add details
        TSBeam.Material = TubularStrutMaterial
        TSBeam.Coating = TubularStrutCoating
        TSBeam.Denotation = TubularStrutName
        TSBeam.Note = TubularStrutOthers

        'itmcode
        If TubularStrutCommodity <> "" Then
            TSBeam.ItemNumber = TubularStrutCommodity
        End If

        TSBeam.IsMainPart = True
        TSBeam.MainPartPrefix = TubularStrutPrefix
        TSBeam.Assembly = Me.LotOrPhase

        ResultObjects.Add(TSBeam)

        'create beam end shortening on StrutBeam
        MoveVector.setFrom(TSBeam.getSysCSStart.XAxis)
        MoveVector.Normalize()
        MoveVector.Multiply(DropLen)

        ' The start trim plane passes through PointA moved DropLen along the strut's start X axis.
        ' Its normal is that negative-direction vector after normalizing.
        TempPoint.setFrom(PointA)
        TempPoint.Add(MoveVector)

        MoveVector.Normalize()

        Dim ThisPlane As plane = New planeClass
        ThisPlane.CreateFromPointAndNormal(TempPoint, MoveVector)


        Dim EndFacingShortening As BeamShortening
        EndFacingShortening = TSBeam.addBeamShortening(eBeamEnd.CREND_CENTERLINE_START, ThisPlane)

        ResultObjects.Add(EndFacingShortening)
        MoveVector.setFrom(TSBeam.getSysCSStart.XAxis)
        MoveVector.Normalize()

        ' Negating TS_Setout gives the end gap, so the end plane sits one end gap past the strut's
        ' current end point along its start X axis.
        MoveVector.Multiply(TS_Setout * -1)

        TempPoint.setFrom(TSBeam.EndPoint)
        TempPoint.Add(MoveVector)

        MoveVector.Normalize()

        ThisPlane.CreateFromPointAndNormal(TempPoint, MoveVector)

        Dim BeginFacingShortening As BeamShortening
        BeginFacingShortening = TSBeam.addBeamShortening(eBeamEnd.CREND_CENTERLINE_END, ThisPlane)
        ResultObjects.Add(BeginFacingShortening)


        'tip point role
        Dim PPH_Role As Role = ConstructionHelpers.ConstructRole("Hole", eClassType.EndPointConnectionRoleClass, False)

        'cut holes
        Dim Holes1 As Hole
        Dim Holes3 As Hole
        Dim Holes4 As Hole

        ' Two hole rows are used by default. The lowest rail (counter 0) gets one row, with the
        ' pattern origin shifted down half of GaugeLine2 in Z.
        Dim Rows As Integer = 2

        HCS.setFrom(ThisCS)
        HCS.Origin = PointA

        If m_RailCount = 0 Then
            Rows = 1

            MoveVector.Create(0, 0, (RailData.GaugeLine2 / -2))
            HCS.TranslateCS(MoveVector)
        End If


        HCS.RotateCSAroundX(PI / 2)

        ' Lower-rail holes are skipped for an eaves hanger unless there is only one rail. They are
        ' also skipped on rail 1 when there is a bottom CSK. Hole size is the bolt diameter plus
        ' 2, so a 12 bolt gets a 14 hole.
        If Not IsEavesHanger OrElse NumberOfRails = 1 Then

            'no hole on the second rail when there is a bottom CSK
            If m_RailCount <> 1 OrElse Not m_IsBottomCSK Then

                Holes1 = Beam1.CreateHolePattern(PPH_Role, eHoleType.HO_NON_SLOTTED, ePatternArranger.PAT_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.CREND_CENTERLINE_END, HCS)
                Holes1.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, Rows)
                ResultObjects.Add(Holes1)

            End If

        End If

        'Add holes to the upper rail
        If m_RailCount = NumberOfRails - 2 Then

            ' Only when this strut reaches the top-most side rail does Beam2 get its own two-row
            ' pattern at PointB.
            HCS.Origin = PointB
            Holes3 = Beam2.CreateHolePattern(PPH_Role, eHoleType.HO_NON_SLOTTED, ePatternArranger.PAT_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.CREND_CENTERLINE_END, HCS)
            Holes3.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, 2)
            ResultObjects.Add(Holes3)

        End If


        'if there is top CSK then holes will be punch at top of the upper rail
        If (m_RailCount = NumberOfRails - 3) AndAlso m_IsTopCSK Then
            ' With a top CSK, the strut one step below the top places a single hole at PointB,
            ' shifted half of GaugeLine2 along Y.
            HCS.Origin = PointB

            'CS translate with the tolerance slotted holes
            MoveVector.Create(0, (RailData.GaugeLine2 / 2), 0)
            HCS.TranslateCS(MoveVector)

            Holes4 = Beam2.CreateHolePattern(PPH_Role, eHoleType.HO_NON_SLOTTED, ePatternArranger.PAT_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.CREND_CENTERLINE_END, HCS)
            Holes4.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(Holes4)
        End If

        'Create bolts
        If m_RailCount = 0 OrElse (IsEavesHanger AndAlso Not IsTubular) OrElse (m_RailCount = 1 AndAlso m_IsBottomCSK AndAlso Not IsEavesHanger) _
            OrElse (IsEavesHanger AndAlso NumberOfRails = 2 AndAlso m_IsBottomCSK) Then

            ' A set-screw bolt is made for the lowest rail, for non-tubular eaves hangers, for
            ' rail 1 under a bottom CSK, and for a two-rail eaves hanger with a bottom CSK. It
            ' sits at PointA raised half of GaugeLine2.
            TempPoint.setFrom(PointA)

            MoveVector.setFrom(ThisCS.ZAxis)
            MoveVector.Normalize()
            MoveVector.Multiply((RailData.GaugeLine2) / 2)
            TempPoint.Add(MoveVector)

            'add bolt info
            HCS.Origin = TempPoint
            Dim Bolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_TSBoltsRole, BoltsGrade, "SET SCREW", 0, 0, 1, 1, StrutData.BoltDiameter, HCS)
            Bolt.AssemblyLocation = eAssembleLocation.AL_UNDEFINED
            Bolt.BoltSet = BoltsAssembly
            Bolt.ScrewLength = 30

            Dim TSConnection As AstObjectsArr = ThisJoint.CreateObjectsArray

            TSConnection.Add(Beam1)

            ' The per-row cleat arrays are indexed by m_RowCount, and an entry that is Nothing is
            ' left out of the connection.
            If IsEavesHanger AndAlso (Not m_EavesHangerUnderCleats(m_RowCount) Is Nothing) Then
                TSConnection.Add(m_EavesHangerUnderCleats(m_RowCount))
            End If

            If m_RailCount = 1 AndAlso m_IsBottomCSK AndAlso (Not m_CSKStrutTopCleats(m_RowCount) Is Nothing) Then
                TSConnection.Add(m_CSKStrutTopCleats(m_RowCount))
            End If


            Bolt.Connect(TSConnection, eAssembleLocation.AL_UNDEFINED)
            ResultObjects.Add(Bolt)

        End If


        'Create Eave hanger
        If IsEavesHanger Then

            'Stock End Cleat
            HCS.setFrom(ThisCS)
            ' The cleat origin is PointB moved -Cleat.Offset in X and up by Height - GaugeLine1 -
            ' GaugeLine2/2 - EavesBeamGaugeLine3 + CSRotation. For example, 200, 20, 40, 30 and 5
            ' give 135.
            HCS.Origin = PointB
            MoveVector.Create(-(StrutData.Cleat.Offset), 0, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - EavesBraceData.EavesBeamGaugeLine3 + StrutData.CSRotation)
            HCS.TranslateCS(MoveVector)

            TempPoint1.setFrom(HCS.Origin)
            TempPoint2.setFrom(TempPoint1)

            MoveVector.setFrom(ThisCS.ZAxis)
            MoveVector.Normalize()
            MoveVector.Multiply(-(StrutData.Cleat.Lenght))
            ' The cleat runs Cleat.Lenght downward along Z from that origin.
            TempPoint2.Add(MoveVector)

            ' These two quarter turns set the cleat's profile orientation before the beam is
            ' created from HCS.
            HCS.RotateCSAroundY(-PI / 2)
            HCS.RotateCSAroundX(-PI / 2)

            m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount + 1 & m_RowCount)
            RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

            Dim EndCleat As StraightBeam

            EndCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_StrutEndCleatRole, TempPoint1, TempPoint2, HCS)
            EndCleat.SetBeamRefAxis(eProfRefAxis.REFAXIS_OS_FLANGE_TIP)

            EndCleat.Material = EndCleatMaterial
            EndCleat.Coating = EndCleatCoating
            EndCleat.Denotation = EndCleatName
            EndCleat.Note = EndCleatOthers

            If EndCleatCommodity <> "" Then
                EndCleat.ItemNumber = EndCleatCommodity
            End If

            ResultObjects.Add(EndCleat)

            'add holes at the heel
            HCS.setFrom(ThisCS)
            HCS.Origin = PointB
            ' The heel hole uses the cleat height less StrutData.Offset and the same
            ' -Cleat.Rotation Y shift as the trimmed strut end.
            MoveVector.Create(0, -(StrutData.Cleat.Rotation), RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - EavesBraceData.EavesBeamGaugeLine3 + StrutData.CSRotation - StrutData.Offset)
            HCS.TranslateCS(MoveVector)
            HCS.RotateCSAroundX(-PI / 2)

            'slotted hole in the end cleat
            Holes1 = EndCleat.CreateHolePattern(PPH_Role, eHoleType.HO_SLOTTED_HOLE, ePatternArranger.PAT_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.CREND_NONE, HCS)
            Holes1.SetRectangularArrangerInfo(0, 0, 1, 1)
            ' The slot length comes from Cleat.CSRotation and runs along the pattern's Z axis.
            Holes1.SetHoleSlotLength(StrutData.Cleat.CSRotation)
            Holes1.SetHoleSlotDirection(eAxisDirection.AXIS_DIR_Z)

            ResultObjects.Add(Holes1)

            'create bolt
            HCS.setFrom(ThisCS)
            HCS.Origin = PointB
            ' The eaves bolt sits at the cleat height without the CSRotation term. It joins the
            ' end cleat to the eaves beam with a hole tolerance of 2.
            MoveVector.Create(0, 0, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - EavesBraceData.EavesBeamGaugeLine3)
            HCS.TranslateCS(MoveVector)

            HCS.RotateCSAroundX(-PI / 2)

            'add bolt info

            Dim BoltMember As AstObjectsArr
            BoltMember = ThisJoint.CreateObjectsArray
            BoltMember.Add(EndCleat)
            BoltMember.Add(Beam2)

            Dim EavesBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, HCS)
            EavesBolt.AssemblyLocation = eAssembleLocation.AL_UNDEFINED
            EavesBolt.BoltSet = BoltsAssembly
            EavesBolt.SetHoleTolerance(2, True)

            EavesBolt.Connect(BoltMember, eAssembleLocation.AL_UNDEFINED)
            ResultObjects.Add(EavesBolt)
            ' The bolt is kept per row in m_EavesHangerBolt so it can be reached later by row
            ' index.
            m_EavesHangerBolt(m_RowCount) = EavesBolt

        End If


    End Sub

End Class
