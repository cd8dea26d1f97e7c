' The restraint system of a cantilever: the user's row gaps always apply and the cladding is never
' restraining, so there are no standard rows to decrease.
Public Class UltraRoofCantileverPurlinRestraintSystemPage
    Inherits UltraRoofRestraintSystemPage

    Public Sub New()
        CladdingTypeList.tableName = "UK_SPT_CR_CantileverCladdingType"
    End Sub

    Public Overrides Sub UpdateDisplay()
        MyBase.UpdateDisplay()
        For Each unit In {SettingOut1Edit, SettingOut2Edit, SettingOut3Edit, SettingOut4Edit}
            unit.Enabled = True
        Next
        DecreaseNoOfStandardRowsCheck.Visible = False
    End Sub
End Class
