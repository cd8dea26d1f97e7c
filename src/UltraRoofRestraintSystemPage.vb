Imports ASBaseLibrary

''' <summary>
''' Edits a roof anti-sag rule through list, numeric and check controls, keeping the rule, its joint
''' and the display in step. Setting CurrentRule points the four lists at their tables and fills
''' every control from the rule via UpdateDisplay. Each change handler writes one control's value
''' into the rule, saves it to the joint, rebuilds the driven construction and then calls
''' UpdateDisplay, so values the rebuild derives come back onto the page. UpdateDisplay raises
''' m_IsInitialising while it fills the controls, which keeps those writes from re-entering the
''' handlers.
''' </summary>
Public Class UltraRoofRestraintSystemPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' Rule being edited. UpdateDisplay and every handler use it without a check, so CurrentRule
    ''' must have been given a rule first.
    ''' </summary>
    Private m_ThisRule As UltraRoofAntiSag

    ' Filling the controls raises their change events; the handlers skip them while this is set.
    Private m_IsInitialising As Boolean = False

    ''' <summary>
    ''' The setter stores Nothing as well, but only a real rule triggers the table-name rewrite and
    ''' a refresh.
    ''' </summary>
    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            If Not m_ThisRule Is Nothing Then
                ' Each list's table name goes through the helper before UpdateDisplay sets the
                ' list keys.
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
        ' Reloading from the joint first means the controls show what the joint holds, including
        ' values the last rebuild derived.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        RoofSystemTypeList.stringKey = m_ThisRule.RoofSystemType
        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        CladdingFixingList.stringKey = m_ThisRule.CladdingFixing
        SagbarTypeAdjacentToSRSList.stringKey = m_ThisRule.SagbarTypeAdjacentToSRS
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        SettingOut5Edit.DoubleValue = m_ThisRule.SettingOut5
        DecreaseNoOfStandardRowsCheck.Value = m_ThisRule.DecreaseNoOfStandardRows
        MainStrutTypeText.Text = m_ThisRule.MainStrutType

        ' The row gaps are the user's only for a user-defined system; the last one is what the bay leaves.
        For Each unit In {SettingOut1Edit, SettingOut2Edit, SettingOut3Edit, SettingOut4Edit}
            ' The test reads the list key that was just set from the rule, so choosing
            ' "UserDefined" unlocks the four gap edits on the refresh that follows.
            unit.Enabled = RoofSystemTypeList.stringKey = "UserDefined"
        Next
        ' Nothing on this page writes this value back; it only shows what the rule holds.
        SettingOut5Edit.Enabled = False
        ' Fewer standard rows can be chosen only where the restraint table offers two layouts.
        DecreaseNoOfStandardRowsCheck.Enabled = m_ThisRule.HaveTwoOptionsForRows
        m_IsInitialising = False
    End Sub

    ''' <summary>
    ''' Each handler follows the same steps: it skips while the page is filling or when the value
    ''' already matches, copies the value into the rule, calls SaveData so the joint holds it, calls
    ''' UpdateDrivenConstruction so the model follows, then calls UpdateDisplay to pick up values
    ''' such as the fifth gap and whether the row check is enabled.
    ''' </summary>
    Private Sub RoofSystemTypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles RoofSystemTypeList.SelChange
        ' The equality test stops a redundant save and rebuild when the event fires without a real
        ' change.
        If Not m_IsInitialising AndAlso m_ThisRule.RoofSystemType <> RoofSystemTypeList.stringKey Then
            m_ThisRule.RoofSystemType = RoofSystemTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            ' Saving must come before the rebuild, or the construction would be driven by the old
            ' value.
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles CladdingTypeList.SelChange
        If Not m_IsInitialising AndAlso m_ThisRule.CladdingType <> CladdingTypeList.stringKey Then
            m_ThisRule.CladdingType = CladdingTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub CladdingFixingList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles CladdingFixingList.SelChange
        If Not m_IsInitialising AndAlso m_ThisRule.CladdingFixing <> CladdingFixingList.stringKey Then
            m_ThisRule.CladdingFixing = CladdingFixingList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SagbarTypeAdjacentToSRSList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles SagbarTypeAdjacentToSRSList.SelChange
        If Not m_IsInitialising AndAlso m_ThisRule.SagbarTypeAdjacentToSRS <> SagbarTypeAdjacentToSRSList.stringKey Then
            m_ThisRule.SagbarTypeAdjacentToSRS = SagbarTypeAdjacentToSRSList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Doubles are compared exactly, so any difference, however small, triggers a save and rebuild.
    ''' </summary>
    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut1Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.SettingOut1 <> SettingOut1Edit.DoubleValue Then
            m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut2Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.SettingOut2 <> SettingOut2Edit.DoubleValue Then
            m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut3Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.SettingOut3 <> SettingOut3Edit.DoubleValue Then
            m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut4Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut4Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.SettingOut4 <> SettingOut4Edit.DoubleValue Then
            m_ThisRule.SettingOut4 = SettingOut4Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' The check uses its click event rather than a value-change event, and the same guard applies.
    ''' </summary>
    Private Sub DecreaseNoOfStandardRowsCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles DecreaseNoOfStandardRowsCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.DecreaseNoOfStandardRows <> DecreaseNoOfStandardRowsCheck.Value Then
            m_ThisRule.DecreaseNoOfStandardRows = DecreaseNoOfStandardRowsCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

End Class
