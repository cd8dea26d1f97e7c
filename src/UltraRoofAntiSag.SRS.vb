' Builds one roof strut bay between two neighbouring purlins: a bottom cleat at the purlin indexed
' by m_PurlinCount, a top cleat at the next purlin, the strut between them with its end
' shortenings, a weld tying the strut to both cleats, bolt groups fixing each cleat to its purlin,
' and single clearance holes. All geometry is laid out in SRSCS, a copy of SystemCS moved by
' SettingOut along its X axis. The two cleat positions come from cutting a line along SRSCS Y with
' both purlins. The method reads and writes shared arrays indexed by the m_PurlinCount and
' m_RowCount fields. m_StrutFixingBolts gets an entry for the next purlin here, so the call for
' the following bay can reuse those bolts for its bottom cleat. Every created object is added to
' ResultObjects.
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "9 CREATE SRS CLEATS AND STRUT WELD BOLTS"

    ''' <summary>
    ''' Throws CancelRuleException when the construction line misses either purlin. IsDbExist,
    ''' IsPreDbExist and IsPostDbExist are read only inside the ROOF_PURLINTIE branches, where they
    ''' decide whether a cleat end is reduced to a single bolt.
    ''' </summary>
    Private Sub CreateUltraSRS(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsDbExist As Boolean = False,
                               Optional ByVal IsPreDbExist As Boolean = False, Optional ByVal IsPostDbExist As Boolean = False)
        'UltraSRS Cleat End.

        Dim vecCrvNormToPurlin As New DSCGEOMCOMLib.Vector3d
        Dim ptrPurlinCSOrigin As New DSCGEOMCOMLib.Point3d
        Dim SRSCS As New DSCGEOMCOMLib.CS3d

        ' SRSCS keeps the axes of SystemCS but its origin moves SettingOut along X; for example,
        ' SettingOut 1200 shifts it 1200 along X. The eaves branch may move this origin again, and
        ' every part built later follows it.
        SRSCS.setFrom(SystemCS)
        vecCrvNormToPurlin.setFrom(SRSCS.XAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply(SettingOut)

        ptrPurlinCSOrigin.setFrom(SRSCS.Origin)
        ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)

        SRSCS.Origin = ptrPurlinCSOrigin

        'calculate cleat locations
        Dim StartPoint As New DSCGEOMCOMLib.Point3d
        Dim EndPoint As New DSCGEOMCOMLib.Point3d

        ' The bay runs from Purlins(m_PurlinCount) to Purlins(m_PurlinCount + 1). The last bay is
        ' m_PurlinCount = NumberOfPurlins - 2, which is tested below for the last-row cleats, the
        ' ridge check and the bolt binding length.
        Dim SPBeam As AstSTEELAUTOMATIONLib.StraightBeam = Purlins(m_PurlinCount)
        Dim EPBeam As AstSTEELAUTOMATIONLib.StraightBeam = Purlins(m_PurlinCount + 1)

        'at the moment: the vertical location of the cleats does NOT change
        StartPoint.Create(0, -999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        ' The point sits at X 0 of SRSCS, at height GaugeLine1 + GaugeLine2 / 2 and far out on -Y,
        ' then is mapped into world coordinates. With GaugeLine1 30 and GaugeLine2 70 the height
        ' is 65.
        StartPoint.TransformBy(SRSCS.Matrix3d)

        Dim StartPointAxis As New Axis
        StartPointAxis.Direction.setFrom(SRSCS.YAxis)
        StartPointAxis.Origin.setFrom(StartPoint)

        Dim intersectionPoint As New DSCGEOMCOMLib.Point3d

        ' The same axis is cut with both purlins. StartPoint takes the hit on the first purlin and
        ' EndPoint the hit on the second; cleats, strut and bolts are all placed from these two
        ' points.
        If Not StartPointAxis.IntersectWithBeam(SPBeam, intersectionPoint, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False) Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        StartPoint.setFrom(intersectionPoint)

        If Not StartPointAxis.IntersectWithBeam(EPBeam, intersectionPoint, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False) Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        EndPoint.setFrom(intersectionPoint)

        'Create End Cleat
        Dim SRSEndCleat1Start As New DSCGEOMCOMLib.Point3d
        Dim SRSEndCleat1End As New DSCGEOMCOMLib.Point3d

        ' The start purlin's rail thickness sets the bottom cleat off that purlin along Y.
        ' Together with EndGap it also places the start shortening and the start strut hole.
        Dim RailThickness As Double = SideAntiSagBase2.GetRailThickness(SPBeam, Me.ManufacturerName)

        ' The cleat start is StartPoint moved RailThickness along Y, Cleat.Offset along -X and
        ' half of Cleat.Lenght along Z. Flipping that Z vector by -2 gives the end, so the cleat
        ' is centred on StartPoint's height; Lenght 120 gives ends at +60 and -60.
        SRSEndCleat1Start.setFrom(StartPoint)
        vecCrvNormToPurlin.setFrom(SRSCS.YAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply(RailThickness)
        SRSEndCleat1Start.Add(vecCrvNormToPurlin)

        vecCrvNormToPurlin.setFrom(SRSCS.XAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply(StrutData.Cleat.Offset * -1.0#)
        SRSEndCleat1Start.Add(vecCrvNormToPurlin)

        vecCrvNormToPurlin.setFrom(SRSCS.ZAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply((StrutData.Cleat.Lenght) / 2.0#)
        SRSEndCleat1Start.Add(vecCrvNormToPurlin)
        SRSEndCleat1End.setFrom(SRSEndCleat1Start)
        vecCrvNormToPurlin.Multiply(-2.0#)
        SRSEndCleat1End.Add(vecCrvNormToPurlin)

        ' Rotate Extra Cleats
        Dim NewCleatCS As New DSCGEOMCOMLib.CS3d
        ' Rotating 90 degrees about Y, then -90 degrees about X, orients the bottom cleat profile;
        ' the top cleat below uses only the Y rotation.
        NewCleatCS.setFrom(SRSCS)
        NewCleatCS.RotateCSAroundY(Math.PI / 2.0#)
        NewCleatCS.RotateCSAroundX(-Math.PI / 2.0#)

        'Create Bottom Cleat
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName + "#8" + CStr(m_PurlinCount) + CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.BEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        Dim SRSEndCleatBottom As AstSTEELAUTOMATIONLib.StraightBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, _
                                                                                                   StrutData.Cleat.SectionName,
                                                                                                   m_StrutEndCleatRole,
                                                                                                   SRSEndCleat1Start, SRSEndCleat1End,
                                                                                                   NewCleatCS)
        SRSEndCleatBottom.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.RRightBottom)

        SRSEndCleatBottom.Material = SRSEndCleatEndCleatMaterial
        SRSEndCleatBottom.Coating = SRSEndCleatCoating
        SRSEndCleatBottom.Denotation = SRSEndCleatName
        SRSEndCleatBottom.Note = SRSEndCleatOthers
        If SRSEndCleatCommodity <> "" Then SRSEndCleatBottom.ItemNumber = SRSEndCleatCommodity
        ResultObjects.Add(SRSEndCleatBottom)
        ' Bottom cleats are stored by (purlin, row). The first bay's cleat is also kept per row in
        ' m_FirstRowCleats.
        m_SRSBottomCleats(m_PurlinCount, m_RowCount) = SRSEndCleatBottom
        If m_PurlinCount = 0 Then
            m_FirstRowCleats(m_RowCount) = SRSEndCleatBottom
        End If

        'Eaves beam PurlinCount = 0 then HDG_SRS_CLEAT will be moved 100mm below
        Dim BottomCleatSettingOut As Double = 0.0#
        Dim i As Integer
        Dim isOffset As Boolean = False
        ' This runs only on the first bay of an eaves beam. The m_EavesBraceSettingOuts entries
        ' are added up in turn, and the strut counts as offset when SettingOut lies within 2 of
        ' any running total. Entries 600 and 900 give totals 600 and 1500, so SettingOut 1499
        ' matches the second.
        If m_PurlinCount = 0 AndAlso IsEavesBeam = True Then
            BottomCleatSettingOut = 0.0#
            For i = 0 To 3
                BottomCleatSettingOut += m_EavesBraceSettingOuts(i)
                If System.Math.Abs(SettingOut - BottomCleatSettingOut) < 2.0 Then
                    isOffset = True
                    Exit For
                End If
            Next i
        End If
        If isOffset = True AndAlso IsEavesBeam = True Then
            ' For UnderPurlin braces the bottom cleat, both intersection points, the cleat points
            ' and the SRSCS origin all move 100 along X together, so every later part follows the
            ' moved position. isOffset is cleared here, so the single-bolt eaves branch further
            ' down runs only for other brace types.
            If EavesBraceType = "UnderPurlin" Then
                isOffset = False
                vecCrvNormToPurlin.setFrom(SRSCS.XAxis)
                vecCrvNormToPurlin.Normalize()
                vecCrvNormToPurlin.Multiply(100.0#)

                ptrPurlinCSOrigin.setFrom(SRSEndCleatBottom.StartPoint)
                ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)
                SRSEndCleatBottom.StartPoint = ptrPurlinCSOrigin
                ptrPurlinCSOrigin.setFrom(SRSEndCleatBottom.EndPoint)
                ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)
                SRSEndCleatBottom.EndPoint = ptrPurlinCSOrigin
                StartPoint.Add(vecCrvNormToPurlin)
                EndPoint.Add(vecCrvNormToPurlin)
                SRSEndCleat1Start.Add(vecCrvNormToPurlin)
                SRSEndCleat1End.Add(vecCrvNormToPurlin)

                'Move SRS Csys
                ptrPurlinCSOrigin.setFrom(SRSCS.Origin)
                ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)
                SRSCS.Origin = ptrPurlinCSOrigin
                ' This row flag later blocks the ROOF_PURLINTIE single-bolt layout at the top
                ' cleat of this row; nothing in this method resets it.
                m_IsSRSOffset(m_RowCount) = True
            End If
        End If

        'Up Cleat
        Dim SRSEndCleatTop As AstSTEELAUTOMATIONLib.StraightBeam
        Dim VerticalPlane As New DSCGEOMCOMLib.plane
        ' Projecting the cleat points onto the plane through EndPoint with normal Y moves them
        ' onto the second purlin while keeping their X and Z. This drops the RailThickness offset
        ' that the bottom cleat used.
        VerticalPlane.CreateFromPointAndNormal(EndPoint, SRSCS.YAxis)

        SRSEndCleat1Start.orthoProject(VerticalPlane)
        SRSEndCleat1End.orthoProject(VerticalPlane)

        NewCleatCS.setFrom(SRSCS)
        NewCleatCS.RotateCSAroundY(Math.PI / 2.0#)

        'Create Top Cleat
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName + "#8" + CStr(m_PurlinCount) + CStr(m_RowCount) + CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.BEAM, False)
        ' The role name built above repeats m_RowCount, which keeps it apart from the bottom
        ' cleat's role name.
        EnableBeamAttributes(m_StrutEndCleatRole)
        SRSEndCleatTop = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, _
                                                      StrutData.Cleat.SectionName,
                                                      m_StrutEndCleatRole,
                                                      SRSEndCleat1Start, SRSEndCleat1End,
                                                      NewCleatCS)

        SRSEndCleatTop.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.RRightBottom)

        SRSEndCleatTop.Material = SRSEndCleatEndCleatMaterial
        SRSEndCleatTop.Coating = SRSEndCleatCoating
        SRSEndCleatTop.Denotation = SRSEndCleatName
        SRSEndCleatTop.Note = SRSEndCleatOthers
        If SRSEndCleatCommodity <> "" Then SRSEndCleatTop.ItemNumber = SRSEndCleatCommodity
        ResultObjects.Add(SRSEndCleatTop)

        m_SRSTopCleats(m_PurlinCount, m_RowCount) = SRSEndCleatTop
        ' The last bay's top cleat is also kept per row in m_LastRowCleats.
        If m_PurlinCount = NumberOfPurlins - 2 Then
            m_LastRowCleats(m_RowCount) = SRSEndCleatTop
        End If

        'SRS strut
        Dim VerticalDistCleat As Double = SRSEndCleatBottom.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.VERTICALSIZE)
        ' VerticalDistCleat is the vertical size of the cleat profile. The strut axis runs from
        ' StartPoint to EndPoint, both moved Cleat.Offset - VerticalDistCleat along -X; Offset 80
        ' with a 50-deep cleat puts the strut 30 along -X.
        SRSEndCleat1Start.setFrom(StartPoint)

        vecCrvNormToPurlin.setFrom(SRSCS.XAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply((StrutData.Cleat.Offset - VerticalDistCleat) * -1.0#)
        SRSEndCleat1Start.Add(vecCrvNormToPurlin)

        SRSEndCleat1End.setFrom(EndPoint)
        SRSEndCleat1End.Add(vecCrvNormToPurlin)

        NewCleatCS.setFrom(SRSCS)
        NewCleatCS.RotateCSAroundZ(Math.PI / 2.0#)
        NewCleatCS.RotateCSAroundX(Math.PI / 2.0#)

        m_StrutRole = ConstructRole(SRSModelRoleName + "#1" + CStr(m_PurlinCount) + CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.BEAM, False)
        EnableBeamAttributes(m_StrutRole)

        Dim SRSBeamObj As AstSTEELAUTOMATIONLib.StraightBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, _
                                                                                            StrutData.SectionName,
                                                                                            m_StrutRole,
                                                                                            SRSEndCleat1Start, SRSEndCleat1End,
                                                                                            NewCleatCS)
        SRSBeamObj.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.RRightBottom)
        SRSBeamObj.Material = SRSMaterial
        SRSBeamObj.Coating = SRSCoating
        SRSBeamObj.Denotation = SRSName
        SRSBeamObj.Note = SRSOthers
        If SRSCommodity <> "" Then SRSBeamObj.ItemNumber = SRSCommodity
        SRSBeamObj.IsMainPart = True
        SRSBeamObj.MainPartPrefix = SRSPrefix
        SRSBeamObj.Assembly = LotOrPhase
        ResultObjects.Add(SRSBeamObj)

        vecCrvNormToPurlin.setFrom(SRSCS.YAxis)
        vecCrvNormToPurlin.Normalize()
        ' The start cut plane sits RailThickness + EndGap along Y from the strut start, while the
        ' end cut sits only EndGap back from the strut end. With rail 3 and gap 10, the start is
        ' trimmed 13 and the end 10.
        vecCrvNormToPurlin.Multiply(RailThickness + StrutData.EndGap)
        ptrPurlinCSOrigin.setFrom(SRSBeamObj.StartPoint)
        ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)

        'Cut the end
        'Reverse Note B
        Dim BeamShortening1 As AstSTEELAUTOMATIONLib.BeamShortening
        VerticalPlane.CreateFromPointAndNormal(ptrPurlinCSOrigin, SRSCS.YAxis)
        BeamShortening1 = SRSBeamObj.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BEGIN, VerticalPlane)
        ResultObjects.Add(BeamShortening1)

        'Element (Strut 1) - End
        vecCrvNormToPurlin.setFrom(SRSCS.YAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply(StrutData.EndGap * -1.0#)

        ptrPurlinCSOrigin.setFrom(SRSBeamObj.EndPoint)
        ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)

        VerticalPlane.CreateFromPointAndNormal(ptrPurlinCSOrigin, SRSCS.YAxis)
        Dim BeamShortening2 As AstSTEELAUTOMATIONLib.BeamShortening
        BeamShortening2 = SRSBeamObj.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.MY_END, VerticalPlane)
        ResultObjects.Add(BeamShortening2)

        'Create Weld between purlin and SRS rod - strut 
        Dim WeldSRS As AstSTEELAUTOMATIONLib.Weld
        Dim AObjsArr As AstSTEELAUTOMATIONLib.AstObjectsArr

        Dim PointWeldJ As New DSCGEOMCOMLib.Point3d
        ' ptrPurlinCSOrigin still holds the end cut point, so the weld sits at the strut's trimmed
        ' end. It joins strut, bottom cleat and top cleat with secondary assembly location.
        PointWeldJ.setFrom(ptrPurlinCSOrigin)

        AObjsArr = ThisJoint.CreateObjectsArray()
        AObjsArr.Add(SRSBeamObj)
        AObjsArr.Add(SRSEndCleatBottom)
        AObjsArr.Add(SRSEndCleatTop)

        WeldSRS = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, PointWeldJ, SRSCS)

        WeldSRS.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.SECONDARY
        WeldSRS.ChangeSeamType(AstSTEELAUTOMATIONLib.eWeldSeam.TOP, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
        WeldSRS.ChangeSeamType(AstSTEELAUTOMATIONLib.eWeldSeam.BOTTOM, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
        WeldSRS.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        WeldSRS.Connect(AObjsArr, AstSTEELAUTOMATIONLib.eAssembleLocation.SECONDARY)
        ResultObjects.Add(WeldSRS)

        Dim BoltAObjsArr As AstSTEELAUTOMATIONLib.AstObjectsArr
        BoltAObjsArr = ThisJoint.CreateObjectsArray()
        BoltAObjsArr.Add(SRSEndCleatBottom)

        'Bolts between purlin and cleat
        Dim bolts As AstSTEELAUTOMATIONLib.Bolt
        ' numBolts starts at NumberOfBolts_Y and drops to 1 wherever a branch below asks for a
        ' single bolt.
        Dim numBolts As Integer = StrutData.NumberOfBolts_Y

        'Rotate CS to prepare for creating hole
        NewCleatCS.setFrom(SRSCS)
        NewCleatCS.Origin = StartPoint
        NewCleatCS.RotateCSAroundX(Math.PI / 2.0#)

        ptrPurlinCSOrigin.setFrom(NewCleatCS.Origin)
        ' The new start bolt origin and any bolt already stored for this row and purlin are both
        ' taken into SystemCS coordinates, so their X values can be compared. This origin is read
        ' before the ROOF_PURLINTIE or eaves shifts below move NewCleatCS.
        ptrPurlinCSOrigin.TransformBy(SystemCS.Matrix3d.Inverse)

        ' JOIN sub to connect the bolts of strut with purlin is used with the MONO assembly
        Dim BoltGlobalLoc As New DSCGEOMCOMLib.Point3d

        ' BoltGlobalLoc is filled only when a stored bolt exists. Otherwise the OrElse test below
        ' short-circuits before reading it.
        If Not m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing Then BoltGlobalLoc.setFrom(m_StrutFixingBolts(m_RowCount, m_PurlinCount).cs.Origin)
        BoltGlobalLoc.TransformBy(SystemCS.Matrix3d.Inverse)

        Dim FaceHoleCS As New DSCGEOMCOMLib.CS3d
        Dim HoleRole As AstSTEELAUTOMATIONLib.Role
        HoleRole = ConstructRole("Hole", AstSTEELAUTOMATIONLib.eClassType.HOLE, False)

        ' In ROOF_PURLINTIE bays after the first, with IsDbExist set and IsPreDbExist clear, the
        ' start gets one bolt moved half of GaugeLine2 one way (reversed for HookBolts). A single
        ' hole of BoltDiameter + 2 goes in the bottom cleat the same distance the other way; with
        ' GaugeLine2 70, the bolt sits at -35 and the hole at +35.
        If m_PurlinCount > 0 Then
            If m_MainStrutType = "ROOF_PURLINTIE" Then
                If IsDbExist = True AndAlso IsPreDbExist = False Then
                    numBolts = 1
                    vecCrvNormToPurlin.Create(0.0#, PurlinData.GaugeLine2 / -2.0#, 0.0#)
                    If CladdingFixing = "HookBolts" Then
                        vecCrvNormToPurlin.Multiply(-1.0#)
                    End If
                    NewCleatCS.TranslateCS(vecCrvNormToPurlin)

                    FaceHoleCS.setFrom(NewCleatCS)
                    ' Multiplying by -2 places FaceHoleCS at the mirror of the bolt position about
                    ' the unshifted origin.
                    vecCrvNormToPurlin.Multiply(-2.0#)
                    FaceHoleCS.TranslateCS(vecCrvNormToPurlin)
                    Dim TMpHole As AstSTEELAUTOMATIONLib.Hole
                    TMpHole = SRSEndCleatBottom.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.CIRCULAR, _
                                                            AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2.0#, AstSTEELAUTOMATIONLib.eBeamEnd.BEGIN, FaceHoleCS)
                    TMpHole.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)
                    ResultObjects.Add(TMpHole)
                End If
            End If
        ElseIf IsEavesBeam = True Then
            ' Reaching here on the first eaves bay means the brace type was not UnderPurlin, since
            ' that case cleared isOffset. The start is then reduced to one bolt moved half of
            ' GaugeLine2, with no hole.
            If isOffset = True Then
                numBolts = 1
                vecCrvNormToPurlin.Create(0.0#, PurlinData.GaugeLine2 / -2.0#, 0.0#)
                If CladdingFixing = "HookBolts" Then
                    vecCrvNormToPurlin.Multiply(-1.0#)
                End If
                NewCleatCS.TranslateCS(vecCrvNormToPurlin)
            End If
        End If


        ' A bolt group stored for this row and purlin, such as the one the previous bay stores for
        ' its end bolts, is reused when its X lies within 2 of the new origin. Because it already
        ' fixes the purlin, only the bottom cleat is connected to it. Otherwise a new group is
        ' made, stored in that slot and connected to both the cleat and SPBeam. This array is
        ' indexed (row, purlin), while the cleat arrays are indexed (purlin, row).
        If m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing OrElse System.Math.Abs(ptrPurlinCSOrigin.x - BoltGlobalLoc.x) > 2.0# Then
            bolts = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X,
                                                   numBolts, StrutData.BoltDiameter, NewCleatCS)
            bolts.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.PRIMARY
            bolts.BoltSet = BoltAssembly
            bolts.SetHoleTolerance(2.0#, True)
            m_StrutFixingBolts(m_RowCount, m_PurlinCount) = bolts
            BoltAObjsArr.Add(SPBeam)
        Else
            bolts = m_StrutFixingBolts(m_RowCount, m_PurlinCount)
        End If

        bolts.Connect(BoltAObjsArr, AstSTEELAUTOMATIONLib.eAssembleLocation.PRIMARY)
        ResultObjects.Add(bolts)

        NewCleatCS.setFrom(SRSCS)
        NewCleatCS.Origin = EndPoint
        NewCleatCS.RotateCSAroundX(Math.PI / 2.0#)
        numBolts = StrutData.NumberOfBolts_Y

        If m_MainStrutType = "ROOF_PURLINTIE" Then
            ' End bolts get the single-bolt layout in ROOF_PURLINTIE bays other than the last,
            ' when IsDbExist is set, IsPostDbExist is clear and the row was not moved for an eaves
            ' brace. For a threaded-rod sag bar, a clearance hole goes in the top cleat opposite
            ' the bolt. Otherwise, any m_TSEndBolts stored for the next purlin are also connected
            ' to the top cleat.
            If IsDbExist = True AndAlso m_PurlinCount < NumberOfPurlins - 2 AndAlso IsPostDbExist = False Then
                If m_IsSRSOffset(m_RowCount) = False Then
                    numBolts = 1
                    vecCrvNormToPurlin.Create(0.0#, PurlinData.GaugeLine2 / 2.0#, 0.0#)
                    If CladdingFixing = "HookBolts" Then
                        vecCrvNormToPurlin.Multiply(-1.0#)
                    End If
                    NewCleatCS.TranslateCS(vecCrvNormToPurlin)

                    If SagbarTypeAdjacentToSRS = "Threadedrod" Then
                        FaceHoleCS.setFrom(NewCleatCS)
                        vecCrvNormToPurlin.Multiply(-2.0#)
                        FaceHoleCS.TranslateCS(vecCrvNormToPurlin)
                        Dim TmpHole As AstSTEELAUTOMATIONLib.Hole
                        TmpHole = SRSEndCleatTop.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.CIRCULAR, _
                                                                AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2.0#, AstSTEELAUTOMATIONLib.eBeamEnd.MY_END, FaceHoleCS)
                        TmpHole.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)
                        ResultObjects.Add(TmpHole)
                    ElseIf Not m_TSEndBolts(m_PurlinCount + 1, m_RowCount) Is Nothing Then
                        Dim AObjsArr2 As AstSTEELAUTOMATIONLib.AstObjectsArr
                        AObjsArr2 = ThisJoint.CreateObjectsArray()
                        AObjsArr2.Add(SRSEndCleatTop)
                        m_TSEndBolts(m_PurlinCount + 1, m_RowCount).Connect(AObjsArr2, AstSTEELAUTOMATIONLib.eAssembleLocation.PRIMARY)
                    End If
                End If
            End If
        End If

        ' This check runs on the last bay of a hot-rolled ridge, unless the end is already
        ' single-bolted. SettingOut is compared with each m_SettingOutUpper entry on its own,
        ' because the total is reset every pass, unlike the eaves running sum. A match within 2
        ' gives one bolt and one opposite hole in the top cleat.
        isOffset = False
        If (Me.IsRidgeHotRolled = True AndAlso m_PurlinCount = NumberOfPurlins - 2) AndAlso numBolts <> 1 Then
            For i = 0 To 3
                BottomCleatSettingOut = 0.0#
                BottomCleatSettingOut += m_SettingOutUpper(i)
                If System.Math.Abs(SettingOut - BottomCleatSettingOut) < 2.0 Then
                    isOffset = True
                    Exit For
                End If
            Next i
        End If
        If isOffset = True Then
            numBolts = 1
            vecCrvNormToPurlin.Create(0.0#, PurlinData.GaugeLine2 / 2.0#, 0.0#)
            If CladdingFixing = "HookBolts" Then
                vecCrvNormToPurlin.Multiply(-1.0#)
            End If
            NewCleatCS.TranslateCS(vecCrvNormToPurlin)

            FaceHoleCS.setFrom(NewCleatCS)
            vecCrvNormToPurlin.Multiply(-2.0#)
            FaceHoleCS.TranslateCS(vecCrvNormToPurlin)
            Dim TMpHole As AstSTEELAUTOMATIONLib.Hole
            TMpHole = SRSEndCleatTop.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.CIRCULAR, _
                                                        AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2.0#, AstSTEELAUTOMATIONLib.eBeamEnd.MY_END, FaceHoleCS)
            TMpHole.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)
            ResultObjects.Add(TMpHole)
        End If

        ' End bolts are always created new and connected to the top cleat and EPBeam. They are
        ' stored at purlin + 1, so the next bay's start can reuse them.
        bolts = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X,
                                               numBolts, StrutData.BoltDiameter, NewCleatCS)
        bolts.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.PRIMARY
        bolts.BoltSet = BoltAssembly
        bolts.SetHoleTolerance(2.0#, True)
        If m_PurlinCount = NumberOfPurlins - 2 Then
            bolts.BindingLengthAddition = 2.5  'Only add for SRS_NOR bolt used for nail board
        End If
        BoltAObjsArr = ThisJoint.CreateObjectsArray()
        BoltAObjsArr.Add(SRSEndCleatTop)
        BoltAObjsArr.Add(EPBeam)
        m_StrutFixingBolts(m_RowCount, m_PurlinCount + 1) = bolts
        bolts.Connect(BoltAObjsArr, AstSTEELAUTOMATIONLib.eAssembleLocation.PRIMARY)
        ResultObjects.Add(bolts)

        'strut cutting for start        
        NewCleatCS.setFrom(SRSBeamObj.getSysCSStart)
        ' From the strut's start system CS, the hole origin moves EndGap + CSRotation +
        ' RailThickness back along its local X. It then moves Cleat.Offset - VerticalDistCleat
        ' along SRSCS X, undoing the strut's offset from the cut line. One hole of BoltDiameter +
        ' 2 is made there.
        vecCrvNormToPurlin.Create(-1 * (StrutData.EndGap + StrutData.CSRotation + RailThickness), 0.0#, 0.0#)
        NewCleatCS.TranslateCS(vecCrvNormToPurlin)

        vecCrvNormToPurlin.setFrom(SRSCS.XAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply(StrutData.Cleat.Offset - VerticalDistCleat)
        ptrPurlinCSOrigin.setFrom(NewCleatCS.Origin)
        ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)
        NewCleatCS.Origin = ptrPurlinCSOrigin

        NewCleatCS.RotateCSAroundX(Math.PI / 2.0#)

        Dim HoleStrutSRSCut As AstSTEELAUTOMATIONLib.Hole
        HoleStrutSRSCut = SRSBeamObj.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.CIRCULAR, _
                                                       AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2.0#, AstSTEELAUTOMATIONLib.eBeamEnd.BEGIN, NewCleatCS)
        HoleStrutSRSCut.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)
        ResultObjects.Add(HoleStrutSRSCut)


        'strut cutting for end
        NewCleatCS.setFrom(SRSBeamObj.getSysCSEnd)
        ' The end hole mirrors the start one but leaves out RailThickness, matching the end
        ' shortening, which omits it too.
        vecCrvNormToPurlin.Create(StrutData.EndGap + StrutData.CSRotation, 0.0#, 0.0#)
        NewCleatCS.TranslateCS(vecCrvNormToPurlin)

        vecCrvNormToPurlin.setFrom(SRSCS.XAxis)
        vecCrvNormToPurlin.Normalize()
        vecCrvNormToPurlin.Multiply(StrutData.Cleat.Offset - VerticalDistCleat)
        ptrPurlinCSOrigin.setFrom(NewCleatCS.Origin)
        ptrPurlinCSOrigin.Add(vecCrvNormToPurlin)
        NewCleatCS.Origin = ptrPurlinCSOrigin

        NewCleatCS.RotateCSAroundX(Math.PI / 2.0#)

        Dim HoleStrutSRSCut2 As AstSTEELAUTOMATIONLib.Hole
        HoleStrutSRSCut2 = SRSBeamObj.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.CIRCULAR, _
                                                        AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2.0#, AstSTEELAUTOMATIONLib.eBeamEnd.MY_END, NewCleatCS)
        HoleStrutSRSCut2.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)
        ResultObjects.Add(HoleStrutSRSCut2)

    End Sub

#End Region


End Class
