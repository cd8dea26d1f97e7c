' Builds one vertical rail between the side rail at m_RailCount and the next member, which is
' either the next side rail or the eaves beam. Along with the rail it creates end cleats or fin
' plates, fin notches, bevels, end shortenings, bolts, holes and an optional weld, and adds the
' objects it creates to m_ResultObjects. A local frame SideCS is placed SettingOut along the
' system X axis, and one ray along its Y axis is intersected with both members to give the end
' points SL and ER. CheckRailFlange decides whether each end needs a gap; those flags, together
' with the fixing method, handing and eaves options, steer every later offset. m_RailCount selects
' the members and the slots of m_StrutFixingBolts, a bolt cache shared across calls, and the role
' fields are overwritten on every call.
Option Strict Off
Option Explicit On

Imports System.Math

Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib
Imports System.Drawing.Design

Partial Public Class UltraVRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' SettingOut places the rail along the system X axis. IsWide switches to the PCS role, a
    ''' BeamOffsetY of 1.5 and no sideways shift of the rail axis. IsEavesHanger makes m_EavesBeam
    ''' the second member and swaps in ridge cleats, slotted web bolts and flange bolts at that end.
    ''' m_SideRails must hold an item at m_RailCount and, unless IsEavesHanger is set, also at
    ''' m_RailCount + 1. m_StrutFixingBolts must be indexable at the same positions.
    ''' </summary>
    Private Sub CreateUltraVerticalRail(ByVal SettingOut As Double,
                                        ByVal StrutData As ColdRolledStrut,
                                        Optional ByVal IsWide As Boolean = False,
                                        Optional ByVal IsEavesHanger As Boolean = False)

        Dim SideCS As New CS3d
        Dim TransVect As New Vector3d
        Dim OriginPnt As New Point3d


        ' SideCS starts as a copy of the system frame. Its origin is moved SettingOut along the
        ' unit X axis and it is then translated by (0, 0, -Height / 2). Points later built in
        ' SideCS local coordinates, such as the projection start below, therefore take their Z
        ' from this lowered origin.
        SideCS.setFrom(m_SystemCS)
        TransVect.setFrom(SideCS.XAxis)
        TransVect.Normalize()
        TransVect.Multiply(SettingOut)
        OriginPnt.setFrom(SideCS.Origin)
        OriginPnt.Add(TransVect)
        SideCS.Origin = OriginPnt
        TransVect.Create(0, 0, m_RailData.Height / -2)
        SideCS.TranslateCS(TransVect)

        Dim SL As New Point3d
        Dim ER As New Point3d
        Dim Rail As StraightBeam
        Dim OtherRail As StraightBeam

        ' Rail is the first member and owns cache slot m_RailCount. Its end of the vertical rail
        ' is SL throughout the method.
        Rail = m_SideRails.Item(m_RailCount)

        ' An eaves hanger projects at GaugeLine1 + GaugeLine2 and pairs Rail with m_EavesBeam;
        ' otherwise the projection runs at GaugeLine1 + GaugeLine2 / 2 against the next side rail.
        ' The Y of -999999 starts the ray far behind both members, so a forward search along Y can
        ' meet them.
        If IsEavesHanger = True Then
            OtherRail = m_EavesBeam
            SL.Create(0, -999999, m_RailData.GaugeLine1 + m_RailData.GaugeLine2)
        Else
            OtherRail = m_SideRails.Item(m_RailCount + 1)
            SL.Create(0, -999999, m_RailData.GaugeLine1 + (m_RailData.GaugeLine2 / 2))
        End If


        ' SL was built in SideCS local coordinates, and this moves it into world coordinates so it
        ' can serve as the ray origin.
        SL.TransformBy(SideCS.Matrix3d)


        ' Both members are tested against this one axis, so both intersection points lie on a
        ' single line parallel to SideCS Y and differ only in their Y position.
        Dim ProjectionAxis As New Axis
        ProjectionAxis.Direction.setFrom(SideCS.YAxis)
        ProjectionAxis.Origin.setFrom(SL)


        Dim IsIntersect As Boolean = False

        'Temporary intersection point
        Dim SecondIntersectionPnt As New Point3d


        ' IntersectWithBeam writes the hit into SecondIntersectionPnt. If there is no hit, the
        ' rule is cancelled before this call has created anything.
        If VRatColumnFixingMethod = "RailCleat" Then
            IsIntersect = ProjectionAxis.IntersectWithBeam(Rail, SecondIntersectionPnt, eBodyContext.eNormal, True, False)
        Else
            IsIntersect = ProjectionAxis.IntersectWithBeam(Rail, SecondIntersectionPnt, eBodyContext.eNormal, True, False)
        End If


        If IsIntersect = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If


        ' SL must be copied out now because the second intersection below reuses
        ' SecondIntersectionPnt and would overwrite this hit.
        SL.setFrom(SecondIntersectionPnt)


        If VRatColumnFixingMethod = "RailCleat" Then
            IsIntersect = ProjectionAxis.IntersectWithBeam(OtherRail, SecondIntersectionPnt, eBodyContext.eNormal, True, False)
        Else
            IsIntersect = ProjectionAxis.IntersectWithBeam(OtherRail, SecondIntersectionPnt, eBodyContext.eNormal, True, False)
        End If


        If IsIntersect = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        ' ER is the hit on OtherRail. From here on, SL and ER are the two ends every later cleat,
        ' shortening and bolt is measured from.
        ER.setFrom(SecondIntersectionPnt)


        ' Eaves only: both ends are lowered by GaugeLine2 / 2, which cancels the extra half gauge
        ' used for the projection. Example: GaugeLine1 40 and GaugeLine2 60 project at Z 100 and
        ' leave both ends at Z 70, the level an ordinary rail pair uses directly.
        If IsEavesHanger = True Then
            TransVect.setFrom(SideCS.ZAxis)
            TransVect.Normalize()
            TransVect.Multiply(m_RailData.GaugeLine2 / -2)

            SL.Add(TransVect)

            ER.Add(TransVect)
        End If

        ' The two flags start with opposite defaults. IsGapNeeded becomes True only when its
        ' flange check fails. IsOtherGapNeeded becomes False when its check passes or when the
        ' second member is the eaves beam.
        Dim IsGapNeeded As Boolean = False
        Dim IsOtherGapNeeded As Boolean = True

        ' Both checks pass a depth of Height - GaugeLine1 - GaugeLine2 / 2 - 3 and a value of 3.
        ' Example: Height 200, GaugeLine1 40 and GaugeLine2 60 give 127. The Rail check receives
        ' ER and the OtherRail check receives SL, so each member is tested with the opposite end
        ' point.
        If Not CheckRailFlange(SideCS, Rail, ER, m_RailData.Height _
            - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - 3, 3) Then
            IsGapNeeded = True
        End If

        If IsEavesHanger = True Then
            'No beam in the other side
            IsOtherGapNeeded = False
        ElseIf CheckRailFlange(SideCS, OtherRail, SL, m_RailData.Height _
            - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - 3, 3) Then
            IsOtherGapNeeded = False
        End If

        ' Both thicknesses are looked up on every call, whether or not a gap is used. They are the
        ' Y distances that end points, dropped cleats, notches, holes and shortening planes are
        ' pushed by.
        Dim GapThickness As Double = SideAntiSagBase2.GetRailThickness(Rail, m_ManufacturerName)
        Dim OtherGapThickness As Double = SideAntiSagBase2.GetRailThickness(OtherRail, m_ManufacturerName)

        ' The two ends are treated asymmetrically. SL is pushed +Y by GapThickness when no gap is
        ' needed, whereas ER is pushed +Y by OtherGapThickness only when a gap is needed. In the
        ' gapped SL case, later steps add GapThickness explicitly instead.
        If IsGapNeeded = False Then
            TransVect.setFrom(SideCS.YAxis)
            TransVect.Multiply(GapThickness)
            SL.Add(TransVect)
        End If

        If IsOtherGapNeeded = True Then
            TransVect.setFrom(SideCS.YAxis)
            TransVect.Multiply(OtherGapThickness)
            ER.Add(TransVect)
        End If

        Dim SLCleatThickness As Double
        Dim ERCleatThickness As Double
        Dim CleatOverLap As Double
        Dim ERISFinPlate As Boolean
        Dim SLISFinPlate As Boolean

        ' Cleat thicknesses are resolved only for RailCleat, from the bolt already cached in each
        ' member's slot, which may still be Nothing on first use, and from that end point.
        ' Otherwise, or at an eaves end for ERCleatThickness, they keep the Double default of 0.
        If VRatColumnFixingMethod = "RailCleat" Then

            SLCleatThickness = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount), SL, ERISFinPlate, SLISFinPlate, CleatOverLap)

            If IsEavesHanger = False Then
                ERCleatThickness = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount + 1), ER, ERISFinPlate, SLISFinPlate, CleatOverLap)
            End If
        End If

        ' TopLeft and TopRight become the end-cleat axis on the SL member. The construction starts
        ' at SL, adds GapThickness in Y when a gap is needed, shifts by Cleat.Offset in X, then
        ' rises along Z.
        Dim TopLeft As New Point3d
        Dim TopRight As New Point3d

        TopLeft.setFrom(SL)

        If IsGapNeeded = True Then
            TransVect.setFrom(SideCS.YAxis)
            TransVect.Normalize()
            TransVect.Multiply(GapThickness)
            TopLeft.Add(TransVect)
        End If

        TransVect.setFrom(SideCS.XAxis)
        TransVect.Normalize()
        ' VRatColumnChangeHanding decides the sign of every Cleat.Offset shift in this method:
        ' positive X when set, negative X when clear. The rail, bolts and holes all follow the
        ' same convention, so they stay in line.
        If VRatColumnChangeHanding = True Then
            TransVect.Multiply(StrutData.Cleat.Offset)
        Else
            TransVect.Multiply(-StrutData.Cleat.Offset)
        End If
        TopLeft.Add(TransVect)

        TransVect.setFrom(SideCS.ZAxis)
        TransVect.Normalize()
        ' Example: Cleat.Lenght 100, GaugeLine2 60 and BoltCSRotation 20 put TopLeft 50 above SL.
        ' The next step puts TopRight 50 below SL, so the cleat spans Cleat.Lenght across SL's
        ' level.
        TransVect.Multiply(StrutData.Cleat.Lenght - (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
        TopLeft.Add(TransVect)

        TopRight.setFrom(TopLeft)

        ' TransVect still carries the Z direction just used. After renormalising, TopRight lies one
        ' Cleat.Lenght back from TopLeft along that line.
        TransVect.Normalize()
        TransVect.Multiply(StrutData.Cleat.Lenght * -1)
        TopRight.Add(TransVect)
        Dim CleatsCS As New CS3d

        ' The end cleat's orientation is SideCS turned a quarter turn about Y and then a negative
        ' quarter turn about X. CleatsCS is reused later for other members, usually after being
        ' reseeded from SideCS.
        CleatsCS.setFrom(SideCS)
        CleatsCS.RotateCSAroundY(PI / 2)
        CleatsCS.RotateCSAroundX(-PI / 2)

        ' The end-cleat roles append "#7" or "#8" and the rail index; for example, m_RailCount 3
        ' gives "#73" and "#83". Handing picks which of the two the end cleat gets.
        m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#7" & m_RailCount, eClassType.BeamRole, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)

        m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#8" & m_RailCount, eClassType.BeamRole, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)

        Dim EndCleatBeam As StraightBeam

        ' Only RailCleat creates an end cleat; for any other method EndCleatBeam stays Nothing.
        ' That is why the later cleat-only steps repeat the same method test and RailProfileDepth
        ' falls back to 0.
        If VRatColumnFixingMethod = "RailCleat" Then


            ' A gapped end uses the dropped-cleat section at the unshifted points. Otherwise the
            ' normal cleat section is moved SLCleatThickness along Y. Handing swaps both the role
            ' (right versus left) and which point becomes the beam start.
            If IsGapNeeded = True Then
                If VRatColumnChangeHanding = True Then
                    EndCleatBeam = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                                                                StrutData.DroppedCleatSectionName,
                                                                m_RightStrutEndCleatRole, TopRight,
                                                                TopLeft, CleatsCS)
                Else
                    EndCleatBeam = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                                                                StrutData.DroppedCleatSectionName,
                                                                m_LeftStrutEndCleatRole, TopLeft,
                                                                TopRight, CleatsCS)
                End If

            Else
                TransVect.setFrom(SideCS.YAxis)
                TransVect.Normalize()
                TransVect.Multiply(SLCleatThickness)
                TopLeft.Add(TransVect)
                TopRight.Add(TransVect)
                If VRatColumnChangeHanding = True Then
                    EndCleatBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                                                StrutData.Cleat.SectionName,
                                                                m_RightStrutEndCleatRole, TopRight,
                                                                TopLeft, CleatsCS)
                Else
                    EndCleatBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                                                StrutData.Cleat.SectionName,
                                                                m_LeftStrutEndCleatRole, TopLeft,
                                                                TopRight, CleatsCS)
                End If
            End If

            EndCleatBeam.SetBeamRefAxis(eProfRefAxis.eCenter_CenterOfProfile)
            EndCleatBeam.Material = EndCleatMaterial
            EndCleatBeam.Coating = EndCleatCoating
            EndCleatBeam.Denotation = EndCleatName
            EndCleatBeam.Note = EndCleatOthers
            ' ItemNumber is written only when a commodity text is set, so an empty
            ' EndCleatCommodity leaves the value the beam was created with.
            If EndCleatCommodity <> "" Then
                EndCleatBeam.ItemNumber = EndCleatCommodity
            End If

            m_ResultObjects.Add(EndCleatBeam)
        End If

        ' The second role pair repeats the index: m_RailCount 3 gives "#733" and "#833". This
        ' keeps the cleat at the second member distinct from the end cleat's "#73" and "#83"
        ' within one call.
        m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#7" & m_RailCount & m_RailCount, eClassType.BeamRole, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)

        m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#8" & m_RailCount & m_RailCount, eClassType.BeamRole, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)

        Dim OtherCleat As StraightBeam
        Dim CleatPlane As New plane

        ' At an eaves hanger a ridge cleat is built from ER. It is raised Height - GaugeLine1 -
        ' GaugeLine2 / 2 - Cleat.CSRotation + 30, then runs back 30 + Cleat.Rotation + 30. The
        ' cleat therefore overhangs 30 at each end of a span equal to the WebsEndBolt pitch.
        ' Example: Cleat.Rotation 50 gives a cleat 110 long.
        If IsEavesHanger = True Then
            If VRatColumnFixingMethod = "RailCleat" Then

                TopLeft.setFrom(ER)

                TransVect.setFrom(SideCS.XAxis)
                TransVect.Normalize()
                If VRatColumnChangeHanding = True Then
                    TransVect.Multiply(StrutData.Cleat.Offset)
                Else
                    TransVect.Multiply(-StrutData.Cleat.Offset)
                End If
                TopLeft.Add(TransVect)

                TransVect.setFrom(SideCS.ZAxis)
                TransVect.Normalize()
                TransVect.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation + 30)
                TopLeft.Add(TransVect)

                TopRight.setFrom(TopLeft)

                TransVect.Normalize()
                TransVect.Multiply(-30 - StrutData.Cleat.Rotation - 30)
                TopRight.Add(TransVect)

                CleatsCS.setFrom(SideCS)
                ' The second cleat is SideCS turned a negative quarter turn about Z, not the
                ' Y-then-X rotation used for the end cleat.
                CleatsCS.RotateCSAroundZ(-PI / 2)

                ' The pairing is the reverse of the end cleat: handing here pairs the right role
                ' with TopLeft as start.
                If VRatColumnChangeHanding = True Then
                    OtherCleat = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName,
                                                              StrutData.RidgeCleatSectionName,
                                                              m_RightStrutEndCleatRole, TopLeft,
                                                              TopRight, CleatsCS)
                Else
                    OtherCleat = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName,
                                                              StrutData.RidgeCleatSectionName,
                                                              m_LeftStrutEndCleatRole, TopRight,
                                                              TopLeft, CleatsCS)
                End If
                OtherCleat.SetBeamRefAxis(eProfRefAxis.eCenter_CenterOfProfile)
                OtherCleat.Material = EndCleatMaterial
                OtherCleat.Coating = EndCleatCoating
                OtherCleat.Denotation = EndCleatName
                OtherCleat.Note = EndCleatOthers
                If EndCleatCommodity <> "" Then
                    OtherCleat.ItemNumber = EndCleatCommodity
                End If

                m_ResultObjects.Add(OtherCleat)
            End If
        Else
            ' The non-eaves upper cleat reuses the end cleat's points, which carry its X offset
            ' and Z span. They are projected onto the plane through ER normal to SideCS Y. Because
            ' the projection runs along that normal, any SLCleatThickness push is discarded and
            ' the cleat lands on ER's Y position. TopLeft and TopRight must not change between the
            ' end cleat and this step, or the two cleats would no longer line up.
            If VRatColumnFixingMethod = "RailCleat" Then

                CleatPlane.CreateFromPointAndNormal(ER, SideCS.YAxis)
                TopLeft.orthoProject(CleatPlane)
                TopRight.orthoProject(CleatPlane)

                CleatsCS.setFrom(SideCS)
                CleatsCS.RotateCSAroundZ(-PI / 2)

                ' The push is the mirror of the SL side but negative: -OtherGapThickness with the
                ' dropped section, or -ERCleatThickness with the normal section.
                If IsOtherGapNeeded = True Then
                    TransVect.setFrom(SideCS.YAxis)
                    TransVect.Normalize()
                    TransVect.Multiply(-OtherGapThickness)
                    TopLeft.Add(TransVect)
                    TopRight.Add(TransVect)

                    If VRatColumnChangeHanding = True Then
                        OtherCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                                                                  StrutData.DroppedCleatSectionName,
                                                                  m_RightStrutEndCleatRole, TopLeft,
                                                                  TopRight, CleatsCS)
                    Else
                        OtherCleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName,
                                                                  StrutData.DroppedCleatSectionName,
                                                                  m_LeftStrutEndCleatRole, TopRight,
                                                                  TopLeft, CleatsCS)
                    End If
                Else

                    TransVect.setFrom(SideCS.YAxis)
                    TransVect.Normalize()
                    TransVect.Multiply(-ERCleatThickness)
                    TopLeft.Add(TransVect)
                    TopRight.Add(TransVect)
                    If VRatColumnChangeHanding = True Then
                        OtherCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                                                  StrutData.Cleat.SectionName,
                                                                  m_RightStrutEndCleatRole, TopLeft,
                                                                  TopRight, CleatsCS)
                    Else
                        OtherCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName,
                                                                  StrutData.Cleat.SectionName,
                                                                  m_LeftStrutEndCleatRole, TopRight,
                                                                  TopLeft, CleatsCS)
                    End If
                End If
                OtherCleat.SetBeamRefAxis(eProfRefAxis.eCenter_CenterOfProfile)
                OtherCleat.Material = EndCleatMaterial
                OtherCleat.Coating = EndCleatCoating
                OtherCleat.Denotation = EndCleatName
                OtherCleat.Note = EndCleatOthers
                If EndCleatCommodity <> "" Then
                    OtherCleat.ItemNumber = EndCleatCommodity
                End If

                m_ResultObjects.Add(OtherCleat)
            End If
        End If

        Dim PCSPnt1 As New Point3d
        Dim PCSPnt2 As New Point3d
        Dim PCSPnt3 As New Point3d
        Dim PCSPnt4 As New Point3d
        Dim PointsCollection As New Point3dArray
        Dim ModelRole_NV As Role


        ' This one "Not_Visible" polygon role is shared by every fin notch and bevel cut in this
        ' call.
        ModelRole_NV = ConstructionHelpers.ConstructRole("Not_Visible", eClassType.AugmentedPolygonRole, False)

        Dim RailProfileDepth As Double
        Dim VerticalR As StraightBeam
        Dim NotchPoint As Point3d
        Dim PCSShort As BeamShortening
        Dim OtherPoint As Point3d
        Dim OtherShort As BeamShortening
        Dim PCSPolygon As AugPolygon3d
        Dim PCSNotch As BeamMultiContourNotch
        Dim OtherPolygon As AugPolygon3d
        Dim OtherNotch As BeamMultiContourNotch
        ' Fin notches are cut only when SagBarPositionFac is positive and the method is RailCleat,
        ' and only on a gapped cleat. The frame origin repeats the TopLeft construction in one
        ' vector: the handed Cleat.Offset, GapThickness, and Cleat.Lenght - GaugeLine2 / 2 -
        ' BoltCSRotation. A 21 by 15 rectangle is then cut there.
        If StrutData.SagBarPositionFac > 0 Then 'Fins in rail
            If VRatColumnFixingMethod = "RailCleat" Then

                If IsGapNeeded = True Then

                    CleatsCS.setFrom(SideCS)
                    CleatsCS.Origin = SL
                    TransVect.Create(If(VRatColumnChangeHanding, 1, -1) * StrutData.Cleat.Offset, GapThickness, _
                            StrutData.Cleat.Lenght - (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                    CleatsCS.TranslateCS(TransVect)
                    CleatsCS.RotateCSAroundY(PI / 2)

                    PCSPnt1.Create(0, 0, 0)
                    PCSPnt2.Create(21, 0, 0)
                    PCSPnt3.Create(21, 15, 0)
                    PCSPnt4.Create(0, 15, 0)

                    PCSPnt1.TransformBy(CleatsCS.Matrix3d)
                    PCSPnt2.TransformBy(CleatsCS.Matrix3d)
                    PCSPnt3.TransformBy(CleatsCS.Matrix3d)
                    PCSPnt4.TransformBy(CleatsCS.Matrix3d)

                    PointsCollection = New Point3dArray
                    PointsCollection.Add(PCSPnt1)
                    PointsCollection.Add(PCSPnt2)
                    PointsCollection.Add(PCSPnt3)
                    PointsCollection.Add(PCSPnt4)
                    PCSPolygon = New AugPolygon3d
                    PCSPolygon.AppendVertices(PointsCollection)
                    ' eNoExtremity makes the cut a free contour on the cleat rather than one tied
                    ' to either beam end.
                    PCSNotch = EndCleatBeam.addBeamMultiContourNotch(ModelRole_NV, eBeamEnd.eNoExtremity, PCSPolygon)
                    m_ResultObjects.Add(PCSNotch)
                End If

                If IsEavesHanger = False Then

                    ' The notch on the second cleat starts from ER with -OtherGapThickness, and
                    ' its rectangle has a Y extent of -15 instead of 15. This mirrors the SL-side
                    ' notch. Eaves ridge cleats get no fin notch.
                    If IsOtherGapNeeded = True Then

                        CleatsCS.setFrom(SideCS)
                        CleatsCS.Origin = ER
                        TransVect.Create(If(VRatColumnChangeHanding, 1, -1) * StrutData.Cleat.Offset, -OtherGapThickness, _
                                StrutData.Cleat.Lenght - (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                        CleatsCS.TranslateCS(TransVect)
                        CleatsCS.RotateCSAroundY(PI / 2)

                        PCSPnt1.Create(0, 0, 0)
                        PCSPnt2.Create(21, 0, 0)
                        PCSPnt3.Create(21, -15, 0)
                        PCSPnt4.Create(0, -15, 0)

                        PCSPnt1.TransformBy(CleatsCS.Matrix3d)
                        PCSPnt2.TransformBy(CleatsCS.Matrix3d)
                        PCSPnt3.TransformBy(CleatsCS.Matrix3d)
                        PCSPnt4.TransformBy(CleatsCS.Matrix3d)

                        PointsCollection = New Point3dArray

                        PointsCollection.Add(PCSPnt1)
                        PointsCollection.Add(PCSPnt2)
                        PointsCollection.Add(PCSPnt3)
                        PointsCollection.Add(PCSPnt4)
                        OtherPolygon = New AugPolygon3d
                        OtherPolygon.AppendVertices(PointsCollection)
                        OtherNotch = OtherCleat.addBeamMultiContourNotch(ModelRole_NV, eBeamEnd.eNoExtremity, OtherPolygon)
                        m_ResultObjects.Add(OtherNotch)
                    End If
                End If
            End If
        End If

        'Bevel The eaves beam or Rail
        If m_RailData.Height >= 255 Then
            ' The bevels are gated twice. The outer test is Height >= 255, while the leg size uses
            ' Height > 255. Example: Height 254 gives no bevel, exactly 255 gives 20-unit legs,
            ' and 300 gives 50-unit legs.
            If VRatColumnFixingMethod = "RailCleat" Then

                ' Left Bevel
                CleatsCS.setFrom(SideCS)

                CleatsCS.RotateCSAroundY(PI / 2)

                ' getRefAxisWCS overwrites OriginPnt and TransVect with the end cleat's left
                ' inner-toe axis. The triangle origin is the point at parameter 0.5 between the
                ' axis start and the start plus TransVect, then moved along negative SideCS Z by
                ' half the length of TransVect.
                EndCleatBeam.getRefAxisWCS(eProfRefAxis.eLeft_InnerToe, OriginPnt, TransVect)

                Dim TL As Point3d
                Dim OriginPnt3 As Point3d
                Dim RefAxisVect As Vector3d

                TL = New Point3d
                OriginPnt3 = New Point3d
                RefAxisVect = New Vector3d
                TL.setFrom(OriginPnt)
                TL.Add(TransVect)
                OriginPnt3 = GeometryHelpers.RelativePoint(OriginPnt, TL, 0.5)
                RefAxisVect.setFrom(SideCS.ZAxis)
                RefAxisVect.Normalize()
                RefAxisVect.Multiply(TransVect.Length / -2)
                OriginPnt3.Add(RefAxisVect)

                CleatsCS.Origin = OriginPnt3

                ' The cut is a right triangle: the origin plus one point on each of the frame's
                ' negative X and negative Y directions, both at the leg size chosen by height.
                PCSPnt1.Create(0, 0, 0)

                If m_RailData.Height > 255 Then
                    PCSPnt2.Create(0, -50, 0)
                    PCSPnt3.Create(-50, 0, 0)

                Else
                    PCSPnt2.Create(0, -20, 0)
                    PCSPnt3.Create(-20, 0, 0)
                End If

                PCSPnt1.TransformBy(CleatsCS.Matrix3d)
                PCSPnt2.TransformBy(CleatsCS.Matrix3d)
                PCSPnt3.TransformBy(CleatsCS.Matrix3d)


                PointsCollection = New Point3dArray
                PointsCollection.Add(PCSPnt1)
                PointsCollection.Add(PCSPnt2)
                PointsCollection.Add(PCSPnt3)

                PCSPolygon = New AugPolygon3d
                PCSPolygon.AppendVertices(PointsCollection)

                PCSNotch = EndCleatBeam.addBeamMultiContourNotch(ModelRole_NV, eBeamEnd.eNoExtremity, PCSPolygon)
                m_ResultObjects.Add(PCSNotch)

                If IsEavesHanger = False Then
                    ' Turning the already-rotated CleatsCS a half turn about X mirrors the
                    ' triangle for the upper cleat. Only the origin is replaced afterwards, so the
                    ' earlier quarter turn about Y is kept. Eaves ridge cleats are not bevelled.
                    CleatsCS.RotateCSAroundX(PI)

                    OtherCleat.getRefAxisWCS(eProfRefAxis.eLeft_InnerToe, OriginPnt, TransVect)

                    TL.setFrom(OriginPnt)
                    TL.Add(TransVect)
                    OriginPnt3 = GeometryHelpers.RelativePoint(OriginPnt, TL, 0.5)
                    RefAxisVect.setFrom(SideCS.ZAxis)
                    RefAxisVect.Normalize()
                    RefAxisVect.Multiply(TransVect.Length / -2)
                    OriginPnt3.Add(RefAxisVect)

                    CleatsCS.Origin = OriginPnt3

                    PCSPnt1.Create(0, 0, 0)

                    If m_RailData.Height > 255 Then
                        PCSPnt2.Create(0, -50, 0)
                        PCSPnt3.Create(-50, 0, 0)

                    Else
                        PCSPnt2.Create(0, -20, 0)
                        PCSPnt3.Create(-20, 0, 0)
                    End If

                    PCSPnt1.TransformBy(CleatsCS.Matrix3d)
                    PCSPnt2.TransformBy(CleatsCS.Matrix3d)
                    PCSPnt3.TransformBy(CleatsCS.Matrix3d)

                    PointsCollection = New Point3dArray
                    PointsCollection.Add(PCSPnt1)
                    PointsCollection.Add(PCSPnt2)
                    PointsCollection.Add(PCSPnt3)

                    PCSPolygon = New AugPolygon3d
                    PCSPolygon.AppendVertices(PointsCollection)

                    PCSNotch = OtherCleat.addBeamMultiContourNotch(ModelRole_NV, eBeamEnd.eNoExtremity, PCSPolygon)
                    m_ResultObjects.Add(PCSNotch)
                End If
            End If
        End If

        ' The rail axis starts at SL and ER, and both ends then receive the same X and Z shifts.
        ' Its length is therefore the Y distance between the already-shifted end points.
        TopLeft.setFrom(SL)

        TopRight.setFrom(ER)

        ' RailProfileDepth is the end cleat's beam depth, or 0 when no end cleat exists.
        If (Not EndCleatBeam Is Nothing) Then
            RailProfileDepth = EndCleatBeam.getProfType.getGeometricalData(eProfCommonData.eComBeamDepth)
        Else
            RailProfileDepth = 0
        End If

        TransVect.setFrom(SideCS.XAxis)
        TransVect.Normalize()

        ' Sideways placement depends on the method. FinPlate without IsWide moves 8 against the
        ' handing direction. Any other method without IsWide moves Cleat.Offset - RailProfileDepth
        ' with the handing direction; for example, Offset 60 and depth 45 give 15. A wide rail
        ' keeps SL and ER's X position.
        If VRatColumnFixingMethod = "FinPlate" And IsWide = False Then
            If VRatColumnChangeHanding = True Then
                TransVect.Multiply(-(8))
            Else
                TransVect.Multiply(8)
            End If
            TopLeft.Add(TransVect)
            TopRight.Add(TransVect)
        ElseIf IsWide = False Then
            If VRatColumnChangeHanding = True Then
                TransVect.Multiply((StrutData.Cleat.Offset - RailProfileDepth))
            Else
                TransVect.Multiply(-(StrutData.Cleat.Offset - RailProfileDepth))
            End If

            TopLeft.Add(TransVect)
            TopRight.Add(TransVect)
        End If

        TransVect.setFrom(SideCS.ZAxis)
        TransVect.Normalize()
        ' Both ends rise by Height - GaugeLine1 - GaugeLine2 / 2; for example, 200 - 40 - 30 gives
        ' 130. The cleat bolt origins later subtract Cleat.CSRotation + Cleat.Rotation / 2 from
        ' this same height.
        TransVect.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2)
        TopLeft.Add(TransVect)
        TopRight.Add(TransVect)

        ' The rail frame is SideCS turned a positive quarter turn about Z, the opposite sign from
        ' the second cleat's frame.
        CleatsCS.setFrom(SideCS)
        CleatsCS.RotateCSAroundZ(PI / 2)

        ' Both roles are rebuilt on every call, "#5" for the wide variant and "#6" for the normal
        ' one, but each rail uses only one of them.
        m_PCSRole = ConstructionHelpers.ConstructRole(PCSModelRoleName & "#5" & m_RailCount, eClassType.BeamRole, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_PCSRole)
        m_VRRole = ConstructionHelpers.ConstructRole(VerticalRailModelRoleName & "#6" & m_RailCount, eClassType.BeamRole, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_VRRole)

        ' With handing set, the ER-side point TopRight becomes the rail start. This is why the
        ' shortening steps below take EndPoint for the SL side and StartPoint for the ER side in
        ' that case.
        If IsWide = True Then
            If VRatColumnChangeHanding = True Then
                VerticalR = ThisJoint.CreateStraightBeam(StrutData.ClassName,
                                                         StrutData.SectionName,
                                                         m_PCSRole, TopRight, TopLeft,
                                                         CleatsCS)
            Else
                VerticalR = ThisJoint.CreateStraightBeam(StrutData.ClassName,
                                                         StrutData.SectionName,
                                                         m_PCSRole, TopLeft, TopRight,
                                                         CleatsCS)

            End If
            VerticalR.BeamOffsetY = 1.5
        Else
            If VRatColumnChangeHanding = True Then
                VerticalR = ThisJoint.CreateStraightBeam(StrutData.ClassName,
                                                         StrutData.SectionName,
                                                         m_VRRole, TopRight, TopLeft,
                                                         CleatsCS)
            Else
                VerticalR = ThisJoint.CreateStraightBeam(StrutData.ClassName,
                                                         StrutData.SectionName,
                                                         m_VRRole, TopLeft, TopRight,
                                                         CleatsCS)
            End If
        End If

        VerticalR.SetBeamRefAxis(StrutData.PointRefFactor)
        VerticalR.Material = VerticalRailMaterial
        VerticalR.Coating = VerticalRailCoating
        VerticalR.Denotation = VerticalRailName
        VerticalR.Note = VerticalRailOthers
        If VerticalRailCommodity <> "" Then
            VerticalR.ItemNumber = VerticalRailCommodity
        End If
        VerticalR.IsMainPart = True
        VerticalR.MainPartPrefix = VerticalRailPrefix
        VerticalR.Assembly = LotOrPhase
        m_ResultObjects.Add(VerticalR)

        ' The SL-side cut plane sits along +Y from the rail's SL-side end. For RailCleat the
        ' distance is GapThickness + EndGap + CSRotation when gapped, otherwise EndGap +
        ' SLCleatThickness. For other methods it is GapThickness + VRatColumnGap + CSRotation when
        ' gapped, otherwise VRatColumnGap. Example: RailCleat, no gap, EndGap 10 and cleat 6 give
        ' 16.
        TransVect.setFrom(SideCS.YAxis)
        TransVect.Normalize()
        If VRatColumnFixingMethod = "RailCleat" Then
            If IsGapNeeded = True Then
                TransVect.Multiply(GapThickness + StrutData.EndGap + StrutData.CSRotation)
            Else
                TransVect.Multiply(StrutData.EndGap + SLCleatThickness)
            End If
        Else
            If IsGapNeeded = True Then
                TransVect.Multiply(GapThickness + VRatColumnGap + StrutData.CSRotation)
            Else
                TransVect.Multiply(VRatColumnGap)
            End If
        End If

        If VRatColumnChangeHanding = True Then
            OriginPnt.setFrom(VerticalR.EndPoint)
        Else
            OriginPnt.setFrom(VerticalR.StartPoint)
        End If
        OriginPnt.Add(TransVect)
        CleatPlane.CreateFromPointAndNormal(OriginPnt, SideCS.YAxis)

        ' NotchPoint keeps this plane point so the fin-plate branch can later place the SL fin
        ' relative to the cut.
        NotchPoint = New Point3d
        NotchPoint.setFrom(OriginPnt)

        If VRatColumnChangeHanding = True Then
            PCSShort = VerticalR.addBeamShortening(eBeamEnd.eEndExtremity, CleatPlane)
        Else
            PCSShort = VerticalR.addBeamShortening(eBeamEnd.eBeginExtremity, CleatPlane)
        End If

        m_ResultObjects.Add(PCSShort)


        ' The ER-side cut runs along -Y. A RailCleat eaves end uses twice EndGap; for example,
        ' EndGap 10 stops the rail 20 short of ER. The fin-plate branch does not test
        ' IsEavesHanger, but IsOtherGapNeeded is already False at an eaves end, so it uses
        ' VRatColumnGap there.
        TransVect.setFrom(SideCS.YAxis)
        TransVect.Normalize()
        If VRatColumnFixingMethod = "RailCleat" Then
            If IsEavesHanger = True Then
                TransVect.Multiply(StrutData.EndGap * -2)
            ElseIf IsOtherGapNeeded = True Then
                TransVect.Multiply((OtherGapThickness + StrutData.EndGap + StrutData.CSRotation) * -1)
            Else
                TransVect.Multiply((StrutData.EndGap + ERCleatThickness) * -1)
            End If
        Else
            If IsOtherGapNeeded = True Then
                TransVect.Multiply((OtherGapThickness + VRatColumnGap + StrutData.CSRotation) * -1)
            Else
                TransVect.Multiply(VRatColumnGap * -1)
            End If
        End If

        ' After this, OriginPnt holds the ER-side cut point. It is copied into OtherPoint here and
        ' into VRPoint for the weld, before being reused for bolt frames.
        If VRatColumnChangeHanding = True Then
            OriginPnt.setFrom(VerticalR.StartPoint)
        Else
            OriginPnt.setFrom(VerticalR.EndPoint)
        End If
        OriginPnt.Add(TransVect)
        CleatPlane.CreateFromPointAndNormal(OriginPnt, SideCS.YAxis)

        OtherPoint = New Point3d
        OtherPoint.setFrom(OriginPnt)

        If VRatColumnChangeHanding = True Then
            OtherShort = VerticalR.addBeamShortening(eBeamEnd.eBeginExtremity, CleatPlane)
        Else
            OtherShort = VerticalR.addBeamShortening(eBeamEnd.eEndExtremity, CleatPlane)
        End If

        m_ResultObjects.Add(OtherShort)

        Dim BoltsAR As AstObjectsArr
        Dim FixingBolt As Bolt

        Dim NumberOfBoltAlongRail As Integer

        Dim RailPoint As Point3d
        Dim HolesWithinStrutRole As Role
        Dim WebsEndBolt As Bolt
        Dim CleatBoltHole As Hole
        Dim CleatWeld As Weld
        Dim BuildingRailAR As AstObjectsArr
        Dim VRPoint As Point3d
        Dim HoleDefinition As BoltHoleDefinition
        Dim FlangesEndBolt As Bolt
        Dim FlangesSecondBolt As Bolt
        Dim VRBoltCleatHole As Hole
        Dim RailHole As Hole
        Dim EndCleatBolt As Bolt
        Dim SecondEndCleatHole As Hole

        If VRatColumnFixingMethod = "RailCleat" Then

            ' A factory-assembled set gets one weld at the ER-side cut point, joining the rail and
            ' both cleats at the secondary location. For RailCleat, both the eaves and non-eaves
            ' branches above create OtherCleat, so it is set when this array is built.
            If FactoryAssembledVRCleats = True Then

                VRPoint = New Point3d
                VRPoint.setFrom(OriginPnt)
                BuildingRailAR = ThisJoint.CreateObjectsArray
                BuildingRailAR.Add(VerticalR)
                BuildingRailAR.Add(EndCleatBeam)
                BuildingRailAR.Add(OtherCleat)
                CleatWeld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, VRPoint, SideCS)
                CleatWeld.AssemblyLocation = eAssembleLocation.eSecondary
                CleatWeld.ChangeSeamType(eWeldSeam.eFirstSeam, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
                CleatWeld.ChangeSeamType(eWeldSeam.eSecondSeam, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
                CleatWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
                CleatWeld.Connect(BuildingRailAR, eAssembleLocation.eSecondary)
                m_ResultObjects.Add(CleatWeld)
            End If

            ' The array starts with the end cleat only. The Rail member is added only when a new
            ' bolt group is created, so a cached group is not reconnected to its own member.
            BoltsAR = ThisJoint.CreateObjectsArray
            BoltsAR.Add(EndCleatBeam)

            NumberOfBoltAlongRail = StrutData.NumberOfBolts_Y

            ' The SL bolt frame is SideCS at SL, turned a quarter turn about X.
            CleatsCS.setFrom(SideCS)
            CleatsCS.Origin = SL
            CleatsCS.RotateCSAroundX(PI / 2)
            OriginPnt.setFrom(CleatsCS.Origin)
            OriginPnt.TransformBy(CType(m_SystemCS.Matrix3d, IMatrix3d).Inverse)

            RailPoint = New Point3d

            If (Not m_StrutFixingBolts(m_RailCount) Is Nothing) Then
                RailPoint.setFrom(m_StrutFixingBolts(m_RailCount).cs.Origin)
            End If
            RailPoint.TransformBy(CType(m_SystemCS.Matrix3d, IMatrix3d).Inverse)

            ' m_StrutFixingBolts is a per-member bolt cache shared between calls. This call fills
            ' slot m_RailCount at SL and slot m_RailCount + 1 at ER. A later call whose
            ' m_RailCount equals this call's m_RailCount + 1 therefore finds a group already
            ' through its first member and only connects its new end cleat. A new group uses
            ' spacings HolesPitch_X and GaugeLine2, NumberOfBolts_X by NumberOfBolts_Y bolts, and
            ' a hole tolerance of 2.
            If (m_StrutFixingBolts(m_RailCount) Is Nothing) Then
                FixingBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, m_RailData.GaugeLine2, StrutData.NumberOfBolts_X, NumberOfBoltAlongRail, StrutData.BoltDiameter, CleatsCS)
                FixingBolt.AssemblyLocation = eAssembleLocation.eSelected
                FixingBolt.BoltSet = BoltsAssembly
                FixingBolt.SetHoleTolerance(2, True)

                m_StrutFixingBolts(m_RailCount) = FixingBolt

                BoltsAR.Add(Rail)

                FixingBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                m_ResultObjects.Add(FixingBolt)

            Else
                ' Reusing the cached group connects only the new end cleat to it. The group is not
                ' added to m_ResultObjects again here.
                FixingBolt = m_StrutFixingBolts(m_RailCount)
                FixingBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
            End If

            HolesWithinStrutRole = ConstructionHelpers.ConstructRole("Hole", eClassType.Hole, False)

            ' The eaves web bolts are two bolts spaced Cleat.Rotation apart, through the ridge
            ' cleat and the rail. They sit at ER offset -60 in Y and at Height - GaugeLine1 -
            ' GaugeLine2 / 2 - Cleat.CSRotation - Cleat.Rotation / 2 in Z. Their assembly location
            ' follows FactoryAssembledVRCleats, the same switch that decides the weld.
            If IsEavesHanger = True Then

                CleatsCS.setFrom(SideCS)
                CleatsCS.Origin = ER
                If VRatColumnChangeHanding = True Then
                    TransVect.Create(StrutData.Cleat.Offset, -60, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)
                Else
                    TransVect.Create(-StrutData.Cleat.Offset, -60, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)
                End If
                CleatsCS.TranslateCS(TransVect)
                CleatsCS.RotateCSAroundY(PI / 2)

                WebsEndBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CleatsCS)

                If FactoryAssembledVRCleats = True Then
                    WebsEndBolt.AssemblyLocation = eAssembleLocation.eSecondary
                Else
                    WebsEndBolt.AssemblyLocation = eAssembleLocation.eSelected
                End If
                WebsEndBolt.BoltSet = BoltsAssembly
                WebsEndBolt.SetHoleTolerance(2, True)

                BoltsAR = ThisJoint.CreateObjectsArray
                BoltsAR.Add(OtherCleat)
                BoltsAR.Add(VerticalR)

                If FactoryAssembledVRCleats = True Then
                    WebsEndBolt.Connect(BoltsAR, eAssembleLocation.eSecondary)
                Else
                    WebsEndBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                End If

                m_ResultObjects.Add(WebsEndBolt)

                HoleDefinition = ThisJoint.CreateBoltHoleParameter()


                ' The slot runs along Y with length 60 + BoltDiameter + 2, which covers the -60
                ' bolt offset. Example: diameter 12 gives a slot of 74. It is applied to the ridge
                ' cleat only.
                HoleDefinition.HoleType = eHoleType.e6Points_Slot
                HoleDefinition.HoleSlotLength = 60 + StrutData.BoltDiameter + 2
                HoleDefinition.HoleDirection = eAxisDirection.eYDirection
                WebsEndBolt.ChangeHole(OtherCleat, HoleDefinition)

                ' The flange bolts start at ER raised by Height - GaugeLine1 - GaugeLine2 / 2 -
                ' EavesBeamGaugeLine3, in a frame turned a negative quarter turn about X. The
                ' second bolt is 50 further along X, against the handing direction. Both bolts
                ' join the ridge cleat to the eaves beam.
                CleatsCS.setFrom(SideCS)
                CleatsCS.Origin = ER
                TransVect.Create(0, 0, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - m_EavesBraceData.EavesBeamGaugeLine3)
                CleatsCS.TranslateCS(TransVect)
                CleatsCS.RotateCSAroundX(-PI / 2)

                FlangesEndBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CleatsCS)
                FlangesEndBolt.AssemblyLocation = eAssembleLocation.eSelected
                FlangesEndBolt.BoltSet = BoltsAssembly
                FlangesEndBolt.SetHoleTolerance(2, True)

                BoltsAR = ThisJoint.CreateObjectsArray
                BoltsAR.Add(OtherCleat)
                BoltsAR.Add(OtherRail)

                FlangesEndBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                m_ResultObjects.Add(FlangesEndBolt)

                If VRatColumnChangeHanding = True Then
                    TransVect.Create(-50, 0, 0)
                Else
                    TransVect.Create(50, 0, 0)
                End If
                CleatsCS.TranslateCS(TransVect)
                FlangesSecondBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CleatsCS)
                FlangesSecondBolt.AssemblyLocation = eAssembleLocation.eSelected
                FlangesSecondBolt.BoltSet = BoltsAssembly
                FlangesSecondBolt.SetHoleTolerance(2, True)
                FlangesSecondBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                m_ResultObjects.Add(FlangesSecondBolt)

                ' Stepping 25 back puts the frame midway between the two flange bolts. The frame
                ' is then dropped 61 along SideCS Z, where a pair of round holes of BoltDiameter +
                ' 2, 50 apart, is cut in the ridge cleat only, with no bolt.
                If VRatColumnChangeHanding = True Then
                    TransVect.Create(25, 0, 0)
                Else
                    TransVect.Create(-25, 0, 0)
                End If
                CleatsCS.TranslateCS(TransVect)
                TransVect.setFrom(SideCS.ZAxis)
                TransVect.Normalize()
                TransVect.Multiply(-61)
                OriginPnt.setFrom(CleatsCS.Origin)
                OriginPnt.Add(TransVect)
                CleatsCS.Origin = OriginPnt

                VRBoltCleatHole = OtherCleat.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eNoExtremity, CleatsCS)
                VRBoltCleatHole.SetRectangularArrangerInfo(50, 0, 2, 1)

                m_ResultObjects.Add(VRBoltCleatHole)
            Else
                ' The upper web bolt mirrors the SL group at ER, using the same grid. It is cached
                ' in slot m_RailCount + 1 for the call that next uses OtherRail as its first
                ' member.
                CleatsCS.setFrom(SideCS)
                CleatsCS.Origin = ER

                NumberOfBoltAlongRail = StrutData.NumberOfBolts_Y

                CleatsCS.RotateCSAroundX(PI / 2)
                If m_StrutFixingBolts(m_RailCount + 1) Is Nothing Then
                    WebsEndBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, m_RailData.GaugeLine2, StrutData.NumberOfBolts_X, NumberOfBoltAlongRail, StrutData.BoltDiameter, CleatsCS)
                    WebsEndBolt.AssemblyLocation = eAssembleLocation.eSelected
                    WebsEndBolt.BoltSet = BoltsAssembly
                    WebsEndBolt.SetHoleTolerance(2, True)

                    BoltsAR = ThisJoint.CreateObjectsArray

                    BoltsAR.Add(OtherCleat)
                    BoltsAR.Add(OtherRail)

                    m_StrutFixingBolts(m_RailCount + 1) = WebsEndBolt

                    WebsEndBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                    m_ResultObjects.Add(WebsEndBolt)
                Else
                    WebsEndBolt = m_StrutFixingBolts(m_RailCount + 1)
                    BoltsAR = ThisJoint.CreateObjectsArray

                    BoltsAR.Add(OtherCleat)
                    BoltsAR.Add(OtherRail)

                    m_StrutFixingBolts(m_RailCount + 1) = WebsEndBolt
                    WebsEndBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                End If
            End If

            ' The cleat-to-rail bolt origin starts from SL. It moves along Y by GapThickness +
            ' Offset + CSRotation when gapped, since SL itself was not pushed, otherwise by
            ' SLCleatThickness + Offset. It then shifts by the handed Cleat.Offset in X and rises
            ' Height - GaugeLine1 - GaugeLine2 / 2 - Cleat.CSRotation - Cleat.Rotation / 2.
            ' Example: 130 - 20 - 25 gives 85.
            CleatsCS.setFrom(SideCS)
            TransVect.setFrom(SideCS.YAxis)
            TransVect.Normalize()
            If IsGapNeeded = True Then
                TransVect.Multiply(GapThickness + StrutData.Offset + StrutData.CSRotation)
            Else
                TransVect.Multiply(SLCleatThickness + StrutData.Offset)
            End If

            OriginPnt.setFrom(SL)
            OriginPnt.Add(TransVect)

            TransVect.setFrom(SideCS.XAxis)
            TransVect.Normalize()
            If VRatColumnChangeHanding = True Then
                TransVect.Multiply(StrutData.Cleat.Offset)
            Else
                TransVect.Multiply(-StrutData.Cleat.Offset)
            End If
            OriginPnt.Add(TransVect)

            TransVect.setFrom(SideCS.ZAxis)
            TransVect.Normalize()
            TransVect.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2) - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)
            OriginPnt.Add(TransVect)

            CleatsCS.Origin = OriginPnt
            CleatsCS.RotateCSAroundY(PI / 2)

            ' When factory assembled, this position only receives holes in the rail. Otherwise a
            ' two-bolt group spaced Cleat.Rotation apart joins the end cleat to the rail.
            If FactoryAssembledVRCleats = True Then
                RailHole = VerticalR.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)

                RailHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

                m_ResultObjects.Add(RailHole)
            Else
                EndCleatBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CleatsCS)
                EndCleatBolt.AssemblyLocation = eAssembleLocation.eSelected
                EndCleatBolt.BoltSet = BoltsAssembly
                EndCleatBolt.SetHoleTolerance(2, True)

                BoltsAR = ThisJoint.CreateObjectsArray
                BoltsAR.Add(EndCleatBeam)
                BoltsAR.Add(VerticalR)
                EndCleatBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                m_ResultObjects.Add(EndCleatBolt)
            End If

            ' For a gapped dropped cleat in a factory-assembled set, the origin moves back
            ' CSRotation / 2 along Y and the arranger gets a second spacing of CSRotation with a
            ' count of 2. When site bolted, it moves back a full CSRotation and keeps a single
            ' row. Either move changes CleatsCS.Origin, which the ER side replaces later.
            If IsGapNeeded = True Then

                TransVect.setFrom(SideCS.YAxis)
                TransVect.Normalize()

                If FactoryAssembledVRCleats = True Then
                    TransVect.Multiply(StrutData.CSRotation / -2)
                    OriginPnt.setFrom(CleatsCS.Origin)
                    OriginPnt.Add(TransVect)
                    CleatsCS.Origin = OriginPnt

                    CleatBoltHole = EndCleatBeam.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)

                    CleatBoltHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)

                    m_ResultObjects.Add(CleatBoltHole)
                Else
                    TransVect.Multiply(-StrutData.CSRotation)
                    OriginPnt.setFrom(CleatsCS.Origin)
                    OriginPnt.Add(TransVect)
                    CleatsCS.Origin = OriginPnt

                    CleatBoltHole = EndCleatBeam.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)

                    CleatBoltHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

                    m_ResultObjects.Add(CleatBoltHole)
                End If
            Else
                ' An ungapped end that is site bolted needs no extra holes here, because
                ' EndCleatBolt already passes through the cleat. Only a factory-assembled set gets
                ' holes in it.
                If FactoryAssembledVRCleats = True Then
                    CleatBoltHole = EndCleatBeam.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)
                    CleatBoltHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

                    m_ResultObjects.Add(CleatBoltHole)
                End If
            End If

            ' The ER side mirrors the SL side with negative Y distances. The eaves end is skipped
            ' because WebsEndBolt and the slot already fix the ridge cleat to the rail.
            If IsEavesHanger = False Then
                OriginPnt.setFrom(ER)

                TransVect.setFrom(SideCS.YAxis)
                TransVect.Normalize()
                If IsOtherGapNeeded = True Then
                    TransVect.Multiply((StrutData.Offset + StrutData.CSRotation + OtherGapThickness) * -1)
                Else
                    TransVect.Multiply((StrutData.Offset + ERCleatThickness) * -1)
                End If
                OriginPnt.Add(TransVect)

                TransVect.setFrom(SideCS.XAxis)
                TransVect.Normalize()
                If VRatColumnChangeHanding = True Then
                    TransVect.Multiply(StrutData.Cleat.Offset)
                Else
                    TransVect.Multiply(-StrutData.Cleat.Offset)
                End If
                OriginPnt.Add(TransVect)

                TransVect.setFrom(SideCS.ZAxis)
                TransVect.Normalize()
                TransVect.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2) - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)
                OriginPnt.Add(TransVect)

                ' Only the origin is replaced. CleatsCS keeps the quarter turn about Y applied for
                ' the SL bolts, so both ends' holes and bolts share one orientation.
                CleatsCS.Origin = OriginPnt

                If FactoryAssembledVRCleats = True Then
                    Dim OtherHole As Hole = VerticalR.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)
                    OtherHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

                    m_ResultObjects.Add(OtherHole)
                Else
                    Dim OtherCleatBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CleatsCS)
                    OtherCleatBolt.AssemblyLocation = eAssembleLocation.eSelected
                    OtherCleatBolt.BoltSet = BoltsAssembly
                    OtherCleatBolt.SetHoleTolerance(2, True)
                    BoltsAR = ThisJoint.CreateObjectsArray
                    BoltsAR.Add(OtherCleat)
                    BoltsAR.Add(VerticalR)
                    OtherCleatBolt.Connect(BoltsAR, eAssembleLocation.eSelected)
                    m_ResultObjects.Add(OtherCleatBolt)
                End If

                ' For a gapped upper dropped cleat, the Y shifts are the SL side's with the sign
                ' flipped: +CSRotation / 2 for factory holes, +CSRotation when site bolted.
                If IsOtherGapNeeded = True Then
                    TransVect.setFrom(SideCS.YAxis)
                    TransVect.Normalize()
                    If FactoryAssembledVRCleats = True Then
                        TransVect.Multiply(StrutData.CSRotation / 2)
                        OriginPnt.setFrom(CleatsCS.Origin)
                        OriginPnt.Add(TransVect)
                        CleatsCS.Origin = OriginPnt
                        SecondEndCleatHole = OtherCleat.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)
                        SecondEndCleatHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)
                    Else
                        TransVect.Multiply(StrutData.CSRotation)
                        OriginPnt.setFrom(CleatsCS.Origin)
                        OriginPnt.Add(TransVect)
                        CleatsCS.Origin = OriginPnt
                        SecondEndCleatHole = OtherCleat.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)
                        SecondEndCleatHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                    End If

                ElseIf FactoryAssembledVRCleats = True Then
                    SecondEndCleatHole = OtherCleat.CreateHolePattern(HolesWithinStrutRole, eHoleType.eRound, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBeginExtremity, CleatsCS)
                    SecondEndCleatHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                End If
                ' SecondEndCleatHole stays Nothing when the upper end has no gap and is site
                ' bolted, and this guard keeps that case out of the results.
                If (Not SecondEndCleatHole Is Nothing) Then
                    m_ResultObjects.Add(SecondEndCleatHole)
                End If
            End If
        Else

            ' For fin plates, NotchPoint moves VRatColumnEndDistance along +Y from the SL-side
            ' cut. The same vector is then negated and applied to OtherPoint at the ER side.
            ' Example: VRatColumnGap 10 and end distance 35 put the SL fin point 45 along Y from
            ' SL when no gap is used.
            TransVect.setFrom(SideCS.YAxis)
            TransVect.Normalize()
            TransVect.Multiply(VRatColumnEndDistance)
            NotchPoint.Add(TransVect)

            TransVect.Multiply(-1)
            OtherPoint.Add(TransVect)

            ' Each end gets one fin plate on m_SupportingColumn, built from the rail, the member
            ' end point and that end's fin point.
            CreateFinPlate(m_SupportingColumn, VerticalR, StrutData, SL, NotchPoint)
            CreateFinPlate(m_SupportingColumn, VerticalR, StrutData, ER, OtherPoint)
        End If
    End Sub

End Class
