' Builds one vertical rail between two side rails, or between the last side rail and the eaves
' beam. It also builds the rail's two end cleats, notches, end shortenings, an optional shop weld,
' bolts and holes, and adds every object it creates to ResultObjects. The gauge points rP1 and rP2
' come from casting a Y-direction axis through both beams; CheckRailFlange then classes each beam
' as dropped or not, and that choice picks cleat sections, Y offsets and hole rows throughout. The
' caller must set m_RailCount and m_RowCount for the pair being built. Shared state is also
' written: SideRailFlushWeb can be downgraded on the first and last pairs, m_StrutFixingBolts
' caches the bolt set at each rail so the next pair reuses it, and m_EavesHangerBolt keeps one
' eaves bolt per row.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' Works on the pair SideRails(m_RailCount) and the next beam. IsEavesHanger swaps the next
    ''' rail for EavesBeam and builds a ridge cleat with slotted erection bolts plus two single
    ''' bolts into the eaves beam. IsWide keeps the strut on the gauge points in X and uses the PCS
    ''' role with a 1.5 Y offset instead of the vertical-rail role. If either beam is not crossed by
    ''' the probe axis, the rule is cancelled before anything is created.
    ''' </summary>
    Private Sub CreateUltraSideVerticalRail(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut,
                                Optional ByVal IsWide As Boolean = False,
                                 Optional ByVal IsEavesHanger As Boolean = False)
        Dim tmpBolt As Bolt
        Dim tmpHolePattern As Hole ' AstSTEELAUTOMATIONLib.Hole
        ' All local geometry is expressed in this frame, whose origin is moved SettingOut along
        ' its own X axis. For example, SettingOut 1500 puts the rail 1500 along X from SystemCS's
        ' origin.
        Dim tmpCs3d As New CS3d
        tmpCs3d.setFrom(SystemCS)

        ' tmpVector3d and tmpPoint3d are scratch objects reused through the whole method. Most
        ' uses reset them first with setFrom or Create, but a few steps deliberately keep the
        ' direction left by the previous step.
        Dim tmpVector3d As New Vector3d
        Dim tmpPoint3d As New Point3d

        tmpVector3d.setFrom(tmpCs3d.XAxis)
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(SettingOut)
        tmpPoint3d.setFrom(tmpCs3d.Origin)
        tmpPoint3d.Add(tmpVector3d)
        tmpCs3d.Origin = tmpPoint3d
        'Compute Rail2 intersection point - RP
        Dim rP1 As New Point3d
        Dim rP2 As New Point3d
        ' The current rail is the one at index m_RailCount; the next beam is either rail
        ' m_RailCount + 1 or the eaves beam.
        Dim tmpConnectedBeam As StraightBeam = SideRails(m_RailCount)
        Dim tmpNextConnectedBeam As StraightBeam
        If IsEavesHanger Then
            tmpNextConnectedBeam = EavesBeam
            ' The probe starts far out along -Y so the axis built from it crosses both beams. Its
            ' local Z is GaugeLine1 + GaugeLine2 for the eaves beam but GaugeLine1 + GaugeLine2/2
            ' for a side rail; the extra GaugeLine2/2 is removed again after the intersections.
            rP1.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            tmpNextConnectedBeam = SideRails(m_RailCount + 1)
            rP1.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If
        ' The axis runs along the frame's Y through the transformed probe, so both intersection
        ' points keep the probe's local X and Z and differ from it only in Y.
        rP1.TransformBy(tmpCs3d.Matrix3d)
        Dim tmpAxis As New Axis
        tmpAxis.Direction.setFrom(tmpCs3d.YAxis)
        tmpAxis.Origin.setFrom(rP1)
        Dim tmpOUTPoint3d As New Point3d
        ' The hit on the current rail replaces rP1 and the hit on the next beam becomes rP2. The
        ' same output point is reused for both calls, so rP1 must be copied out before the second
        ' intersection.
        If tmpAxis.IntersectWithBeam(tmpConnectedBeam, tmpOUTPoint3d, eBodyContext.AS_REAL_BODY_CONTEXT, True, False) = False Then
            Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")
        End If
        rP1.setFrom(tmpOUTPoint3d)
        If tmpAxis.IntersectWithBeam(tmpNextConnectedBeam, tmpOUTPoint3d, eBodyContext.AS_REAL_BODY_CONTEXT, True, False) = False Then
            Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")
        End If
        rP2.setFrom(tmpOUTPoint3d)

        ' Moving both eaves points by -GaugeLine2/2 along Z puts them at the same local Z as the
        ' side-rail case. For example, GaugeLine1 40 and GaugeLine2 60 give 100 - 30 = 70 = 40 +
        ' 60/2.
        If IsEavesHanger Then
            tmpVector3d.setFrom(tmpCs3d.ZAxis)
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(RailData.GaugeLine2 / -2)
            rP1.Add(tmpVector3d)
            rP2.Add(tmpVector3d)
        End If

        ' A rail counts as dropped when CheckRailFlange returns False. The next beam starts as
        ' dropped and is cleared for the eaves hanger or when its own check passes. Both checks
        ' pass the rail height above the gauge midpoint less 3 (e.g. 200 - 40 - 30 - 3 = 127) and
        ' 3 as the last argument.
        Dim IsRailDropped As Boolean = False
        Dim isNextRailDropped As Boolean = True
        If Not CheckRailFlange(tmpCs3d, tmpConnectedBeam, rP2, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - 3, 3) Then
            IsRailDropped = True
        End If
        If IsEavesHanger OrElse CheckRailFlange(tmpCs3d, tmpNextConnectedBeam, rP1, RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - 3, 3) Then
            isNextRailDropped = False
        End If

        'Adjust Side Rail Flush Connections - 
        If m_RailCount = 0 Then
            If IsRailDropped Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    tmpVector3d.setFrom(tmpCs3d.YAxis)
                    tmpVector3d.Normalize()
                    tmpVector3d.Multiply(5)
                    rP1.Add(tmpVector3d)
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Top"
                ElseIf SideRailFlushWeb = "Bottom" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If
        ' Index NumberOfRails - 2 is the last pair, whose next rail is the last side rail. If that
        ' rail is dropped and the eaves-beam-with-support-hanger case does not apply, rP2 moves 5
        ' along -Y and the jump leaves SideRailFlushWeb unchanged. In every other case Both
        ' becomes Bottom and Top becomes None.
        If m_RailCount = NumberOfRails - 2 Then
            If isNextRailDropped Then
                If Not (IsEavesBeam AndAlso SideRailSupportHanger) Then
                    tmpVector3d.setFrom(tmpCs3d.YAxis)
                    tmpVector3d.Normalize()
                    tmpVector3d.Multiply(-5)
                    rP2.Add(tmpVector3d)
                    GoTo SkipIt
                End If
            End If
            If SideRailFlushWeb = "Both" Then
                SideRailFlushWeb = "Bottom"
            ElseIf SideRailFlushWeb = "Top" Then
                SideRailFlushWeb = "None"
            End If
        End If
SkipIt:
#Region "Strut End Cleats Creation 1"
        'Start Side Cleat
        Dim tmpPoint1 As New Point3d
        Dim tmpPoint2 As New Point3d
        Dim tmpPoint3 As New Point3d
        Dim tmpPoint4 As New Point3d
        Dim tmpPolygon As New Point3dArray


        ' Shared role for every notch cut into the cleats below.
        Dim tmpRole As Role = ConstructRole("Not_Visible", eClassType.AS_BEAM, False)
        Dim rPA As New Point3d
        Dim rPB As New Point3d
        ' The cleats are pushed off the rail face by this thickness along +Y. It is looked up from
        ' the current rail and ManufacturerName.
        Dim RailThickness As Double = SideAntiSagBase2.GetRailThickness(tmpConnectedBeam, ManufacturerName)
        ' rPA is rP1 moved RailThickness along Y, Cleat.Offset along X and Cleat.Lenght -
        ' GaugeLine2/2 - BoltCSRotation along Z. For example, Lenght 120, GaugeLine2 60 and
        ' BoltCSRotation 20 put rPA 70 along +Z from rP1, and rPB then lies 50 along -Z.
        rPA.setFrom(rP1)

        tmpVector3d.setFrom(tmpCs3d.YAxis)
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(RailThickness)
        rPA.Add(tmpVector3d)

        tmpVector3d.setFrom(tmpCs3d.XAxis)
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(StrutData.Cleat.Offset)
        rPA.Add(tmpVector3d)

        tmpVector3d.setFrom(tmpCs3d.ZAxis)
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(StrutData.Cleat.Lenght - (RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
        rPA.Add(tmpVector3d)

        rPB.setFrom(rPA)
        ' tmpVector3d still holds the Z direction from the previous step, so scaling it by
        ' -Cleat.Lenght gives rPB one cleat length back along Z. Resetting the vector before this
        ' step would break the cleat.
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(StrutData.Cleat.Lenght * -1)
        rPB.Add(tmpVector3d)

        ' The left cleat's frame is the rail frame turned a quarter turn about Y and then back a
        ' quarter turn about X. The right cleat gets a different frame, a quarter turn about Z.
        Dim tmpCS As New CS3d
        tmpCS.setFrom(tmpCs3d)
        tmpCS.RotateCSAroundY(Math.PI / 2)
        tmpCS.RotateCSAroundX(-(Math.PI / 2))

        ' Role names append the rail and row indices as text; for example rail 1, row 0 gives
        ' "#510". The right cleat uses m_RailCount + 1, so its name matches the left cleat made by
        ' the next pair's call.
        m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount & m_RowCount, eClassType.AS_STRAIGHT_BEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        Dim tmpLeftStrutEndCleat As StraightBeam
        ' The cleat runs from rPB to rPA. A dropped rail takes the separate dropped-cleat class
        ' and section.
        If IsRailDropped Then
            tmpLeftStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                                            StrutData.DroppedCleatSectionName,
                                              m_StrutEndCleatRole,
                                            rPB,
                                            rPA,
                                            tmpCS)
        Else
            tmpLeftStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                               StrutData.Cleat.SectionName,
                                                 m_StrutEndCleatRole,
                                               rPB,
                                               rPA,
                                               tmpCS)
        End If
        ' The positive web centre puts the cleat's web on the line through rPB and rPA.
        tmpLeftStrutEndCleat.SetBeamRefAxis(eProfRefAxis.AS_POSITIVE_WEB_CENTER)
        tmpLeftStrutEndCleat.Material = EndCleatMaterial
        tmpLeftStrutEndCleat.Coating = EndCleatCoating
        tmpLeftStrutEndCleat.Denotation = EndCleatName
        tmpLeftStrutEndCleat.Note = EndCleatOthers
        ' ItemNumber is only assigned when a commodity code is set; an empty string leaves the
        ' beam's own value untouched.
        If EndCleatCommodity <> "" Then
            tmpLeftStrutEndCleat.ItemNumber = EndCleatCommodity
        End If
        ResultObjects.Add(tmpLeftStrutEndCleat)
        ' The role is rebuilt for the right cleat before either branch below creates it.
        m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#5" & (m_RailCount + 1) & m_RowCount, eClassType.AS_STRAIGHT_BEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        Dim tmpRightStrutEndCleat As StraightBeam
        Dim pSpecialPlane As New plane

        ' For the eaves hanger the right cleat is a ridge cleat. It starts Cleat.Offset along X
        ' and Height - GaugeLine1 - GaugeLine2/2 - Cleat.CSRotation + 30 along Z from rP2, and
        ' runs Cleat.Rotation + 60 back along -Z. For example, Height 200, GaugeLine1 40,
        ' GaugeLine2 60, CSRotation 20 and Rotation 50 give a start at 140 and an end at 30.
        If IsEavesHanger Then
            tmpPoint1.setFrom(rP2)

            tmpVector3d.setFrom(tmpCs3d.XAxis)
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(StrutData.Cleat.Offset)
            tmpPoint1.Add(tmpVector3d)

            tmpVector3d.setFrom(tmpCs3d.ZAxis)
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - StrutData.Cleat.CSRotation + 30)
            tmpPoint1.Add(tmpVector3d)

            tmpPoint2.setFrom(tmpPoint1)

            ' This relies again on tmpVector3d still pointing along Z from the step above.
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(-30 - StrutData.Cleat.Rotation - 30)
            tmpPoint2.Add(tmpVector3d)

            tmpCS.setFrom(tmpCs3d)
            tmpCS.RotateCSAroundZ(-Math.PI / 2)

            tmpRightStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName,
                                            StrutData.RidgeCleatSectionName,
                                              m_StrutEndCleatRole,
                                              tmpPoint1,
                                              tmpPoint2,
                                              tmpCS)


            tmpRightStrutEndCleat.SetBeamRefAxis(eProfRefAxis.AS_POSITIVE_WEB_CENTER)
            tmpRightStrutEndCleat.Material = EndCleatMaterial
            tmpRightStrutEndCleat.Coating = EndCleatCoating
            tmpRightStrutEndCleat.Denotation = EndCleatName
            tmpRightStrutEndCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                tmpRightStrutEndCleat.ItemNumber = EndCleatCommodity
            End If
            ResultObjects.Add(tmpRightStrutEndCleat)
        Else
            ' Otherwise the right cleat mirrors the left one. Projecting rPA and rPB onto the
            ' plane through rP2 with normal Y keeps their X and Z and moves them to the next
            ' rail's Y, dropping the RailThickness offset. The beam is then made in the opposite
            ' direction, rPA to rPB.
            pSpecialPlane.CreateFromPointAndNormal(rP2, tmpCs3d.YAxis)
            rPA.orthoProject(pSpecialPlane)
            rPB.orthoProject(pSpecialPlane)
            tmpCS.setFrom(tmpCs3d)
            tmpCS.RotateCSAroundZ(-Math.PI / 2)
            ' The section is chosen by the next rail's dropped state, following the same rule as
            ' the left cleat.
            If isNextRailDropped Then
                tmpRightStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                             StrutData.DroppedCleatSectionName,
                               m_StrutEndCleatRole,
                             rPA,
                             rPB,
                             tmpCS)
            Else
                tmpRightStrutEndCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                             StrutData.Cleat.SectionName,
                               m_StrutEndCleatRole,
                             rPA,
                             rPB,
                             tmpCS)
            End If

            tmpRightStrutEndCleat.SetBeamRefAxis(eProfRefAxis.AS_POSITIVE_WEB_CENTER)
            tmpRightStrutEndCleat.Material = EndCleatMaterial
            tmpRightStrutEndCleat.Coating = EndCleatCoating
            tmpRightStrutEndCleat.Denotation = EndCleatName
            tmpRightStrutEndCleat.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then
                tmpRightStrutEndCleat.ItemNumber = EndCleatCommodity
            End If
            ResultObjects.Add(tmpRightStrutEndCleat)
        End If

        'End Side Cleat
#End Region
#Region "Strut End Cleats Creation 2"
        'Start Straps for Eaves and Apex End Braces
        '+Bottom     -Bottom
        Dim tmpCleatWebThickness As Double
        Dim tmpObjectsArray As AstObjectsArr
        ' Strap notches are cut only when SagBarPositionFac is positive. Each is a 21 by 15
        ' rectangle in a frame at the cleat's rail-side offsets, turned a quarter turn about Y
        ' (which leaves local Y unchanged).
        If StrutData.SagBarPositionFac > 0 Then
            tmpPolygon = New Point3dArray

            ' On a dropped current rail, the notch frame matches rPA, including RailThickness
            ' along Y, and the rectangle extends 15 along +Y.
            If IsRailDropped Then
                tmpCS.setFrom(tmpCs3d)
                tmpCS.Origin = rP1
                tmpVector3d.Create(StrutData.Cleat.Offset, RailThickness, StrutData.Cleat.Lenght - (RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                tmpCS.TranslateCS(tmpVector3d)
                tmpCS.RotateCSAroundY(Math.PI / 2)
                tmpPoint1.Create(0, 0, 0)
                tmpPoint2.Create(21, 0, 0)
                tmpPoint3.Create(21, 15, 0)
                tmpPoint4.Create(0, 15, 0)
                tmpPoint1.TransformBy(tmpCS.Matrix3d)
                tmpPoint2.TransformBy(tmpCS.Matrix3d)
                tmpPoint3.TransformBy(tmpCS.Matrix3d)
                tmpPoint4.TransformBy(tmpCS.Matrix3d)
                tmpPolygon.Add(tmpPoint1)
                tmpPolygon.Add(tmpPoint2)
                tmpPolygon.Add(tmpPoint3)
                tmpPolygon.Add(tmpPoint4)
                Dim plgTop As New AugPolygon3d
                plgTop.AppendVertices(tmpPolygon)
                Dim tmpNotch As BeamMultiContourNotch = tmpLeftStrutEndCleat.addBeamMultiContourNotch(tmpRole, eBeamEnd.AS_NO_END_OF_BEAM, plgTop)
                ResultObjects.Add(tmpNotch)
            End If
            ' The ridge cleat of an eaves hanger gets no lower notch. For a dropped next rail the
            ' frame has no Y offset from rP2, and the rectangle extends 15 along -Y to face the
            ' left notch.
            If Not IsEavesHanger Then
                'Bottom
                If isNextRailDropped Then
                    tmpCS.setFrom(tmpCs3d)
                    tmpCS.Origin = rP2
                    tmpVector3d.Create(StrutData.Cleat.Offset, 0, StrutData.Cleat.Lenght - (RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                    tmpCS.TranslateCS(tmpVector3d)
                    tmpCS.RotateCSAroundY(Math.PI / 2)
                    tmpPoint1.Create(0, 0, 0)
                    tmpPoint2.Create(21, 0, 0)
                    tmpPoint3.Create(21, -15, 0)
                    tmpPoint4.Create(0, -15, 0)
                    tmpPoint1.TransformBy(tmpCS.Matrix3d)
                    tmpPoint2.TransformBy(tmpCS.Matrix3d)
                    tmpPoint3.TransformBy(tmpCS.Matrix3d)
                    tmpPoint4.TransformBy(tmpCS.Matrix3d)
                    tmpPolygon = New Point3dArray
                    tmpPolygon.Add(tmpPoint1)
                    tmpPolygon.Add(tmpPoint2)
                    tmpPolygon.Add(tmpPoint3)
                    tmpPolygon.Add(tmpPoint4)
                    Dim plgBot As New AugPolygon3d
                    plgBot.AppendVertices(tmpPolygon)
                    Dim tmpNotch As BeamMultiContourNotch = tmpRightStrutEndCleat.addBeamMultiContourNotch(tmpRole, eBeamEnd.AS_NO_END_OF_BEAM, plgBot)
                    ResultObjects.Add(tmpNotch)
                End If
            End If
        End If
        'End Straps for Eaves and Apex End Braces

        'Start Top Angle for cleat 
        If RailData.Height >= 255 Then
            tmpCS.setFrom(tmpCs3d)

            tmpCS.RotateCSAroundY(Math.PI / 2)
            tmpLeftStrutEndCleat.getRefAxisWCS(eProfRefAxis.AS_TOP_FLANGE_TOP_LEFT_VERTEX, tmpPoint3d, tmpVector3d)
            tmpCS.Origin = tmpPoint3d
            tmpPoint1.Create(0, 0, 0)
            If RailData.Height > 255 Then
                tmpPoint2.Create(0, -50, 0)
                tmpPoint3.Create(-50, 0, 0)
            Else
                tmpPoint2.Create(0, -20, 0)
                tmpPoint3.Create(-20, 0, 0)
            End If
            tmpPoint1.TransformBy(tmpCS.Matrix3d)
            tmpPoint2.TransformBy(tmpCS.Matrix3d)
            tmpPoint3.TransformBy(tmpCS.Matrix3d)
            tmpPolygon = New Point3dArray
            tmpPolygon.Add(tmpPoint1)
            tmpPolygon.Add(tmpPoint2)
            tmpPolygon.Add(tmpPoint3)
            Dim tmpPlg As New AugPolygon3d
            tmpPlg.AppendVertices(tmpPolygon)
            Dim tmpNotch As BeamMultiContourNotch = tmpLeftStrutEndCleat.addBeamMultiContourNotch(tmpRole, eBeamEnd.AS_NO_END_OF_BEAM, tmpPlg)
            ResultObjects.Add(tmpNotch)
            If Not IsEavesHanger Then
                'Bottom
                tmpCS.RotateCSAroundX(Math.PI)
                tmpRightStrutEndCleat.getRefAxisWCS(eProfRefAxis.AS_TOP_FLANGE_TOP_LEFT_VERTEX, tmpPoint3d, tmpVector3d)
                tmpPoint3d.Add(tmpVector3d)
                tmpCS.Origin = tmpPoint3d
                tmpPoint1.Create(0, 0, 0)
                If RailData.Height > 255 Then
                    tmpPoint2.Create(0, -50, 0)
                    tmpPoint3.Create(-50, 0, 0)
                Else
                    tmpPoint2.Create(0, -20, 0)
                    tmpPoint3.Create(-20, 0, 0)
                End If
                tmpPoint1.TransformBy(tmpCS.Matrix3d)
                tmpPoint2.TransformBy(tmpCS.Matrix3d)
                tmpPoint3.TransformBy(tmpCS.Matrix3d)
                tmpPolygon = New Point3dArray
                tmpPolygon.Add(tmpPoint1)
                tmpPolygon.Add(tmpPoint2)
                tmpPolygon.Add(tmpPoint3)
                Dim tmpPlg1 As New AugPolygon3d
                tmpPlg1.AppendVertices(tmpPolygon)
                Dim tmpNotch1 As BeamMultiContourNotch = tmpRightStrutEndCleat.addBeamMultiContourNotch(tmpRole, eBeamEnd.AS_NO_END_OF_BEAM, tmpPlg1)
                ResultObjects.Add(tmpNotch1)
            End If
        End If
        'End Top Angle for cleat

        tmpCleatWebThickness = tmpLeftStrutEndCleat.getProfType.getGeometricalData(eProfCommonData.AS_WEB_THICKNESS)
        tmpPoint1.setFrom(rP1)
        tmpPoint2.setFrom(rP2)
        If Not IsWide Then
            tmpVector3d.setFrom(tmpCs3d.XAxis)
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(StrutData.Cleat.Offset - tmpCleatWebThickness)
            tmpPoint1.Add(tmpVector3d)
            tmpPoint2.Add(tmpVector3d)
        End If

        ' rP1 and rP2 sit at local Z GaugeLine1 + GaugeLine2/2, so lifting them by Height -
        ' GaugeLine1 - GaugeLine2/2 puts both strut points at local Z = Height. For example, 70 +
        ' 130 = 200.
        tmpVector3d.setFrom(tmpCs3d.ZAxis)
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2))
        tmpPoint1.Add(tmpVector3d)
        tmpPoint2.Add(tmpVector3d)
        tmpCS.setFrom(tmpCs3d)
        tmpCS.RotateCSAroundZ(Math.PI / 2)
        ' The strut runs from tmpPoint2 (the next beam) to tmpPoint1 (the current rail). The
        ' shortenings below depend on this: its start is at rP2's side and its end at rP1's side.
        Dim tmpWStrut As StraightBeam
        If IsWide Then
            m_PCSRole = ConstructRole(PCSModelRoleName & "#12" & m_RailCount & m_RowCount, eClassType.AS_STRAIGHT_BEAM, False)
            EnableBeamAttributes(m_PCSRole)
            tmpWStrut = ThisJoint.CreateStraightBeam(StrutData.ClassName,
                                                  StrutData.SectionName,
                                                    m_PCSRole,
                                                  tmpPoint2,
                                                  tmpPoint1,
                                                  tmpCS)
            ' Only the wide strut gets this Y offset of 1.5; it also uses the PCS role "#12"
            ' instead of the vertical-rail role "#11".
            tmpWStrut.BeamOffsetY = 1.5
        Else
            m_VRRole = ConstructRole(VerticalRailModelRoleName & "#11" & m_RailCount & m_RowCount, eClassType.AS_STRAIGHT_BEAM, False)
            EnableBeamAttributes(m_VRRole)
            tmpWStrut = ThisJoint.CreateStraightBeam(StrutData.ClassName,
                                   StrutData.SectionName,
                                     m_VRRole,
                                   tmpPoint2,
                                   tmpPoint1,
                                   tmpCS)
        End If
        ' The reference axis comes from PointRefFactor, cast to eProfRefAxis.
        tmpWStrut.SetBeamRefAxis(CType(StrutData.PointRefFactor, eProfRefAxis))
        tmpWStrut.Material = VerticalRailMaterial
        tmpWStrut.Coating = VerticalRailCoating
        tmpWStrut.Denotation = VerticalRailName
        tmpWStrut.Note = VerticalRailOthers
        If VerticalRailCommodity <> "" Then
            tmpWStrut.ItemNumber = VerticalRailCommodity
        End If
        ' Only the strut is marked as main part here; none of the cleats created in this method
        ' is.
        tmpWStrut.IsMainPart = True
        tmpWStrut.MainPartPrefix = VerticalRailPrefix
        tmpWStrut.Assembly = LotOrPhase
        ResultObjects.Add(tmpWStrut)
        ' The end cut, at the current rail, is a plane with normal Y at the end point moved
        ' RailThickness + EndGap along +Y, plus CSRotation on a dropped rail. For example,
        ' thickness 2 and EndGap 10 give 12, or 32 with CSRotation 20.
        tmpVector3d.setFrom(tmpCs3d.YAxis)
        tmpVector3d.Normalize()
        If IsRailDropped Then
            tmpVector3d.Multiply(RailThickness + StrutData.EndGap + StrutData.CSRotation)
        Else
            tmpVector3d.Multiply(RailThickness + StrutData.EndGap)
        End If
        tmpPoint3.setFrom(tmpWStrut.EndPoint)
        tmpPoint3.Add(tmpVector3d)
        Dim tmpbPlane As New plane
        tmpbPlane.CreateFromPointAndNormal(tmpPoint3, tmpCs3d.YAxis)
        Dim tmpBeamShort As BeamShortening
        tmpBeamShort = tmpWStrut.addBeamShortening(eBeamEnd.AS_END_OF_BEAM, tmpbPlane)
        ResultObjects.Add(tmpBeamShort)

        ' The start cut moves the other way along -Y: by 2 × EndGap for the eaves hanger, EndGap +
        ' CSRotation for a dropped next rail, and EndGap otherwise. tmpPoint3 is left at this cut
        ' point and becomes the weld location below.
        tmpVector3d.setFrom(tmpCs3d.YAxis)
        tmpVector3d.Normalize()
        If IsEavesHanger Then
            tmpVector3d.Multiply(StrutData.EndGap * -2)
        ElseIf isNextRailDropped Then
            tmpVector3d.Multiply(-(StrutData.EndGap + StrutData.CSRotation))
        Else
            tmpVector3d.Multiply(-StrutData.EndGap)
        End If

        tmpPoint3.setFrom(tmpWStrut.StartPoint)
        tmpPoint3.Add(tmpVector3d)
        tmpbPlane.CreateFromPointAndNormal(tmpPoint3, tmpCs3d.YAxis)
        tmpBeamShort = tmpWStrut.addBeamShortening(eBeamEnd.AS_START_OF_BEAM, tmpbPlane)
        ResultObjects.Add(tmpBeamShort)

#End Region

        ''Side Joint Factory Assembled Stud Welds -
        If FactoryAssembledVRCleats Then
            Dim tmpPointI As New Point3d
            tmpPointI.setFrom(tmpPoint3)
            tmpObjectsArray = ThisJoint.CreateObjectsArray()
            tmpObjectsArray.Add(tmpWStrut)
            tmpObjectsArray.Add(tmpLeftStrutEndCleat)
            tmpObjectsArray.Add(tmpRightStrutEndCleat)
            Dim tmpWeld As AstSTEELAUTOMATIONLib.Weld
            tmpWeld = ThisJoint.CreateWeld(m_WeldsRole, CType(UpperWeldType, eWeldType), UpperWeldSize, tmpPointI, tmpCs3d)
            tmpWeld.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
            tmpWeld.ChangeSeamType(eWeldSeam.AS_AUXILIARY_SEAM, CType(UpperWeldType, eWeldType), CType(UpperWeldSurfaceShape, eWeldSurface), CType(UpperWeldPreparation, eWeldSeamExecType), UpperWeldSize, LowerWeldDistanceFromUpper)
            tmpWeld.ChangeSeamType(eWeldSeam.AS_CUT_SIDE_SEAM, CType(LowerWeldType, eWeldType), CType(LowerWeldSurfaceShape, eWeldSurface), CType(LowerWeldPreparation, eWeldSeamExecType), LowerWeldSize, LowerWeldDistanceFromUpper)
            tmpWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
            tmpWeld.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
            ResultObjects.Add(tmpWeld)
        End If
        'Side Joint Bolts
        tmpObjectsArray = ThisJoint.CreateObjectsArray()
        tmpObjectsArray.Add(tmpLeftStrutEndCleat)
        Dim tmpNumberOfBolts_Y As Integer = StrutData.NumberOfBolts_Y
        ' The bolt frame sits at rP1, turned a quarter turn about X. The bolts form a
        ' NumberOfBolts_X by NumberOfBolts_Y grid with pitches HolesPitch_X and GaugeLine2.
        tmpCS.setFrom(tmpCs3d)
        tmpCS.Origin = rP1
        tmpCS.RotateCSAroundX(Math.PI / 2)
        tmpPoint3.setFrom(tmpCS.Origin)
        tmpPoint3.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim tmpBoltPoint As New Point3d
        If Not m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then tmpBoltPoint.setFrom(m_StrutFixingBolts(m_RowCount, m_RailCount).cs.Origin)
        tmpBoltPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        ' m_StrutFixingBolts is a per-row, per-rail cache. The call for pair n - 1 stores its
        ' upper bolt at index n, so when this slot holds a bolt within GaugeLine2 of rP1 that bolt
        ' is reused rather than making a second set.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing OrElse Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), rP1, RailData.GaugeLine2) Then
            ' Countersunk bolts under m_CSKBoltRole are made only on the first rail when it is
            ' dropped and the flush web is Bottom or Both. The bolt and the rail are then passed
            ' to ChangeBoltHolesToCSK, and the jump skips the ordinary bolt.
            If IsRailDropped AndAlso m_RailCount = 0 Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    tmpBolt = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, _
                                                                BoltsGrade, _
                                                                      "CSK",
                                                                      StrutData.HolesPitch_X,
                                                                      RailData.GaugeLine2,
                                                                      StrutData.NumberOfBolts_X,
                                                                      tmpNumberOfBolts_Y,
                                                                      StrutData.BoltDiameter,
                                                                      tmpCS)
                    tmpBolt.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
                    tmpBolt.BoltSet = BoltsAssembly
                    tmpBolt.SetHoleTolerance(2, True)
                    ' The new bolt is cached in this pair's slot, so a later call that finds it
                    ' near rP1 reuses it.
                    m_StrutFixingBolts(m_RowCount, m_RailCount) = tmpBolt
                    tmpObjectsArray.Add(tmpConnectedBeam)
                    tmpBolt.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
                    ResultObjects.Add(tmpBolt)
                    ChangeBoltHolesToCSK(tmpBolt, tmpConnectedBeam, ThisJoint)
                    GoTo SkipSideBolts
                End If
            End If
            tmpBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, _
                                                        BoltsGrade, _
                                                              BoltsType,
                                                              StrutData.HolesPitch_X,
                                                              RailData.GaugeLine2,
                                                              StrutData.NumberOfBolts_X,
                                                              tmpNumberOfBolts_Y,
                                                              StrutData.BoltDiameter,
                                                              tmpCS)
            tmpBolt.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
            tmpBolt.BoltSet = BoltsAssembly
            tmpBolt.SetHoleTolerance(2, True)
            m_StrutFixingBolts(m_RowCount, m_RailCount) = tmpBolt
            tmpObjectsArray.Add(tmpConnectedBeam)
            tmpBolt.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
            ResultObjects.Add(tmpBolt)
        Else
            ' Only the left cleat is added to the reused bolt. Both places in this method that
            ' fill the cache already connected it to the rail its slot belongs to.
            tmpBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            tmpBolt.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)

        End If
SkipSideBolts:

        Dim tmpRole2 As Role = ConstructRole("Hole", eClassType.AS_HOLE, False)
        Dim tmpBolt1 As Bolt
        ' Eaves hanger: a pair of erection bolts Cleat.Rotation apart joins the ridge cleat and
        ' the strut. The frame is 60 along -Y from rP2 at the cleat's bolt height. The cleat's
        ' holes are then turned into slots of length 60 + diameter + 2 (74 for diameter 12).
        If IsEavesHanger Then
            tmpCS.setFrom(tmpCs3d)
            tmpCS.Origin = rP2
            tmpVector3d.Create(StrutData.Cleat.Offset,
                                  -60,
                                  RailData.Height - RailData.GaugeLine1 - (RailData.GaugeLine2 / 2) - _
                                  StrutData.Cleat.CSRotation - (StrutData.Cleat.Rotation / 2))
            tmpCS.TranslateCS(tmpVector3d)
            tmpCS.RotateCSAroundY(Math.PI / 2)

            tmpBolt1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, _
                                                              BoltsGrade, _
                                                              BoltsType,
                                                              StrutData.Cleat.Rotation,
                                                              0,
                                                              2,
                                                              1,
                                                              StrutData.BoltDiameter,
                                                              tmpCS)
            ' These are erection bolts; the bolts into the eaves beam below are shop bolts.
            tmpBolt1.AssemblyLocation = eAssembleLocation.AS_ERECTION_ASSEMBLY
            tmpBolt1.BoltSet = BoltsAssembly
            tmpBolt1.SetHoleTolerance(2, True)
            tmpObjectsArray = ThisJoint.CreateObjectsArray()
            tmpObjectsArray.Add(tmpRightStrutEndCleat)
            tmpObjectsArray.Add(tmpWStrut)
            tmpBolt1.Connect(tmpObjectsArray, eAssembleLocation.AS_ERECTION_ASSEMBLY)
            ResultObjects.Add(tmpBolt1)
            Dim tmpBoltHoleDefinition As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()
            tmpBoltHoleDefinition.HoleType = eHoleType.AS_SLOT_CR
            tmpBoltHoleDefinition.HoleSlotLength = 60 + StrutData.BoltDiameter + 2
            tmpBoltHoleDefinition.HoleDirection = eAxisDirection.AS_XAXIS_ANGLE_DIR
            tmpBolt1.ChangeHole(tmpRightStrutEndCleat, tmpBoltHoleDefinition)
            ' Two single shop bolts fix the ridge cleat to the eaves beam. They sit at Height -
            ' GaugeLine1 - GaugeLine2/2 - EavesBeamGaugeLine3 along Z from rP2 and are 50 apart
            ' along the frame's -X. Only the first is kept per row in m_EavesHangerBolt.
            tmpCS.setFrom(tmpCs3d)
            tmpCS.Origin = rP2
            tmpVector3d.Create(0, 0, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - _
                                                        EavesBraceData.EavesBeamGaugeLine3)
            tmpCS.TranslateCS(tmpVector3d)
            tmpCS.RotateCSAroundX(-Math.PI / 2)

            Dim tmpBolt2 As Bolt
            tmpBolt2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, _
                                                              BoltsGrade, _
                                                              BoltsType,
                                                              0,
                                                              0,
                                                              1,
                                                              1,
                                                              StrutData.BoltDiameter,
                                                              tmpCS)
            tmpBolt2.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
            tmpBolt2.BoltSet = BoltsAssembly
            tmpBolt2.SetHoleTolerance(2, True)
            tmpObjectsArray = ThisJoint.CreateObjectsArray()
            tmpObjectsArray.Add(tmpRightStrutEndCleat)
            tmpObjectsArray.Add(tmpNextConnectedBeam)
            tmpBolt2.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
            ResultObjects.Add(tmpBolt2)
            m_EavesHangerBolt(m_RowCount) = tmpBolt2
            tmpVector3d.Create(-50, 0, 0)
            tmpCS.TranslateCS(tmpVector3d)

            Dim tmpBolt3 As Bolt
            tmpBolt3 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, _
                                                              BoltsGrade, _
                                                              BoltsType,
                                                              0,
                                                              0,
                                                              1,
                                                              1,
                                                              StrutData.BoltDiameter,
                                                              tmpCS)
            tmpBolt3.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
            tmpBolt3.BoltSet = BoltsAssembly
            tmpBolt3.SetHoleTolerance(2, True)
            tmpBolt3.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
            ResultObjects.Add(tmpBolt3)
            ' Moving back 25 puts the frame midway between the two bolts; it then goes 61 along -Z
            ' of the rail frame. A 2 by 1 pattern of holes 50 apart, each diameter + 2, is cut
            ' into the ridge cleat there.
            tmpVector3d.Create(25, 0, 0)
            tmpCS.TranslateCS(tmpVector3d)
            tmpVector3d.setFrom(tmpCs3d.ZAxis)
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(-61)
            tmpPoint3.setFrom(tmpCS.Origin)
            tmpPoint3.Add(tmpVector3d)
            tmpCS.Origin = tmpPoint3
            Dim tmpHolePattern2 As AstSTEELAUTOMATIONLib.Hole

            tmpHolePattern2 = tmpRightStrutEndCleat.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_NO_END_OF_BEAM, tmpCS)
            tmpHolePattern2.SetRectangularArrangerInfo(50, 0, 2, 1)
            ResultObjects.Add(tmpHolePattern2)
        Else
            ' The upper side joint sits at rP2. On the last pair with a dropped next rail and a
            ' Top or Both flush web, countersunk bolts are made with the frame turned a negative
            ' quarter turn about X. Otherwise ordinary bolts use a positive quarter turn. Either
            ' kind is cached at m_RailCount + 1 for the next call to reuse.
            tmpCS.setFrom(tmpCs3d)
            tmpCS.Origin = rP2
            tmpNumberOfBolts_Y = StrutData.NumberOfBolts_Y
            If isNextRailDropped AndAlso m_RailCount = (NumberOfRails - 2) Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    tmpCS.RotateCSAroundX(-Math.PI / 2)
                    tmpBolt1 = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, _
                                                                BoltsGrade, _
                                                                      "CSK",
                                                                      StrutData.HolesPitch_X,
                                                                      RailData.GaugeLine2,
                                                                      StrutData.NumberOfBolts_X,
                                                                      tmpNumberOfBolts_Y,
                                                                      StrutData.BoltDiameter,
                                                                      tmpCS)
                    tmpBolt1.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
                    tmpBolt1.BoltSet = BoltsAssembly
                    tmpBolt1.SetHoleTolerance(2, True)
                    tmpObjectsArray = ThisJoint.CreateObjectsArray()
                    tmpObjectsArray.Add(tmpRightStrutEndCleat)
                    tmpObjectsArray.Add(tmpNextConnectedBeam)
                    m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = tmpBolt1
                    tmpBolt1.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
                    ResultObjects.Add(tmpBolt1)
                    ChangeBoltHolesToCSK(tmpBolt1, tmpNextConnectedBeam, ThisJoint)
                    GoTo SkipIt1
                End If
            End If
            tmpCS.RotateCSAroundX(Math.PI / 2)
            tmpBolt1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, _
                                                        BoltsGrade, _
                                                              BoltsType,
                                                              StrutData.HolesPitch_X,
                                                              RailData.GaugeLine2,
                                                              StrutData.NumberOfBolts_X,
                                                              tmpNumberOfBolts_Y,
                                                              StrutData.BoltDiameter,
                                                              tmpCS)
            tmpBolt1.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
            tmpBolt1.BoltSet = BoltsAssembly
            tmpBolt1.SetHoleTolerance(2, True)
            tmpObjectsArray = ThisJoint.CreateObjectsArray()
            tmpObjectsArray.Add(tmpRightStrutEndCleat)
            tmpObjectsArray.Add(tmpNextConnectedBeam)
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = tmpBolt1
            tmpBolt1.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
            ResultObjects.Add(tmpBolt1)

        End If
SkipIt1:
        ' Strut-to-left-cleat fixing frame: rP1 moved RailThickness + StrutData.Offset along Y
        ' (plus CSRotation on a dropped rail), Cleat.Offset along X, and Height - GaugeLine1 -
        ' GaugeLine2/2 - Cleat.CSRotation - Cleat.Rotation/2 along Z. It is then turned a quarter
        ' turn about Y, and its two positions lie Cleat.Rotation apart.
        tmpCS.setFrom(tmpCs3d)
        tmpVector3d.setFrom(tmpCs3d.YAxis)
        tmpVector3d.Normalize()
        If IsRailDropped Then
            tmpVector3d.Multiply(RailThickness + StrutData.Offset + StrutData.CSRotation)
        Else
            tmpVector3d.Multiply(RailThickness + StrutData.Offset)
        End If
        tmpPoint3.setFrom(rP1)
        tmpPoint3.Add(tmpVector3d)

        tmpVector3d.setFrom(tmpCs3d.XAxis)
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(StrutData.Cleat.Offset)
        tmpPoint3.Add(tmpVector3d)

        tmpVector3d.setFrom(tmpCs3d.ZAxis)
        tmpVector3d.Normalize()
        tmpVector3d.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 -
                                                 StrutData.Cleat.CSRotation - (StrutData.Cleat.Rotation / 2))
        tmpPoint3.Add(tmpVector3d)
        tmpCS.Origin = tmpPoint3

        tmpCS.RotateCSAroundY(Math.PI / 2)
        Dim tmpHolePattern1 As AstSTEELAUTOMATIONLib.Hole
        ' With factory-assembled (welded) cleats only matching holes go into the strut's start
        ' end. Otherwise a 2 by 1 shop bolt joins the left cleat and the strut.
        If FactoryAssembledVRCleats Then
            tmpHolePattern1 = tmpWStrut.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
            tmpHolePattern1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
            ResultObjects.Add(tmpHolePattern1)
        Else

            tmpBolt1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, _
                                                        BoltsGrade, _
                                                              BoltsType,
                                                              StrutData.Cleat.Rotation,
                                                              0,
                                                              2,
                                                              1,
                                                              StrutData.BoltDiameter,
                                                              tmpCS)
            tmpBolt1.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
            tmpBolt1.BoltSet = BoltsAssembly
            tmpBolt1.SetHoleTolerance(2, True)
            tmpObjectsArray = ThisJoint.CreateObjectsArray()
            tmpObjectsArray.Add(tmpLeftStrutEndCleat)
            tmpObjectsArray.Add(tmpWStrut)
            tmpBolt1.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
            ResultObjects.Add(tmpBolt1)
        End If

        ' These are extra holes in the left cleat. Without factory assembly, a dropped rail moves
        ' the frame back CSRotation along -Y, to RailThickness + Offset from rP1, where the
        ' undropped fixing would sit. With factory assembly it moves back CSRotation/2, and a 2 by
        ' 2 pattern with CSRotation between rows is cut.
        If IsRailDropped Then
            tmpVector3d.setFrom(tmpCs3d.YAxis)
            tmpVector3d.Normalize()
            If FactoryAssembledVRCleats Then
                tmpVector3d.Multiply(StrutData.CSRotation / -2)
                tmpPoint3.setFrom(tmpCS.Origin)
                tmpPoint3.Add(tmpVector3d)
                tmpCS.Origin = tmpPoint3

                tmpHolePattern1 = tmpLeftStrutEndCleat.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
                tmpHolePattern1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)
                ResultObjects.Add(tmpHolePattern1)
            Else
                tmpVector3d.Multiply(-StrutData.CSRotation)
                tmpPoint3.setFrom(tmpCS.Origin)
                tmpPoint3.Add(tmpVector3d)
                tmpCS.Origin = tmpPoint3
                tmpHolePattern1 = tmpLeftStrutEndCleat.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
                tmpHolePattern1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                ResultObjects.Add(tmpHolePattern1)

            End If
        Else
            ' On an undropped rail only factory assembly adds holes here; with bolted cleats
            ' nothing extra is cut.
            If FactoryAssembledVRCleats Then
                tmpHolePattern1 = tmpLeftStrutEndCleat.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
                tmpHolePattern1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                ResultObjects.Add(tmpHolePattern1)
            End If

        End If

        'End Right Side Strut Strut - Rafter
        If IsEavesHanger = False Then
            tmpPoint3.setFrom(rP2)
            tmpVector3d.setFrom(tmpCs3d.YAxis)
            tmpVector3d.Normalize()
            If isNextRailDropped Then
                tmpVector3d.Multiply(-(StrutData.Offset + StrutData.CSRotation))
            Else
                tmpVector3d.Multiply(-StrutData.Offset)
            End If
            tmpPoint3.Add(tmpVector3d)

            tmpVector3d.setFrom(tmpCs3d.XAxis)
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(StrutData.Cleat.Offset)
            tmpPoint3.Add(tmpVector3d)

            tmpVector3d.setFrom(tmpCs3d.ZAxis)
            tmpVector3d.Normalize()
            tmpVector3d.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 -
                                                  StrutData.Cleat.CSRotation - (StrutData.Cleat.Rotation / 2))
            tmpPoint3.Add(tmpVector3d)

            tmpCS.Origin = tmpPoint3
            If FactoryAssembledVRCleats Then
                Dim tmpHolePattern3 As AstSTEELAUTOMATIONLib.Hole
                tmpHolePattern3 = tmpWStrut.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
                tmpHolePattern3.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                ResultObjects.Add(tmpHolePattern3)
            Else
                Dim tmpBolt4 As Bolt
                tmpBolt4 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, _
                                                            BoltsGrade, _
                                                                  BoltsType,
                                                                  StrutData.Cleat.Rotation,
                                                                  0,
                                                                  2,
                                                                  1,
                                                                  StrutData.BoltDiameter,
                                                                  tmpCS)
                tmpBolt4.AssemblyLocation = eAssembleLocation.AS_SHOP_ASSEMBLY
                tmpBolt4.BoltSet = BoltsAssembly
                tmpBolt4.SetHoleTolerance(2, True)
                tmpObjectsArray = ThisJoint.CreateObjectsArray()
                tmpObjectsArray.Add(tmpRightStrutEndCleat)
                tmpObjectsArray.Add(tmpWStrut)
                tmpBolt4.Connect(tmpObjectsArray, eAssembleLocation.AS_SHOP_ASSEMBLY)
                ResultObjects.Add(tmpBolt4)
            End If
            ' This mirrors the left cleat's extra holes but shifts along +Y: CSRotation/2 with a 2
            ' by 2 pattern under factory assembly, and CSRotation with 2 by 1 otherwise.
            If isNextRailDropped Then
                tmpVector3d.setFrom(tmpCs3d.YAxis)
                tmpVector3d.Normalize()
                If FactoryAssembledVRCleats Then
                    tmpVector3d.Multiply(StrutData.CSRotation / 2)
                    tmpPoint3.setFrom(tmpCS.Origin)
                    tmpPoint3.Add(tmpVector3d)
                    tmpCS.Origin = tmpPoint3
                    tmpHolePattern = tmpRightStrutEndCleat.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
                    tmpHolePattern.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)
                Else
                    tmpVector3d.Multiply(StrutData.CSRotation)
                    tmpPoint3.setFrom(tmpCS.Origin)
                    tmpPoint3.Add(tmpVector3d)
                    tmpCS.Origin = tmpPoint3
                    tmpHolePattern = tmpRightStrutEndCleat.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
                    tmpHolePattern.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                End If
            Else
                If FactoryAssembledVRCleats Then
                    tmpHolePattern = tmpRightStrutEndCleat.CreateHolePattern(tmpRole2, eHoleType.AS_ROUND_HOLE, ePatternArranger.AS_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, eBeamEnd.AS_START_OF_BEAM, tmpCS)
                    tmpHolePattern.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                End If

            End If

            ' tmpHolePattern is never assigned when the next rail is undropped and the cleats are
            ' bolted, so it is added only when a branch above created it.
            If Not tmpHolePattern Is Nothing Then ResultObjects.Add(tmpHolePattern)
        End If
    End Sub
End Class
