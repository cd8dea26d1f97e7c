' Builds one vertical rail strut with its end cleats, notches, shortenings, holes and bolts,
' spanning from a side rail to the next rail up or to the eaves beam. The strut's two end points
' come from casting a line along the system Y axis, shifted along X by SettingOut, onto both
' members. All later geometry is derived from those two points plus rail thickness, end-clip
' thickness and gauge-line data. Flange checks decide for each end whether a dropped, notched
' cleat or a standard cleat is used, and that choice steers every later offset. Each cleat, notch,
' shortening, hole pattern, bolt and the strut itself is appended to m_ResultObjects, and roles
' are built from the rail index in m_RailCount.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.SideAntiSagBase2
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraVRatColumn
    Inherits VCRAtColumnBase1

#Region "Methods"

    ''' <summary>
    ''' Places one strut at SettingOut along the system X axis, from side rail m_RailCount to rail
    ''' m_RailCount + 1, or to m_EavesBeam when IsEavesHanger is True. m_SideRails, m_RailData,
    ''' m_StrutFixingBolts and the left and right bolt arrays must hold entries for m_RailCount.
    ''' They must also hold entries for m_RailCount + 1 when IsEavesHanger is False. In eaves mode
    ''' the upper end gets two ridge cleats bolted to m_LeftEavesBeam and m_RightEavesBeam in place
    ''' of a second end cleat.
    ''' </summary>
    Private Sub CreateUltraVerticalRailPCR(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False)

        Dim CS As New CS3d
        CS.setFrom(m_SystemCS)

        Dim Vec3d1 As New Vector3d
        Dim Point3d1 As New Point3d

        ' Moves the frame origin SettingOut along X, so every point built from CS below is offset
        ' by that distance; e.g. SettingOut 1500 puts the strut 1500 along X from the system
        ' origin.
        Vec3d1.setFrom(CS.XAxis)
        Vec3d1.Normalize()
        Vec3d1.Multiply(SettingOut)
        Point3d1.setFrom(CS.Origin)
        Point3d1.Add(Vec3d1)
        CS.Origin = Point3d1

        Dim Arm_Start As New Point3d
        Dim Arm_End As New Point3d
        Dim Rail As StraightBeam = m_SideRails.Item(m_RailCount)
        Dim NextRail As StraightBeam

        ' In eaves mode the probe is raised half a gauge (GaugeLine2 / 2) in Z before casting, and
        ' both hits are lowered by the same amount afterwards. The final end points therefore sit
        ' at the same Z level as in the rail-to-rail case.
        If IsEavesHanger Then
            NextRail = m_EavesBeam
            ' -999999 along local Y places the probe far behind both members, so the line running
            ' along Y starts clear of them before it is intersected with each.
            Arm_Start.Create(0, -999999, m_RailData.GaugeLine2 / 2)

        Else
            NextRail = m_SideRails.Item(m_RailCount + 1)
            Arm_Start.Create(0, -999999, 0)
        End If

        ' Converts the local probe point into world coordinates; the probe axis below then runs
        ' along CS.YAxis through it.
        Arm_Start.TransformBy(CS.Matrix3d)

        Dim PointAx As New ASBaseLibrary.Axis
        PointAx.Direction.setFrom(CS.YAxis)
        PointAx.Origin.setFrom(Arm_Start)
        Dim pntBB As New Point3d

        ' A missing hit on either member throws CancelRuleException before any part is created.
        ' pntBB is reused for both hits, so Arm_Start must be copied out before the second call
        ' overwrites it.
        If Not PointAx.IntersectWithBeam(Rail, pntBB, eBodyContext.kNormal, True, False) Then Throw New CancelRuleException("No intersection point was found.")
        Arm_Start.setFrom(pntBB)
        If Not PointAx.IntersectWithBeam(NextRail, pntBB, eBodyContext.kNormal, True, False) Then Throw New CancelRuleException("No intersection point was found.")
        Arm_End.setFrom(pntBB)

        If IsEavesHanger Then
            Vec3d1.setFrom(CS.ZAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(-m_RailData.GaugeLine2 / 2)
            Arm_Start.Add(Vec3d1)
            Arm_End.Add(Vec3d1)
        End If
        ' True selects the dropped cleat section for Cleat1, with a notch, and adds D_thickness1
        ' to PointB and to the shortening instead of to Arm_Start.
        ' False selects the standard cleat. Check depth example: Height 200, GaugeLine1 50,
        ' GaugeLine2 60 gives 200 - 50 - 30 - 3 = 117.
        Dim b_DroppedCleat1 As Boolean = False
        Dim b_DroppedCleat2 As Boolean = True
        ' A failed check on the lower rail Rail switches Cleat1 to the dropped, notched section; a
        ' passed check keeps the standard cleat.
        If Not CheckRailFlange(CS, Rail, Arm_End, m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2) - 3, 3) Then
            b_DroppedCleat1 = True
        End If
        ' b_DroppedCleat2 starts True and is cleared when the check on NextRail passes, and always
        ' in eaves mode, where ridge cleats carry the upper end. OrElse skips the flange check
        ' entirely in eaves mode.
        If IsEavesHanger OrElse CheckRailFlange(CS, NextRail, Arm_Start, m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2) - 3, 3) Then
            b_DroppedCleat2 = False
        End If
        ' Both flags are set False and never changed in this method, so the dropped-cleat branches
        ' always create their cleat.
        Dim b_DoNotCreateEndClip1 As Boolean = False
        Dim b_DoNotCreateEndClip2 As Boolean = False
        ' Member thicknesses, looked up per manufacturer; they move points off each rail face
        ' along Y.
        Dim D_thickness1 As Double = GetRailThickness(Rail, m_ManufacturerName)
        Dim D_thickness2 As Double = GetRailThickness(NextRail, m_ManufacturerName)

        ' Arm_Start is reused as the base for the strut's lower end, the Cleat1 hole frame and the
        ' Cleat1 bolt frame, so this shift carries into all of them.
        If b_DroppedCleat1 = False Then
            Vec3d1.setFrom(CS.YAxis)
            Vec3d1.Multiply(D_thickness1)
            Arm_Start.Add(Vec3d1)
        End If
        ' For a dropped upper cleat, Arm_End moves +thickness2 along Y here. That shift is taken
        ' back off when Cleat2's plane point and its notch frame are built further down.
        If b_DroppedCleat2 Then
            Vec3d1.setFrom(CS.YAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(D_thickness2)
            Arm_End.Add(Vec3d1)
        End If

        ' The two end-clip thicknesses stay 0 unless the fixing method is "RailCleat", and
        ' D_EndClipThickness_EndPoint also stays 0 in eaves mode. Every later offset that adds
        ' them then reduces to rail thickness and gaps alone.
        Dim D_EndClipThickness_Base As Double
        Dim D_EndClipThickness_EndPoint As Double
        Dim b2ndRailCleat As Boolean
        Dim b1stRailCleat As Boolean
        Dim D_BoltCSRotation_On_Base As Double

        If VRatColumnFixingMethod = "RailCleat" Then

            ' The lookup point is the lower strut end lowered by half the gauge in Z. It is passed
            ' with this rail's fixing bolt and the two cleat flags and bolt rotation variables.
            Point3d1.setFrom(Arm_Start)
            Vec3d1.setFrom(CS.ZAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(-m_RailData.GaugeLine2 / 2)
            Point3d1.Add(Vec3d1)

            D_EndClipThickness_Base = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount), Point3d1, b1stRailCleat, b2ndRailCleat, D_BoltCSRotation_On_Base)

            If IsEavesHanger = False Then
                Point3d1.setFrom(Arm_End)
                Vec3d1.setFrom(CS.ZAxis)
                Vec3d1.Normalize()
                Vec3d1.Multiply(-m_RailData.GaugeLine2 / 2)
                Point3d1.Add(Vec3d1)

                ' The same variables are passed again, now with the upper rail's fixing bolt at
                ' m_RailCount + 1 and the upper strut end lowered by half the gauge.
                D_EndClipThickness_EndPoint = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount + 1), Point3d1, b1stRailCleat, b2ndRailCleat, D_BoltCSRotation_On_Base)
            End If

        End If

        Dim PointB As New Point3d
        Dim PointE As New Point3d
        ' PointB and PointE define Cleat1's axis, running up along Z from the lower strut end for
        ' Cleat.Lenght.
        PointB.setFrom(Arm_Start)

        If b_DroppedCleat1 Then

            Vec3d1.setFrom(CS.YAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(D_thickness1)
            PointB.Add(Vec3d1)
        End If
        Vec3d1.setFrom(CS.XAxis)
        Vec3d1.Normalize()
        Vec3d1.Multiply(StrutData.Cleat.Offset)
        ' PointB is raised along Z by GaugeLine2 / 2 - BoltCSRotation. For example, GaugeLine2 60
        ' and BoltCSRotation 10 give 20, and a Cleat.Lenght of 100 then puts PointE 120 above the
        ' strut end.
        Vec3d1.setFrom(CS.ZAxis)
        Vec3d1.Normalize()
        Vec3d1.Multiply(m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)

        PointB.Add(Vec3d1)

        ' PointE copies PointB after all offsets, so both ends of the cleat share the same X and
        ' Y.
        PointE.setFrom(PointB)
        Vec3d1.setFrom(CS.ZAxis)
        Vec3d1.Normalize()
        Vec3d1.Multiply(StrutData.Cleat.Lenght)
        PointE.Add(Vec3d1)

        Dim Cleat1 As StraightBeam
        Dim Cleat2 As StraightBeam
        Dim RidgeCleat1 As StraightBeam
        Dim RidgeCleat2 As StraightBeam
        Dim CS_Cleat1 As New CS3d
        CS_Cleat1.setFrom(CS)

        ' The cleat section frame is the working frame given a quarter turn about Y; Cleat1, and
        ' later Cleat2, are created with it.
        CS_Cleat1.RotateCSAroundY(PI / 2)
        Dim PointMe1, PointMe2, PointMe3, PointMe4 As New Point3d

        Dim Points As New Point3dArray

        ' One hidden role serves both notches. Cleat roles use "#7" for left and "#8" for right,
        ' followed by the rail index, so rail 3 gives "#73" and "#83".
        Dim NotchRole As Role = ConstructRole("Not_Visible", eClassType.ComplexStringCourse, False)
        m_LeftStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#7" & CStr(m_RailCount), eClassType.StraightBeam, False)

        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)
        m_RightStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#8" & CStr(m_RailCount), eClassType.StraightBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)
        ' For the dropped Cleat1, non-C sections are pushed off the rail by the base end-clip
        ' thickness, then a rectangular notch is cut. C sections skip that push here, while the
        ' standard branch below applies it to C sections only.
        If b_DroppedCleat1 Then
            If b_DoNotCreateEndClip1 = False Then
                If IsCSection = False Then
                    Vec3d1.setFrom(CS.YAxis)
                    Vec3d1.Normalize()
                    Vec3d1.Multiply(D_EndClipThickness_Base)
                    PointB.Add(Vec3d1)
                    PointE.Add(Vec3d1)
                End If
                ' VRatColumnChangeHanding only selects the right (#8) or left (#7) role for the
                ' same geometry.
                If VRatColumnChangeHanding Then
                    Cleat1 = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_RightStrutEndCleatRole, PointB, PointE, CS_Cleat1)
                Else
                    Cleat1 = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_LeftStrutEndCleatRole, PointB, PointE, CS_Cleat1)
                End If

            End If
            ' Resets the frame from CS so the notch frame does not inherit the cleat section's
            ' quarter turn.
            CS_Cleat1.setFrom(CS)

            ' The notch frame starts at Arm_Start, moves off the rail by thickness1 (plus clip for
            ' non-C sections), and rises to GaugeLine2 / 2 - BoltCSRotation + Cleat.Lenght, which
            ' matches PointE's height.
            CS_Cleat1.Origin = Arm_Start
            If IsCSection = False Then
                Vec3d1.Create(0, D_thickness1 + D_EndClipThickness_Base, ((m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation) + StrutData.Cleat.Lenght)
            Else
                Vec3d1.Create(0, D_thickness1, ((m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation) + StrutData.Cleat.Lenght)
            End If

            CS_Cleat1.TranslateCS(Vec3d1)
            CS_Cleat1.RotateCSAroundY(Math.PI / 2)
            PointMe1.Create(0, 0, 0)
            ' The contour is Cleat.Lenght - 38 long and 13 (2 * 6.5) wide from the frame origin;
            ' e.g. Cleat.Lenght 100 gives a 62 by 13 rectangle.
            PointMe2.Create(StrutData.Cleat.Lenght - 38, 0, 0)
            PointMe3.Create(StrutData.Cleat.Lenght - 38, 2 * 6.5, 0)
            PointMe4.Create(0, 2 * 6.5, 0)

            PointMe1.TransformBy(CS_Cleat1.Matrix3d)
            PointMe2.TransformBy(CS_Cleat1.Matrix3d)
            PointMe3.TransformBy(CS_Cleat1.Matrix3d)
            PointMe4.TransformBy(CS_Cleat1.Matrix3d)
            Points = New Point3dArrayClass
            Points.Add(PointMe1)
            Points.Add(PointMe2)
            Points.Add(PointMe3)
            Points.Add(PointMe4)

            Dim V_Rat_Cleat_Notch As New AugPolygon3d
            V_Rat_Cleat_Notch.AppendVertices(Points)

            Dim Cleat_Notch As BeamMultiContourNotch

            ' The notch is cut into Cleat1 with eBeamEnd.eUnknown and is added to m_ResultObjects
            ' as its own object.
            Cleat_Notch = Cleat1.addBeamMultiContourNotch(NotchRole, eBeamEnd.eUnknown, V_Rat_Cleat_Notch)
            m_ResultObjects.Add(Cleat_Notch)
        Else
            ' For the standard Cleat1, only C sections are pushed off the rail by the base
            ' end-clip thickness; other sections keep PointB and PointE where they are.
            If IsCSection Then

                Vec3d1.setFrom(CS.YAxis)
                Vec3d1.Normalize()
                Vec3d1.Multiply(D_EndClipThickness_Base)
                PointB.Add(Vec3d1)
                PointE.Add(Vec3d1)
            End If
            If VRatColumnChangeHanding Then
                Cleat1 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_RightStrutEndCleatRole, PointB, PointE, CS_Cleat1)


            Else
                Cleat1 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_LeftStrutEndCleatRole, PointB, PointE, CS_Cleat1)


            End If


        End If

        ' Attributes come from the end-cleat settings. ItemNumber is written only when
        ' EndCleatCommodity is non-empty.
        Cleat1.SetBeamRefAxis(eProfRefAxis.eProfRefAxis_Web)
        Cleat1.Material = EndCleatMaterial
        Cleat1.Coating = EndCleatCoating
        Cleat1.Denotation = EndCleatName
        Cleat1.Note = EndCleatOthers
        If EndCleatCommodity <> "" Then Cleat1.ItemNumber = EndCleatCommodity
        m_ResultObjects.Add(Cleat1)

        Dim Plane1 As New plane
        ' Cleat2's axis is Cleat1's PointB and PointE projected along Y onto a plane through the
        ' upper strut end. For a dropped upper cleat, the plane point first moves back by
        ' thickness2, undoing the earlier +Y shift of Arm_End.
        Point3d1.setFrom(Arm_End)
        If b_DroppedCleat2 Then

            Vec3d1.setFrom(CS.YAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(-D_thickness2)
            Point3d1.Add(Vec3d1)
        End If
        Plane1.CreateFromPointAndNormal(Point3d1, CS.YAxis)
        PointB.orthoProject(Plane1)
        PointE.orthoProject(Plane1)

        CS_Cleat1.setFrom(CS)

        ' These roles repeat the rail index twice, so rail 3 gives "#733" and "#833", distinct
        ' from Cleat1's "#73" and "#83".
        m_LeftStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#7" & CStr(m_RailCount) & CStr(m_RailCount), eClassType.StraightBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)
        m_RightStrutEndCleatRole = ConstructRole(EndCleatModelRoleName & "#8" & CStr(m_RailCount) & CStr(m_RailCount), eClassType.StraightBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)
        ' In eaves mode no Cleat2 is made. Two 60-long ridge cleats sit Cleat.Offset either side
        ' along X, at the eaves beam gauge line plus 30.
        If IsEavesHanger Then
            CS_Cleat1.setFrom(CS)

            CS_Cleat1.Origin = Arm_End
            ' For example, Height 200, GaugeLine1 50, GaugeLine2 60 and EavesBeamGaugeLine3 40
            ' give 200 - 50 - 30 - 40 + 30 = 110 above the upper strut end.
            Vec3d1.Create(-StrutData.Cleat.Offset, 0, m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2) - m_EavesBraceData.EavesBeamGaugeLine3 + 30)
            CS_Cleat1.TranslateCS(Vec3d1)

            CS_Cleat1.RotateCSAroundY(PI / 2)
            CS_Cleat1.RotateCSAroundX(PI / 2)
            PointB.setFrom(CS_Cleat1.Origin)
            Vec3d1.setFrom(CS.ZAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(-60)
            PointE.setFrom(PointB)
            PointE.Add(Vec3d1)
            ' RidgeCleat1 runs 60 along -Z from the frame origin and always takes the left role,
            ' whatever VRatColumnChangeHanding holds.
            RidgeCleat1 = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_LeftStrutEndCleatRole, PointB, PointE, CS_Cleat1)

            RidgeCleat1.SetBeamRefAxis(eProfRefAxis.eProfRefAxis_TopFlangeToe)
            RidgeCleat1.Material = EndCleatMaterial
            RidgeCleat1.Coating = EndCleatCoating
            RidgeCleat1.Denotation = EndCleatName
            RidgeCleat1.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then RidgeCleat1.ItemNumber = EndCleatCommodity
            m_ResultObjects.Add(RidgeCleat1)

            'RidgeCleat2
            Vec3d1.setFrom(CS.XAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(StrutData.Cleat.Offset * 2)
            PointB.Add(Vec3d1)
            PointE.Add(Vec3d1)
            ' RidgeCleat2 takes the same points shifted 2 * Cleat.Offset along X, from -Offset to
            ' +Offset. It is created with start and end swapped, under the right role, in the same
            ' frame.
            RidgeCleat2 = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_RightStrutEndCleatRole, PointE, PointB, CS_Cleat1)

            RidgeCleat2.SetBeamRefAxis(eProfRefAxis.eProfRefAxis_TopFlangeToe)
            RidgeCleat2.Material = EndCleatMaterial
            RidgeCleat2.Coating = EndCleatCoating
            RidgeCleat2.Denotation = EndCleatName
            RidgeCleat2.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then RidgeCleat2.ItemNumber = EndCleatCommodity
            m_ResultObjects.Add(RidgeCleat2)

        Else

            ' The dropped Cleat2 mirrors Cleat1 with Y reversed: non-C sections move
            ' -D_EndClipThickness_EndPoint along Y. It is created from PointE to PointB, so it
            ' runs the opposite way.
            If b_DroppedCleat2 Then
                If b_DoNotCreateEndClip2 = False Then
                    If IsCSection = False Then
                        Vec3d1.setFrom(CS.YAxis)
                        Vec3d1.Normalize()
                        Vec3d1.Multiply(-D_EndClipThickness_EndPoint)
                        PointB.Add(Vec3d1)
                        PointE.Add(Vec3d1)
                    End If
                    If VRatColumnChangeHanding Then
                        Cleat2 = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_RightStrutEndCleatRole, PointE, PointB, CS_Cleat1)
                    Else
                        Cleat2 = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_LeftStrutEndCleatRole, PointE, PointB, CS_Cleat1)
                    End If


                End If
                CS_Cleat1.setFrom(CS)

                ' Arm_End already carries +thickness2, so the -thickness2 here brings the notch
                ' frame back to the rail face before the clip is subtracted. The contour below
                ' uses -13 instead of +13, so the notch lies on the mirrored side.
                CS_Cleat1.Origin = Arm_End
                If IsCSection Then
                    Vec3d1.Create(0, -D_thickness2, StrutData.Cleat.Lenght + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                Else
                    Vec3d1.Create(0, -D_EndClipThickness_EndPoint - D_thickness2, StrutData.Cleat.Lenght + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                End If
                CS_Cleat1.TranslateCS(Vec3d1)

                CS_Cleat1.RotateCSAroundY(Math.PI / 2)
                PointMe1.Create(0, 0, 0)
                PointMe2.Create(StrutData.Cleat.Lenght - 38, 0, 0)
                PointMe3.Create(StrutData.Cleat.Lenght - 38, -2 * 6.5, 0)
                PointMe4.Create(0, -2 * 6.5, 0)

                PointMe1.TransformBy(CS_Cleat1.Matrix3d)
                PointMe2.TransformBy(CS_Cleat1.Matrix3d)
                PointMe3.TransformBy(CS_Cleat1.Matrix3d)
                PointMe4.TransformBy(CS_Cleat1.Matrix3d)
                Points = New Point3dArrayClass
                Points.Add(PointMe1)
                Points.Add(PointMe2)
                Points.Add(PointMe3)
                Points.Add(PointMe4)

                Dim V_Rat_Cleat_Notch_For_Point As New AugPolygon3d
                V_Rat_Cleat_Notch_For_Point.AppendVertices(Points)

                Dim Cleat_Notch_For_Point As BeamMultiContourNotch

                Cleat_Notch_For_Point = Cleat2.addBeamMultiContourNotch(NotchRole, eBeamEnd.eUnknown, V_Rat_Cleat_Notch_For_Point)
                m_ResultObjects.Add(Cleat_Notch_For_Point)

            Else
                ' The standard Cleat2 follows Cleat1's rule: only C sections move, here by
                ' -D_EndClipThickness_EndPoint along Y.
                If IsCSection Then
                    Vec3d1.setFrom(CS.YAxis)
                    Vec3d1.Normalize()
                    Vec3d1.Multiply(-D_EndClipThickness_EndPoint)
                    PointB.Add(Vec3d1)
                    PointE.Add(Vec3d1)

                End If
                If VRatColumnChangeHanding Then
                    Cleat2 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_RightStrutEndCleatRole, PointE, PointB, CS_Cleat1)

                Else
                    Cleat2 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_LeftStrutEndCleatRole, PointE, PointB, CS_Cleat1)

                End If


            End If

            ' Cleat2 is assigned only outside eaves mode, so every later use of it sits inside an
            ' IsEavesHanger = False block.
            Cleat2.SetBeamRefAxis(eProfRefAxis.eProfRefAxis_Web)
            Cleat2.Material = EndCleatMaterial
            Cleat2.Coating = EndCleatCoating
            Cleat2.Denotation = EndCleatName
            Cleat2.Note = EndCleatOthers
            If EndCleatCommodity <> "" Then Cleat2.ItemNumber = EndCleatCommodity

            m_ResultObjects.Add(Cleat2)
        End If

        ' Both strut ends are raised along Z by Height - GaugeLine1 - GaugeLine2 / 2; with the
        ' numbers above that is 200 - 50 - 30 = 120.
        PointB.setFrom(Arm_Start)
        PointE.setFrom(Arm_End)
        Vec3d1.setFrom(CS.ZAxis)
        Vec3d1.Normalize()
        Vec3d1.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2))
        PointB.Add(Vec3d1)
        PointE.Add(Vec3d1)

        ' The strut section frame is the working frame turned a quarter turn about Z, then a
        ' quarter turn back about X.
        CS_Cleat1.setFrom(CS)
        CS_Cleat1.RotateCSAroundZ(PI / 2)
        CS_Cleat1.RotateCSAroundX(-(PI / 2))
        m_PCRRole = ConstructRole(PCRModelRoleName & "#4" & CStr(m_RailCount), eClassType.StraightBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_PCRRole)
        Dim pBeam As StraightBeam
        ' The strut is created from PointE to PointB, so its StartPoint lies at Arm_End and its
        ' EndPoint at Arm_Start. Both shortenings below depend on that orientation.
        pBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_PCRRole, PointE, PointB, CS_Cleat1)

        pBeam.SetBeamRefAxis(eProfRefAxis.eProfRefAxis_Web)
        pBeam.Material = PCRMaterial
        pBeam.Coating = PCRCoating
        pBeam.Denotation = PCRName
        pBeam.Note = PCROthers
        If PCRCommodity <> "" Then pBeam.ItemNumber = PCRCommodity
        ' The strut is the assembly's main part, with PCRPrefix as its prefix and LotOrPhase as
        ' its assembly.
        pBeam.IsMainPart = True
        pBeam.MainPartPrefix = PCRPrefix
        pBeam.Assembly = LotOrPhase
        m_ResultObjects.Add(pBeam)

        ' Lower cutback, measured along +Y from EndPoint. A dropped cleat uses thickness1 + clip
        ' (non-C only) + EndGap + CSRotation. A standard cleat uses 2 * EndGap, plus clip for C
        ' sections. For example, thickness 2, EndGap 5, CSRotation 10 and no clip give 17 dropped
        ' and 10 standard.
        Vec3d1.setFrom(CS.YAxis)
        Vec3d1.Normalize()
        If b_DroppedCleat1 Then
            If IsCSection Then
                Vec3d1.Multiply(D_thickness1 + StrutData.EndGap + StrutData.CSRotation)
            Else
                Vec3d1.Multiply(D_thickness1 + D_EndClipThickness_Base + StrutData.EndGap + StrutData.CSRotation)
            End If
        Else

            If IsCSection = True Then
                Vec3d1.Multiply(D_EndClipThickness_Base + StrutData.EndGap * 2)
            Else
                Vec3d1.Multiply(StrutData.EndGap * 2)

            End If
        End If

        Point3d1.setFrom(pBeam.EndPoint)
        Point3d1.Add(Vec3d1)

        Plane1.CreateFromPointAndNormal(Point3d1, CS.YAxis)
        Dim FromStartShortening As BeamShortening
        ' This shortening is applied at eEndPoint because the strut runs top to bottom; it cuts
        ' the lower end at a plane normal to Y.
        FromStartShortening = pBeam.addBeamShortening(eBeamEnd.eEndPoint, Plane1)
        m_ResultObjects.Add(FromStartShortening)

        ' Upper cutback, measured along -Y from StartPoint. Eaves mode uses only Cleat.Rotation;
        ' otherwise it mirrors the lower rule with thickness2 and D_EndClipThickness_EndPoint.
        Vec3d1.setFrom(CS.YAxis)
        Vec3d1.Normalize()
        If IsEavesHanger Then
            Vec3d1.Multiply(-StrutData.Cleat.Rotation)
        Else

            If b_DroppedCleat2 Then
                If IsCSection = True Then
                    Vec3d1.Multiply(-(D_thickness2 + StrutData.EndGap + StrutData.CSRotation))
                Else
                    Vec3d1.Multiply(-(D_thickness2 + D_EndClipThickness_EndPoint + StrutData.EndGap + StrutData.CSRotation))
                End If
            Else
                If IsCSection = True Then
                    Vec3d1.Multiply(-(D_EndClipThickness_EndPoint + (StrutData.EndGap * 2)))
                Else
                    Vec3d1.Multiply(-((StrutData.EndGap * 2)))
                End If

            End If

        End If

        Point3d1.setFrom(pBeam.StartPoint)
        Point3d1.Add(Vec3d1)

        Plane1.CreateFromPointAndNormal(Point3d1, CS.YAxis)

        Dim FromEndShortening As BeamShortening
        FromEndShortening = pBeam.addBeamShortening(eBeamEnd.eStartPoint, Plane1)

        m_ResultObjects.Add(FromEndShortening)

        ' ObjArr is recreated before every Connect call, so each bolt receives only its own two
        ' parts.
        Dim ObjArr As AstObjectsArr
        ObjArr = ThisJoint.CreateObjectsArray()

        Dim NoOfBolt_Y As Integer = StrutData.NumberOfBolts_Y
        'compute bolt points
        'Cleat end holes

        'End Cleat first Hole
        CS_Cleat1.setFrom(CS)
        ' The lower hole frame is Arm_Start raised half a gauge in Z, then given a quarter turn
        ' about X.
        Vec3d1.setFrom(CS.ZAxis)
        Vec3d1.Normalize()
        Vec3d1.Multiply(m_RailData.GaugeLine2 / 2)
        Point3d1.setFrom(Arm_Start)
        Point3d1.Add(Vec3d1)
        CS_Cleat1.Origin = Point3d1
        CS_Cleat1.RotateCSAroundX(PI / 2)
        Point3d1.setFrom(CS_Cleat1.Origin)
        Point3d1.TransformBy(m_SystemCS.Matrix3d.Inverse)

        Dim RoleNotvisible As Role
        Dim CleatHoles As Hole
        ' Holes in Cleat1 are made only when both the left and right fixing bolts exist for this
        ' rail. They are round, BoltDiameter + 2 across (14 for diameter 12), in a rectangular
        ' pattern with pitch HolesPitch_X and counts 2 and 1.
        If m_StrutFixingBoltsLeft(m_RailCount) IsNot Nothing AndAlso m_StrutFixingBoltsRight(m_RailCount) IsNot Nothing Then

            RoleNotvisible = ConstructRole("Not_Visible", eClassType.Hole, False)

            CleatHoles = Cleat1.CreateHolePattern(RoleNotvisible, eHoleType.eHoleRound, ePatternArranger.eRectangularArrangement, StrutData.BoltDiameter + 2, eBeamEnd.eUnknown, CS_Cleat1)
            CleatHoles.SetRectangularArrangerInfo(StrutData.HolesPitch_X, 0, 2, 1)
            m_ResultObjects.Add(CleatHoles)

        End If

        ' Cleat2's holes follow the same rule for rail m_RailCount + 1 and are skipped in eaves
        ' mode, where Cleat2 is never created.
        If IsEavesHanger = False Then
            CS_Cleat1.setFrom(CS)
            'End Cleat second Hole
            Vec3d1.setFrom(CS.ZAxis)
            Vec3d1.Normalize()
            Vec3d1.Multiply(m_RailData.GaugeLine2 / 2)
            Point3d1.setFrom(Arm_End)
            Point3d1.Add(Vec3d1)
            CS_Cleat1.Origin = Point3d1
            NoOfBolt_Y = StrutData.NumberOfBolts_Y
            CS_Cleat1.RotateCSAroundX(PI / 2)

            If m_StrutFixingBoltsLeft(m_RailCount + 1) IsNot Nothing AndAlso m_StrutFixingBoltsRight(m_RailCount + 1) IsNot Nothing Then
                RoleNotvisible = ConstructRole("Not_Visible", eClassType.Hole, False)
                CleatHoles = Cleat2.CreateHolePattern(RoleNotvisible, eHoleType.eHoleRound, ePatternArranger.eRectangularArrangement, StrutData.BoltDiameter + 2, eBeamEnd.eUnknown, CS_Cleat1)
                CleatHoles.SetRectangularArrangerInfo(StrutData.HolesPitch_X, 0, 2, 1)
                m_ResultObjects.Add(CleatHoles)
            End If
        End If


        ' The Cleat1 bolt frame moves -Cleat.Offset along X. Along Y it moves the same distance as
        ' the lower cutback plus Cleat.Rotation. It rises by Cleat.CSRotation + GaugeLine2 / 2 -
        ' BoltCSRotation, then turns a quarter turn back about Y.
        CS_Cleat1.setFrom(CS)
        CS_Cleat1.Origin = Arm_Start

        If b_DroppedCleat1 Then

            If IsCSection Then
                Vec3d1.Create(-StrutData.Cleat.Offset, (D_thickness1 + StrutData.CSRotation + StrutData.EndGap) + StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
            Else
                Vec3d1.Create(-StrutData.Cleat.Offset, (D_thickness1 + D_EndClipThickness_Base + StrutData.CSRotation + StrutData.EndGap) + StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
            End If
        Else
            If IsCSection Then
                Vec3d1.Create(-StrutData.Cleat.Offset, (D_EndClipThickness_Base + (StrutData.EndGap * 2) + StrutData.Cleat.Rotation), StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)

            Else
                Vec3d1.Create(-StrutData.Cleat.Offset, ((StrutData.EndGap * 2) + StrutData.Cleat.Rotation), StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
            End If
        End If


        CS_Cleat1.TranslateCS(Vec3d1)
        CS_Cleat1.RotateCSAroundY(-PI / 2)
        Dim Bolt11 As Bolt

        ' Bolt11 and Bolt22 tie Cleat1 to the strut. They are assembled at the workshop when
        ' FactoryAssembledVRCleats is set and on site otherwise, with a hole tolerance of 2.
        Bolt11 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CS_Cleat1)
        If FactoryAssembledVRCleats Then
            Bolt11.AssemblyLocation = eAssembleLocation.eAssembleAtWorkshop
        Else
            Bolt11.AssemblyLocation = eAssembleLocation.eAssembleOnSite
        End If
        Bolt11.BoltSet = BoltsAssembly
        Bolt11.SetHoleTolerance(2, True)

        ObjArr = ThisJoint.CreateObjectsArray()
        ObjArr.Add(Cleat1)
        ObjArr.Add(pBeam)
        If FactoryAssembledVRCleats Then
            Bolt11.Connect(ObjArr, eAssembleLocation.eAssembleAtWorkshop)
        Else
            Bolt11.Connect(ObjArr, eAssembleLocation.eAssembleOnSite)
        End If
        m_ResultObjects.Add(Bolt11)


        ' The shift of -2 * Cleat.Offset along the turned frame's Z, followed by a half turn about
        ' Y, puts Bolt22 2 * Cleat.Offset from Bolt11, facing the other way.
        Vec3d1.Create(0, 0, (StrutData.Cleat.Offset * (-2)))
        CS_Cleat1.TranslateCS(Vec3d1)
        CS_Cleat1.RotateCSAroundY(PI)

        Dim Bolt22 As Bolt
        Bolt22 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CS_Cleat1)
        If FactoryAssembledVRCleats Then
            Bolt22.AssemblyLocation = eAssembleLocation.eAssembleAtWorkshop
        Else
            Bolt22.AssemblyLocation = eAssembleLocation.eAssembleOnSite
        End If
        Bolt22.BoltSet = BoltsAssembly
        Bolt22.SetHoleTolerance(2, True)
        ObjArr = ThisJoint.CreateObjectsArray
        ObjArr.Add(Cleat1)
        ObjArr.Add(pBeam)
        If FactoryAssembledVRCleats Then
            Bolt22.Connect(ObjArr, eAssembleLocation.eAssembleAtWorkshop)
        Else
            Bolt22.Connect(ObjArr, eAssembleLocation.eAssembleOnSite)
        End If

        m_ResultObjects.Add(Bolt22)

        ' In eaves mode, Bolt33 and Bolt44 fix each ridge cleat to its eaves beam and are always
        ' assembled on site. Bolt1 and Bolt2 fix each ridge cleat to the strut and are always
        ' assembled at the workshop, ignoring FactoryAssembledVRCleats.
        If IsEavesHanger Then
            CS_Cleat1.setFrom(CS)
            CS_Cleat1.Origin = Arm_End
            ' Bolt33 sits Cleat.Offset + 53 (28 + 25) along -X at the eaves gauge line, without
            ' the +30 used for the ridge cleats. Its arguments 50, 0, 2, 1 differ from the 0, 0,
            ' 1, 1 of the single cleat bolts.
            Vec3d1.Create(-StrutData.Cleat.Offset - (28 + 25), 0, m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2) - m_EavesBraceData.EavesBeamGaugeLine3)
            CS_Cleat1.TranslateCS(Vec3d1)
            CS_Cleat1.RotateCSAroundX(-PI / 2)
            Dim Bolt33 As Bolt
            Bolt33 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 50, 0, 2, 1, StrutData.BoltDiameter, CS_Cleat1)
            Bolt33.AssemblyLocation = eAssembleLocation.eAssembleOnSite
            Bolt33.BoltSet = BoltsAssembly
            Bolt33.SetHoleTolerance(2, True)

            ObjArr = ThisJoint.CreateObjectsArray
            ObjArr.Add(RidgeCleat1)
            ObjArr.Add(m_LeftEavesBeam)
            Bolt33.Connect(ObjArr, eAssembleLocation.eAssembleOnSite)
            m_ResultObjects.Add(Bolt33)

            ' Bolt44 shifts 2 * (Cleat.Offset + 53) along X to the right eaves beam; e.g. Offset
            ' 40 gives 186.
            Vec3d1.Create((StrutData.Cleat.Offset + (28 + 25)) * 2, 0, 0)
            CS_Cleat1.TranslateCS(Vec3d1)
            Dim Bolt44 As Bolt
            Bolt44 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 50, 0, 2, 1, StrutData.BoltDiameter, CS_Cleat1)
            Bolt44.AssemblyLocation = eAssembleLocation.eAssembleOnSite
            Bolt44.BoltSet = BoltsAssembly
            Bolt44.SetHoleTolerance(2, True)
            ObjArr = ThisJoint.CreateObjectsArray
            ObjArr.Add(RidgeCleat2)
            ObjArr.Add(m_RightEavesBeam)
            Bolt44.Connect(ObjArr, eAssembleLocation.eAssembleOnSite)
            m_ResultObjects.Add(Bolt44)


            CS_Cleat1.setFrom(CS)
            CS_Cleat1.Origin = Arm_End
            ' The Bolt1 frame sits -Cleat.Offset along X and -60 along Y from the upper strut end,
            ' at the eaves gauge line.
            Vec3d1.Create(-StrutData.Cleat.Offset, -60, m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2) - m_EavesBraceData.EavesBeamGaugeLine3)
            CS_Cleat1.TranslateCS(Vec3d1)
            CS_Cleat1.RotateCSAroundY(-PI / 2)
            Dim Bolt1 As Bolt
            Bolt1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CS_Cleat1)
            Bolt1.AssemblyLocation = eAssembleLocation.eAssembleAtWorkshop
            Bolt1.BoltSet = BoltsAssembly
            Bolt1.SetHoleTolerance(2, True)

            ObjArr = ThisJoint.CreateObjectsArray
            ObjArr.Add(RidgeCleat1)
            ObjArr.Add(pBeam)
            Bolt1.Connect(ObjArr, eAssembleLocation.eAssembleAtWorkshop)
            m_ResultObjects.Add(Bolt1)


            ' Turning back, shifting 2 * Cleat.Offset along X, then turning again places Bolt2 at
            ' the mirrored ridge cleat.
            CS_Cleat1.RotateCSAroundY(PI / 2)
            Vec3d1.Create((StrutData.Cleat.Offset) * 2, 0, 0)

            CS_Cleat1.TranslateCS(Vec3d1)
            CS_Cleat1.RotateCSAroundY(PI / 2)
            Dim Bolt2 As Bolt
            Bolt2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CS_Cleat1)
            Bolt2.AssemblyLocation = eAssembleLocation.eAssembleAtWorkshop
            Bolt2.BoltSet = BoltsAssembly
            Bolt2.SetHoleTolerance(2, True)

            ObjArr = ThisJoint.CreateObjectsArray
            ObjArr.Add(RidgeCleat2)
            ObjArr.Add(pBeam)
            Bolt2.Connect(ObjArr, eAssembleLocation.eAssembleAtWorkshop)
            m_ResultObjects.Add(Bolt2)

            'step up bolts and cleat2 positions.
            Dim Hole1 As BoltHoleDefinition
            ' The ridge cleat holes become XY slots of length 60 + BoltDiameter + 2, so diameter
            ' 12 gives 74.
            Hole1 = ThisJoint.CreateBoltHoleParameter

            Hole1.HoleType = eHoleType.eHoleSlot
            Hole1.HoleDirection = eAxisDirection.eXYAxisDirection

            Hole1.HoleSlotLength = (60 + StrutData.BoltDiameter) + 2

            ' Only RidgeCleat1 and RidgeCleat2 are passed to ChangeHole; the strut side keeps the
            ' round hole with tolerance 2 set above.
            Bolt1.ChangeHole(RidgeCleat1, Hole1)
            Bolt2.ChangeHole(RidgeCleat2, Hole1)

        Else
            ' These bolts mirror Bolt11 and Bolt22 onto Cleat2 with every Y term negated, and
            ' follow FactoryAssembledVRCleats the same way.
            CS_Cleat1.setFrom(CS)
            CS_Cleat1.Origin = Arm_End

            If b_DroppedCleat2 Then
                If IsCSection Then
                    Vec3d1.Create(-StrutData.Cleat.Offset, (-(D_thickness2) - StrutData.CSRotation) - StrutData.EndGap - StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)

                Else
                    Vec3d1.Create(-StrutData.Cleat.Offset, (-D_thickness2 - D_EndClipThickness_EndPoint) - StrutData.CSRotation - StrutData.EndGap - StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                End If
            Else
                If IsCSection Then
                    Vec3d1.Create(-StrutData.Cleat.Offset, (-D_EndClipThickness_EndPoint - (StrutData.EndGap * 2) - StrutData.Cleat.Rotation), StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                Else
                    Vec3d1.Create(-StrutData.Cleat.Offset, (-(StrutData.EndGap * 2) - StrutData.Cleat.Rotation), StrutData.Cleat.CSRotation + (m_RailData.GaugeLine2 / 2) - StrutData.BoltCSRotation)
                End If

            End If

            CS_Cleat1.TranslateCS(Vec3d1)
            CS_Cleat1.RotateCSAroundY(-PI / 2)
            Dim Bolt1 As Bolt
            Bolt1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CS_Cleat1)
            If FactoryAssembledVRCleats Then
                Bolt1.AssemblyLocation = eAssembleLocation.eAssembleAtWorkshop
            Else
                Bolt1.AssemblyLocation = eAssembleLocation.eAssembleOnSite
            End If
            Bolt1.BoltSet = BoltsAssembly
            Bolt1.SetHoleTolerance(2, True)
            ObjArr = ThisJoint.CreateObjectsArray
            ObjArr.Add(Cleat2)
            ObjArr.Add(pBeam)
            If FactoryAssembledVRCleats Then
                Bolt1.Connect(ObjArr, eAssembleLocation.eAssembleAtWorkshop)
            Else
                Bolt1.Connect(ObjArr, eAssembleLocation.eAssembleOnSite)
            End If
            m_ResultObjects.Add(Bolt1)

            ' The same -2 * Cleat.Offset shift and half turn used for Bolt22 put Bolt2 on the
            ' other side of the strut axis.
            Vec3d1.Create(0, 0, StrutData.Cleat.Offset * (-2))

            CS_Cleat1.TranslateCS(Vec3d1)
            CS_Cleat1.RotateCSAroundY(PI)
            Dim Bolt2 As Bolt
            Bolt2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CS_Cleat1)

            If FactoryAssembledVRCleats Then
                Bolt2.AssemblyLocation = eAssembleLocation.eAssembleAtWorkshop
            Else
                Bolt2.AssemblyLocation = eAssembleLocation.eAssembleOnSite
            End If
            Bolt2.BoltSet = BoltsAssembly
            Bolt2.SetHoleTolerance(2, True)
            ObjArr = ThisJoint.CreateObjectsArray
            ObjArr.Add(Cleat2)
            ObjArr.Add(pBeam)
            If FactoryAssembledVRCleats Then
                Bolt2.Connect(ObjArr, eAssembleLocation.eAssembleAtWorkshop)
            Else
                Bolt2.Connect(ObjArr, eAssembleLocation.eAssembleOnSite)
            End If
            m_ResultObjects.Add(Bolt2)

        End If

    End Sub


#End Region

End Class
