' Builds one vertical PCR strut between two neighbouring side rails, or between the outer rail and
' the eaves beam, at a given setting-out distance, together with its end cleats, notches, end cuts
' and bolts. A line along the rail system's Y axis is intersected with both beams to find the
' strut's two ends. CheckRailFlange results and the SideRailFlushWeb setting then choose a flush,
' dropped or standard cleat at each end. The top cleat, the bottom or eaves cleats, the PCR and
' the bolt groups follow in that order, and each object is appended to ResultObjects. Rail fixing
' bolts are kept in m_StrutFixingBolts by row and rail, so a group stored at rail+1 here is read
' back when the call for the next rail index runs.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Create Objects"

    ''' <summary>
    ''' SettingOut is a distance along SystemCS X, and StrutData supplies every cleat, gap, bolt and
    ''' section value. IsEavesHanger replaces the next side rail with EavesBeam and switches to the
    ''' paired eaves cleats. The method also rewrites SideRailFlushWeb, m_StrutEndCleatRole,
    ''' m_PCRRole and m_StrutFixingBolts as side effects.
    ''' </summary>
    Private Sub CreateUltraSideVerticalRailPCR(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False)

        ' BottomFlushStrutEndCleat is assigned only on the side-rail path, and eSideCleat and
        ' eCleat only on the eaves path, so each stays Nothing on the other path.
        Dim BottomFlushStrutEndCleat As StraightBeam = Nothing
        Dim eSideCleat As StraightBeam = Nothing
        Dim eCleat As StraightBeam = Nothing

        ' The flag is set before any intersection check, so it is already True even when a
        ' CancelRuleException is thrown further down.
        IsPCRdrawn = True

        ' Working frame: a copy of SystemCS whose origin is moved SettingOut along its X axis, so
        ' a SettingOut of 1500 puts the origin 1500 along X. Every later offset is expressed in
        ' this frame's axes.
        Dim SideRailCS As CS3d = New DSCGEOMCOMLib.CS3dClass
        SideRailCS.setFrom(SystemCS)
        Dim tvec As Vector3d = New Vector3dClass
        Dim tpnt As Point3d = New Point3dClass
        tvec.setFrom(SideRailCS.XAxis)
        tvec.Normalize()
        tvec.Multiply(SettingOut)
        tpnt.setFrom(SideRailCS.Origin)
        tpnt.Add(tvec)
        SideRailCS.Origin = tpnt

        'Find point of intersection of a Vertical line through the SettingOut with the top surface of the of the outer-most beam
        Dim lPCRPoint As Point3d = New Point3dClass
        Dim lNextPCRPoint As Point3d = New Point3dClass
        ' The outer rail is SideRails item m_RailCount, and the far end is item m_RailCount + 1
        ' or, for a hanger, the eaves beam.
        Dim lOuterSideRail As StraightBeam = SideRails.Item(m_RailCount)
        Dim lNextSideRail As StraightBeam
        If IsEavesHanger Then
            lNextSideRail = EavesBeam
            ' The probe starts far out along negative Y. For the eaves it sits higher, at
            ' GaugeLine1 + GaugeLine2, and it is lowered after the intersections.
            lPCRPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            lNextSideRail = SideRails.Item(m_RailCount + 1)
            ' Side-rail probe height is GaugeLine1 + GaugeLine2 / 2 in local coordinates; with
            ' GaugeLine1 50 and GaugeLine2 60 that is 80.
            lPCRPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If
        ' The probe point is built in SideRailCS local coordinates and turned into model
        ' coordinates here, before the axis is placed through it.
        lPCRPoint.TransformBy(SideRailCS.Matrix3d)
        Dim lAxis As Axis = New Axis
        lAxis.Direction.setFrom(SideRailCS.YAxis)
        lAxis.Origin.setFrom(lPCRPoint)
        Dim IP As Point3d = New Point3dClass
        ' If the line misses either beam the rule is cancelled, and nothing has been created yet
        ' at this point.
        If lAxis.IntersectWithBeam(lOuterSideRail, IP, , True, False) = False Then
            Throw New CancelRuleException("No intersection point was found.")
        Else
            ' IP is reused for the second intersection, so its value must be copied into lPCRPoint
            ' before the next call overwrites it.
            lPCRPoint.setFrom(IP)
        End If
        If lAxis.IntersectWithBeam(lNextSideRail, IP, , True, False) = False Then
            Throw New CancelRuleException("No intersection point was found.")
        Else
            lNextPCRPoint.setFrom(IP)
        End If

        ' Both eaves points drop by GaugeLine2 / 2, which brings them to the side-rail height of
        ' GaugeLine1 + GaugeLine2 / 2. With GaugeLine1 50 and GaugeLine2 60, the probe at 110 ends
        ' at 80.
        If IsEavesHanger Then
            tvec.setFrom(SideRailCS.ZAxis)
            tvec.Normalize()
            tvec.Multiply(RailData.GaugeLine2 / -2)
            lPCRPoint.Add(tvec)
            lNextPCRPoint.Add(tvec)
        End If

        Dim blnCSFlushTop As Boolean = False
        Dim blnIsCSFlushBottom As Boolean = True
        ' Thickness passed to CheckRailFlange: Height - GaugeLine1 - GaugeLine2 / 2 - 3. For
        ' Height 200, GaugeLine1 50 and GaugeLine2 60 that gives 200 - 50 - 30 - 3 = 117.
        Dim dblSideRailThk As Double = RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - 3

        ' The outer rail is checked at the next-rail point. A False result marks the top end as
        ' flush.
        If Not CheckRailFlange(SideRailCS, lOuterSideRail, lNextPCRPoint, dblSideRailThk, 3) Then
            blnCSFlushTop = True
        End If

        ' An eaves hanger never gets a flush bottom. Otherwise the next rail is checked at the
        ' outer-rail point, and a True result clears the flush-bottom default.
        If IsEavesHanger Then
            blnIsCSFlushBottom = False
        Else
            If CheckRailFlange(SideRailCS, lNextSideRail, lPCRPoint, dblSideRailThk, 3) Then
                blnIsCSFlushBottom = False
            End If
        End If

        Dim blnCleatFlushTop As Boolean = False
        Dim blnCleatFlushBottom As Boolean = False

        ' First strut only: the top cleat becomes flush when the top end is flush and the setting
        ' is "Both" or "Bottom". Otherwise the setting is downgraded ("Both" to "Top", "Bottom" to
        ' "None"), and the changed value persists for later calls.
        If m_RailCount = 0 Then
            If blnCSFlushTop Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    blnCleatFlushTop = True
                End If

            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Top"
                ElseIf SideRailFlushWeb = "Bottom" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If
        ' Last strut, at index NumberOfRails - 2: the bottom cleat becomes flush only when the
        ' bottom end is flush, the setting is "Both" or "Top", and the eaves beam and side rail
        ' support hanger are not both on.
        If m_RailCount = NumberOfRails - 2 Then
            If blnIsCSFlushBottom Then
                ' With both IsEavesBeam and SideRailSupportHanger set, the setting is downgraded
                ' instead ("Both" to "Bottom", "Top" to "None"), the same as when the bottom is
                ' not flush.
                If Not (IsEavesBeam AndAlso SideRailSupportHanger) Then
                    If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                        blnCleatFlushBottom = True
                    End If

                Else
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Bottom"
                    ElseIf SideRailFlushWeb = "Top" Then
                        SideRailFlushWeb = "None"
                    End If
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Bottom"
                ElseIf SideRailFlushWeb = "Top" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If


        Dim SettingOutStartPoint As Point3d = New DSCGEOMCOMLib.Point3dClass
        Dim SettingOutEndPoint As Point3d = New DSCGEOMCOMLib.Point3dClass
        ' StrutThickness is the outer rail's thickness from GetRailThickness. It offsets the
        ' cleat, the PCR end cut and the cleat bolts along Y.
        Dim StrutThickness As Double = GetRailThickness(lOuterSideRail, ManufacturerName)
        ' Top cleat line: start = lPCRPoint + Y·StrutThickness + Z·(GaugeLine2 / 2 -
        ' BoltCSRotation), and end = start + Z·Cleat.Lenght. With values 2, 60, 10 and 100, the
        ' start is at Z +20 and the end at Z +120.
        SettingOutStartPoint.setFrom(lPCRPoint)
        tvec.setFrom(SideRailCS.YAxis)
        tvec.Normalize()
        tvec.Multiply(StrutThickness)
        SettingOutStartPoint.Add(tvec)
        tvec.setFrom(SideRailCS.XAxis)
        tvec.Normalize()
        tvec.Multiply(StrutData.Cleat.Offset)
        tvec.setFrom(SideRailCS.ZAxis)
        tvec.Normalize()
        tvec.Multiply(RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        SettingOutStartPoint.Add(tvec)
        SettingOutEndPoint.setFrom(SettingOutStartPoint)
        tvec.setFrom(SideRailCS.ZAxis)
        tvec.Normalize()
        tvec.Multiply(StrutData.Cleat.Lenght)
        SettingOutEndPoint.Add(tvec)

        ' The cleat frame is the rail frame turned a quarter turn about Y. It is reused and reset
        ' many times below, so each use re-establishes it first.
        Dim CleatCS As CS3d = New DSCGEOMCOMLib.CS3dClass
        CleatCS.setFrom(SideRailCS)
        CleatCS.RotateCSAroundY(Math.PI / 2)

        Dim TorsionalPoint1 As Point3d = New Point3dClass
        Dim TorsionalPoint2 As Point3d = New Point3dClass
        Dim TorsionalPoint3 As Point3d = New Point3dClass
        Dim TorsionalPoint4 As Point3d = New Point3dClass
        Dim TorsionalPointArray As Point3dArray = New Point3dArrayClass
        ' Notches are created under this non-visible auxiliary role rather than a model role.
        Dim NotVisibleRole As Role = ConstructionHelpers.ConstructRole("Not_Visible", eClassType.atAuxiliaryObject, False)

        ' The role name joins the numbers as digits, so rail 2 and row 1 give
        ' EndCleatModelRoleName & "#521". Each new role overwrites the shared m_StrutEndCleatRole
        ' field.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount & m_RowCount,
                                                                eClassType.atCrossBeam, False)

        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        Dim TopFlushStrutEndCleat As StraightBeam

        ' Three top-cleat cases: a flush cleat with a triangular end notch, a dropped cleat, or,
        ' when the top is not flush, the standard cleat. Both flush-end cases also get the
        ' rectangular notch below.
        If blnCSFlushTop Then
            If blnCleatFlushTop Then
                ' For the flush cleat, the start moves GaugeLine2 down along Z, and both ends move
                ' 5 along Y away from the rail.
                tvec.setFrom(SideRailCS.ZAxis)
                tvec.Normalize()
                tvec.Multiply(-RailData.GaugeLine2)
                SettingOutStartPoint.Add(tvec)
                tvec.setFrom(SideRailCS.YAxis)
                tvec.Normalize()
                tvec.Multiply(5)
                SettingOutStartPoint.Add(tvec)
                SettingOutEndPoint.Add(tvec)

                TopFlushStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                                                     StrutData.HoleType, m_StrutEndCleatRole,
                                                                     SettingOutStartPoint,
                                                                     SettingOutEndPoint, CleatCS)

                ' The GaugeLine2 shift is undone on the start point so that the bottom cleat
                ' projected from it below starts at the standard height. The 5 along Y disappears
                ' with that projection anyway.
                tvec.setFrom(SideRailCS.ZAxis)
                tvec.Normalize()
                tvec.Multiply(RailData.GaugeLine2)
                SettingOutStartPoint.Add(tvec)


                ' Triangle in the cleat's start frame. With y1 = CSRotation + EndGap +
                ' Cleat.Rotation + 22 - 5 - 50, values 10, 5 and 15 give y1 = -3, so the vertices
                ' are (0, -3), (-50, 47) and (0, 47).
                CleatCS.setFrom(TopFlushStrutEndCleat.getSysCSStart)
                TorsionalPoint1.Create(0.0#,
                                       StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation + 22.0# -
                                       5.0# - 50.0#, 0.0#)
                TorsionalPoint2.Create(-50.0#, TorsionalPoint1.y + 50.0#, 0.0#)
                TorsionalPoint3.Create(0.0#, TorsionalPoint2.y, 0.0#)
                TorsionalPoint1.TransformBy(CleatCS.Matrix3d)
                TorsionalPoint2.TransformBy(CleatCS.Matrix3d)
                TorsionalPoint3.TransformBy(CleatCS.Matrix3d)
                TorsionalPointArray = New Point3dArray
                TorsionalPointArray.Add(TorsionalPoint1)
                TorsionalPointArray.Add(TorsionalPoint2)
                TorsionalPointArray.Add(TorsionalPoint3)


                Dim TorsionNotch As AugPolygon3d = New AugPolygon3d
                TorsionNotch.AppendVertices(TorsionalPointArray)
                Dim BeamMultiContourNotch As BeamMultiContourNotch =
                    TopFlushStrutEndCleat.addBeamMultiContourNotch(NotVisibleRole,
                                                                   eBeamEnd.START_POINT, TorsionNotch)
                'Add child to AstObject Array result w/t tagging
                ResultObjects.Add(BeamMultiContourNotch)

            Else
                ' Dropped variant: the top end is flush, but the flush-cleat setting does not
                ' apply here.
                TopFlushStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                                                                     StrutData.DroppedCleatSectionName,
                                                                     m_StrutEndCleatRole, SettingOutStartPoint,
                                                                     SettingOutEndPoint, CleatCS)
            End If

            'Create torsional notch cleat
            CleatCS.setFrom(SideRailCS)
            ' Rectangular notch placed from lPCRPoint at offset (0, StrutThickness, GaugeLine2 / 2
            ' - BoltCSRotation + Cleat.Lenght). It spans Cleat.Lenght - 38 by 13, so a 100 long
            ' cleat gets a 62 × 13 cut applied along the part (eNone end).
            CleatCS.Origin = lPCRPoint
            tvec.Create(0.0#, StrutThickness,
                        RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation + StrutData.Cleat.Lenght)
            CleatCS.TranslateCS(tvec)
            CleatCS.RotateCSAroundY(Math.PI / 2)
            TorsionalPoint1.Create(0.0#, 0.0#, 0.0#)
            TorsionalPoint2.Create(StrutData.Cleat.Lenght - 38.0#, 0.0#, 0.0#)
            TorsionalPoint3.Create(StrutData.Cleat.Lenght - 38.0#, 13.0#, 0.0#)
            TorsionalPoint4.Create(0.0#, 13.0#, 0.0#)
            TorsionalPoint1.TransformBy(CleatCS.Matrix3d)
            TorsionalPoint2.TransformBy(CleatCS.Matrix3d)
            TorsionalPoint3.TransformBy(CleatCS.Matrix3d)
            TorsionalPoint4.TransformBy(CleatCS.Matrix3d)
            TorsionalPointArray = New Point3dArray
            TorsionalPointArray.Add(TorsionalPoint1)
            TorsionalPointArray.Add(TorsionalPoint2)
            TorsionalPointArray.Add(TorsionalPoint3)
            TorsionalPointArray.Add(TorsionalPoint4)
            Dim ApplicableTorsionNotch As AugPolygon3d = New AugPolygon3d
            ApplicableTorsionNotch.AppendVertices(TorsionalPointArray)
            Dim TopStrutEndBeamMultiContourNotch As BeamMultiContourNotch =
                TopFlushStrutEndCleat.addBeamMultiContourNotch(NotVisibleRole,
                                                               eBeamEnd.eNone, ApplicableTorsionNotch)
            'Add child to AstObject Array result w/t tagging
            ResultObjects.Add(TopStrutEndBeamMultiContourNotch)
        Else
            ' The standard cleat is used when the outer rail's top end is not flush.
            TopFlushStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName,
                                                                 m_StrutEndCleatRole, SettingOutStartPoint,
                                                                 SettingOutEndPoint, CleatCS)
        End If

        ' These attributes are shared by every end cleat in this method. ItemNumber is written
        ' only when a commodity is set, so an empty commodity leaves the created beam's value
        ' untouched.
        TopFlushStrutEndCleat.SetBeamRefAxis(eProfRefAxis.aboveXaxis)
        TopFlushStrutEndCleat.Material = EndCleatMaterial
        TopFlushStrutEndCleat.Coating = EndCleatCoating
        TopFlushStrutEndCleat.Denotation = EndCleatName
        TopFlushStrutEndCleat.Note = EndCleatOthers
        If EndCleatCommodity <> "" Then
            TopFlushStrutEndCleat.ItemNumber = EndCleatCommodity
        End If
        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(TopFlushStrutEndCleat)

        'Other vertical cleat
        Dim FlushPlanBeam As plane = New DSCGEOMCOMLib.planeClass
        ' The plane passes through the next-rail point with normal Y. Projecting onto it keeps X
        ' and Z, so the bottom cleat lies on the same line as the top cleat, moved to the next
        ' rail.
        FlushPlanBeam.CreateFromPointAndNormal(lNextPCRPoint, SideRailCS.YAxis)
        'Project Setting Out points to plane
        SettingOutStartPoint.orthoProject(FlushPlanBeam)
        SettingOutEndPoint.orthoProject(FlushPlanBeam)

        CleatCS.setFrom(SideRailCS)

        'Second vertical leg
        If IsEavesHanger Then
            'create an extra cleat at eaves, so that the eaves beam doesnt stay flying
            CleatCS.setFrom(SideRailCS)
            ' Each eaves cleat is 60 long along -Z. Its frame starts at lNextPCRPoint and is
            ' lifted by Height - GaugeLine1 - GaugeLine2 / 2 - EavesBeamGaugeLine3 + 30; with 200,
            ' 50, 60, 40 that is 200 - 50 - 30 - 40 + 30 = 110.
            CleatCS.Origin = lNextPCRPoint
            ' The first eaves cleat sits at -Cleat.Offset along X.
            tvec.Create(-StrutData.Cleat.Offset, 0.0#,
                        RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 -
                        EavesBraceData.EavesBeamGaugeLine3 + 30)
            CleatCS.TranslateCS(tvec)
            CleatCS.RotateCSAroundY(Math.PI / 2)
            CleatCS.RotateCSAroundX(Math.PI / 2)
            SettingOutStartPoint.setFrom(CleatCS.Origin)
            tvec.setFrom(SideRailCS.ZAxis)
            tvec.Normalize()
            tvec.Multiply(-60)
            SettingOutEndPoint.setFrom(SettingOutStartPoint)
            SettingOutEndPoint.Add(tvec)

            ' The suffixes "#51" and "#52" keep the two eaves cleat roles apart from the "#5"
            ' side-rail cleat role for the same rail and row.
            m_StrutEndCleatRole =
                ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#51" &
                                                  (m_RailCount + 1) & m_RowCount, eClassType.atCrossBeam,
                                                  False)
            RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

            eSideCleat = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName,
                                                      StrutData.RidgeCleatSectionName,
                                                      m_StrutEndCleatRole, SettingOutStartPoint,
                                                      SettingOutEndPoint, CleatCS)
            eSideCleat.SetBeamRefAxis(eProfRefAxis.aboveZaxis)
            eSideCleat.Material = EndCleatMaterial
            eSideCleat.Coating = EndCleatCoating
            eSideCleat.Denotation = EndCleatName
            eSideCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                eSideCleat.ItemNumber = EndCleatCommodity
            End If
            'Add child to AstObject Array result w/t tagging
            ResultObjects.Add(eSideCleat)

            ' Moving both points 2·Cleat.Offset along X puts the second eaves cleat at
            ' +Cleat.Offset, mirroring the first.
            tvec.setFrom(SideRailCS.XAxis)
            tvec.Normalize()
            tvec.Multiply(StrutData.Cleat.Offset * 2)
            SettingOutStartPoint.Add(tvec)
            SettingOutEndPoint.Add(tvec)

            m_StrutEndCleatRole =
                ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#52" &
                                                  (m_RailCount + 1) & m_RowCount, eClassType.atCrossBeam,
                                                  False)
            RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

            ' The second cleat is created with its end and start swapped, so it runs the opposite
            ' way to eSideCleat.
            eCleat = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName,
                                                  m_StrutEndCleatRole, SettingOutEndPoint, SettingOutStartPoint, CleatCS)
            eCleat.SetBeamRefAxis(eProfRefAxis.aboveZaxis)
            eCleat.Material = EndCleatMaterial
            eCleat.Coating = EndCleatCoating
            eCleat.Denotation = EndCleatName
            eCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                eCleat.ItemNumber = EndCleatCommodity
            End If
            'Add child to AstObject Array result w/t tagging
            ResultObjects.Add(eCleat)

        Else

            ' Bottom cleat role for the next rail index, reusing the "#5" pattern with m_RailCount
            ' + 1.
            m_StrutEndCleatRole =
                ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & (m_RailCount + 1) &
                                                  m_RowCount, eClassType.atCrossBeam, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

            ' The bottom end mirrors the top end. The flush shift is -5 along Y, the triangle is
            ' cut at END_POINT with +50 in X, and the rectangle uses -13.
            If blnIsCSFlushBottom Then
                If blnCleatFlushBottom Then
                    tvec.setFrom(SideRailCS.ZAxis)
                    tvec.Normalize()
                    tvec.Multiply(-RailData.GaugeLine2)
                    SettingOutStartPoint.Add(tvec)
                    tvec.setFrom(SideRailCS.YAxis)
                    tvec.Normalize()
                    tvec.Multiply(-5)
                    SettingOutStartPoint.Add(tvec)
                    SettingOutEndPoint.Add(tvec)
                    ' The start is not raised back here, because both setting-out points are reset
                    ' from the PCR points further down.
                    BottomFlushStrutEndCleat =
                        ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.HoleType, m_StrutEndCleatRole,
                                                     SettingOutEndPoint, SettingOutStartPoint, CleatCS)

                    ' The points were passed end first, so the notch is measured from the beam's
                    ' end frame.
                    CleatCS.setFrom(BottomFlushStrutEndCleat.getSysCSEnd)

                    TorsionalPoint1.Create(0.0#,
                                           StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation + 22.0# -
                                           5.0# - 50.0#, 0.0#)
                    TorsionalPoint2.Create(50.0#, TorsionalPoint1.y + 50.0#, 0.0#)
                    TorsionalPoint3.Create(0.0#, TorsionalPoint2.y, 0.0#)
                    TorsionalPoint1.TransformBy(CleatCS.Matrix3d)
                    TorsionalPoint2.TransformBy(CleatCS.Matrix3d)
                    TorsionalPoint3.TransformBy(CleatCS.Matrix3d)
                    TorsionalPointArray = New Point3dArray
                    TorsionalPointArray.Add(TorsionalPoint1)
                    TorsionalPointArray.Add(TorsionalPoint2)
                    TorsionalPointArray.Add(TorsionalPoint3)


                    Dim TorsionNotch As AugPolygon3d = New AugPolygon3d
                    TorsionNotch.AppendVertices(TorsionalPointArray)
                    Dim BeamMultiContourNotch As BeamMultiContourNotch =
                        BottomFlushStrutEndCleat.addBeamMultiContourNotch(NotVisibleRole,
                                                                          eBeamEnd.END_POINT,
                                                                          TorsionNotch)
                    'Add child to AstObject Array result w/t tagging
                    ResultObjects.Add(BeamMultiContourNotch)

                Else
                    BottomFlushStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                                                                            StrutData.DroppedCleatSectionName,
                                                                            m_StrutEndCleatRole, SettingOutEndPoint,
                                                                            SettingOutStartPoint, CleatCS)
                End If

                ' The bottom rectangle starts at lNextPCRPoint with no StrutThickness along Y,
                ' unlike the top rectangle, and is lifted Cleat.Lenght + GaugeLine2 / 2 -
                ' BoltCSRotation along Z.
                CleatCS.setFrom(SideRailCS)
                CleatCS.Origin = lNextPCRPoint
                tvec.Create(0, 0,
                            StrutData.Cleat.Lenght + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)

                CleatCS.TranslateCS(tvec)

                CleatCS.RotateCSAroundY(Math.PI / 2)

                TorsionalPoint1.Create(0, 0, 0)
                TorsionalPoint2.Create(StrutData.Cleat.Lenght - 38, 0, 0)
                TorsionalPoint3.Create(StrutData.Cleat.Lenght - 38, -13, 0)
                TorsionalPoint4.Create(0, -13, 0)

                TorsionalPoint1.TransformBy(CleatCS.Matrix3d)
                TorsionalPoint2.TransformBy(CleatCS.Matrix3d)
                TorsionalPoint3.TransformBy(CleatCS.Matrix3d)
                TorsionalPoint4.TransformBy(CleatCS.Matrix3d)
                TorsionalPointArray = New Point3dArray
                TorsionalPointArray.Add(TorsionalPoint1)
                TorsionalPointArray.Add(TorsionalPoint2)
                TorsionalPointArray.Add(TorsionalPoint3)
                TorsionalPointArray.Add(TorsionalPoint4)
                Dim ApplicableTorsionNotch As AugPolygon3d = New AugPolygon3d
                ApplicableTorsionNotch.AppendVertices(TorsionalPointArray)
                Dim StrutEndBeamMultiContourNotch As BeamMultiContourNotch =
                    BottomFlushStrutEndCleat.addBeamMultiContourNotch(
                        NotVisibleRole, eBeamEnd.eNone,
                        ApplicableTorsionNotch)
                'Add child to AstObject Array result w/t tagging
                ResultObjects.Add(StrutEndBeamMultiContourNotch)

            Else
                ' The standard bottom cleat is used when the next rail's bottom end is not flush.
                BottomFlushStrutEndCleat =
                    ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName,
                                                 m_StrutEndCleatRole, SettingOutEndPoint, SettingOutStartPoint,
                                                 CleatCS)
            End If

            BottomFlushStrutEndCleat.SetBeamRefAxis(eProfRefAxis.aboveXaxis)
            BottomFlushStrutEndCleat.Material = EndCleatMaterial
            BottomFlushStrutEndCleat.Coating = EndCleatCoating
            BottomFlushStrutEndCleat.Denotation = EndCleatName
            BottomFlushStrutEndCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                BottomFlushStrutEndCleat.ItemNumber = EndCleatCommodity
            End If
            'Add child to AstObject Array result w/t tagging
            ResultObjects.Add(BottomFlushStrutEndCleat)
        End If

        'SideRailBeam Point ends
        SettingOutStartPoint.setFrom(lPCRPoint)
        SettingOutEndPoint.setFrom(lNextPCRPoint)

        'IC SETTING OUT
        tvec.setFrom(SideRailCS.ZAxis)
        tvec.Normalize()
        ' Both points start at local height GaugeLine1 + GaugeLine2 / 2, so adding Height -
        ' GaugeLine1 - GaugeLine2 / 2 puts them at Height. For 200, 50 and 60 the lift is 120,
        ' from 80 to 200.
        tvec.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
        SettingOutStartPoint.Add(tvec)
        SettingOutEndPoint.Add(tvec)

        'Create PCR
        CleatCS.setFrom(SideRailCS)
        ' The PCR section frame is the rail frame turned +90° about Z, then -90° about X.
        CleatCS.RotateCSAroundZ(Math.PI / 2)
        CleatCS.RotateCSAroundX(-Math.PI / 2)
        'Add Role
        m_PCRRole =
            ConstructionHelpers.ConstructRole(PCRModelRoleName & "#13" & m_RailCount &
                                              m_RowCount, eClassType.atCrossBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_PCRRole)
        ' The next-rail point is passed first, so the end cuts below treat PCR.EndPoint as the
        ' outer-rail end.
        Dim PCR As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_PCRRole,
                                                               SettingOutEndPoint, SettingOutStartPoint, CleatCS)

        PCR.SetBeamRefAxis(eProfRefAxis.aboveXaxis)
        PCR.Material = PCRMaterial
        PCR.Coating = PCRCoating
        PCR.Denotation = PCRName
        PCR.Note = PCROthers
        If PCRCommodity <> "" Then
            PCR.ItemNumber = PCRCommodity
        End If
        'Mark as Main Part
        PCR.IsMainPart = True

        ' The PCR is the main part, so it carries the PCR prefix and the lot or phase. The cleats
        ' and bolts do not.
        PCR.MainPartPrefix = PCRPrefix
        PCR.Assembly = LotOrPhase
        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(PCR)

        ' Outer-end cut plane: it lies StrutThickness + EndGap + CSRotation beyond PCR.EndPoint
        ' along Y when the top is flush, and StrutThickness + 2·EndGap otherwise. With 2, 5 and 10
        ' that gives 17 versus 12.
        tvec.setFrom(SideRailCS.YAxis)
        tvec.Normalize()
        If blnCSFlushTop Then
            tvec.Multiply(StrutThickness + StrutData.EndGap + StrutData.CSRotation)
        Else
            tvec.Multiply(StrutThickness + StrutData.EndGap * 2)
        End If
        tpnt.setFrom(PCR.EndPoint)
        tpnt.Add(tvec)

        FlushPlanBeam.CreateFromPointAndNormal(tpnt, SideRailCS.YAxis)
        Dim EndCutBeamShortening1 As BeamShortening = PCR.addBeamShortening(eBeamEnd.END_POINT, FlushPlanBeam)
        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(EndCutBeamShortening1)

        ' Next-end cut plane: it lies back along -Y by Cleat.Rotation for an eaves hanger, by
        ' EndGap + CSRotation for a flush bottom, and by 2·EndGap otherwise. No rail thickness is
        ' included at this end.
        tvec.setFrom(SideRailCS.YAxis)
        tvec.Normalize()
        If IsEavesHanger Then
            tvec.Multiply(-StrutData.Cleat.Rotation)
        Else
            If blnIsCSFlushBottom Then
                tvec.Multiply(-(StrutData.EndGap + StrutData.CSRotation))
            Else
                tvec.Multiply(-(StrutData.EndGap * 2))
            End If
        End If
        tpnt.setFrom(PCR.StartPoint)
        tpnt.Add(tvec)
        FlushPlanBeam.CreateFromPointAndNormal(tpnt, SideRailCS.YAxis)
        Dim EndCutBeamShortening2 As BeamShortening = PCR.addBeamShortening(eBeamEnd.START_POINT, FlushPlanBeam)
        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(EndCutBeamShortening2)

        'Create Bolts
        'Create object array
        Dim BoltRefObjectsArray As AstObjectsArr = ThisJoint.CreateObjectsArray
        BoltRefObjectsArray.Add(TopFlushStrutEndCleat)
        Dim NumberOfBolts As Integer = StrutData.NumberOfBolts_Y

        ' The rail fixing bolt frame is centred GaugeLine2 / 2 above lPCRPoint along Z, which is
        ' midway between the rail's holes, and turned a quarter turn about X.
        CleatCS.setFrom(SideRailCS)
        tvec.setFrom(SideRailCS.ZAxis)
        tvec.Normalize()
        tvec.Multiply(RailData.GaugeLine2 / 2)
        tpnt.setFrom(lPCRPoint)
        tpnt.Add(tvec)
        CleatCS.Origin = tpnt

        CleatCS.RotateCSAroundX(Math.PI / 2)
        tpnt.setFrom(CleatCS.Origin)
        tpnt.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim ExistingBoltCenter As Point3d = New Point3dClass
        If m_StrutFixingBolts(m_RowCount, m_RailCount) IsNot Nothing Then
            ExistingBoltCenter.setFrom(m_StrutFixingBolts(m_RowCount, m_RailCount).cs.Origin)
        End If

        ExistingBoltCenter.TransformBy(SystemCS.Matrix3d.Inverse)

        'Create bolts
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing OrElse
           (Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), lPCRPoint, RailData.GaugeLine2)) Then

            ' A new group is made when nothing is stored for this row and rail, or when
            ' IsBoltsNearBy reports that the stored group is not near lPCRPoint within GaugeLine2.
            If blnCleatFlushTop Then

                ' A flush top cleat shifts the frame by -GaugeLine2 / 2 and forces two bolts
                ' across, using countersunk "CSK" bolts under the CSK role.
                tvec.Create(0, RailData.GaugeLine2 / -2, 0)
                CleatCS.TranslateCS(tvec)

                NumberOfBolts = 2
                Dim MyBolt As Bolt =
                    ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", StrutData.HolesPitch_X,
                                                   RailData.GaugeLine2, StrutData.NumberOfBolts_X, NumberOfBolts,
                                                   StrutData.BoltDiameter, CleatCS)
                MyBolt.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
                MyBolt.BoltSet = BoltsAssembly
                MyBolt.SetHoleTolerance(2, True)
                ' The group is stored so that a later call for the same row and rail can find it
                ' and reuse it.
                m_StrutFixingBolts(m_RowCount, m_RailCount) = MyBolt
                BoltRefObjectsArray.Add(lOuterSideRail)
                MyBolt.Connect(BoltRefObjectsArray)
                'Add child to AstObject Array result w/t tagging
                ResultObjects.Add(MyBolt)
                ' The outer rail's holes are turned into countersunk holes to match the CSK bolts.
                CreateASObjects.ChangeBoltHolesToCSK(MyBolt, lOuterSideRail, ThisJoint)
            Else

                Dim MyBolt As Bolt =
                    ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X,
                                                   RailData.GaugeLine2, StrutData.NumberOfBolts_X, NumberOfBolts,
                                                   StrutData.BoltDiameter, CleatCS)
                MyBolt.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
                MyBolt.BoltSet = BoltsAssembly
                MyBolt.SetHoleTolerance(2, True)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = MyBolt
                BoltRefObjectsArray.Add(lOuterSideRail)
                MyBolt.Connect(BoltRefObjectsArray)
                'Add child to AstObject Array result w/t tagging
                ResultObjects.Add(MyBolt)
            End If

        Else
            ' Reuse: the existing group for this row and rail is connected to the new top cleat
            ' instead of placing a second group at the same spot.
            Dim existingBolt As Bolt
            existingBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            existingBolt.Connect(BoltRefObjectsArray)
        End If

        'Create BS bolts

        If IsEavesHanger = False Then

            ' Bottom rail bolts are made only on the side-rail path. They are placed at
            ' lNextPCRPoint + Z·GaugeLine2 / 2, and a new group is always created here, with no
            ' reuse check.
            CleatCS.setFrom(SideRailCS)
            tvec.setFrom(SideRailCS.ZAxis)
            tvec.Normalize()
            tvec.Multiply(RailData.GaugeLine2 / 2)
            tpnt.setFrom(lNextPCRPoint)
            tpnt.Add(tvec)
            CleatCS.Origin = tpnt

            NumberOfBolts = StrutData.NumberOfBolts_Y

            If blnCleatFlushBottom Then
                ' The flush-bottom frame turns the opposite way to the top and shifts +GaugeLine2
                ' / 2, giving two CSK bolts with countersunk holes in the next rail.
                CleatCS.RotateCSAroundX(-Math.PI / 2)
                tvec.Create(0, RailData.GaugeLine2 / 2.0#, 0)
                CleatCS.TranslateCS(tvec)

                NumberOfBolts = 2
                Dim MyBoltCSK As Bolt =
                    ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", StrutData.HolesPitch_X,
                                                   RailData.GaugeLine2, StrutData.NumberOfBolts_X, NumberOfBolts,
                                                   StrutData.BoltDiameter, CleatCS)
                MyBoltCSK.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
                MyBoltCSK.BoltSet = BoltsAssembly
                MyBoltCSK.SetHoleTolerance(2, True)
                BoltRefObjectsArray = ThisJoint.CreateObjectsArray
                BoltRefObjectsArray.Add(BottomFlushStrutEndCleat)
                BoltRefObjectsArray.Add(lNextSideRail)
                ' Storing the group at rail index m_RailCount + 1 lets the call for the next rail
                ' index find it as its own existing top group.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = MyBoltCSK
                MyBoltCSK.Connect(BoltRefObjectsArray)
                ResultObjects.Add(MyBoltCSK)
                CreateASObjects.ChangeBoltHolesToCSK(MyBoltCSK, lNextSideRail, ThisJoint)
            Else
                CleatCS.RotateCSAroundX(Math.PI / 2)
                Dim MyBolt As Bolt =
                    ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType,
                                                   StrutData.HolesPitch_X, RailData.GaugeLine2,
                                                   StrutData.NumberOfBolts_X, NumberOfBolts, StrutData.BoltDiameter,
                                                   CleatCS)
                MyBolt.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
                MyBolt.BoltSet = BoltsAssembly
                MyBolt.SetHoleTolerance(2, True)
                BoltRefObjectsArray = ThisJoint.CreateObjectsArray
                BoltRefObjectsArray.Add(BottomFlushStrutEndCleat)
                BoltRefObjectsArray.Add(lNextSideRail)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = MyBolt
                MyBolt.Connect(BoltRefObjectsArray)
                ResultObjects.Add(MyBolt)
            End If
        End If

        ' The two cleat-to-PCR bolts at the outer end sit at -Cleat.Offset and +Cleat.Offset along
        ' X.
        CleatCS.setFrom(SideRailCS)
        CleatCS.Origin = lPCRPoint

        If blnCSFlushTop Then
            ' The Y offset equals the end-cut distance plus Cleat.Rotation, so each bolt sits
            ' Cleat.Rotation inside the cut PCR end. With thickness 2, EndGap 5, CSRotation 10 and
            ' Cleat.Rotation 15, that is 32 when flush and 27 otherwise.
            tvec.Create(-StrutData.Cleat.Offset, StrutThickness + StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        Else
            tvec.Create(-StrutData.Cleat.Offset, StrutThickness + StrutData.EndGap * 2 + StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        End If

        CleatCS.TranslateCS(tvec)
        ' The two bolts face opposite ways: this one turns -90° about Y and the +Offset bolt turns
        ' +90°.
        CleatCS.RotateCSAroundY(-Math.PI / 2)

        Dim TopCleatBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0,
                                                                  1, 1, StrutData.BoltDiameter, CleatCS)
        ' FactoryAssembledVRCleats decides which part each bolt is assembled into. The same choice
        ' is passed both to the property and to Connect.
        If FactoryAssembledVRCleats Then
            TopCleatBolt.AssemblyLocation = eAssembleLocation.alInPart2TwdPart1
        Else
            TopCleatBolt.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
        End If

        TopCleatBolt.BoltSet = BoltsAssembly
        TopCleatBolt.SetHoleTolerance(2, True)
        BoltRefObjectsArray = ThisJoint.CreateObjectsArray
        BoltRefObjectsArray.Add(TopFlushStrutEndCleat)
        BoltRefObjectsArray.Add(PCR)
        If FactoryAssembledVRCleats Then
            TopCleatBolt.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart2TwdPart1)
        Else
            TopCleatBolt.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart1TwdPart2)
        End If
        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(TopCleatBolt)

        ' The same placement as the first bolt, mirrored to +Cleat.Offset and turned the other
        ' way.
        CleatCS.setFrom(SideRailCS)
        CleatCS.Origin = lPCRPoint

        If blnCSFlushTop Then
            tvec.Create(StrutData.Cleat.Offset, StrutThickness + StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        Else
            tvec.Create(StrutData.Cleat.Offset, StrutThickness + StrutData.EndGap * 2 + StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        End If

        CleatCS.TranslateCS(tvec)
        CleatCS.RotateCSAroundY(Math.PI / 2)

        Dim TopCleatBolt2 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0,
                                                                   1, 1, StrutData.BoltDiameter, CleatCS)

        If FactoryAssembledVRCleats Then
            TopCleatBolt2.AssemblyLocation = eAssembleLocation.alInPart2TwdPart1
        Else
            TopCleatBolt2.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
        End If
        TopCleatBolt2.BoltSet = BoltsAssembly

        TopCleatBolt2.SetHoleTolerance(2, True)

        BoltRefObjectsArray = ThisJoint.CreateObjectsArray
        BoltRefObjectsArray.Add(TopFlushStrutEndCleat)
        BoltRefObjectsArray.Add(PCR)
        If FactoryAssembledVRCleats Then
            TopCleatBolt2.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart2TwdPart1)
        Else
            TopCleatBolt2.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart1TwdPart2)
        End If

        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(TopCleatBolt2)
        ' Eaves path: four bolt groups fix the two eaves cleats to the eaves beam and to the PCR,
        ' and then the method ends.
        If IsEavesHanger Then

            CleatCS.setFrom(SideRailCS)
            CleatCS.Origin = lNextPCRPoint

            ' The first beam group sits at X = -(Cleat.Offset + 28 + 25), which is -93 for an
            ' Offset of 40. Its height along Z matches the eaves cleats without the +30.
            tvec.Create(-StrutData.Cleat.Offset - 28.0# - 25.0#, 0.0#,
                        RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 -
                        EavesBraceData.EavesBeamGaugeLine3)
            CleatCS.TranslateCS(tvec)
            CleatCS.RotateCSAroundX(-Math.PI / 2)

            ' Two bolts at a 50 pitch in one row join eSideCleat to the eaves beam.
            Dim BS1 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 50.0#, 0.0#,
                                                             2, 1, StrutData.BoltDiameter, CleatCS)

            BS1.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
            BS1.BoltSet = BoltsAssembly
            BS1.SetHoleTolerance(2, True)

            BoltRefObjectsArray = ThisJoint.CreateObjectsArray
            BoltRefObjectsArray.Add(eSideCleat)
            BoltRefObjectsArray.Add(lNextSideRail)
            BS1.Connect(BoltRefObjectsArray)
            ResultObjects.Add(BS1)

            ' Moving 2·(Cleat.Offset + 53) along X mirrors the group to +93 for eCleat. The
            ' quarter turn about X leaves the X axis unchanged.
            tvec.Create((StrutData.Cleat.Offset + 28.0# + 25.0#) * 2, 0.0#, 0.0#)
            CleatCS.TranslateCS(tvec)

            Dim BS1b As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 50.0#, 0.0#,
                                                              2, 1, StrutData.BoltDiameter, CleatCS)

            BS1b.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
            BS1b.BoltSet = BoltsAssembly
            BS1b.SetHoleTolerance(2, True)

            BoltRefObjectsArray = ThisJoint.CreateObjectsArray
            BoltRefObjectsArray.Add(eCleat)
            BoltRefObjectsArray.Add(lNextSideRail)
            BS1b.Connect(BoltRefObjectsArray)
            ResultObjects.Add(BS1b)
            CleatCS.setFrom(SideRailCS)
            CleatCS.Origin = lNextPCRPoint

            ' The single PCR bolt for eSideCleat sits at -Cleat.Offset and -60 along Y, turned
            ' -90° about Y.
            tvec.Create(-StrutData.Cleat.Offset, -60,
                        RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 -
                        EavesBraceData.EavesBeamGaugeLine3)
            CleatCS.TranslateCS(tvec)
            CleatCS.RotateCSAroundY(-Math.PI / 2)

            Dim BS3 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0,
                                                             1, 1, StrutData.BoltDiameter, CleatCS)

            BS3.AssemblyLocation = eAssembleLocation.alInPart2TwdPart1
            BS3.BoltSet = BoltsAssembly
            BS3.SetHoleTolerance(2, True)

            BoltRefObjectsArray = ThisJoint.CreateObjectsArray
            BoltRefObjectsArray.Add(eSideCleat)
            BoltRefObjectsArray.Add(PCR)
            BS3.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart2TwdPart1)
            ResultObjects.Add(BS3)

            ' The frame turns back, moves 2·Cleat.Offset along X, and turns +90°. The move
            ' therefore runs along the unrotated X, and the bolt ends at +Cleat.Offset facing the
            ' other way.
            CleatCS.RotateCSAroundY(Math.PI / 2)
            tvec.Create(StrutData.Cleat.Offset * 2, 0.0#, 0.0#)
            CleatCS.TranslateCS(tvec)
            CleatCS.RotateCSAroundY(Math.PI / 2)

            Dim BS4 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1,
                                                             1, StrutData.BoltDiameter, CleatCS)

            BS4.AssemblyLocation = eAssembleLocation.alInPart2TwdPart1
            BS4.BoltSet = BoltsAssembly
            BS4.SetHoleTolerance(2, True)
            BoltRefObjectsArray = ThisJoint.CreateObjectsArray
            BoltRefObjectsArray.Add(eCleat)
            BoltRefObjectsArray.Add(PCR)
            BS4.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart2TwdPart1)
            ResultObjects.Add(BS4)

            ' Both PCR bolts get slotted holes in the eaves cleats along the working axis, of
            ' length 60 + BoltDiameter + 2; a 12 bolt gives a 74 slot.
            Dim NewDefinition As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
            NewDefinition.HoleType = eHoleType.SLOT
            NewDefinition.HoleDirection = eAxisDirection.WORKING_AXIS
            NewDefinition.HoleSlotLength = 60 + StrutData.BoltDiameter + 2
            BS3.ChangeHole(eSideCleat, NewDefinition)
            BS4.ChangeHole(eCleat, NewDefinition)
            ' Returning here is required: on this path BottomFlushStrutEndCleat is still Nothing,
            ' and the bolts below connect it.
            Exit Sub
        End If
        ' The two bottom cleat-to-PCR bolts mirror the top pair along -Y and, like the next-end
        ' cut, leave out the rail thickness.
        CleatCS.setFrom(SideRailCS)
        CleatCS.Origin = lNextPCRPoint

        If blnIsCSFlushBottom Then
            ' The Y offset is -(CSRotation + EndGap + Cleat.Rotation) when flush and -(2·EndGap +
            ' Cleat.Rotation) otherwise. With 10, 5 and 15 that is -30 versus -25, which is
            ' Cleat.Rotation beyond the start cut plane.
            tvec.Create(-StrutData.Cleat.Offset, -StrutData.CSRotation - StrutData.EndGap - StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        Else
            tvec.Create(-StrutData.Cleat.Offset, -StrutData.EndGap * 2 - StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        End If
        CleatCS.TranslateCS(tvec)
        CleatCS.RotateCSAroundY(-Math.PI / 2)

        Dim BottomCleatBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0,
                                                                     1, 1, StrutData.BoltDiameter, CleatCS)
        If FactoryAssembledVRCleats Then
            BottomCleatBolt.AssemblyLocation = eAssembleLocation.alInPart2TwdPart1
        Else
            BottomCleatBolt.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
        End If
        BottomCleatBolt.BoltSet = BoltsAssembly
        BottomCleatBolt.SetHoleTolerance(2, True)
        BoltRefObjectsArray = ThisJoint.CreateObjectsArray
        BoltRefObjectsArray.Add(BottomFlushStrutEndCleat)
        BoltRefObjectsArray.Add(PCR)
        If FactoryAssembledVRCleats Then
            BottomCleatBolt.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart2TwdPart1)
        Else
            BottomCleatBolt.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart1TwdPart2)
        End If

        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(BottomCleatBolt)


        ' The second bottom bolt is placed at +Cleat.Offset, turned +90° about Y.
        CleatCS.setFrom(SideRailCS)
        CleatCS.Origin = lNextPCRPoint

        If blnIsCSFlushBottom Then
            tvec.Create(StrutData.Cleat.Offset, -StrutData.CSRotation - StrutData.EndGap - StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        Else
            tvec.Create(StrutData.Cleat.Offset, -StrutData.EndGap * 2 - StrutData.Cleat.Rotation,
                        StrutData.Cleat.CSRotation + RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        End If


        CleatCS.TranslateCS(tvec)
        CleatCS.RotateCSAroundY(Math.PI / 2)

        Dim BottomCleatBolt2 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0,
                                                                      1, 1, StrutData.BoltDiameter, CleatCS)
        If FactoryAssembledVRCleats Then
            BottomCleatBolt2.AssemblyLocation = eAssembleLocation.alInPart2TwdPart1
        Else
            BottomCleatBolt2.AssemblyLocation = eAssembleLocation.alInPart1TwdPart2
        End If
        BottomCleatBolt2.BoltSet = BoltsAssembly
        BottomCleatBolt2.SetHoleTolerance(2, True)

        BoltRefObjectsArray = ThisJoint.CreateObjectsArray
        BoltRefObjectsArray.Add(BottomFlushStrutEndCleat)
        BoltRefObjectsArray.Add(PCR)
        ' As at the top, the assembly direction depends on FactoryAssembledVRCleats and is given
        ' again to Connect.
        If FactoryAssembledVRCleats Then
            BottomCleatBolt2.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart2TwdPart1)
        Else
            BottomCleatBolt2.Connect(BoltRefObjectsArray, eAssembleLocation.alInPart1TwdPart2)
        End If
        'Add child to AstObject Array result w/t tagging
        ResultObjects.Add(BottomCleatBolt2)

    End Sub

#End Region

End Class
