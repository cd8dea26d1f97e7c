' Builds the purlin ties of the anti-sag joint between two adjacent purlins, and finds a cleat's
' web bolt to measure where the cleat sits. CreateUltraPurlinTie moves a setting-out point along
' the system X axis and runs a line along system Y to hit the two purlins. It creates the tie
' between the hit points and trims both ends through CreatePurlinTieNotch, then adds hole patterns
' to the purlins. GetCleatDistToSysCS uses GetCleatWebBolt, which picks the first connected bolt,
' bolt group or hole whose Z axis is parallel to the reference beam's Y axis. The methods share
' joint state such as SystemCS, Purlins, PurlinData, m_PurlinCount, m_RowCount and ResultObjects.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Math
Imports System.IO
Imports System
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.GeneralHelpers.Operations
Imports ASBaseLibrary.ProcessTemplate
Imports ASBaseLibrary.ConstructionHelpers

Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports AstSTEELAUTOMATIONLib
Imports System.Windows.Forms

Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

    ''' <summary>
    ''' Returns the X coordinate of the cleat's web bolt origin in SystemCS coordinates, found by
    ''' applying the inverse system matrix. For example, an origin lying 150 along the system X axis
    ''' from the SystemCS origin returns 150. If no web bolt is found, the user gets a warning and
    ''' CancelRuleException aborts the rule.
    ''' </summary>
    Private Function GetCleatDistToSysCS(cleat As StraightBeam) As Double

        Dim CleatWebBolt = GetCleatWebBolt(cleat)

        If CleatWebBolt Is Nothing Then
            MsgBox(DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, ApplicationTitle)

            Throw New CancelRuleException
        End If

        Dim pnt As New DSCGEOMCOMLib.Point3d
        pnt = CleatWebBolt.cs.Origin
        pnt.TransformBy(SystemCS.Matrix3d.Inverse)

        Return pnt.x

    End Function




    ''' <summary>
    ''' Walks the cleat's connected objects in order and returns the first bolt, bolt group or hole
    ''' whose Z axis is parallel to the reference beam's start Y axis. It returns Nothing when the
    ''' cleat has no connected objects or when none of them matches.
    ''' </summary>
    Private Function GetCleatWebBolt(cleat As StraightBeam) As Bolt
        Dim CleatWebBolt As Bolt

        CleatWebBolt = Nothing

        Dim cleatchilds As AstObjectsArr

        cleatchilds = cleat.GetConnectedObjects
        If cleatchilds Is Nothing OrElse cleatchilds.Count < 1 Then
            Return CleatWebBolt
        End If

        'Find first hole to offset clip
        Dim EAxisBeamCS As New CS3d
        ' The eaves beam takes precedence over the ridge-eaves beam when both flags are set.
        If IsEavesBeam Then
            EAxisBeamCS = EavesBeam.getSysCSStart
        ElseIf IsRidgeEavesBeam Then
            EAxisBeamCS = RidgeEavesBeam.getSysCSStart
        End If

        Dim l_count As Integer
        l_count = 0

        Dim child As IAstObject
        Dim cleatBolt As Bolt
        Dim bcs As New DSCGEOMCOMLib.CS3d
        For l_count = 0 To cleatchilds.Count - 1
            child = cleatchilds(l_count)
            If child.IsKindOf(eClassType.BOLT_CLASS) OrElse child.IsKindOf(eClassType.BOLTGROUP_CLASS) OrElse child.IsKindOf(eClassType.HOLE_CLASS) Then
                ' Bolt groups and holes are held through the same Bolt reference, and only their
                ' cs is read.
                cleatBolt = child
                If cleatBolt.cs.ZAxis.IsParallelWith(EAxisBeamCS.YAxis) Then
                    CleatWebBolt = cleatBolt

                    Return CleatWebBolt
                End If
            End If
        Next l_count

        CleatWebBolt = Nothing
        Return CleatWebBolt

    End Function

    ''' <summary>
    ''' Same search as the overload above, but the reference axis comes from the given beam. A
    ''' Nothing cleat returns Nothing at once, but eBeam is dereferenced, so it must be set whenever
    ''' the cleat has connected objects.
    ''' </summary>
    Private Function GetCleatWebBolt(cleat As StraightBeam, eBeam As StraightBeam) As Bolt
        Dim CleatWebBolt As Bolt
        CleatWebBolt = Nothing

        If cleat Is Nothing Then
            Return CleatWebBolt
        End If

        Dim cleatchilds As AstObjectsArr
        cleatchilds = cleat.GetConnectedObjects
        If cleatchilds Is Nothing OrElse cleatchilds.Count < 1 Then
            Return CleatWebBolt
        End If

        'Find first hole to offset clip
        Dim EAxisBeamCS As New DSCGEOMCOMLib.CS3d
        EAxisBeamCS = eBeam.getSysCSStart

        Dim l_count As Integer
        l_count = 0

        Dim child As IAstObject
        Dim cleatBolt As Bolt

        Dim bcs As New DSCGEOMCOMLib.CS3d

        For l_count = 0 To cleatchilds.Count - 1
            child = cleatchilds(l_count)
            If child.IsKindOf(eClassType.BOLT_CLASS) OrElse child.IsKindOf(eClassType.BOLTGROUP_CLASS) OrElse child.IsKindOf(eClassType.HOLE_CLASS) Then
                cleatBolt = child

                ' The bolt's cs is copied into bcs before its Z axis is tested.
                bcs.setFrom(cleatBolt.cs)

                If bcs.ZAxis.IsParallelWith(EAxisBeamCS.YAxis) Then
                    CleatWebBolt = cleatBolt
                    Return CleatWebBolt
                End If
            End If
        Next l_count

        CleatWebBolt = Nothing
        Return CleatWebBolt
    End Function

    ''' <summary>
    ''' Creates one tie between Purlins(m_PurlinCount) and the next purlin, at SettingOut along the
    ''' system X axis, so m_PurlinCount + 1 must be a valid purlin index. StrutData supplies the
    ''' section, offset and bolt diameter.
    ''' </summary>
    Private Sub CreateUltraPurlinTie(SettingOut As Double, StrutData As ColdRolledStrut)
        Dim PurlinTie As StraightBeam

        '-1 means, upside down, so that, ugly sag part which supports sling and clocking need not to design upside down
        'Actually for HookBolts, Purlin-Purlin directional sense changes, so we can do this with -1 multiplication.
        Dim MultiplicationFactor As Integer
        MultiplicationFactor = 1
        ' With HookBolts every gauge-line shift changes sign. For example, with GaugeLine2 = 60
        ' the first end moves +30 in Z instead of -30.
        If CladdingFixing = "HookBolts" Then
            MultiplicationFactor = -1
        End If

        Dim BraceLeftMostCS As New DSCGEOMCOMLib.CS3d
        Dim VecTransVect As New DSCGEOMCOMLib.Vector3d
        Dim SettingOutPoint As New DSCGEOMCOMLib.Point3d
        BraceLeftMostCS.setFrom(SystemCS)
        VecTransVect.setFrom(BraceLeftMostCS.XAxis)
        VecTransVect.Normalize()
        VecTransVect.Multiply(SettingOut)

        SettingOutPoint.setFrom(BraceLeftMostCS.Origin)
        SettingOutPoint.Add(VecTransVect)
        BraceLeftMostCS.Origin = SettingOutPoint
        Dim Point1 As New Point3d
        Dim Point2 As New Point3d
        Dim ActualPurlinBefore As StraightBeam
        Dim ActualPurlinAfter As StraightBeam
        ActualPurlinBefore = Purlins(m_PurlinCount)
        ActualPurlinAfter = Purlins(m_PurlinCount + 1)
        ' The start point lies far back along local Y, at a local Z height midway between the two
        ' gauge lines. For example, GaugeLine1 = 40 and GaugeLine2 = 60 give Z = 70.
        Point1.Create(0, -999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        Point1.TransformBy(BraceLeftMostCS.Matrix3d)

        'Find the intersection point with purlin by creating an axis
        Dim Axis1 As New Axis
        Axis1.Direction.setFrom(BraceLeftMostCS.YAxis)
        Axis1.Origin.setFrom(Point1)
        Dim ips As New Point3d
        ' Intersecting the Y-direction axis with each purlin gives Point1 on the earlier purlin
        ' and Point2 on the later one. If either intersection is missing, the rule is cancelled.
        If Not Axis1.IntersectWithBeam(ActualPurlinBefore, ips, 0, True, False) Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        Point1.setFrom(ips)
        If Not Axis1.IntersectWithBeam(ActualPurlinAfter, ips, 0, True, False) Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        Point2.setFrom(ips)

        Dim PurlinTieFrontPnt1 As New Point3d
        Dim PurlinTieFrontPnt2 As New Point3d

        PurlinTieFrontPnt1.setFrom(Point1)
        VecTransVect.setFrom(BraceLeftMostCS.ZAxis)
        VecTransVect.Normalize()

        ' The two ends are shifted in opposite directions. With the numbers above, the tie starts
        ' at Z = 40 (70 - 30) on the first purlin and ends at Z = 100 (70 + 30) on the second.
        VecTransVect.Multiply(PurlinData.GaugeLine2 / -2 * MultiplicationFactor)
        PurlinTieFrontPnt1.Add(VecTransVect)

        PurlinTieFrontPnt2.setFrom(Point2)
        VecTransVect.Multiply(-1)
        PurlinTieFrontPnt2.Add(VecTransVect)

        Dim PurlinTieCS As New DSCGEOMCOMLib.CS3d
        PurlinTieCS.setFrom(BraceLeftMostCS)
        ' The two quarter turns orient the tie's CS, and then the reference axis and the negated
        ' strut offset place the section.
        PurlinTieCS.RotateCSAroundZ(Math.PI / 2)
        PurlinTieCS.RotateCSAroundX(Math.PI / 2)
        ' The role name joins the counters with no separator, so purlin 3 in row 0 gives "#4230".
        m_SagBarRole = ConstructRole(PurlinTieModelRoleName & "#42" & m_PurlinCount & m_RowCount, eClassType.SAG_BAR_CLASS, False)
        EnableBeamAttributes(m_SagBarRole)
        PurlinTie = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SagBarRole, PurlinTieFrontPnt1, PurlinTieFrontPnt2, PurlinTieCS)
        PurlinTie.SetBeamRefAxis(eProfRefAxis.RRightBottom)
        PurlinTie.BeamOffsetX = StrutData.Offset * -1

        PurlinTie.Material = PurlinTieMaterial
        PurlinTie.Coating = PurlinTieCoating
        PurlinTie.Denotation = PurlinTieName
        PurlinTie.Note = PurlinTieOthers
        If PurlinTieCommodity <> "" Then
            PurlinTie.ItemNumber = PurlinTieCommodity
        End If
        PurlinTie.IsMainPart = True
        PurlinTie.MainPartPrefix = PurlinTiePrefix

        PurlinTie.Assembly = LotOrPhase
        ResultObjects.Add(PurlinTie)

        ' Both ends get the same notch-and-shortening treatment, with the start and end shapes
        ' mirrored.
        CreatePurlinTieNotch(PurlinTie, eBeamEnd.eBeamStartPt, SystemCS, ResultObjects)
        CreatePurlinTieNotch(PurlinTie, eBeamEnd.eBeamEndPt, SystemCS, ResultObjects)

        ' The hole CS for the earlier purlin uses the unshifted intersection Point1.
        PurlinTieCS.setFrom(BraceLeftMostCS)
        PurlinTieCS.Origin = Point1
        PurlinTieCS.RotateCSAroundX(Math.PI / 2)

        Dim nholecount As New Integer
        nholecount = 2
        Dim isSrsOffset As New Boolean
        isSrsOffset = False
        Dim SettingOutCount As Integer
        Dim RunningSettingOut As New Double
        ' A diagonal brace two purlins back reduces this end to a single hole, unless this is
        ' purlin 2 and the row has an SRS offset.
        If m_PurlinCount > 1 AndAlso m_IsDiagonalBrace(m_PurlinCount - 2, m_NumberOfRows) Then
            If Not (m_PurlinCount = 2 AndAlso m_IsSRSOffset(m_RowCount)) Then
                isSrsOffset = True
            End If
        End If

        ' On the first purlin at an eaves beam, running totals of the first three eaves
        ' setting-outs are compared with SettingOut within 2. For example, 500, 300 and 400 give
        ' totals 500, 800 and 1200, so a SettingOut of 801 matches at 800.
        If (m_PurlinCount = 0 AndAlso IsEavesBeam) Then
            RunningSettingOut = 0.0
            For SettingOutCount = 0 To 2
                RunningSettingOut = RunningSettingOut + m_EavesBraceSettingOuts(SettingOutCount)
                If Math.Abs(SettingOut - RunningSettingOut) < 2 Then
                    isSrsOffset = True
                    Exit For
                End If
            Next
        End If

        If isSrsOffset Then
            nholecount = 1

            ' A single hole is moved half a gauge spacing along local Y (-30 for a GaugeLine2 of
            ' 60), and the sign flips for HookBolts.
            VecTransVect.Create(0, PurlinData.GaugeLine2 / -2, 0)
            If CladdingFixing = "HookBolts" Then
                VecTransVect.Multiply(-1)
            End If
            PurlinTieCS.TranslateCS((VecTransVect))
        End If

        Dim role1 As Role
        role1 = ConstructRole("Hole", eClassType.HOLE_FEATURE_CLASS, False)
        ' The hole diameter is the bolt diameter plus 2, laid out as one row of nholecount holes
        ' spaced GaugeLine2 apart.
        Dim Hole1 As Hole = ActualPurlinBefore.CreateHolePattern(role1, eHoleType.eReisslochHole, 2, StrutData.BoltDiameter + 2, 0, PurlinTieCS)
        Hole1.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, nholecount)
        ResultObjects.Add(Hole1)
        ' The count and flag are reset so the later purlin's hole layout is decided on its own.
        nholecount = 2
        isSrsOffset = False
        PurlinTieCS.setFrom(BraceLeftMostCS)
        PurlinTieCS.Origin = Point2
        PurlinTieCS.RotateCSAroundX(Math.PI / 2)
        ' Mirrors the earlier check by looking for a diagonal brace two purlins ahead, which is
        ' only checked while such a purlin exists.
        If m_PurlinCount < NumberOfPurlins - 2 AndAlso m_IsDiagonalBrace(m_PurlinCount + 2, m_NumberOfRows) Then
            isSrsOffset = True
        End If


        ' For the last purlin pair at a ridge-eaves beam, the same running-total match uses
        ' m_SettingOutUpper.
        If m_PurlinCount = NumberOfPurlins - 2 AndAlso IsRidgeEavesBeam Then
            RunningSettingOut = 0.0
            For SettingOutCount = 0 To 2
                RunningSettingOut = RunningSettingOut + m_SettingOutUpper(SettingOutCount)
                If Math.Abs(SettingOut - RunningSettingOut) < 2 Then
                    isSrsOffset = True
                    Exit For
                End If
            Next
        End If

        If isSrsOffset Then
            nholecount = 1
            ' Moves the single hole the opposite way to the earlier purlin's shift.
            VecTransVect.Create(0, PurlinData.GaugeLine2 / 2, 0)
            If CladdingFixing = "HookBolts" Then
                VecTransVect.Multiply(-1)
            End If
            PurlinTieCS.TranslateCS((VecTransVect))
        End If

        ' Holes in the later purlin are made only for the last pair or for the single-hole case,
        ' and the hole role is reused from the first pattern.
        If m_PurlinCount = NumberOfPurlins - 2 OrElse nholecount = 1 Then
            Dim Hole1a As Hole = ActualPurlinAfter.CreateHolePattern(role1, eHoleType.eReisslochHole, 2, StrutData.BoltDiameter + 2, 0, PurlinTieCS)
            Hole1a.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, nholecount)
            ResultObjects.Add((Hole1a))
        End If

    End Sub

    'This s for PurlinTie too
    Friend Shared Sub CreatePurlinTieNotch(ByRef tie As StraightBeam, ByVal bEnd As eBeamEnd, sysCS As CS3d, ByRef resObjes As AstObjectsArr, Optional offset As Double = 0)

        ' Builds a closed seven-vertex notch polygon in the tie's system CS at the chosen end,
        ' moved by offset along its X axis. It then adds a shortening plane, and both objects go
        ' into resObjes. The sub is Shared, so it depends only on its arguments.
        Dim cs As New DSCGEOMCOMLib.CS3d
        cs.setFrom(tie.getSysCSAt(bEnd))

        Dim tv As New DSCGEOMCOMLib.Vector3d
        tv.Create(offset, 0, 0)
        cs.TranslateCS(tv)

        Dim pntArr As New DSCGEOMCOMLib.Point3dArray
        Dim ptd As New DSCGEOMCOMLib.Point3d
        Dim pte As New DSCGEOMCOMLib.Point3d
        Dim ptf As New DSCGEOMCOMLib.Point3d
        Dim ptg As New DSCGEOMCOMLib.Point3d
        Dim pth As New DSCGEOMCOMLib.Point3d
        Dim pti As New DSCGEOMCOMLib.Point3d
        Dim pts As New DSCGEOMCOMLib.Point3d

        ' The end-point vertices are the start-point vertices with X negated, so both ends get the
        ' same mirrored cut.
        If bEnd = eBeamEnd.eBeamStartPt Then
            ptd.Create(-1.5, 3.5, 0)
            pte.Create(-3.7, 16, 0)
            ptf.Create(-3.7, 18, 0)
            ptg.Create(31.5, 18, 0)
            pth.Create(31.5, 5.5, 0)
            pti.Create(2.1, 6.9, 0)
            pts.Create(1.5, 3.5, 0)

        Else

            ptd.Create(1.5, 3.5, 0)
            pte.Create(3.7, 16, 0)
            ptf.Create(3.7, 18, 0)
            ptg.Create(-31.5, 18, 0)
            pth.Create(-31.5, 5.5, 0)
            pti.Create(-2.1, 6.9, 0)
            pts.Create(-1.5, 3.5, 0)


        End If

        ' The vertices are given in the end's local frame and are moved to model space before the
        ' polygon is built.
        ptd.TransformBy(cs.Matrix3d)
        pte.TransformBy(cs.Matrix3d)
        ptf.TransformBy(cs.Matrix3d)
        ptg.TransformBy(cs.Matrix3d)
        pth.TransformBy(cs.Matrix3d)
        pti.TransformBy(cs.Matrix3d)
        pts.TransformBy(cs.Matrix3d)
        pntArr.Add(ptd)
        pntArr.Add(pte)
        pntArr.Add(ptf)
        pntArr.Add(ptg)
        pntArr.Add(pth)
        pntArr.Add(pti)
        pntArr.Add(pts)
        ' Repeating the first vertex closes the contour.
        pntArr.Add(ptd)

        Dim notchRole As Role
        notchRole = ConstructRole("Not_Visible", eClassType.BEAM_MULTI_CONTOUR_NOTCH_CLASS, False)
        Dim polygon As New AugPolygon3d
        polygon.AppendVertices(pntArr)
        Dim notch As BeamMultiContourNotch = tie.addBeamMultiContourNotch(notchRole, bEnd, polygon)
        ' The notch and the shortening are added to the caller's collection, so the caller's
        ' result set holds them alongside the tie.
        resObjes.Add(notch)

        Dim plane As New planeClass
        ' The trim plane passes through the notch's near edge (pte to ptf), normal to the tie axis,
        ' so the tie keeps the hook tab that rises beyond the throat between ptd and pts.
        plane.CreateFromPointAndNormal(pte, cs.XAxis)
        Dim shortening As BeamShortening = tie.addBeamShortening(bEnd, plane)


        resObjes.Add(shortening)


    End Sub

End Class
