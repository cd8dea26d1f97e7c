' Stand-in for the CAD host's joint object and the small types a rule meets through it
' (AstSTEELAUTOMATIONLib): object arrays, the filer, the pick interface and the page array.
Imports DSCGEOMCOMLib

Namespace AstSTEELAUTOMATIONLib

    Partial Public Class AstObjectsArr
        Implements IEnumerable
        Private ReadOnly m_Items As New List(Of Object)

        Public Sub Add(obj As Object)
            m_Items.Add(obj)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return m_Items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    Public Interface IFiler
        Sub WriteItem(value As Object, name As String)
        Function ReadItem(name As String) As Object
    End Interface

    Partial Public Class Filer
        Implements IFiler
        Private ReadOnly m_Items As New Dictionary(Of String, Object)

        Public Sub WriteItem(value As Object, name As String) Implements IFiler.WriteItem
            m_Items(name) = value
        End Sub

        Public Function ReadItem(name As String) As Object Implements IFiler.ReadItem
            Dim v As Object = Nothing
            m_Items.TryGetValue(name, v)
            Return v
        End Function
    End Class

    Partial Public Class Joint
        Private m_Rule As Object
        Private m_Created As New AstObjectsArr
        Private m_Updating As Boolean
        Public ReadOnly Property Filer As IFiler = New Filer
        Public Property InputObjects As New AstObjectsArr

        ' Setting the rule also hands it this joint (rule.Joint = Me).
        Public Property Rule As Object
            Get
                Return m_Rule
            End Get
            Set(value As Object)
                m_Rule = value
                If value IsNot Nothing Then value.Joint = Me
            End Set
        End Property

        ' The joint's result. Handing it over puts its bolts into the model (the parts they join
        ' list them) and takes the previous result out: its bolts, and its parts from the model's
        ' bolts they were joined to.
        Public Property CreatedObjects As AstObjectsArr
            Get
                Return m_Created
            End Get
            Set(value As AstObjectsArr)
                Register(m_Created, False)
                m_Created = If(value, New AstObjectsArr)
                Register(m_Created, True)
            End Set
        End Property

        Private Shared Sub Register(objs As AstObjectsArr, add As Boolean)
            For Each b In objs.OfType(Of Bolt)()
                For Each part In b.Parts.OfType(Of StraightBeam)()
                    If Not add Then
                        If Not b.InModel Then part.Connected.Remove(b)
                    ElseIf Not part.Connected.Contains(b) Then
                        part.Connected.Add(b)
                    End If
                Next
            Next
            For Each part In objs.OfType(Of AstPart)()
                For Each b In part.JoinedBy.OfType(Of Bolt)().Where(Function(x) x.InModel)
                    If Not add Then
                        b.Parts.Remove(part)
                    ElseIf Not b.Parts.Contains(part) Then
                        b.Parts.Add(part)
                    End If
                Next
            Next
        End Sub

        Public Sub SaveData(rule As Object)
            rule.OutField(Filer)
        End Sub

        Public Sub LoadData(rule As Object)
            rule.InField(Filer)
        End Sub

        ' Runs the rule's CreateObjects again in place of the last result. A CancelRuleException
        ' keeps the old result; while the rule's CreateObjects is running this does nothing.
        Public Sub UpdateDrivenConstruction()
            If m_Updating OrElse m_Rule Is Nothing OrElse RuleIsCreating() Then Return
            Dim old = m_Created
            Register(old, False)
            m_Updating = True
            Try
                m_Rule.CreateObjects()
            Catch ex As Exception When ex.GetType().Name = "CancelRuleException"
                m_Created = old
            Finally
                m_Updating = False
                Register(m_Created, True)
            End Try
        End Sub

        Private Function RuleIsCreating() As Boolean
            Dim ruleType = m_Rule.GetType()
            Return New StackTrace().GetFrames().Any(Function(f) f.GetMethod() IsNot Nothing AndAlso f.GetMethod().Name = "CreateObjects" AndAlso
                                                        f.GetMethod().DeclaringType IsNot Nothing AndAlso f.GetMethod().DeclaringType.IsAssignableFrom(ruleType))
        End Function

        Public Function CreateObjectsArray() As AstObjectsArr
            Return New AstObjectsArr
        End Function

        Public Function CreateRole(name As String) As Role
            Return New Role With {.Name = name}
        End Function

        Public Function CreateStraightBeam(className As String, sectionName As String, role As Role, pStart As Point3d, pEnd As Point3d, cs As CS3d) As StraightBeam
            ' The height runs along cs's Z; where that runs along the axis, Z = axis x cs's Y.
            Dim up = cs.ZAxis
            Dim x = pEnd.Subtract(pStart)
            If up.CrossProduct(x).Length < 0.000001 * x.Length Then up = x.CrossProduct(cs.YAxis)
            Return New StraightBeam(ProfType.Find(sectionName), role, pStart, pEnd, up)
        End Function

        ' nx x ny bolts, dx and dy apart, centred on cs's origin in its XY plane; the axis is cs's Z.
        Public Function CreateBoltInfinitMid(role As Role, grade As String, boltType As String, dx As Double, dy As Double, nx As Integer, ny As Integer, diameter As Double, cs As CS3d) As Bolt
            Dim pts As New List(Of Point3d)
            Dim m = cs.Matrix3d
            For i = 0 To nx - 1
                For j = 0 To ny - 1
                    Dim p = Point3d.Make((i - (nx - 1) / 2) * dx, (j - (ny - 1) / 2) * dy, 0)
                    p.TransformBy(m)
                    pts.Add(p)
                Next
            Next
            Return New Bolt(role, diameter, cs, pts) With {.Grade = grade, .BoltType = boltType}
        End Function

        Public Function CreateWeld(role As Role, weldType As eWeldType, size As Double, pt As Point3d, cs As CS3d) As Weld
            Return New Weld(role, size, pt)
        End Function

        Public Function CreateBoltHoleParameter() As BoltHoleDefinition
            Return New BoltHoleDefinition
        End Function

        ' A rectangular plate: width along cs's X, length along Y, centred on its origin.
        Public Function CreatePlate(role As Role, width As Double, length As Double, thickness As Double, cs As CS3d) As plate
            Return New plate(role, width, length, thickness, cs)
        End Function

        Public Function CreateSpecialPart(role As Role, count As Integer, blockName As String, cs As CS3d) As SpecialPart
            Return New SpecialPart(role, blockName, cs)
        End Function
    End Class

    ' Answers picks from a list, one answer a pick, and cancels as the host does when none is left.
    Partial Public Class AstUI
        Public Const SelectionCancelCode As Integer = &H80040303
        Private ReadOnly m_Picks As Queue(Of Object)

        Public Sub New(picks As IEnumerable(Of Object))
            m_Picks = New Queue(Of Object)(picks)
        End Sub

        Private Function NextAnswer() As Object
            If m_Picks.Count = 0 Then Throw New Runtime.InteropServices.COMException("Selection cancelled", SelectionCancelCode)
            Return m_Picks.Dequeue()
        End Function

        Public Function PickObject(prompt As String) As Object
            Dim a = NextAnswer()
            Dim arr = TryCast(a, AstObjectsArr)
            If arr Is Nothing Then Return a
            Return If(arr.Count > 0, arr(0), Nothing)
        End Function

        Public Function PickObjects(prompt As String) As AstObjectsArr
            Dim a = NextAnswer()
            Dim arr = TryCast(a, AstObjectsArr)
            If arr IsNot Nothing Then Return arr
            arr = New AstObjectsArr
            arr.Add(a)
            Return arr
        End Function
    End Class

    Partial Public Class RulePageArray
        Public ReadOnly Property Pages As New List(Of KeyValuePair(Of String, Control))

        Public Sub Add(title As String, page As Control)
            Pages.Add(New KeyValuePair(Of String, Control)(title, page))
        End Sub
    End Class

    Partial Public Class PropertySheetData
        Public Property Title As String
        Public Property FirstPageBitmap As Integer
    End Class

End Namespace
