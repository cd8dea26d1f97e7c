' Builds a fin plate connection on a column and provides geometry helpers, all working in the
' joint's system frame m_SystemCS. CreateFinPlate projects a reference point onto a level plane
' and casts a ray along the system Z axis to find the column. It sizes a rectangular plate from
' that distance plus rail and cleat values, then adds a bolt joining the strut to the plate and a
' weld joining the plate to m_SupportingColumn, appending each to m_ResultObjects. GetNearestBolt
' picks existing bolts on beams by their local X offset. CheckRailFlange, IsBoltsNearBy and
' GetFlangeWidth answer distance and thickness questions, mostly by casting rays against beam
' bodies. Failed casts in GetFlangeWidth and CreateFinPlate raise CancelRuleException instead of
' returning a value.
Option Strict Off
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraVRatColumn
    Inherits ASBaseLibrary.VCRAtColumnBase1

    ''' <summary>
    ''' Scans bolts connected to tbeam and returns the first whose local X matches AtDistance within
    ''' 1 unit, or Nothing if none matches. With sbeam and ForEavesBeam it also searches sbeam for a
    ''' second, different bolt and hands it back through RetBolt2.
    ''' </summary>
    Private Function GetNearestBolt(tbeam As AstSTEELAUTOMATIONLib.StraightBeam, AtDistance As Double, Optional refPoint As Point3d = Nothing, Optional ForEavesBeam As Boolean = False, Optional sbeam As AstSTEELAUTOMATIONLib.StraightBeam = Nothing, Optional ByRef RetBolt2 As AstSTEELAUTOMATIONLib.Bolt = Nothing, Optional changeHand As Boolean = False) As AstSTEELAUTOMATIONLib.Bolt
        Dim RetBolt As AstSTEELAUTOMATIONLib.Bolt = Nothing
        Dim dist As Double
        Dim objPt As New DSCGEOMCOMLib.Point3d
        Dim objs As AstSTEELAUTOMATIONLib.AstObjectsArr
        objs = ThisJoint.CreateObjectsArray
        objs = tbeam.GetConnectedObjects
        Dim LCS As New DSCGEOMCOMLib.CS3d
        ' The local frame keeps the system axes, and only its origin moves to refPoint, so X
        ' offsets are measured from that point.
        LCS.setFrom((m_SystemCS))
        If Not refPoint Is Nothing Then LCS.Origin = (refPoint)
        Dim ltCS As New DSCGEOMCOMLib.CS3d
        Dim obj As AstSTEELAUTOMATIONLib.IAstObject
        Dim ttBolt As AstSTEELAUTOMATIONLib.Bolt
        For Each obj In objs
            If obj.IsKindOf(eClassType.AstBolt) OrElse obj.IsKindOf(eClassType.AstBoltInfinitEnd) OrElse obj.IsKindOf(eClassType.AstBoltInfinitMid) Then
                ttBolt = obj
                objPt = ttBolt.cs.Origin
                ' Only bolts whose normal runs along local Y are considered, and all others are
                ' skipped even if their position would match.
                If ttBolt.Normal.IsParallelTo(LCS.YAxis) Then
                    ' After the inverse transform, objPt.x is the bolt origin's offset along the
                    ' system X axis from the frame origin.
                    objPt.TransformBy(LCS.Matrix3d.Inverse)
                    If ForEavesBeam Then
                        ' Eaves case: a two-hole group centred on the origin (x within 1 of zero)
                        ' matches only when its mid points are 2*AtDistance apart. For example,
                        ' AtDistance 60 needs a spacing between 119 and 121.
                        If Math.Abs(objPt.x + 0) < 1 AndAlso ttBolt.MidPoints.Count = 2 Then
                            If Math.Abs(ttBolt.MidPoints.Item(0).DistanceTo(ttBolt.MidPoints.Item(1)) - (2 * AtDistance)) < 1 Then
                                RetBolt = ttBolt
                                Exit For
                            Else
                                Continue For
                            End If
                        ElseIf Math.Abs(Math.Abs(objPt.x) - AtDistance) < 1 AndAlso ttBolt.MidPoints.Count = 2 Then
                            ' Reached for an off-centre two-hole group, where either side
                            ' qualifies because the absolute X is compared with AtDistance.
                            RetBolt = ttBolt
                            Exit For
                        Else
                            Continue For
                        End If
                    Else
                        ' Outside the eaves case the side matters: changeHand looks for x near
                        ' +AtDistance, otherwise near -AtDistance. For example, with AtDistance 50
                        ' and changeHand False, x = -50.4 matches but +50.4 does not.
                        If changeHand Then
                            If (Math.Abs(objPt.x - AtDistance) < 1) Then
                                RetBolt = ttBolt
                                Exit For
                            Else
                                Continue For
                            End If
                        Else
                            If Math.Abs(objPt.x + AtDistance) < 1 Then
                                RetBolt = ttBolt
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' This second search runs only for eaves beams with sbeam given. A bolt already chosen as
        ' RetBolt is skipped by Id, and RetBolt2 is left unchanged if nothing matches.
        If Not sbeam Is Nothing Then
            If ForEavesBeam Then
                objs = sbeam.GetConnectedObjects
                For Each obj In objs
                    If obj.IsKindOf(eClassType.AstBolt) OrElse obj.IsKindOf(eClassType.AstBoltInfinitEnd) OrElse obj.IsKindOf(eClassType.AstBoltInfinitMid) Then
                        ttBolt = obj
                        objPt = ttBolt.cs.Origin
                        If ttBolt.Normal.IsParallelTo(LCS.YAxis) Then
                            objPt.TransformBy(LCS.Matrix3d.Inverse)
                            If Math.Abs(Math.Abs(objPt.x) - AtDistance) < 1 AndAlso ttBolt.MidPoints.Count = 2 Then
                                If Not RetBolt Is Nothing Then
                                    If RetBolt.Id = ttBolt.Id Then
                                        Continue For
                                    Else
                                        RetBolt2 = ttBolt
                                        Exit For
                                    End If
                                Else
                                    RetBolt2 = ttBolt
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
        GetNearestBolt = (RetBolt)
    End Function


    ''' <summary>
    ''' Casts two rays along thisCS Y into thisRail, one from refPoint and one from refPoint moved
    ''' dist along thisCS Z. Returns True when the two hit distances differ by less than EPS. For
    ''' example, 40 and 41.5 with the default EPS of 3 gives True, while 40 and 45 gives False.
    ''' </summary>
    Private Function CheckRailFlange(ByVal thisCS As DSCGEOMCOMLib.CS3d, ByVal thisRail As AstSTEELAUTOMATIONLib.StraightBeam, ByVal refPoint As DSCGEOMCOMLib.Point3d, ByVal dist As Double, Optional ByVal EPS As Double = 3.0) As Boolean
        Dim ret As Boolean
        Dim basept As New DSCGEOMCOMLib.Point3d
        Dim zdist As Double
        Dim RefVec As New DSCGEOMCOMLib.Vector3d
        Dim RefPt As New DSCGEOMCOMLib.Point3d
        Dim ltAxis As New ASBaseLibrary.Axis
        Dim ltAxis2 As ASBaseLibrary.Axis
        ltAxis = New ASBaseLibrary.Axis(thisCS.YAxis, refPoint)
        ltAxis.IntersectWithBeam(thisRail, basept, eBodyContext.eNormal, True, False)
        Dim vDist As Double
        vDist = refPoint.DistanceTo(basept)
        RefPt.setFrom(refPoint)
        RefVec.setFrom(thisCS.ZAxis)
        RefVec.Normalize()
        ' RefVec was normalised first, so this makes the shift exactly dist long.
        RefVec.Multiply(dist)
        RefPt.Add(RefVec)
        ltAxis2 = New ASBaseLibrary.Axis(thisCS.YAxis, RefPt)
        ' basept is reused here as the output of the second cast.
        ltAxis2.IntersectWithBeam(thisRail, basept, eBodyContext.eNormal, True, False)
        zdist = RefPt.DistanceTo(basept)
        If Math.Abs(vDist - zdist) < EPS Then
            CheckRailFlange = True
        Else
            CheckRailFlange = False
        End If
    End Function
    ''' <summary>
    ''' Returns False for a missing bolt, and True only when the bolt's CS origin lies strictly
    ''' closer than nDist to toPoint.
    ''' </summary>
    Private Function IsBoltsNearBy(thisBolt As AstSTEELAUTOMATIONLib.Bolt, toPoint As DSCGEOMCOMLib.Point3d, nDist As Double)
        If thisBolt Is Nothing Then IsBoltsNearBy = False : Exit Function
        If toPoint.DistanceTo(thisBolt.cs.Origin) < nDist Then IsBoltsNearBy = True : Exit Function
        IsBoltsNearBy = False
    End Function
    ''' <summary>
    ''' Measures the extent of CRmember along the system Y axis at BtmRefPoint by hitting its body
    ''' from both sides.
    ''' </summary>
    Private Function GetFlangeWidth(ByVal CRmember As AstSTEELAUTOMATIONLib.StraightBeam, ByVal BtmRefPoint As DSCGEOMCOMLib.Point3d) As Double
        Dim ltAxis2 As New ASBaseLibrary.Axis
        ltAxis2.Direction.setFrom((m_SystemCS.YAxis))
        ltAxis2.Origin.setFrom(BtmRefPoint)
        Dim refP As New DSCGEOMCOMLib.Point3d
        ' The first hit going along +Y from BtmRefPoint gives the near face; if there is no hit,
        ' the rule is cancelled.
        If Not ltAxis2.IntersectWithBeam(CRmember, refP) Then
            Throw New ASBaseLibrary.CancelRuleException
        End If
        Dim refP2 As New DSCGEOMCOMLib.Point3d
        refP2.setFrom(refP)
        Dim ltvec As New DSCGEOMCOMLib.Vector3d

        ltvec.setFrom(m_SystemCS.YAxis)
        ltvec.Normalize()
        ' Starting 999 units beyond the near face and shooting back along -Y hits the far face.
        ' This only works if the member is thinner than that along Y.
        ltvec.Multiply(999)
        refP.Add(ltvec)
        ltvec.Multiply(-1)
        ltAxis2.Direction.setFrom(ltvec)
        ltAxis2.Origin.setFrom(refP)
        If Not ltAxis2.IntersectWithBeam(CRmember, refP, eBodyContext.AS_REAL_BODY_CONTEXT) Then
            Throw New ASBaseLibrary.CancelRuleException
        End If
        refP2.TransformBy((m_SystemCS.Matrix3d.Inverse))
        refP.TransformBy(m_SystemCS.Matrix3d.Inverse)
        ' Both points are in system coordinates. For example, a near face at y = 10 and a far face
        ' at y = 75 gives 65.
        GetFlangeWidth = refP.y - refP2.y
    End Function
    Private Sub CreateFinPlate(column As StraightBeam, strut As StraightBeam, strutData As ASBaseLibrary.ColdRolledStrut, refPnt As Point3d, levelPnt As Point3d)
        Dim BasCS As New CS3d
        BasCS.setFrom(m_SystemCS)
        Dim ltCS As New CS3d
        Dim ltPoint As New Point3d
        Dim ltVector As New Vector3d
        Dim ltPlane As New plane
        ' Projecting refPnt onto this plane puts the plate's start point at the height of levelPnt
        ' along the system Y axis.
        ltPlane.CreateFromPointAndNormal(
                levelPnt, BasCS.YAxis)
        ltPoint.setFrom(refPnt)
        ltPoint.orthoProject(ltPlane)
        ltVector.setFrom(BasCS.XAxis)
        ltVector.Normalize()
        ' Offsets the point along system X by 25 on the wide face and 8 otherwise, with the sign
        ' flipped by change handing.
        If VRatColumnFixingFace = "Wide" Then
            If VRatColumnChangeHanding Then
                ltVector.Multiply(25)
            Else
                ltVector.Multiply(-25)
            End If
        Else
            If VRatColumnChangeHanding Then
                ltVector.Multiply(-8)
            Else
                ltVector.Multiply(8)
            End If
        End If
        ltPoint.Add(ltVector)
        ltCS.setFrom(BasCS)
        ltCS.Origin() = ltPoint
        Dim refPoint As New DSCGEOMCOMLib.Point3d
        refPoint.setFrom(ltPoint)
        Dim laxis2 As New ASBaseLibrary.Axis(BasCS.ZAxis, ltPoint), CRPoint As New DSCGEOMCOMLib.Point3d
        ' The ray along system Z from the offset point must hit the column. Its hit point CRPoint
        ' anchors the plate length, the bolt and the weld.
        If laxis2.IntersectWithBeam(column, CRPoint, eBodyContext.eNormal, True, False) = False Then
            Throw New ASBaseLibrary.CancelRuleException(" Fin plate is not intersecting the supporting column. ")
        End If
        ltPoint.setFrom(CRPoint)
        ltPoint.TransformBy(BasCS.Matrix3d.Inverse)
        Dim ltWidth As Double
        ' ltWidth is the absolute Z coordinate of the hit in the system frame.
        ltWidth = Math.Abs(ltPoint.z)
        Dim PlateLength As Double

        ' The plate length is ltWidth, plus the rail height less GaugeLine1, half of GaugeLine2
        ' and strutData.Cleat.CSRotation, plus the end distance.
        PlateLength = (ltWidth _
            + (m_RailData.Height _
                    - m_RailData.GaugeLine1 _
                    - (m_RailData.GaugeLine2 / 2) _
                    - strutData.Cleat.CSRotation) _
            + VRatColumnPlateEndDistance)
        ltPoint.setFrom(ltCS.Origin())
        ltVector.setFrom(BasCS.ZAxis())
        ltVector.Normalize()
        ' Moves the plate origin along Z by half of (PlateLength - 2*ltWidth). For example,
        ' ltWidth 100 and PlateLength 300 move it by 50.
        ltVector.Multiply(((PlateLength - (2 * ltWidth)) / 2))
        ltPoint.Add(ltVector)
        ltCS.Origin() = (ltPoint)
        ' A quarter turn about Y, with its direction chosen by handing, orients the plate's local
        ' axes before the plate is created.
        If VRatColumnChangeHanding Then
            ltCS.RotateCSAroundY(Math.PI / 2)
        Else
            ltCS.RotateCSAroundY(-Math.PI / 2)
        End If
        ' The role name includes m_RailCount, so each rail's plate gets its own role.
        m_FinPlateRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(FinPlateRoleName & "#9" & m_RailCount, eClassType.Plate, False)
        Dim finPlate As AstSTEELAUTOMATIONLib.plate
        finPlate = ASBaseLibrary.CreateASObjects.CreateRectangularPlate((m_FinPlateRole), (VRatColumnPlateWidth), (PlateLength), VRatColumnPlateThickness, (ltCS))
        finPlate.Material = (FinPlateMaterial)
        finPlate.Coating = (FinPlateCoating)
        finPlate.Denotation = (FinPlateName)
        finPlate.Note = (FinPlateOthers)
        ' The item number is set only when a commodity value is given.
        If FinPlateCommodity <> "" Then
            finPlate.ItemNumber = (FinPlateCommodity)
        End If
        finPlate.Assembly = LotOrPhase
        m_ResultObjects.Add(finPlate)
        Dim ltBolt As AstSTEELAUTOMATIONLib.Bolt

        ' The bolt sits along Z from CRPoint at PlateLength less the end distance and half of
        ' Cleat.Rotation. ltCS keeps the quarter turn applied for the plate; only its origin
        ' changes.
        ltPoint.setFrom(CRPoint)
        ltVector.setFrom(BasCS.ZAxis)
        ltVector.Normalize()
        ltVector.Multiply((PlateLength - VRatColumnPlateEndDistance - (strutData.Cleat.Rotation / 2)))
        ltPoint.Add(ltVector)
        ltCS.Origin() = (ltPoint)
        ltBolt = ThisJoint.CreateBoltInfinitMid((m_BoltsRole), (BoltsGrade), (BoltsType), (strutData.Cleat.Rotation), (0), (2), (1), strutData.BoltDiameter, (ltCS))
        ltBolt.AssemblyLocation = (eAssembleLocation.eAssembleFac)
        ltBolt.BoltSet = (BoltsAssembly)
        ltBolt.SetHoleTolerance(2, True)
        Dim BoltObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
        BoltObjects = ThisJoint.CreateObjectsArray
        BoltObjects.Add(strut)
        BoltObjects.Add(finPlate)
        ' The bolt joins only the strut and the fin plate, and is assembled in the factory.
        ltBolt.Connect(BoltObjects, (eAssembleLocation.eAssembleFac))
        m_ResultObjects.Add(ltBolt)
        '----------------------------------------------------------------------------
        Dim ltWeld As AstSTEELAUTOMATIONLib.Weld
        Dim WeldObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
        WeldObjects = ThisJoint.CreateObjectsArray
        WeldObjects.Add((finPlate))
        WeldObjects.Add(m_SupportingColumn)
        ' ltCS is reset to the unrotated system frame at CRPoint, so the weld does not inherit the
        ' plate's quarter turn.
        ltCS.setFrom(BasCS)
        ltCS.Origin = CRPoint
        ltWeld = ThisJoint.CreateWeld((m_WeldsRole), (UpperWeldType), UpperWeldSize, (CRPoint), (ltCS))
        ltWeld.AssemblyLocation = (eAssembleLocation.eAssembleFac)
        ' The begin and end seams take the upper and lower settings, but both use FinPlateWeldSize
        ' and the plate thickness.
        ltWeld.ChangeSeamType((eWeldSeam.eWeldSeamTraceBegin), (UpperWeldType), (UpperWeldSurfaceShape), (UpperWeldPreparation), FinPlateWeldSize, VRatColumnPlateThickness)
        ltWeld.ChangeSeamType((eWeldSeam.eWeldSeamTraceEnd), (LowerWeldType), (LowerWeldSurfaceShape), (LowerWeldPreparation), FinPlateWeldSize, VRatColumnPlateThickness)
        ltWeld.ChangeWeldInfos(WeldSingleLength, 1, WeldText)
        ltWeld.Connect(WeldObjects, (eAssembleLocation.eAssembleFac))
        m_ResultObjects.Add(ltWeld)
    End Sub
End Class
