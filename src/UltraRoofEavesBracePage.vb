Imports ASBaseLibrary

''' <summary>
''' Property page for the eaves brace settings of an UltraRoofAntiSag rule. It fills the controls
''' from the rule's joint data and sends each edit back to the joint, which is then rebuilt.
''' </summary>
Public Class UltraRoofEavesBracePage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' The rule being edited, set only through CurrentRule. UpdateDisplay and every handler
    ''' dereference it without a check, so the page must be bound to a rule before its controls
    ''' raise events.
    ''' </summary>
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
                ' The three list tables get the rules data source added to their names before
                ' UpdateDisplay sets their keys, so each list is bound to its prefixed table when
                ' its key is assigned. A Nothing rule leaves the tables and controls as they were.
                EavesBraceSystemTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(EavesBraceSystemTypeList.tableName)
                EavesBraceTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(EavesBraceTypeList.tableName)
                EavesBraceTopTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(EavesBraceTopTypeList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' Loading from the joint first makes the page show what the joint holds, so after a
        ' handler saves and rebuilds, the reload shows the values as the joint stored them.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        EavesBraceSystemTypeList.stringKey = m_ThisRule.EavesBraceSystemType
        EavesBraceTypeList.stringKey = m_ThisRule.EavesBraceType
        EavesBraceTopTypeList.stringKey = m_ThisRule.EavesBraceTopType
        EavesBraceSettingOut1Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut1
        EavesBraceSettingOut2Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut2
        EavesBraceSettingOut3Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut3
        EavesBraceSettingOut4Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut4
        EavesBraceSettingOut5Edit.DoubleValue = m_ThisRule.EavesBraceSettingOut5
        UnderPurlinCleatGapEdit.DoubleValue = m_ThisRule.UnderPurlinCleatGap
        EavesBraceCSKBoltCheck.Value = m_ThisRule.EavesBraceCSKBolt
        EavesBraceSiffenerCheck.Value = m_ThisRule.EavesBraceSiffener
        ShopAssemblyForUnderPurlinCleatCheck.Value = m_ThisRule.ShopAssemblyForUnderPurlinCleat

        ' The gaps are the user's only for a user-defined system (picked cleats make it one); the
        ' last one is what the bay leaves.
        For Each unit In {EavesBraceSettingOut1Edit, EavesBraceSettingOut2Edit, EavesBraceSettingOut3Edit, EavesBraceSettingOut4Edit}
            ' Each of the four edits is enabled only when the control's system key is exactly
            ' UserDefined.
            unit.Enabled = EavesBraceSystemTypeList.stringKey = "UserDefined"
        Next
        EavesBraceSettingOut5Edit.Enabled = False
        ' The bottom type is the eaves beam's, the top type the ridge eaves beam's.
        EavesBraceTypeList.Enabled = m_ThisRule.IsEavesBeam
        ' These two follow flags read from the rule; the page never sets IsEavesBeam or
        ' IsRidgeEavesBeam.
        EavesBraceTopTypeList.Enabled = m_ThisRule.IsRidgeEavesBeam
        ' A stiffener goes with countersunk web bolts; the cleat gap with the under-purlin brace.
        EavesBraceSiffenerCheck.Enabled = EavesBraceCSKBoltCheck.Value
        ' The gap edit likewise follows the bottom brace type that the list now shows, as set from
        ' EavesBraceType above.
        UnderPurlinCleatGapEdit.Enabled = EavesBraceTypeList.stringKey = "UnderPurlin"
        ' The flag is cleared only at the end, so the handlers ignore every control write above.
        m_IsInitialising = False
    End Sub

    Private Sub EavesBraceSystemTypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSystemTypeList.SelChange
        ' The comparison makes reselecting the current system type a no-op. Only a real change
        ' saves, rebuilds and refreshes, and the refresh can enable or disable the four gap edits.
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceSystemType <> EavesBraceSystemTypeList.stringKey Then
            m_ThisRule.EavesBraceSystemType = EavesBraceSystemTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub EavesBraceTypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceTypeList.SelChange
        ' A new bottom type is saved before the rebuild, and the redisplay then sets whether the
        ' under-purlin cleat gap can be edited.
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceType <> EavesBraceTypeList.stringKey Then
            m_ThisRule.EavesBraceType = EavesBraceTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub EavesBraceTopTypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceTopTypeList.SelChange
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceTopType <> EavesBraceTopTypeList.stringKey Then
            m_ThisRule.EavesBraceTopType = EavesBraceTopTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' The four gap handlers differ only in the property they set. Each one saves and rebuilds only
    ''' when the edited value differs from the rule's.
    ''' </summary>
    Private Sub EavesBraceSettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSettingOut1Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceSettingOut1 <> EavesBraceSettingOut1Edit.DoubleValue Then
            m_ThisRule.EavesBraceSettingOut1 = EavesBraceSettingOut1Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub EavesBraceSettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSettingOut2Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceSettingOut2 <> EavesBraceSettingOut2Edit.DoubleValue Then
            m_ThisRule.EavesBraceSettingOut2 = EavesBraceSettingOut2Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub EavesBraceSettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSettingOut3Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceSettingOut3 <> EavesBraceSettingOut3Edit.DoubleValue Then
            m_ThisRule.EavesBraceSettingOut3 = EavesBraceSettingOut3Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' The fourth gap is the last one the user sets. The fifth edit is always disabled and has no
    ''' handler.
    ''' </summary>
    Private Sub EavesBraceSettingOut4Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSettingOut4Edit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceSettingOut4 <> EavesBraceSettingOut4Edit.DoubleValue Then
            m_ThisRule.EavesBraceSettingOut4 = EavesBraceSettingOut4Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' No range is checked here; the value entered goes to the joint as typed.
    ''' </summary>
    Private Sub UnderPurlinCleatGapEdit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UnderPurlinCleatGapEdit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.UnderPurlinCleatGap <> UnderPurlinCleatGapEdit.DoubleValue Then
            m_ThisRule.UnderPurlinCleatGap = UnderPurlinCleatGapEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Changing the bolt setting triggers a rebuild, and the redisplay that follows enables or
    ''' disables the stiffener box to match.
    ''' </summary>
    Private Sub EavesBraceCSKBoltCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceCSKBoltCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceCSKBolt <> EavesBraceCSKBoltCheck.Value Then
            m_ThisRule.EavesBraceCSKBolt = EavesBraceCSKBoltCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub EavesBraceSiffenerCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSiffenerCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceSiffener <> EavesBraceSiffenerCheck.Value Then
            m_ThisRule.EavesBraceSiffener = EavesBraceSiffenerCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub ShopAssemblyForUnderPurlinCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles ShopAssemblyForUnderPurlinCleatCheck.ClickEvent
        ' The checkbox value is compared with the rule first, so a click that leaves the box as
        ' the rule already has it saves nothing.
        If Not m_IsInitialising AndAlso m_ThisRule.ShopAssemblyForUnderPurlinCleat <> ShopAssemblyForUnderPurlinCleatCheck.Value Then
            m_ThisRule.ShopAssemblyForUnderPurlinCleat = ShopAssemblyForUnderPurlinCleatCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

End Class
