Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class VCRAtColumnBase1
    Inherits ASRuleBase

    ' The thickness of the rail cleat held by bolt (the shortest beam it joins; the longest is the rail)
    ' where it lies against pt along the bolt axis, i.e. what a part placed at pt must clear; else 0.
    ' found: the bolt holds a cleat; atPoint: it lies at pt; thickness: the cleat's thickness.
    Public Shared Function GetRailCleatThickness(bolt As Bolt, pt As Point3d, ByRef found As Boolean, ByRef atPoint As Boolean, ByRef thickness As Double) As Double
        found = False : atPoint = False : thickness = 0
        If bolt Is Nothing Then Return 0
        Dim parts As AstObjectsArr = bolt.GetConnectedObjects()
        Dim beams = parts.OfType(Of StraightBeam)().OrderBy(Function(b) b.StartPoint.DistanceTo(b.EndPoint)).ToList()
        If beams.Count < 2 Then Return 0
        found = True
        thickness = beams(0).getProfType().getGeometricalData(eProfCommonData.PROF_DATA_THICKNESS)
        Dim hit As Point3d = Nothing
        atPoint = beams(0).IntersectWithLine(pt, bolt.Normal, hit) AndAlso hit.DistanceTo(pt) < 0.5
        Return If(atPoint, thickness, 0)
    End Function
End Class
