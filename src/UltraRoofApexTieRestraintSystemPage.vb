Imports ASBaseLibrary

''' <summary>
''' Property page that shows an UltraRoofApexTie rule's apex system settings and writes each change
''' the user makes back through the rule's joint.
''' </summary>
Public Class UltraRoofApexTieRestraintSystemPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' The rule being edited. It is set only through CurrentRule, and the handlers dereference it
    ''' without a check, so a rule must be bound before any control raises an event.
    ''' </summary>
    Private m_ThisRule As UltraRoofApexTie

    ''' <summary>
    ''' True while UpdateDisplay fills the controls, so the change events this raises are ignored
    ''' rather than starting another save and rebuild.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            If Not m_ThisRule Is Nothing Then
                ' The list tables get the rules data source added to their names before
                ' UpdateDisplay runs, so the lists are bound to the prefixed tables when their
                ' keys are set.
                TypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(TypeList.tableName)
                CladdingFixingList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(CladdingFixingList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        ' Loading from the joint first makes the controls show what the joint holds, including
        ' right after a handler's save and rebuild.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        TypeList.stringKey = m_ThisRule.ApexSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        SettingOut5Edit.DoubleValue = m_ThisRule.SettingOut5
        CladdingFixingList.stringKey = m_ThisRule.CladdingFixing
        MirrorCheck.Value = m_ThisRule.MirrorApexTie

        ' Only the first two distances are the user's: the third is the rest of the roof width, and
        ' the Standard arrangement sets them all.
        SettingOut1Edit.Enabled = (TypeList.stringKey = "UserDefined")
        SettingOut2Edit.Enabled = SettingOut1Edit.Enabled
        SettingOut3Edit.Enabled = False
        SettingOut4Edit.Enabled = False
        SettingOut5Edit.Enabled = False

        m_IsInitialising = False
    End Sub

    ' Each handler saves the rule to the joint, rebuilds the joint from it, then redisplays.
    Private Sub TypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles TypeList.SelChange
        ' The value comparison skips the save and rebuild when the selection already matches the
        ' rule, such as a repeated pick of the same type.
        If Not m_IsInitialising AndAlso m_ThisRule.ApexSystemType <> TypeList.stringKey Then
            m_ThisRule.ApexSystemType = TypeList.stringKey
            ' User defined keeps only the first two distances and the rest of the width; the
            ' Standard fourth and fifth would add rows past the purlins' end.
            If m_ThisRule.ApexSystemType = "UserDefined" Then
                m_ThisRule.SettingOut4 = 0
                m_ThisRule.SettingOut5 = 0
            End If
            ' Saving before UpdateDrivenConstruction lets the rebuild work from the new values.
            ' UpdateDisplay then reloads them and sets which edits are enabled for the new type.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut1Edit.ValueChanged
        ' Only SettingOut1 and SettingOut2 have handlers; the other three edits are always
        ' disabled, so they need none.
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

    Private Sub CladdingFixingList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles CladdingFixingList.SelChange
        If Not m_IsInitialising AndAlso m_ThisRule.CladdingFixing <> CladdingFixingList.stringKey Then
            m_ThisRule.CladdingFixing = CladdingFixingList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub MirrorCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles MirrorCheck.ClickEvent
        ' MirrorCheck.Value is compared directly with MirrorApexTie, so a click that leaves the
        ' state unchanged does nothing.
        If Not m_IsInitialising AndAlso m_ThisRule.MirrorApexTie <> MirrorCheck.Value Then
            m_ThisRule.MirrorApexTie = MirrorCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

End Class
