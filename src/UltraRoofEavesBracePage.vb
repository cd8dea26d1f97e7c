Imports ASBaseLibrary

Public Class UltraRoofEavesBracePage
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
                EavesBraceSystemTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(EavesBraceSystemTypeList.tableName)
                EavesBraceTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(EavesBraceTypeList.tableName)
                EavesBraceTopTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(EavesBraceTopTypeList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        m_ThisRule.Joint.LoadData(m_ThisRule)
        UltraRoofRestraintSystemPage.Fill(Me, m_ThisRule)

        ' The gaps are the user's only for a user-defined system (picked cleats make it one); the
        ' last one is what the bay leaves.
        For Each unit In {EavesBraceSettingOut1Edit, EavesBraceSettingOut2Edit, EavesBraceSettingOut3Edit, EavesBraceSettingOut4Edit}
            unit.Enabled = EavesBraceSystemTypeList.stringKey = "UserDefined"
        Next
        EavesBraceSettingOut5Edit.Enabled = False
        ' The bottom type is the eaves beam's, the top type the ridge eaves beam's.
        EavesBraceTypeList.Enabled = m_ThisRule.IsEavesBeam
        EavesBraceTopTypeList.Enabled = m_ThisRule.IsRidgeEavesBeam
        ' A stiffener goes with countersunk web bolts; the cleat gap with the under-purlin brace.
        EavesBraceSiffenerCheck.Enabled = EavesBraceCSKBoltCheck.Value
        UnderPurlinCleatGapEdit.Enabled = EavesBraceTypeList.stringKey = "UnderPurlin"
        m_IsInitialising = False
    End Sub

    Private Sub List_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSystemTypeList.SelChange, EavesBraceTypeList.SelChange, EavesBraceTopTypeList.SelChange
        If Not m_IsInitialising Then UltraRoofRestraintSystemPage.Edit(Me, sender, sender.stringKey)
    End Sub

    Private Sub Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceSettingOut1Edit.ValueChanged, EavesBraceSettingOut2Edit.ValueChanged, EavesBraceSettingOut3Edit.ValueChanged, EavesBraceSettingOut4Edit.ValueChanged, UnderPurlinCleatGapEdit.ValueChanged
        If Not m_IsInitialising Then UltraRoofRestraintSystemPage.Edit(Me, sender, sender.DoubleValue)
    End Sub

    Private Sub Check_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceCSKBoltCheck.ClickEvent, EavesBraceSiffenerCheck.ClickEvent, ShopAssemblyForUnderPurlinCleatCheck.ClickEvent
        If Not m_IsInitialising Then UltraRoofRestraintSystemPage.Edit(Me, sender, sender.Value)
    End Sub

End Class
