' A property page of a rule. The host sets CurrentRule; the rule's Dialogs call UpdateDisplay after a rebuild.
Partial Public Class ASPropertyPageBase
    Inherits UserControl

    ' Made here, before a page's InitializeComponent sets it up.
    Protected InvalidInputIndicator As ErrorProvider

    Public Sub New()
        InvalidInputIndicator = New ErrorProvider()
    End Sub

    Public Overridable Property CurrentRule As ASRuleBase

    Public Overridable Sub UpdateDisplay()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then InvalidInputIndicator.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
