' Stand-in for the CAD host's section catalogue: the sections of HostSections.csv (beside this assembly).
Imports DSCGEOMCOMLib

Namespace AstSTEELAUTOMATIONLib

    ' A section's outline in its own plane: u along the beam's Z (height), v along -Y; (0,0) is the
    ' web centre at mid-height (Z, C, I), the centre (tubes, rods, flats) or the middle of
    ' the bounding box (angles).
    Partial Public Class ProfType
        Public ReadOnly Property Name As String
        Public ReadOnly Property SectionKind As String
        Public ReadOnly Property Height As Double
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Lip As Double
        Public ReadOnly Property Thickness As Double
        Public ReadOnly Property GaugeLine1 As Double
        Public ReadOnly Property GaugeLine2 As Double
        ' Walls as boxes (u0, u1, v0, v1) and rings (outer radius, inner radius).
        Private ReadOnly m_Boxes As New List(Of Double())
        Private ReadOnly m_Rings As New List(Of Double())
        Private Shared s_Table As Dictionary(Of String, String())

        Private Sub New(row As String())
            _Name = row(0) : _SectionKind = row(1).ToUpperInvariant()
            Dim n = Function(i As Integer) If(row.Length > i AndAlso row(i) <> "", Double.Parse(row(i), Globalization.CultureInfo.InvariantCulture), 0.0)
            _Height = n(2) : _Width = n(3) : _Lip = n(4) : _Thickness = n(5) : _GaugeLine1 = n(6) : _GaugeLine2 = n(7)
            Dim h = Height / 2, b = Width, t = Thickness, c = Lip
            Select Case SectionKind
                Case "Z", "C"
                    Box(-h, h, -t / 2, t / 2)
                    Box(h - t, h, -t / 2, b - t / 2)
                    If c > 0 Then Box(h - c, h, b - 3 * t / 2, b - t / 2)
                    Dim s = If(SectionKind = "Z", -1, 1)
                    Box(-h, -h + t, Math.Min(s * (b - t / 2), -s * t / 2), Math.Max(s * (b - t / 2), -s * t / 2))
                    If c > 0 Then Box(-h, -h + c, Math.Min(s * (b - t / 2), s * (b - 3 * t / 2)), Math.Max(s * (b - t / 2), s * (b - 3 * t / 2)))
                Case "I"     ' Lip holds the flange thickness
                    Box(-h, h, -t / 2, t / 2)
                    Box(h - c, h, -b / 2, b / 2)
                    Box(-h, -h + c, -b / 2, b / 2)
                Case "L"
                    Box(-h, h, -b / 2, -b / 2 + t)
                    Box(-h, -h + t, -b / 2, b / 2)
                Case "CHS", "ROD"
                    m_Rings.Add({h, If(SectionKind = "ROD" OrElse t <= 0, 0, Math.Max(h - t, 0))})
                Case Else    ' FLAT: lies flat, Height (its width) across, Thickness up
                    Box(-t / 2, t / 2, -h, h)
            End Select
        End Sub

        Private Sub Box(u0 As Double, u1 As Double, v0 As Double, v1 As Double)
            m_Boxes.Add({u0, u1, v0, v1})
        End Sub

        ' The section of that name in HostSections.csv; a name the table lacks is an error, as in the host.
        Public Shared Function Find(sectionName As String) As ProfType
            If s_Table Is Nothing Then
                Dim path = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ProfType).Assembly.Location), "HostSections.csv")
                s_Table = New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
                For Each row In DSCODBCCOMLib.CsvText.ReadRows(path).Skip(1)
                    s_Table(row(0)) = row
                Next
            End If
            Dim r As String() = Nothing
            If sectionName Is Nothing OrElse Not s_Table.TryGetValue(sectionName, r) Then
                Throw New Runtime.InteropServices.COMException("Unknown section: " & sectionName)
            End If
            Return New ProfType(r)
        End Function

        Public Function getSectionName() As String
            Return Name
        End Function

        Public Function getGeometricalData(data As eProfCommonData) As Double
            Select Case data
                Case eProfCommonData.H : Return Height
                Case eProfCommonData.prfData_B1 : Return If(SectionKind = "CHS" OrElse SectionKind = "ROD", Height, Width)
                Case Else : Return Thickness
            End Select
        End Function

        ' The (u, v) point that a reference axis names, from the outline's bounding box.
        Friend Function RefPoint(axis As eProfRefAxis) As Double()
            Dim u0 = Double.MaxValue, u1 = Double.MinValue, v0 = Double.MaxValue, v1 = Double.MinValue
            For Each b In m_Boxes
                u0 = Math.Min(u0, b(0)) : u1 = Math.Max(u1, b(1)) : v0 = Math.Min(v0, b(2)) : v1 = Math.Max(v1, b(3))
            Next
            For Each r In m_Rings
                u0 = Math.Min(u0, -r(0)) : u1 = Math.Max(u1, r(0)) : v0 = Math.Min(v0, -r(0)) : v1 = Math.Max(v1, r(0))
            Next
            Select Case axis
                Case eProfRefAxis.aTop_center : Return {u1, 0}
                Case eProfRefAxis.aLeft_center : Return {0, v0}
                Case eProfRefAxis.BOTTOM_RIGHT : Return {u0, v1}
                Case eProfRefAxis.SECTION_REFAXIS_SW_CORNER : Return {u0, v0}
                Case eProfRefAxis.SECTION_REFAXIS_BOTTOM_OF_PIPE : Return {u0, 0}
                Case eProfRefAxis.AS_RA_right : Return {0, v1}
                Case eProfRefAxis.eLeft_InnerToe : Return {u1, v0}
                Case eProfRefAxis.eProfRefAxis_TopFlangeToe : Return {u1, v1}
                Case Else : Return {0, 0}
            End Select
        End Function

        ' Parameter intervals [t0, t1] where the line o + t*d (section coordinates: x along the
        ' beam from 0 to length, y = u, z = v) runs inside the solid.
        Friend Function LineIntervals(o As Point3d, d As Vector3d, length As Double) As List(Of Double())
            Dim r As New List(Of Double())
            Dim ax = Slab(o.x, d.x, 0, length)
            If ax Is Nothing Then Return r
            For Each b In m_Boxes
                Dim iv = Clip(Clip(ax, Slab(o.y, d.y, b(0), b(1))), Slab(o.z, d.z, b(2), b(3)))
                If iv IsNot Nothing Then r.Add(iv)
            Next
            For Each ring In m_Rings
                Dim outer = Clip(ax, Disc(o, d, ring(0)))
                If outer Is Nothing Then Continue For
                Dim inner = If(ring(1) > 0, Clip(outer, Disc(o, d, ring(1))), Nothing)
                If inner Is Nothing Then
                    r.Add(outer)
                Else
                    If inner(0) > outer(0) Then r.Add({outer(0), inner(0)})
                    If inner(1) < outer(1) Then r.Add({inner(1), outer(1)})
                End If
            Next
            Return r
        End Function

        Private Shared Function Slab(o As Double, d As Double, lo As Double, hi As Double) As Double()
            If Math.Abs(d) < 0.000000001 Then
                Return If(o >= lo - 0.000001 AndAlso o <= hi + 0.000001, {Double.NegativeInfinity, Double.PositiveInfinity}, Nothing)
            End If
            Dim a = (lo - o) / d, b = (hi - o) / d
            Return {Math.Min(a, b), Math.Max(a, b)}
        End Function

        Private Shared Function Clip(a As Double(), b As Double()) As Double()
            If a Is Nothing OrElse b Is Nothing Then Return Nothing
            Dim lo = Math.Max(a(0), b(0)), hi = Math.Min(a(1), b(1))
            Return If(lo <= hi, {lo, hi}, Nothing)
        End Function

        ' Where the line is within radius of the beam axis (y = z = 0).
        Private Shared Function Disc(o As Point3d, d As Vector3d, radius As Double) As Double()
            Dim a = d.y * d.y + d.z * d.z, b = 2 * (o.y * d.y + o.z * d.z), c = o.y * o.y + o.z * o.z - radius * radius
            If a < 0.000000001 Then Return If(c <= 0, {Double.NegativeInfinity, Double.PositiveInfinity}, Nothing)
            Dim q = b * b - 4 * a * c
            If q < 0 Then Return Nothing
            Dim s = Math.Sqrt(q)
            Return {(-b - s) / (2 * a), (-b + s) / (2 * a)}
        End Function
    End Class

End Namespace
