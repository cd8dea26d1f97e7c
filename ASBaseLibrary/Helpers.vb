Imports System.Runtime.InteropServices
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class GeneralHelpers
    Public Shared Function AddAstorRulesDSNToTableName(name As String) As String
        Return If(name.StartsWith("AstorRules."), name, "AstorRules." & name)
    End Function

    ' The table positioned on the row whose columns 0, 1, ... match the values; Nothing when none does.
    Friend Shared Function FindRow(table As String, ParamArray values() As Object) As OdbcTable
        Dim t As New OdbcTable
        t.SetCurrent(AddAstorRulesDSNToTableName(table))
        For i = 0 To values.Length - 1
            t.AddSearchCriteria(i, values(i))
        Next
        Return If(t.Search() < 0, Nothing, t)
    End Function

    ' The picked object; Nothing when the user ends the selection (a wall without an eaves beam).
    Friend Shared Function PickOrNothing(pAstUI As AstUI, prompt As String) As Object
        Try
            Return pAstUI.PickObject(prompt)
        Catch ex As COMException When ex.ErrorCode = ASErrorCodes.SelectionCancelCode
            Return Nothing
        End Try
    End Function

    Partial Public Class DatabaseUtilities
        Public Shared Function GetGUIString(id As Integer) As String
            Return Text("GUIStrings", id)
        End Function

        Public Shared Function GetUPSString(id As Integer) As String
            Return Text("UPSStrings", id)
        End Function

        Private Shared Function Text(table As String, id As Integer) As String
            Dim t = FindRow(table, id)
            Return If(t Is Nothing, "", CStr(t.GetAt(1)))
        End Function
    End Class
End Class

Partial Public Module GeometryHelpers
    ' p1 + (p2 - p1) * t
    Public Function RelativePoint(p1 As Point3d, p2 As Point3d, t As Double) As Point3d
        Dim p As New Point3d
        p.Create(p1.x + (p2.x - p1.x) * t, p1.y + (p2.y - p1.y) * t, p1.z + (p2.z - p1.z) * t)
        Return p
    End Function

    ' The point of the section's centre axis at the start, the end or (otherwise) the middle of the beam.
    Public Function CrossSectionCentre(beam As StraightBeam, Optional atEnd As eBeamEnd = eBeamEnd.ebeBackOrMid) As Point3d
        Dim p As Point3d = Nothing, d As Vector3d = Nothing
        beam.getRefAxisWCS(eProfRefAxis.eCenter_CenterOfProfile, p, d)
        d.Normalize()
        d.Multiply(If(atEnd = eBeamEnd.eBeamStartPt, 0, If(atEnd = eBeamEnd.eBeamEndPt, 1, 0.5)) * beam.StartPoint.DistanceTo(beam.EndPoint))
        p.Add(d)
        Return p
    End Function

    Friend Function Dot(a As Vector3d, b As Vector3d) As Double
        Return a.x * b.x + a.y * b.y + a.z * b.z
    End Function

    Friend Function MakeCS(origin As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As CS3d
        Dim cs As New CS3d
        cs.Origin = origin
        cs.XAxis = x
        cs.YAxis = y
        cs.ZAxis = z
        Return cs
    End Function

    ' The beams in the order of their middles along dir, in a new array of the joint.
    Friend Function SortedAlong(beams As IEnumerable, dir As Vector3d) As AstObjectsArr
        Dim sorted As AstObjectsArr = ConstructionHelpers.CurrentJoint.CreateObjectsArray()
        Dim along = Function(b As StraightBeam)
                        Dim c = CrossSectionCentre(b)
                        Return c.x * dir.x + c.y * dir.y + c.z * dir.z
                    End Function
        For Each b In beams.Cast(Of StraightBeam).OrderBy(along)
            sorted.Add(b)
        Next
        Return sorted
    End Function
End Module

' ConstructionHelpers and CreateASObjects build on the joint of the rule that runs (ASRuleBase.Joint).
Partial Public Module ConstructionHelpers
    Friend CurrentJoint As Joint

    Public Function ConstructRole(name As String, Optional classType As eClassType = eClassType.BEAM, Optional flag As Boolean = False) As Role
        Dim r As Role = CurrentJoint.CreateRole(name)
        r.ClassType = classType
        Return r
    End Function
End Module

Partial Public Module CreateASObjects
    ' A plate centred on cs's origin in its XY plane: length along X, width along Y.
    Public Function CreateRectangularPlate(role As Role, width As Double, length As Double, thickness As Double, cs As CS3d) As plate
        Return ConstructionHelpers.CurrentJoint.CreatePlate(role, length, width, thickness, cs)
    End Function

    ' Countersinks the bolt's holes in part (head twice the diameter, 90 degrees).
    Public Sub ChangeBoltHolesToCSK(bolt As Bolt, part As StraightBeam, joint As Joint)
        Dim d As BoltHoleDefinition = joint.CreateBoltHoleParameter()
        d.HoleType = eHoleType.SunkenHole
        d.HoleTolerance = 2
        d.HoleHeadDiameter = bolt.Diameter * 2
        d.HoleSunkDepth = (bolt.Diameter - 2) / 2
        d.HoleAlpha_e = 90
        bolt.ChangeHole(part, d)
    End Sub
End Module

' Imported by the joints; holds nothing they use.
Partial Public Class Constants
End Class
