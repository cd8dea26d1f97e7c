' Closes the modal message boxes a joint shows, as a user would, and keeps their texts.
Public Class MessageBoxes
    Public ReadOnly Property Texts As New List(Of String)

    Public Shared Function Run(action As Action) As MessageBoxes
        Dim boxes As New MessageBoxes
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub() boxes.CloseOpen()
            timer.Start()
            action()
        End Using
        Return boxes
    End Function

    Private Sub CloseOpen()
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            ' Mono's message box draws its text itself and keeps it in a private field.
            Dim textField = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Texts.Add(If(textField Is Nothing, box.Text, CStr(textField.GetValue(box))))
            box.Close()
        Next
    End Sub
End Class
