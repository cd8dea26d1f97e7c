' Builds one side-rail strut between rail m_RailCount and the next rail up, for the current row,
' and adds every created object to ResultObjects. The system CS is moved along X by the
' setting-out distance, and a line along Y is cut against both rails to get the two strut end
' points. Those points control, in order, two end cleats, the strut beam with a shortening at each
' end, one weld that joins the strut to both cleats, a bolt group at each rail, and one hole near
' each end of the strut. The method shares state with the rest of the class. It may rewrite
' SideRailFlushWeb, it records bolts in m_StrutFixingBolts by row and rail so a later call can
' reuse them, and it stores the second cleat in m_EavesHangerUnderCleats or m_CSKStrutTopCleats
' for the edge rail pairs.
Imports System.Math
Imports ASBaseLibrary.ModConstants
Imports ASBaseLibrary.CreateASObjects
Imports ASBaseLibrary.Tooling
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports JalreVan.GeneralModule
Imports DSCGEOMCOMLib
Imports ASBaseLibrary
Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2
    ''' <summary>
    ''' OriFact gives the sign of every X offset and decides which end of each beam is the start.
    ''' The caller's value is only partly kept, because the first If block below can override it.
    ''' </summary>
    Private Sub CreateUltraSideSRSStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, _
                                    Optional ByVal OriFact As Integer = 1, Optional ByVal IsDiagBrace As Boolean = False)
        ' The caller's value is dropped for a plain strut or a single set-out, and OriFact becomes
        ' -1. For a diagonal brace with four set-outs, the first row flips the sign instead, so a
        ' passed 1 becomes -1. In every other case the passed value stands.
        If m_IsDiagonalBrace(m_RailCount, NumberOfRows) = False OrElse m_RowSetoutCount(m_RailCount) = 1 Then
            OriFact = -1
        ElseIf m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True AndAlso m_RowSetoutCount(m_RailCount) = 4 Then
            If m_RowCount = 1 Then
                OriFact = OriFact * -1
            End If
        End If
        ' NewCS is a copy of SystemCS with the same axes and an origin moved SettingOut along X.
        ' For example, a SettingOut of 1500 puts the strut plane 1500 along the system X axis.
        Dim NewCS As New CS3d
        NewCS.setFrom(SystemCS)
        Dim NewVect As New Vector3d
        Dim NewPoint As New Point3d
        NewVect.setFrom(NewCS.XAxis)
        NewVect.Normalize()
        NewVect.Multiply(SettingOut)
        NewPoint.setFrom(NewCS.Origin)
        NewPoint.Add(NewVect)
        NewCS.Origin = NewPoint
        '===========Set the origin of the strut ======================
        '===================End Set origin of the strut================
        Dim Point1 As New Point3d
        Dim Point2 As New Point3d
        Dim SupportRail As StraightBeam = SideRails(m_RailCount)  'Support rail frames
        Dim NextSupportRail As StraightBeam = SideRails(m_RailCount + 1)
        ' The start point sits far down the negative local Y axis, at a height halfway between the
        ' two gauge lines. A Y-direction axis through it then cuts both rails from below.
        Point1.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        Point1.TransformBy(NewCS.Matrix3d)

        Dim dummyAxis As New Axis
        dummyAxis.Direction.setFrom(NewCS.YAxis)
        dummyAxis.Origin.setFrom(Point1)
        Dim iInters As New Point3d
        ' If either rail is missed, the CancelRuleException stops the whole strut before any
        ' object has been created.
        If dummyAxis.IntersectWithBeam(SupportRail, iInters, eBodyContext.eBodyContext_Undefined, True, False) = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        Point1.setFrom(iInters)
        If dummyAxis.IntersectWithBeam(NextSupportRail, iInters, eBodyContext.eBodyContext_Undefined, True, False) = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        Point2.setFrom(iInters)

        Dim ISTopRail As Boolean = False
        Dim ISBottomRail As Boolean = True
      
        ' The offset passed to CheckRailFlange is the distance from the gauge midpoint to 3 below
        ' the rail height. For example, Height 200, GaugeLine1 50 and GaugeLine2 70 give
        ' 200-50-35-3 = 112. A failed check on SupportRail marks the top-rail case, and a passed
        ' check on NextSupportRail clears the bottom-rail case.
        If CheckRailFlange(NewCS, SupportRail, Point2, _
          RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) = False Then ISTopRail = True
        If CheckRailFlange(NewCS, NextSupportRail, Point1, _
        RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) = True Then ISBottomRail = False
        ' On the first rail pair, a flush web at the bottom moves Point1 5 along +Y. When the
        ' top-rail case does not apply, the bottom flush option is removed from the shared
        ' SideRailFlushWeb instead: Both becomes Top and Bottom becomes None. Later calls then see
        ' the reduced value.
        If m_RailCount = 0 Then
            If ISTopRail Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    NewVect.setFrom(NewCS.YAxis)
                    NewVect.Normalize()
                    NewVect.Multiply(5)
                    Point1.Add(NewVect)
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Top"
                ElseIf SideRailFlushWeb = "Bottom" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If
        ' The last pair is NumberOfRails - 2, because a strut spans m_RailCount and m_RailCount +
        ' 1. This mirrors the first-pair logic: Point2 moves 5 along -Y, or the top flush option
        ' is removed. An eaves beam with a support hanger always takes the removal branch.
        If m_RailCount = NumberOfRails - 2 Then
            If ISBottomRail AndAlso Not (IsEavesBeam AndAlso SideRailSupportHanger = True) Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    NewVect.setFrom(NewCS.YAxis)
                    NewVect.Normalize()
                    NewVect.Multiply(-5)
                    Point2.Add(NewVect)
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Bottom"
                ElseIf SideRailFlushWeb = "Top" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If
        '==============End Set Origin of the strut=======================


        '=================Creating the End Cleat of the strut =============
        Dim CleatPoint1 As New Point3d
        Dim CleatPoint2 As New Point3d
        ' The first cleat is placed at Point1, raised by the rail thickness along Y and offset by
        ' Cleat.Offset along -X times OriFact. It is then pushed half its length along Z. NewVect
        ' still holds that Z half-length, so Multiply(-2) takes CleatPoint2 a full length back.
        ' With Lenght 100, the cleat runs from +50 to -50 about the gauge midpoint.
        Dim BeamHeight As Double = ASBaseLibrary.SideAntiSagBase2.GetRailThickness(SupportRail, ManufacturerName)
        CleatPoint1.setFrom(Point1)
        NewVect.setFrom(NewCS.YAxis)
        NewVect.Normalize()
        NewVect.Multiply(BeamHeight)
        CleatPoint1.Add(NewVect)
        NewVect.setFrom(NewCS.XAxis)
        NewVect.Normalize()
        NewVect.Multiply(StrutData.Cleat.Offset * -1 * OriFact)
        CleatPoint1.Add(NewVect)
        NewVect.setFrom(NewCS.ZAxis)
        NewVect.Normalize()
        NewVect.Multiply(StrutData.Cleat.Lenght / 2)
        CleatPoint1.Add(NewVect)
        CleatPoint2.setFrom(CleatPoint1)
        NewVect.Multiply(-2)
        CleatPoint2.Add(NewVect)

        Dim CleatSysCS As New CS3d
        CleatSysCS.setFrom(NewCS)
        CleatSysCS.RotateCSAroundY(PI / 2)
        CleatSysCS.RotateCSAroundX(Math.PI / -2)

        ' In VB, & binds looser than +, so the second cleat's role below uses the number
        ' m_RailCount + 1. For rail 2, row 3, the two cleat roles end in "#523" and "#533".
        m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount & m_RowCount, _
            eClassType.SPR_BEAM, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        Dim strut_cleat As StraightBeam
        ' A negative OriFact swaps the start and end points, so the beam runs the other way along
        ' Z with the same CS. The strut beam and both hole sets below rely on this same swap.
        If OriFact < 0 Then
            strut_cleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, _
    m_StrutEndCleatRole, CleatPoint2, CleatPoint1, CleatSysCS)
        Else
            strut_cleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, _
   m_StrutEndCleatRole, CleatPoint1, CleatPoint2, CleatSysCS)
        End If


        strut_cleat.SetBeamRefAxis(eProfRefAxis.PRA_CENTER)
        strut_cleat.Material = EndCleatMaterial
        strut_cleat.Coating = EndCleatCoating
        strut_cleat.Denotation = EndCleatName
        strut_cleat.Note = EndCleatOthers
        If Not (EndCleatCommodity = "") Then strut_cleat.ItemNumber = EndCleatCommodity
        ResultObjects.Add(strut_cleat)
        ' Projecting both cleat points onto the plane through Point2 with a Y normal copies the
        ' first cleat's X and Z layout to the next rail. Only the Y level changes.
        Dim NewPlane As New plane
        NewPlane.CreateFromPointAndNormal(Point2, NewCS.YAxis)
        CleatPoint1.orthoProject(NewPlane)
        CleatPoint2.orthoProject(NewPlane)
        CleatSysCS.setFrom(NewCS)
        m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount + 1 & m_RowCount, _
                eClassType.SPR_BEAM, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        Dim strut_cleat2 As StraightBeam
        If OriFact < 0 Then
            CleatSysCS.RotateCSAroundY(PI / -2)
            strut_cleat2 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, _
   m_StrutEndCleatRole, CleatPoint2, CleatPoint1, CleatSysCS)


        Else
            CleatSysCS.RotateCSAroundY(PI / 2)
            strut_cleat2 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, _
   m_StrutEndCleatRole, CleatPoint1, CleatPoint2, CleatSysCS)

        End If
        strut_cleat2.SetBeamRefAxis(eProfRefAxis.PRA_CENTER)
        strut_cleat2.Material = EndCleatMaterial
        strut_cleat2.Coating = EndCleatCoating
        strut_cleat2.Denotation = EndCleatName

        strut_cleat2.Note = EndCleatOthers
        If Not (EndCleatCommodity = "") Then strut_cleat2.ItemNumber = EndCleatCommodity
        ResultObjects.Add(strut_cleat2)
        ' These cleats are kept per row for the edge rail pairs only. The last pair fills the
        ' eaves-hanger slot, and the first pair fills the countersunk slot only when m_IsBottomCSK
        ' is set.
        If m_RailCount = NumberOfRails - 2 Then
            m_EavesHangerUnderCleats(m_RowCount) = strut_cleat2
        ElseIf m_RailCount = 0 AndAlso m_IsBottomCSK = True Then
            m_CSKStrutTopCleats(m_RowCount) = strut_cleat2
        End If
        '=================End Creating the End Cleat of the strut =============

        Dim CleatProfileWidth As Double = strut_cleat.getProfType().getGeometricalData(eProfCommonData.PCD_Width)

        CleatPoint1.setFrom(Point1)
        NewVect.setFrom(NewCS.XAxis)
        NewVect.Normalize()
        NewVect.Multiply(-1 * (StrutData.Cleat.Offset - CleatProfileWidth) * OriFact)

        CleatPoint1.Add(NewVect)
        CleatPoint2.setFrom(Point2)
        CleatPoint2.Add(NewVect)

        '=========================Creating the beam of strut   ========================
        CleatSysCS.setFrom(NewCS)
        ' The strut CS is turned a quarter turn about Z and then a quarter turn about X. The X
        ' turn is skipped for a diagonal brace when OriFact is positive.
        CleatSysCS.RotateCSAroundZ(PI / 2)

        m_SRSRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(SRSModelRoleName & "#10" & m_RailCount & m_RowCount, _
        eClassType.SPR_BEAM, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_SRSRole)

        Dim Web As StraightBeam
        If OriFact < 0 Then
            CleatSysCS.RotateCSAroundX(-1 * PI / 2)
            Web = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, _
                 m_SRSRole, CleatPoint2, CleatPoint1, CleatSysCS)
        Else
            If Not (IsDiagBrace) Then CleatSysCS.RotateCSAroundX(PI / 2)
            Web = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, _
                  m_SRSRole, CleatPoint1, CleatPoint2, CleatSysCS)


        End If

        Web.SetBeamRefAxis(eProfRefAxis.PRA_CENTER)
        Web.Material = SRSMaterial
        Web.Coating = SRSCoating
        Web.Denotation = SRSName
        Web.Note = SRSOthers
        If Not (SRSCommodity = "") Then Web.ItemNumber = SRSCommodity
        ' The strut is the only part marked as a main part, with a prefix and an assembly. The
        ' cleats keep their default settings.
        Web.IsMainPart = True
        Web.MainPartPrefix = SRSPrefix
       
        Web.Assembly = LotOrPhase
        ResultObjects.Add(Web)


        '=========================End Creating the beam of strut   ========================
        NewVect.setFrom(NewCS.YAxis)
        NewVect.Normalize()
        NewVect.Multiply(BeamHeight + StrutData.EndGap)
        If OriFact < 0 Then
            NewPoint.setFrom(Web.EndPoint)
        Else
            NewPoint.setFrom(Web.StartPoint)
        End If
        NewPoint.Add(NewVect)
        NewPlane.CreateFromPointAndNormal(NewPoint, NewCS.YAxis)

        Dim Short1 As BeamShortening
        If OriFact < 0 Then
            Short1 = Web.addBeamShortening(eBeamEnd.eBeamEnd_END, NewPlane)
        Else
            Short1 = Web.addBeamShortening(eBeamEnd.eBeamEnd_START, NewPlane)
        End If
        ResultObjects.Add(Short1)


        ' At the Point2 end, the strut is cut back by EndGap only, along -Y.
        NewVect.setFrom(NewCS.YAxis)
        NewVect.Normalize()
        NewVect.Multiply(StrutData.EndGap * -1)
        If OriFact < 0 Then
            NewPoint.setFrom(Web.StartPoint)
        Else
            NewPoint.setFrom(Web.EndPoint)
        End If
        NewPoint.Add(NewVect)
        NewPlane.CreateFromPointAndNormal(NewPoint, NewCS.YAxis)

        Dim Short2 As BeamShortening
        If OriFact < 0 Then
            Short2 = Web.addBeamShortening(eBeamEnd.eBeamEnd_START, NewPlane)
        Else
            Short2 = Web.addBeamShortening(eBeamEnd.eBeamEnd_END, NewPlane)
        End If
        ResultObjects.Add(Short2)
        '===================================================================================================================================
        '====================================Creating weld====================================================================================
        '===================================================================================================================================
        Dim ReferencePoint As New Point3d
        ' The weld reference point is the Point2-end cut point that was computed last. One weld
        ' joins the strut to both cleats, with separate upper and lower seam settings.
        ReferencePoint.setFrom(NewPoint)
        Dim Weld11 As Weld
        Dim Arr11 As AstObjectsArr
        Arr11 = ThisJoint.CreateObjectsArray
        Arr11.Add(Web)
        Arr11.Add(strut_cleat)
        Arr11.Add(strut_cleat2)
        Weld11 = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, ReferencePoint, NewCS)
        Weld11.AssemblyLocation = eAssembleLocation.eAssemble_P2
        Weld11.ChangeSeamType(eWeldSeam.eWeldSeam_01, UpperWeldType, UpperWeldSurfaceShape, _
        UpperWeldPreparation, UpperWeldSize, _
        LowerWeldDistanceFromUpper)
        Weld11.ChangeSeamType(eWeldSeam.eWeldSeam_02, LowerWeldType, LowerWeldSurfaceShape, _
            LowerWeldPreparation, LowerWeldSize, _
            LowerWeldDistanceFromUpper)
        Weld11.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        Weld11.Connect(Arr11, eAssembleLocation.eAssemble_P2)
        ResultObjects.Add(Weld11)
        '————————————End Creating weld————————————————
        Dim Arr12 As AstObjectsArr
        ' Arr12 starts with the first cleat only. The rail is added only when new bolts are
        ' created. Reused bolts are connected to this cleat alone.
        Arr12 = ThisJoint.CreateObjectsArray
        Arr12.Add(strut_cleat)
        '——-creating bolts at strut CSKasd at Cleat———————
        Dim strut_bolts1 As Bolt
        Dim NumberBolts_y As Integer = StrutData.NumberOfBolts_Y
        CleatSysCS.setFrom(NewCS)
        CleatSysCS.Origin = Point1
        CleatSysCS.RotateCSAroundX(PI / 2)
        NewPoint.setFrom(CleatSysCS.Origin)
        NewPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim StrutBoltLocation As New Point3d
        If Not (m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing) Then
            StrutBoltLocation.setFrom(m_StrutFixingBolts(m_RowCount, m_RailCount).cs.Origin)
        End If
        StrutBoltLocation.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim TmpCS As New CS3d
        Dim SRSRole As Role = ConstructionHelpers.ConstructRole("Hole", eClassType.SPR_HOLE, False)
        ' This case applies to the last pair with a tubular strut and a top countersink. One hole
        ' of BoltDiameter + 2 is made in the first cleat at +GaugeLine2/2. The bolt group then
        ' drops to one row and shifts by -GaugeLine2. With GaugeLine2 70, the hole is at +35 and
        ' the bolts are at -35.
        If m_RailCount = NumberOfRails - 2 AndAlso m_IsTopCSK = True AndAlso SideRailStrutType = "Tubular" Then
            NewVect.Create(0, RailData.GaugeLine2 / 2, 0)
            CleatSysCS.TranslateCS(NewVect)
            Dim HoleObj As Hole = strut_cleat.CreateHolePattern(SRSRole, eHoleType.eHoleType_Circular, ePatternArranger._4, _
                    StrutData.BoltDiameter + 2, eBeamEnd.eBeamEnd_START, CleatSysCS)
            HoleObj.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(HoleObj)
            NumberBolts_y = 1
            NewVect.Create(0, -1 * (RailData.GaugeLine2), 0)
            CleatSysCS.TranslateCS(NewVect)

        End If
        ' Bolts stored for this row and rail are reused when IsBoltsNearBy accepts them against
        ' Point1 and GaugeLine2. Otherwise new bolts are created and stored at the same index. The
        ' previous strut stored its far-end bolts there, at m_RailCount + 1.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing OrElse Not (IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), Point1, RailData.GaugeLine2)) Then

            ' On the first pair in the top-rail case with a bottom flush web, countersunk bolts
            ' are used and their rail holes are converted. GoTo 55 then skips the standard bolts.
            If ISTopRail AndAlso m_RailCount = 0 Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    strut_bolts1 = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", _
                    StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, _
                    NumberBolts_y, StrutData.BoltDiameter, CleatSysCS)

                    strut_bolts1.AssemblyLocation = eAssembleLocation.eAssemble_21
                    strut_bolts1.BoltSet = BoltsAssembly
                    strut_bolts1.SetHoleTolerance(2, True)
                    m_StrutFixingBolts(m_RowCount, m_RailCount) = strut_bolts1

                    Arr12.Add(SupportRail)
                    strut_bolts1.Connect(Arr12, eAssembleLocation.eAssemble_21)
                    ResultObjects.Add(strut_bolts1)
                    ChangeBoltHolesToCSK(strut_bolts1, SupportRail, ThisJoint)
                    GoTo 55
                End If
            End If

            ' Standard bolts join the first cleat to SupportRail and are recorded for this row and
            ' rail.
            strut_bolts1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
                StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, _
                NumberBolts_y, StrutData.BoltDiameter, CleatSysCS)

            strut_bolts1.AssemblyLocation = eAssembleLocation.eAssemble_21
            strut_bolts1.BoltSet = BoltsAssembly
            strut_bolts1.SetHoleTolerance(2, True)
            m_StrutFixingBolts(m_RowCount, m_RailCount) = strut_bolts1

            Arr12.Add(SupportRail)
            strut_bolts1.Connect(Arr12, eAssembleLocation.eAssemble_21)
            ResultObjects.Add(strut_bolts1)

        Else
            strut_bolts1 = m_StrutFixingBolts(m_RowCount, m_RailCount)
            strut_bolts1.Connect(Arr12, eAssembleLocation.eAssemble_21)
            ResultObjects.Add(strut_bolts1)
        End If
        '——-End creating bolts at strut CSK———————
55:     '——-creating bolts at strut CSK through the web———————
        ' The far-end bolts start from a CS at Point2. They are always new objects, and they are
        ' stored at m_RailCount + 1 so the strut on the next pair can reuse them.
        CleatSysCS.setFrom(NewCS)
        CleatSysCS.Origin = Point2

        Dim strut_bolts2 As Bolt
        NumberBolts_y = StrutData.NumberOfBolts_Y
        ' An eaves hanger on the last pair, or a tubular strut with a bottom countersink on the
        ' first pair, gets a single bolt row. That row is shifted half a gauge along CS Z before
        ' the X rotation.
        If (IsEavesBeam AndAlso SideRailSupportHanger = True AndAlso m_RailCount = NumberOfRails - 2) OrElse _
                                    (m_RailCount = 0 AndAlso m_IsBottomCSK = True AndAlso SideRailStrutType = "Tubular") Then
            NumberBolts_y = 1
            NewVect.Create(0, 0, -1 * RailData.GaugeLine2 / 2)
            CleatSysCS.TranslateCS(NewVect)
        End If

        ' On the last pair in the bottom-rail case with a top flush web, the CS is rotated the
        ' opposite way and countersunk bolts are used. GoTo 56 skips the standard bolts.
        If ISBottomRail AndAlso m_RailCount = NumberOfRails - 2 Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                CleatSysCS.RotateCSAroundX(-1 * PI / 2)
                strut_bolts2 = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", _
                      StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, _
                    NumberBolts_y, StrutData.BoltDiameter, CleatSysCS)

                strut_bolts2.AssemblyLocation = eAssembleLocation.eAssemble_21
                strut_bolts2.BoltSet = BoltsAssembly
                strut_bolts2.SetHoleTolerance(2, True)
                Arr12 = ThisJoint.CreateObjectsArray
                Arr12.Add(strut_cleat2)
                Arr12.Add(NextSupportRail)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = strut_bolts2
                strut_bolts2.Connect(Arr12, eAssembleLocation.eAssemble_21)
                ResultObjects.Add(strut_bolts2)
                ChangeBoltHolesToCSK(strut_bolts2, NextSupportRail, ThisJoint)
                GoTo 56
            End If
        End If

        ' Standard far-end bolts join the second cleat to NextSupportRail.
        CleatSysCS.RotateCSAroundX(PI / 2)
        strut_bolts2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
                   StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, _
                    NumberBolts_y, StrutData.BoltDiameter, CleatSysCS)

        strut_bolts2.AssemblyLocation = eAssembleLocation.eAssemble_21
        strut_bolts2.BoltSet = BoltsAssembly
        strut_bolts2.SetHoleTolerance(2, True)
        Arr12 = ThisJoint.CreateObjectsArray
        Arr12.Add(strut_cleat2)
        Arr12.Add(NextSupportRail)
        m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = strut_bolts2
        strut_bolts2.Connect(Arr12, eAssembleLocation.eAssemble_21)
        ResultObjects.Add(strut_bolts2)
56:     CleatSysCS.setFrom(NewCS)
        ' Each end of the strut gets one hole of BoltDiameter + 2, placed on its own CS and
        ' measured from the strut start.
        CleatSysCS.Origin = Point1
        '----creating slot of Strut to the bottom rail----------
        NewVect.Create(0, StrutData.EndGap + StrutData.CSRotation + BeamHeight, 0)
        CleatSysCS.TranslateCS(NewVect)
        Dim Slot1 As Hole = Web.CreateHolePattern(SRSRole, eHoleType.eHoleType_Circular, ePatternArranger._4, _
            StrutData.BoltDiameter + 2, eBeamEnd.eBeamEnd_START, CleatSysCS)
        Slot1.SetRectangularArrangerInfo(0, 0, 1, 1)
        ResultObjects.Add(Slot1)


        CleatSysCS.setFrom(NewCS)
        CleatSysCS.Origin = Point2

        ' The Point2-end hole is EndGap + CSRotation back along -Y. With the same values, that is
        ' 30 from Point2.
        NewVect.Create(0, (StrutData.EndGap + StrutData.CSRotation) * -1, 0)
        CleatSysCS.TranslateCS(NewVect)

        Dim Slot2 As Hole = Web.CreateHolePattern(SRSRole, eHoleType.eHoleType_Circular, ePatternArranger._4, _
            StrutData.BoltDiameter + 2, eBeamEnd.eBeamEnd_START, CleatSysCS)
        Slot2.SetRectangularArrangerInfo(0, 0, 1, 1)
        ResultObjects.Add(Slot2)
    End Sub 'Create Ultra Restrant side frame SRS
End Class
