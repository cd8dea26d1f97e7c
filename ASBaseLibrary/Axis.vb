Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

' An infinite line; Direction and Origin are the live objects (callers edit them in place).
Partial Public Class Axis
    Public ReadOnly Property Direction As New Vector3d
    Public ReadOnly Property Origin As New Point3d

    Public Sub New()
    End Sub

    Public Sub New(dir As Vector3d, org As Point3d)
        Direction.setFrom(dir)
        Origin.setFrom(org)
    End Sub

    ' Writes the hit of the line with the beam's body nearest to Origin into pt; False when the line misses.
    Public Function IntersectWithBeam(beam As StraightBeam, ByRef pt As Point3d, Optional ctx As eBodyContext = eBodyContext.kNormal,
                                      Optional b1 As Boolean = True, Optional b2 As Boolean = False) As Boolean
        Dim hit As Point3d = Nothing
        If Not beam.IntersectWithLine(Origin, Direction, hit) Then Return False
        If pt Is Nothing Then pt = New Point3d
        pt.setFrom(hit)
        Return True
    End Function
End Class
