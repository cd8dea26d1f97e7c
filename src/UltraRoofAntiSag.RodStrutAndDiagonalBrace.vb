' Builds the anti-sag members between two adjacent roof purlins at one setting-out position: a
' single rod or tubular strut, and diagonal braces. Both methods copy the system coordinate system
' and move its origin along X by the setting-out distance. They then cast an axis along local Y to
' find where that line meets the purlins, and these hit points become the member ends. The shared
' fields m_PurlinCount and m_RowCount pick the purlin pair and the row, so the caller must set
' them before either call. The strut routine also reads and writes per-purlin, per-row arrays such
' as m_SRSTopCleats and m_TSEndBolts.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports System.Runtime.InteropServices.Marshal
Imports System.Math

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1
#Region "Variables"

#End Region

#Region "Methods"

#Region "Diagonal Braces and Struts"
    ''' <summary>
    ''' Creates one strut from purlin m_PurlinCount to the next purlin, or to RidgeEavesBeam when
    ''' IsHotRolledEaves is set. A StrutType of "ROOF_TUBULAR" takes the tubular, set-screw path;
    ''' any other value takes the threaded-rod path with holes at both ends.
    ''' </summary>
    Private Sub CreateUltraRodStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, ByVal StrutType As String, Optional ByVal IsHotRolledEaves As Boolean = False)
        ' HookBoltSign mirrors every Z gauge offset below, so with hook bolts the strut ends swap
        ' gauge lines.
        Dim HookBoltSign As Integer = 1
        If CladdingFixing = "HookBolts" Then
            HookBoltSign = -1
        End If

        ' Local frame for this strut. For example, a SettingOut of 1500 places the origin 1500
        ' along the system X axis, and all later points are built in this frame.
        Dim sysCSSettingOut As New CS3d
        sysCSSettingOut.setFrom(Me.SystemCS)
        Dim vecTranslate As New Vector3d
        Dim pntStrutCentre As New Point3d
        vecTranslate.setFrom(sysCSSettingOut.XAxis)
        vecTranslate.Normalize()
        vecTranslate.Multiply(SettingOut)
        pntStrutCentre.setFrom(sysCSSettingOut.Origin)
        pntStrutCentre.Add(vecTranslate)
        sysCSSettingOut.Origin = pntStrutCentre


        Dim pntPurlinCentre As New Point3d
        Dim pntEndBeamCentre As New Point3d

        Dim PermPurlin As StraightBeam = Me.Purlins(CObj(m_PurlinCount))
        Dim EndBeam As StraightBeam
        If IsHotRolledEaves Then
            EndBeam = Me.RidgeEavesBeam
        Else
            EndBeam = Me.Purlins(CObj(m_PurlinCount + 1))
        End If

        ' The point starts far along negative local Y at mid-gauge height, GaugeLine1 +
        ' GaugeLine2/2, so the axis built from it along +Y passes through the purlin at that
        ' height.
        pntPurlinCentre.Create(0, -999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        pntPurlinCentre.TransformBy(sysCSSettingOut.Matrix3d)

        '***Note: This is only finding intersection in full distance around the MITCUTTING  of the beams***
        Dim permPurlinAxis As New Axis

        ' The same axis is reused for the non-hot-rolled end beam, so both strut ends lie on one
        ' line parallel to local Y.
        permPurlinAxis.Direction.setFrom(sysCSSettingOut.YAxis)
        permPurlinAxis.Origin.setFrom(pntPurlinCentre)

        Dim intersectionPoint As New Point3d
        'calculate the intersection point with the purlin = function
        If Not permPurlinAxis.IntersectWithBeam(PermPurlin, intersectionPoint, , , False) Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        pntPurlinCentre.setFrom(intersectionPoint)

        Dim cutPlane As New plane
        ' A hot-rolled end beam gets no axis hit. Its end point starts at the cross-section
        ' centre, moves half the representative height along -Y, and is then projected onto the
        ' plane through the purlin point normal to X, so it keeps the same setting-out position.
        If IsHotRolledEaves Then
            pntStrutCentre = CrossSectionCentre(EndBeam, eBeamEnd.ebeBackOrMid)
            vecTranslate.setFrom(sysCSSettingOut.YAxis)
            vecTranslate.Normalize()
            vecTranslate.Multiply((EndBeam.getProfType().getGeometricalData(eProfCommonData.ebcd_Rep_H) / -2))
            pntStrutCentre.Add(vecTranslate)


            cutPlane.CreateFromPointAndNormal(pntPurlinCentre, sysCSSettingOut.XAxis)
            pntStrutCentre.orthoProject(cutPlane)
            pntEndBeamCentre.setFrom(pntStrutCentre)
        Else
            If Not permPurlinAxis.IntersectWithBeam(EndBeam, intersectionPoint, , , False) Then
                Throw New CancelRuleException("No intersection point was found.")
            End If

            pntEndBeamCentre.setFrom(intersectionPoint)
        End If

        Dim pntStrutStart As New Point3d
        Dim pntStrutEnd As New Point3d

        ' The start point moves -GaugeLine2/2 along Z. With GaugeLine2 = 60 that is -30, or +30
        ' with hook bolts.
        pntStrutStart.setFrom(pntPurlinCentre)
        vecTranslate.setFrom(sysCSSettingOut.ZAxis)
        vecTranslate.Normalize()
        vecTranslate.Multiply(PurlinData.GaugeLine2 / -2 * HookBoltSign)
        pntStrutStart.Add(vecTranslate)

        pntStrutEnd.setFrom(pntEndBeamCentre)

        ' Between two purlins the end takes the opposite offset, so the two ends sit on different
        ' gauge lines. The hot-rolled end keeps its projected point.
        If Not IsHotRolledEaves = True Then
            vecTranslate.Multiply(-1)
            pntStrutEnd.Add(vecTranslate)
        End If


        ' The two quarter turns orient the section frame passed to CreateStraightBeam.
        Dim braceCS3d As New CS3d
        braceCS3d.setFrom(sysCSSettingOut)
        braceCS3d.RotateCSAroundZ(Math.PI / 2)
        braceCS3d.RotateCSAroundX(Math.PI / 2)

        ' The role is kept in the m_SagBarRole field and is named from PurlinTieModelRoleName,
        ' "#52", and the purlin and row counts.
        m_SagBarRole = ConstructRole(Me.PurlinTieModelRoleName + "#52" + CStr(m_PurlinCount) + CStr(m_RowCount), eClassType.ecl_Roof, False)
        EnableBeamAttributes(m_SagBarRole)
        Dim rodStrut As StraightBeam = Me.ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SagBarRole, pntStrutStart, pntStrutEnd, braceCS3d)

        Dim dStartCut As Double
        Dim dEndCut As Double
        Dim holeRole As Role = ConstructRole("Hole", eClassType.ecl_hole, False)


        Select Case StrutType
            Case "ROOF_TUBULAR"

                ' A negative cut puts the shortening plane outside the strut end, so the tubular
                ' strut reaches past its start by EndGap plus the rail thickness and past its end
                ' by EndGap. The threaded rod is instead trimmed by EndGap at each end.
                dStartCut = -StrutData.EndGap - SideAntiSagBase2.GetRailThickness(PermPurlin, ManufacturerName)
                dEndCut = -StrutData.EndGap
                rodStrut.Material = TubularStrutMaterial
                rodStrut.Coating = TubularStrutCoating
                rodStrut.Denotation = TubularStrutName
                rodStrut.Note = TubularStrutOthers
                ' The item number is assigned only when a commodity is set; an empty setting
                ' leaves the beam's own value.
                If Not TubularStrutCommodity = "" Then rodStrut.ItemNumber = TubularStrutCommodity
                rodStrut.IsMainPart = True
                rodStrut.MainPartPrefix = TubularStrutPrefix
                rodStrut.Assembly = LotOrPhase

                braceCS3d.setFrom(sysCSSettingOut)
                braceCS3d.Origin = pntStrutStart
                braceCS3d.RotateCSAroundX(Math.PI / 2)

                ' A single set screw (1 x 1 pattern) sits at the start point, oriented by the
                ' frame rotated about X.
                Dim endScrewBolt As Bolt = Me.ThisJoint.CreateBoltInfinitMid(m_TSBoltsRole, BoltGrade, "SET SCREW", 0, 0, 1, 1, StrutData.BoltDiameter, braceCS3d)

                endScrewBolt.AssemblyLocation = eAssembleLocation.eal_Automatic
                endScrewBolt.BoltSet = BoltAssembly
                endScrewBolt.ScrewLength = 30

                Dim endBoltObjectsArray As AstObjectsArr = Me.ThisJoint.CreateObjectsArray()
                endBoltObjectsArray.Add(PermPurlin)
                ' Purlins after the first also clamp the previous purlin's top cleat in this row,
                ' when one exists. The bolt is stored in m_TSEndBolts for later steps.
                If m_PurlinCount > 0 Then
                    If Not m_SRSTopCleats(m_PurlinCount - 1, m_RowCount) Is Nothing Then
                        endBoltObjectsArray.Add(m_SRSTopCleats(m_PurlinCount - 1, m_RowCount))
                    End If
                End If

                'Connect bolt to the purlin
                endScrewBolt.Connect(endBoltObjectsArray, eAssembleLocation.eal_Automatic)
                Me.ResultObjects.Add(endScrewBolt)
                m_TSEndBolts(m_PurlinCount, m_RowCount) = endScrewBolt

                ' The far end of the tubular strut gets a clearance hole in the end beam instead
                ' of a screw. The frame there is turned the opposite way about X.
                braceCS3d.setFrom(sysCSSettingOut)
                braceCS3d.Origin = pntStrutEnd
                braceCS3d.RotateCSAroundX(-Math.PI / 2)
                Dim strut_hole As Hole = EndBeam.CreateHolePattern(holeRole, eHoleType.eht_Circular, eArrangerType.Rectangular, StrutData.BoltDiameter + 2, eBeamEnd.ebeEnd, braceCS3d)
                strut_hole.SetRectangularArrangerInfo(0, 0, 1, 1)

                Me.ResultObjects.Add(strut_hole)
            Case Else
                dStartCut = StrutData.EndGap
                dEndCut = StrutData.EndGap
                rodStrut.Material = ThreadedRodMaterial
                rodStrut.Coating = ThreadedRodCoating
                rodStrut.Denotation = ThreadedRodName
                rodStrut.Note = ThreadedRodOthers
                If Not ThreadedRodCommodity = "" Then rodStrut.ItemNumber = ThreadedRodCommodity
                rodStrut.IsMainPart = True
                rodStrut.MainPartPrefix = ThreadedRodPrefix
                rodStrut.Assembly = LotOrPhase

                ' The threaded rod needs a clearance hole in both members, with a diameter of
                ' BoltDiameter + 2 (for example 12 becomes 14).
                braceCS3d.setFrom(sysCSSettingOut)
                braceCS3d.Origin = pntStrutStart
                braceCS3d.RotateCSAroundX(Math.PI / 2)

                Dim startS_hole As Hole = PermPurlin.CreateHolePattern(holeRole, eHoleType.eht_Circular, eArrangerType.Rectangular, StrutData.BoltDiameter + 2, eBeamEnd.ebeEnd, braceCS3d)
                startS_hole.SetRectangularArrangerInfo(0, 0, 1, 1)

                Me.ResultObjects.Add(startS_hole)
                ' At a hot-rolled end the hole follows that beam's own mid frame rather than the
                ' setting-out frame.
                If IsHotRolledEaves Then
                    braceCS3d.setFrom(EndBeam.getSysCSMid)
                    braceCS3d.Origin = pntStrutEnd
                    braceCS3d.RotateCSAroundX(Math.PI / 2)
                Else
                    braceCS3d.setFrom(sysCSSettingOut)
                    braceCS3d.Origin = pntStrutEnd
                    braceCS3d.RotateCSAroundX(Math.PI / 2)
                End If
                Dim endS_hole As Hole = EndBeam.CreateHolePattern(holeRole, eHoleType.eht_Circular, eArrangerType.Rectangular, StrutData.BoltDiameter + 2, eBeamEnd.ebeEnd, braceCS3d)
                endS_hole.SetRectangularArrangerInfo(0, 0, 1, 1)

                Me.ResultObjects.Add(endS_hole)
        End Select

        Me.ResultObjects.Add(rodStrut)
        ' The start cut plane lies dStartCut along the strut's start X axis from StartPoint. With
        ' EndGap 5 and a rail thickness of 2, the tubular plane lies at -7.
        vecTranslate.setFrom(rodStrut.getSysCSStart.XAxis)
        vecTranslate.Normalize()
        vecTranslate.Multiply(dStartCut)

        pntStrutCentre.setFrom(rodStrut.StartPoint)
        pntStrutCentre.Add(vecTranslate)

        ' After normalizing, the offset becomes the plane normal, so the normal's direction
        ' follows the sign of the cut.
        vecTranslate.Normalize()
        cutPlane.CreateFromPointAndNormal(pntStrutCentre, vecTranslate)

        Dim startMITCuts As BeamShortening = rodStrut.addBeamShortening(eBeamEnd.ebeStart, cutPlane)
        Me.ResultObjects.Add(startMITCuts)


        vecTranslate.setFrom(rodStrut.getSysCSStart.XAxis)
        vecTranslate.Normalize()
        ' At the end the offset is negated, so a positive gap moves the plane back from EndPoint
        ' toward the start.
        vecTranslate.Multiply(dEndCut * -1)

        pntStrutCentre.setFrom(rodStrut.EndPoint)
        pntStrutCentre.Add(vecTranslate)

        vecTranslate.Normalize()
        cutPlane.CreateFromPointAndNormal(pntStrutCentre, vecTranslate)

        Dim endMITCuts As BeamShortening = rodStrut.addBeamShortening(eBeamEnd.ebeEnd, cutPlane)
        Me.ResultObjects.Add(endMITCuts)

        Dim isAtEavesBrace As Boolean = False

        ' AndAlso binds before OrElse, so this test reads (first purlin and eaves beam) or
        ' hot-rolled eaves. The loop sums the first three setting-outs cumulatively. With 500,
        ' 1000 and 800 the totals are 500, 1500 and 2300, and a SettingOut of 1501 falls within
        ' the tolerance of 2, so it counts as an eaves brace position.
        If m_PurlinCount = 0 AndAlso Me.IsEavesBeam OrElse IsHotRolledEaves Then
            Dim runningSettingOutCheck As Double = 0
            For i As Integer = 0 To 2
                If IsHotRolledEaves Then
                    runningSettingOutCheck += m_SettingOutUpper(i)
                Else
                    runningSettingOutCheck += m_EavesBraceSettingOuts(i)
                End If
                If Abs(SettingOut - runningSettingOutCheck) < 2 Then
                    isAtEavesBrace = True
                    Exit For
                End If
            Next
        End If

        ' At the first purlin, away from an eaves brace, an extra hole pattern goes into the
        ' permanent purlin. It is placed at +GaugeLine2/2 from the purlin point (negated for hook
        ' bolts) and laid out using GaugeLine2.
        If Not isAtEavesBrace AndAlso m_PurlinCount = 0 Then
            braceCS3d.setFrom(sysCSSettingOut)
            braceCS3d.Origin = pntPurlinCentre
            vecTranslate.Create(0, 0, PurlinData.GaugeLine2 / 2)
            If CladdingFixing = "HookBolts" Then
                vecTranslate.Multiply(-1)
            End If
            braceCS3d.TranslateCS(vecTranslate)
            braceCS3d.RotateCSAroundX(Math.PI / 2)
            Dim first_hole As Hole = PermPurlin.CreateHolePattern(holeRole, eHoleType.eht_Circular, eArrangerType.Rectangular, StrutData.BoltDiameter + 2, eBeamEnd.ebeBackOrMid, braceCS3d)
            first_hole.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, 1)

            Me.ResultObjects.Add(first_hole)

        End If

        ' The flag is reset because the ridge check below is independent of the eaves result.
        isAtEavesBrace = False

        ' Index NumberOfPurlins - 2 is the last pair, where EndBeam is the final purlin. Only the
        ' upper setting-outs are checked here.
        If m_PurlinCount = NumberOfPurlins - 2 AndAlso Me.IsRidgeEavesBeam Then
            Dim runningSettingOutCheck As Double = 0
            For i As Integer = 0 To 2
                runningSettingOutCheck += m_SettingOutUpper(i)
                If Abs(SettingOut - runningSettingOutCheck) < 2 Then
                    isAtEavesBrace = True
                    Exit For
                End If
            Next
        End If

        ' The mirrored pattern goes into the end beam at -GaugeLine2/2. Hot-rolled ends never
        ' receive it.
        If Not isAtEavesBrace AndAlso Not IsHotRolledEaves AndAlso m_PurlinCount = NumberOfPurlins - 2 Then
            braceCS3d.setFrom(sysCSSettingOut)
            braceCS3d.Origin = pntPurlinCentre
            vecTranslate.Create(0, 0, PurlinData.GaugeLine2 / -2)
            If CladdingFixing = "HookBolts" Then
                vecTranslate.Multiply(-1)
            End If
            braceCS3d.TranslateCS(vecTranslate)
            braceCS3d.RotateCSAroundX(Math.PI / 2)
            Dim second_hole As Hole = EndBeam.CreateHolePattern(holeRole, eHoleType.eht_Circular, eArrangerType.Rectangular, StrutData.BoltDiameter + 2, eBeamEnd.ebeBackOrMid, braceCS3d)
            second_hole.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, 1)

            Me.ResultObjects.Add(second_hole)

        End If


    End Sub

    ''' <summary>
    ''' Creates the diagonal brace(s) for the current purlin pair and row. It returns True when at
    ''' least one single brace succeeds.
    ''' </summary>
    Private Function CreateUltraDiagonalBrace(ByVal PreSettingOut As Double, ByVal SettingOut As Double, ByVal PostSettingOut As Double) As Boolean

        ' Eaves braces placed under the purlin shift their setting-outs by 100 according to
        ' whether this row and its neighbours are offset. For example, if row 0 is offset and row
        ' 1 is not, SettingOut and PreSettingOut each gain 100 and PostSettingOut loses 100.
        ' Because index m_RowCount + 1 is read, m_IsSRSOffset must hold at least one more entry
        ' than the current row.
        If m_PurlinCount = 0 AndAlso Me.IsEavesBeam AndAlso EavesBraceTopType = "UnderPurlin" Then
            'reposition settingout if necessary
            If m_IsSRSOffset(m_RowCount) Then
                SettingOut += 100
            End If

            If m_RowCount > 0 Then
                If Not m_IsSRSOffset(m_RowCount - 1) Then
                    PreSettingOut += 100
                End If
            Else
                If m_IsSRSOffset(m_RowCount) Then
                    PreSettingOut += 100
                End If
            End If

            If m_IsSRSOffset(m_RowCount + 1) Then
                If Not m_IsSRSOffset(m_RowCount) Then
                    PostSettingOut += 100
                End If
            Else
                If m_IsSRSOffset(m_RowCount) Then
                    PostSettingOut -= 100
                End If
            End If

        End If


        Dim sysCSSettingOut As New CS3d
        sysCSSettingOut.setFrom(Me.SystemCS)
        Dim vecTranslate As New Vector3d
        Dim pntStrutCentre As New Point3d
        vecTranslate.setFrom(sysCSSettingOut.XAxis)
        vecTranslate.Normalize()
        vecTranslate.Multiply(SettingOut)
        pntStrutCentre.setFrom(sysCSSettingOut.Origin)
        pntStrutCentre.Add(vecTranslate)
        sysCSSettingOut.Origin = pntStrutCentre

        ' The first purlin pair may use a different number of rows, and that count drives the
        ' back/front choice below.
        Dim purlinRowCount As Integer = NumberOfRows
        If m_IsFirstRowDifferent AndAlso m_PurlinCount = 0 Then
            purlinRowCount = m_NumberOfFirstRows
        End If

        '1. get the intersection point with the first purlin
        Dim pntStartPurlin As New Point3d
        Dim pntEndPurlin As New Point3d

        ' The start point is raised to GaugeLine1 plus the cleat offset, so the brace meets the
        ' purlin at the cleat height.
        pntStartPurlin.Create(0, 99999, PurlinData.GaugeLine1 + m_DiagonalBrace.Cleat.Offset)
        pntStartPurlin.TransformBy(sysCSSettingOut.Matrix3d)

        '***Note: This is only finding intersection in full distance around the MITCUTTING  of the beams***
        Dim permPurlinAxis As New Axis

        permPurlinAxis.Direction.setFrom(sysCSSettingOut.YAxis)
        permPurlinAxis.Origin.setFrom(pntStartPurlin)

        Dim intersectionPoint As New Point3d
        'calculate the intersection point with the purlin = function
        If Not permPurlinAxis.IntersectWithBeam(Me.Purlins(CObj(m_PurlinCount)), intersectionPoint, , , False) Then
            Throw New CancelRuleException
        End If
        pntStartPurlin.setFrom(intersectionPoint)


        '2. get the intersection point with the second purlin
        pntEndPurlin.setFrom(pntStartPurlin)

        ' The second axis runs from the first hit along -Y to the next purlin, so the two points
        ' give the span of the brace.
        permPurlinAxis.Direction.setFrom(sysCSSettingOut.YAxis)
        permPurlinAxis.Direction.Multiply(-1)
        permPurlinAxis.Origin.setFrom(pntEndPurlin)

        'calculate the intersection point with the purlin = function
        If Not permPurlinAxis.IntersectWithBeam(Me.Purlins(CObj(m_PurlinCount + 1)), intersectionPoint, , , False) Then
            Throw New CancelRuleException
        End If

        pntEndPurlin.setFrom(intersectionPoint)

        Dim BackBraceSuccess As Boolean = False
        Dim FrontBraceSuccess As Boolean = False

        'create Back or Front brace(s)
        Dim createExtraBrace As Boolean = False
        ' The row is compared, counted from one, with the midpoint (purlinRowCount + 1) / 2. With
        ' 5 rows the midpoint is 3. Rows 1 and 2 brace backwards, rows 4 and 5 brace forwards, and
        ' row 3 braces both ways. The extra brace is skipped only for the outermost rows 1 and 5.
        ' With an even count such as 4 the midpoint is 2.5, so no row braces both ways.
        If m_RowCount + 1 < (purlinRowCount + 1) / 2 Then
            If m_RowCount + 1 > 1 Then createExtraBrace = True
            BackBraceSuccess = CreateUltraSingleBrace(-1, PreSettingOut, pntStartPurlin, pntEndPurlin, createExtraBrace)
        ElseIf m_RowCount + 1 > (purlinRowCount + 1) / 2 Then
            If m_RowCount + 1 <> purlinRowCount Then createExtraBrace = True
            FrontBraceSuccess = CreateUltraSingleBrace(1, PostSettingOut, pntStartPurlin, pntEndPurlin, createExtraBrace)
        Else
            If purlinRowCount > 1 Then createExtraBrace = True
            BackBraceSuccess = CreateUltraSingleBrace(-1, PreSettingOut, pntStartPurlin, pntEndPurlin, createExtraBrace)
            FrontBraceSuccess = CreateUltraSingleBrace(1, PostSettingOut, pntStartPurlin, pntEndPurlin, createExtraBrace)
        End If

        ' A failure on one side does not stop the other, so the result is True when either brace
        ' was created.
        If BackBraceSuccess = True OrElse FrontBraceSuccess = True Then
            Return True
        Else
            Return False
        End If

    End Function
#End Region


#End Region
End Class
