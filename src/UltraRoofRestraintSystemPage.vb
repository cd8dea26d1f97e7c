Imports ASBaseLibrary
Imports AxASTCONTROLSLib

Public Class UltraRoofRestraintSystemPage
    Inherits ASPropertyPageBase

    Private m_ThisRule As UltraRoofAntiSag

    ' Filling the controls raises their change events; the handlers skip them while this is set.
    Private m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            If Not m_ThisRule Is Nothing Then
                RoofSystemTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(RoofSystemTypeList.tableName)
                CladdingTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(CladdingTypeList.tableName)
                CladdingFixingList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(CladdingFixingList.tableName)
                SagbarTypeAdjacentToSRSList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(SagbarTypeAdjacentToSRSList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        m_ThisRule.Joint.LoadData(m_ThisRule)
        Fill(Me, m_ThisRule)
        MainStrutTypeText.Text = m_ThisRule.MainStrutType

        ' The row gaps are the user's only for a user-defined system; the last one is what the bay leaves.
        For Each unit In {SettingOut1Edit, SettingOut2Edit, SettingOut3Edit, SettingOut4Edit}
            unit.Enabled = RoofSystemTypeList.stringKey = "UserDefined"
        Next
        SettingOut5Edit.Enabled = False
        ' Fewer standard rows can be chosen only where the restraint table offers two layouts.
        DecreaseNoOfStandardRowsCheck.Enabled = m_ThisRule.HaveTwoOptionsForRows
        m_IsInitialising = False
    End Sub

    Private Sub List_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles RoofSystemTypeList.SelChange, CladdingTypeList.SelChange, CladdingFixingList.SelChange, SagbarTypeAdjacentToSRSList.SelChange
        If Not m_IsInitialising Then Edit(Me, sender, sender.stringKey)
    End Sub

    Private Sub Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut1Edit.ValueChanged, SettingOut2Edit.ValueChanged, SettingOut3Edit.ValueChanged, SettingOut4Edit.ValueChanged
        If Not m_IsInitialising Then Edit(Me, sender, sender.DoubleValue)
    End Sub

    Private Sub Check_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles DecreaseNoOfStandardRowsCheck.ClickEvent
        If Not m_IsInitialising Then Edit(Me, sender, sender.Value)
    End Sub

    ' A control edits the rule's property of its own name without List, Edit or Check.
    Private Shared Function PropertyOf(control As Control) As String
        Return System.Text.RegularExpressions.Regex.Replace(control.Name, "(List|Edit|Check)$", "")
    End Function

    ' Shows every list, edit and check box of the page from its property.
    Friend Shared Sub Fill(page As Control, rule As Object)
        For Each c As Object In page.Controls
            If TypeOf c Is AxAstComboTableControl Then
                c.stringKey = CallByName(rule, PropertyOf(c), CallType.Get)
            ElseIf TypeOf c Is AxAstUnitControl Then
                c.DoubleValue = CallByName(rule, PropertyOf(c), CallType.Get)
            ElseIf TypeOf c Is AxAstCheckBoxControl Then
                c.Value = CallByName(rule, PropertyOf(c), CallType.Get)
            End If
        Next
    End Sub

    ' A real change is saved, the joint rebuilt from it and the page shown again.
    Friend Shared Sub Edit(page As ASPropertyPageBase, control As Control, value As Object)
        Dim rule As Object = page.CurrentRule
        If CallByName(rule, PropertyOf(control), CallType.Get) <> value Then
            CallByName(rule, PropertyOf(control), CallType.Let, value)
            rule.Joint.SaveData(rule)
            rule.Joint.UpdateDrivenConstruction()
            page.UpdateDisplay()
            control.Focus()
        End If
    End Sub

End Class
