' Stand-in for the CAD host's model: a text file of beams, existing bolts, pick answers and settings.
Imports DSCGEOMCOMLib

Namespace AstSTEELAUTOMATIONLib

    ' Lines: beam NAME CLASS "SECTION" x1 y1 z1 x2 y2 z2 ux uy uz | bolt NAME DIAMETER x y z nx ny nz BEAM...
    ' | pick NAME... | set PROPERTY VALUE; '#' starts a comment. u is the section's height direction
    ' (the beam's Z; a flat's thickness). Bolt lines with one NAME make one group (one bolt a line).
    ' A beam's role is named after it.
    Partial Public Class HostModel
        Public ReadOnly Property Objects As New Dictionary(Of String, Object)
        Public ReadOnly Property Picks As New List(Of Object)
        Public ReadOnly Property Settings As New List(Of KeyValuePair(Of String, String))

        Public Shared Function Load(path As String) As HostModel
            Dim m As New HostModel
            Dim bolts As New Dictionary(Of String, Tuple(Of Double, Vector3d, List(Of Point3d), List(Of String)))
            Dim picks As New List(Of List(Of String))
            Dim num = Function(s As String) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)
            For Each raw In IO.File.ReadAllLines(path)
                Dim line = raw.Split("#"c)(0).Trim()
                If line = "" Then Continue For
                Dim f = Words(line)
                Select Case f(0).ToLowerInvariant()
                    Case "beam"
                        Dim p = Function(i As Integer) Point3d.Make(num(f(i)), num(f(i + 1)), num(f(i + 2)))
                        Dim u = Vector3d.Make(num(f(10)), num(f(11)), num(f(12)))
                        m.Objects(f(1)) = New StraightBeam(ProfType.Find(f(3)), New Role With {.Name = f(1)}, p(4), p(7), u)
                    Case "bolt"
                        If Not bolts.ContainsKey(f(1)) Then
                            bolts(f(1)) = Tuple.Create(num(f(2)), Vector3d.Make(num(f(6)), num(f(7)), num(f(8))), New List(Of Point3d), f.Skip(9).ToList())
                        End If
                        bolts(f(1)).Item3.Add(Point3d.Make(num(f(3)), num(f(4)), num(f(5))))
                    Case "pick"
                        picks.Add(f.Skip(1).ToList())
                    Case "set"
                        m.Settings.Add(New KeyValuePair(Of String, String)(f(1), String.Join(" ", f.Skip(2))))
                    Case Else
                        Throw New IO.InvalidDataException("Unknown model line: " & raw)
                End Select
            Next
            For Each kv In bolts
                Dim pts = kv.Value.Item3
                Dim c = Point3d.Make(pts.Average(Function(p) p.x), pts.Average(Function(p) p.y), pts.Average(Function(p) p.z))
                Dim z = kv.Value.Item2
                z.Normalize()
                Dim x = If(pts.Count > 1, pts(1).Subtract(pts(0)), z.CrossProduct(z.AxisAcross()))
                x.Normalize()
                Dim b As New Bolt(New Role With {.Name = kv.Key}, kv.Value.Item1, CS3d.Make(c, x, z.CrossProduct(x)), pts) With {.InModel = True}
                Dim parts As New AstObjectsArr
                For Each n In kv.Value.Item4
                    parts.Add(m.Objects(n))
                    CType(m.Objects(n), StraightBeam).Connected.Add(b)
                Next
                b.Connect(parts)
                m.Objects(kv.Key) = b
            Next
            For Each names In picks
                If names.Count = 1 Then
                    m.Picks.Add(m.Objects(names(0)))
                Else
                    Dim arr As New AstObjectsArr
                    names.ForEach(Sub(n) arr.Add(m.Objects(n)))
                    m.Picks.Add(arr)
                End If
            Next
            Return m
        End Function

        ' Words split at blanks; "..." keeps blanks.
        Private Shared Function Words(line As String) As List(Of String)
            Return Text.RegularExpressions.Regex.Matches(line, """([^""]*)""|(\S+)").Cast(Of Text.RegularExpressions.Match)().
                Select(Function(mt) If(mt.Groups(1).Success, mt.Groups(1).Value, mt.Value)).ToList()
        End Function

        Public Function CreateUI() As AstUI
            Return New AstUI(Picks)
        End Function
    End Class

End Namespace
