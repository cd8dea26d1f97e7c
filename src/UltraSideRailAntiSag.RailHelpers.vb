' Geometry helpers that probe a rail or cladding member with rays along the system Y axis and pick
' out bolts by their position in the system frame. CheckRailFlange compares two ray hits to test
' whether a rail face is flat over a given depth. GetFlangeWidth measures a member across Y from
' its near face to its far face. GetNearestBolt scans the bolts connected to one or two beams and
' matches them by local X offset. IsBoltsNearBy is a plain distance test.
Option Strict Off
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports DSCGEOMCOMLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Casts a ray along thisCS Y from refPoint and again from refPoint moved dist along thisCS Z,
    ''' then compares the two distances to the rail. For example, 40 and 42 differ by 2, which is
    ''' under the default EPS of 3, so the result is True.
    ''' </summary>
    Private Function CheckRailFlange(ByVal thisCS As CS3d, ByVal thisRail As StraightBeam,
                                     ByVal refPoint As Point3d, ByVal dist As Double, Optional EPS As Double = 3.0#) As Boolean
        Dim IntersectPoint As Point3d
        Dim tMinDist As Double
        Dim tMinDist2 As Double
        Dim db1 As Vector3d
        Dim p1 As Point3d
        Dim Axis1 As Axis
        CheckRailFlange = True
        IntersectPoint = New Point3d
        Axis1 = New Axis
        Axis1 = New Axis(thisCS.YAxis, refPoint)
        Call Axis1.IntersectWithBeam(thisRail, IntersectPoint)
        tMinDist = refPoint.DistanceTo(IntersectPoint)
        p1 = New Point3d
        p1.setFrom(refPoint)
        db1 = New Vector3d
        db1.setFrom(thisCS.ZAxis)
        db1.Normalize()
        db1.Multiply(dist)
        p1.Add(db1)
        Axis1 = New Axis(thisCS.YAxis, p1)
        Call Axis1.IntersectWithBeam(thisRail, IntersectPoint)
        tMinDist2 = p1.DistanceTo(IntersectPoint)
        If System.Math.Abs(tMinDist - tMinDist2) < EPS Then
            CheckRailFlange = True
        Else
            CheckRailFlange = False
        End If
    End Function

    ''' <summary>
    ''' Returns False for a missing bolt. Otherwise it is True only when the bolt origin is strictly
    ''' closer than nDist.
    ''' </summary>
    Private Function IsBoltsNearBy(ByVal thisBolt As Bolt, ByVal toPoint As Point3d, ByVal nDist As Double)
        If thisBolt Is Nothing Then
            IsBoltsNearBy = False
        Else
            If toPoint.DistanceTo(thisBolt.cs.Origin) < nDist Then
                IsBoltsNearBy = True
            Else
                IsBoltsNearBy = False
            End If
        End If
    End Function

    ''' <summary>
    ''' The first hit is the near face. The far face is found by casting back toward the member from
    ''' a point 999 units further along Y. Both hits are then measured in SystemCS local Y. For
    ''' example, hits at local y 10 and 110 give a width of 100. If either ray misses, the rule is
    ''' cancelled by throwing CancelRuleException.
    ''' </summary>
    Private Function GetFlangeWidth(ByVal CRmember As StraightBeam, ByVal BtmRefPoint As Point3d) As Double
        Dim thisAxis As Axis
        Dim LVector As Vector3d
        Dim LPoint As Point3d
        Dim RPoint As Point3d
        thisAxis = New Axis
        thisAxis.Direction.setFrom(Me.SystemCS.YAxis)
        thisAxis.Origin.setFrom(BtmRefPoint)
        RPoint = New Point3d
        If thisAxis.IntersectWithBeam(CRmember, RPoint) = False Then
            Dim ex As New CancelRuleException
            Throw ex
        End If

        LPoint = New Point3d
        LPoint.setFrom(RPoint)

        LVector = New Vector3d
        LVector.setFrom(Me.SystemCS.YAxis)
        LVector.Normalize()
        LVector.Multiply(999)
        RPoint.Add(LVector)

        LVector.Multiply(-1)
        thisAxis.Direction.setFrom(LVector)
        thisAxis.Origin.setFrom(RPoint)

        If thisAxis.IntersectWithBeam(CRmember, RPoint) = False Then
            Dim ex As New CancelRuleException
            Throw ex
        End If
        LPoint.TransformBy(Me.SystemCS.Matrix3d.Inverse)
        RPoint.TransformBy(Me.SystemCS.Matrix3d.Inverse)

        GetFlangeWidth = RPoint.y - LPoint.y

    End Function

    ''' <summary>
    ''' Returns the first bolt on tbeam whose origin, in SystemCS re-origined at refPoint, lies
    ''' AtDistance from the origin along local X, within 1 unit. For eaves beams, a second bolt from
    ''' sbeam with a different Id is returned through RetBolt2.
    ''' </summary>
    Private Function GetNearestBolt(ByVal tbeam As StraightBeam, ByVal AtDistance As Double,
        Optional ByVal refPoint As Point3d = Nothing,
        Optional ByVal ForEavesBeam As Boolean = False,
        Optional ByVal sbeam As StraightBeam = Nothing,
        Optional ByRef RetBolt2 As Bolt = Nothing, Optional ByVal IsRight As Boolean = False) As Bolt

        Dim RetBolt As Bolt = Nothing
        Dim pt As New Point3d
        Dim pbs As AstObjectsArr
        pbs = thisJoint.CreateObjectsArray()
        pbs = tbeam.GetConnectedObjects

        Dim tCS As CS3d
        tCS = New CS3d
        tCS.setFrom(Me.SystemCS)

        If refPoint IsNot Nothing Then
            tCS.Origin = refPoint
        End If

        Dim POrg As CS3d
        POrg = New CS3d

        Dim pObj As IAstObject
        Dim mbolt As Bolt
        ' Only bolts whose normal is parallel to the Y axis are considered. Each one's origin is
        ' brought into tCS local coordinates before its X offset is compared.
        For Each pObj In pbs
            If pObj.IsKindOf(eClassType.SH_EndPlate) OrElse pObj.IsKindOf(eClassType.SH_LabeledBolt) OrElse pObj.IsKindOf(eClassType.SH_Bolt) Then
                mbolt = pObj
                pt = mbolt.cs.Origin
                If mbolt.Normal.IsParallelTo(tCS.YAxis) Then
                    pt.TransformBy(tCS.Matrix3d.Inverse)
                    If ForEavesBeam Then
                        ' A two-hole bolt centred at x≈0 matches only if its midpoints are
                        ' 2*AtDistance apart, so with AtDistance 150 they must be 300 apart. Once
                        ' the centred test passes, the offset test below is not tried for that
                        ' bolt.
                        If System.Math.Abs(pt.x + 0) < 1 AndAlso mbolt.MidPoints.Count = 2 Then
                            If System.Math.Abs(mbolt.MidPoints.Item(0).DistanceTo(mbolt.MidPoints.Item(1)) - (2 * AtDistance)) < 1 Then
                                RetBolt = mbolt
                                Exit For
                            End If
                        ElseIf System.Math.Abs(System.Math.Abs(pt.x) - AtDistance) < 1 AndAlso mbolt.MidPoints.Count = 2 Then
                            RetBolt = mbolt
                            Exit For
                        End If
                    Else
                        ' IsRight looks for the bolt at x≈-AtDistance, otherwise at x≈+AtDistance.
                        ' For example, with AtDistance 150 a bolt at x=-149.6 matches on the
                        ' right.
                        If IsRight Then
                            If System.Math.Abs(pt.x + AtDistance) < 1 Then
                                RetBolt = mbolt
                                Exit For
                            End If
                        Else
                            If System.Math.Abs(pt.x - AtDistance) < 1 Then
                                RetBolt = mbolt
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The second pass accepts either side (|x|≈AtDistance) and skips the bolt already
        ' returned, so the two results are distinct bolts.
        If sbeam IsNot Nothing Then
            If ForEavesBeam Then
                pbs = sbeam.GetConnectedObjects
                For Each pObj In pbs
                    If pObj.IsKindOf(eClassType.SH_EndPlate) OrElse pObj.IsKindOf(eClassType.SH_LabeledBolt) OrElse pObj.IsKindOf(eClassType.SH_Bolt) Then
                        mbolt = pObj
                        pt = mbolt.cs.Origin
                        If mbolt.Normal.IsParallelTo(tCS.YAxis) Then
                            pt.TransformBy(tCS.Matrix3d.Inverse)
                            If System.Math.Abs(System.Math.Abs(pt.x) - AtDistance) < 1 AndAlso mbolt.MidPoints.Count = 2 Then
                                If RetBolt IsNot Nothing Then
                                    If RetBolt.Id <> mbolt.Id Then
                                        RetBolt2 = mbolt
                                        Exit For
                                    End If
                                Else
                                    RetBolt2 = mbolt
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' The result is Nothing when no bolt on tbeam matched.
        GetNearestBolt = RetBolt
    End Function

End Class
