' Stand-in for the CAD host's database access (DSCODBCCOMLib): tables are CSV files, header line
' first, column 0 the key, in ASTORRULES_FOLDER or else the "AstorRules" folder beside this assembly.
Namespace DSCODBCCOMLib

    Friend Module CsvText
        ' Comma separated; a field may be wrapped in double quotes ("" inside stands for ").
        Function ReadRows(path As String) As List(Of String())
            Dim rows As New List(Of String())
            For Each line In IO.File.ReadAllLines(path)
                If line.Trim() = "" Then Continue For
                Dim fields As New List(Of String), cur As New Text.StringBuilder, quoted = False
                For i = 0 To line.Length - 1
                    Dim ch = line(i)
                    If quoted Then
                        If ch = """"c AndAlso i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                            cur.Append(ch) : i += 1
                        ElseIf ch = """"c Then
                            quoted = False
                        Else
                            cur.Append(ch)
                        End If
                    ElseIf ch = """"c Then
                        quoted = True
                    ElseIf ch = ","c Then
                        fields.Add(cur.ToString()) : cur.Clear()
                    Else
                        cur.Append(ch)
                    End If
                Next
                fields.Add(cur.ToString())
                rows.Add(fields.ToArray())
            Next
            Return rows
        End Function
    End Module

    Partial Public Class OdbcTable
        ' All rows of the current table (AxAstComboTableControl lists them).
        Friend Rows As New List(Of String())
        Private ReadOnly m_Criteria As New List(Of KeyValuePair(Of Integer, Object))
        Private m_Current As Integer = -1

        Private Shared ReadOnly Property Folder As String
            Get
                Dim f = Environment.GetEnvironmentVariable("ASTORRULES_FOLDER")
                If String.IsNullOrEmpty(f) Then f = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(OdbcTable).Assembly.Location), "AstorRules")
                Return f
            End Get
        End Property

        ' Opens "AstorRules.Name" or "Name"; clears the search criteria and the current row.
        Public Sub SetCurrent(tableName As String)
            Dim name = If(tableName.StartsWith("AstorRules.", StringComparison.OrdinalIgnoreCase), tableName.Substring(11), tableName)
            Rows = CsvText.ReadRows(IO.Path.Combine(Folder, name & ".csv")).Skip(1).ToList()
            m_Criteria.Clear()
            m_Current = -1
        End Sub

        Public Sub AddSearchCriteria(column As Integer, value As Object)
            m_Criteria.Add(New KeyValuePair(Of Integer, Object)(column, value))
        End Sub

        ' The first row meeting every criterion becomes current; returns its index or -1.
        Public Function Search() As Object
            m_Current = Rows.FindIndex(Function(r) m_Criteria.All(Function(c) Matches(r, c.Key, c.Value)))
            Return m_Current
        End Function

        ' Makes the row with that key (column 0) current; returns its index or -1.
        Public Function SetCurrentKey(key As String) As Object
            m_Current = Rows.FindIndex(Function(r) Matches(r, 0, key))
            Return m_Current
        End Function

        ' The current row's field as text; Nothing when there is no current row or the field is empty.
        Public Function GetAt(column As Integer) As Object
            If m_Current < 0 OrElse column >= Rows(m_Current).Length OrElse Rows(m_Current)(column) = "" Then Return Nothing
            Return Rows(m_Current)(column)
        End Function

        Private Shared Function Matches(row As String(), column As Integer, value As Object) As Boolean
            If column >= row.Length Then Return False
            Dim field = row(column), text = If(value Is Nothing, "", Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
            Dim a, b As Double
            Dim inv = Globalization.CultureInfo.InvariantCulture, st = Globalization.NumberStyles.Float
            If Double.TryParse(field, st, inv, a) AndAlso Double.TryParse(text, st, inv, b) Then Return a = b
            Return String.Equals(field.Trim(), text.Trim(), StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

End Namespace
