Imports ASBaseLibrary

''' <summary>
''' Shows an anti-sag rule's vertical rail settings and writes the user's edits back to the rule.
''' Setting CurrentRule passes both list table names through AddAstorRulesDSNToTableName and then
''' fills the controls with UpdateDisplay, which first reloads the rule's data from its joint. Each
''' control handler follows one path: store the changed value on the rule, save it through the
''' joint, update the driven construction, then redraw. m_IsInitialising is raised for the whole of
''' UpdateDisplay, so change events fired while controls are being filled are ignored.
''' </summary>
Public Class UltraSideVerticalRailsPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' Rule edited by this page; it is Nothing until CurrentRule is set, and UpdateDisplay and the
    ''' handlers use it without a check.
    ''' </summary>
    Private m_ThisRule As UltraSideRailAntiSag

    ''' <summary>
    ''' True only inside UpdateDisplay, so setting the controls there does not loop back through the
    ''' handlers.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            ' A Nothing rule leaves the lists and controls untouched.
            If Not m_ThisRule Is Nothing Then
                FixingFaceList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(FixingFaceList.tableName)
                PCRSectionList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(PCRSectionList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The reload comes before the controls are set, so they show the joint's saved values
        ' rather than stale fields.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        FixingFaceList.stringKey = m_ThisRule.VerticalRailFixingFace
        PCRSectionList.stringKey = m_ThisRule.VerticalRailPCRSection
        SwapFirstTypeCheck.Value = m_ThisRule.SwapFirstType
        FactoryAssembledCheck.Value = m_ThisRule.FactoryAssembledVRCleats

        ' Vertical rails are built only on C sections; the swap only alternates a mixed face.
        Dim IsVerticalRail As Boolean = m_ThisRule.SideRailStrutType = "VerticalRail" AndAlso m_ThisRule.IsCSection
        FixingFaceList.Enabled = IsVerticalRail
        PCRSectionList.Enabled = IsVerticalRail
        FactoryAssembledCheck.Enabled = IsVerticalRail
        ' The swap check is enabled only for a face key other than "Wide" or "Narrow". It reads
        ' the key assigned a few lines above.
        SwapFirstTypeCheck.Enabled = IsVerticalRail AndAlso FixingFaceList.stringKey <> "Wide" AndAlso FixingFaceList.stringKey <> "Narrow"
        m_IsInitialising = False
    End Sub

    Private Sub FixingFaceList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles FixingFaceList.SelChange
        ' The unchanged-value test avoids a needless save and rebuild when a selection event
        ' repeats the current key.
        If Not m_IsInitialising AndAlso m_ThisRule.VerticalRailFixingFace <> FixingFaceList.stringKey Then
            m_ThisRule.VerticalRailFixingFace = FixingFaceList.stringKey
            ' The save comes before UpdateDrivenConstruction so the rebuild uses the new value.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' The redraw works out the enabled states again; for example, choosing "Wide" disables
            ' the swap check.
            UpdateDisplay()
        End If
    End Sub

    Private Sub PCRSectionList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles PCRSectionList.SelChange
        If Not m_IsInitialising AndAlso m_ThisRule.VerticalRailPCRSection <> PCRSectionList.stringKey Then
            m_ThisRule.VerticalRailPCRSection = PCRSectionList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SwapFirstTypeCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles SwapFirstTypeCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.SwapFirstType <> SwapFirstTypeCheck.Value Then
            m_ThisRule.SwapFirstType = SwapFirstTypeCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub FactoryAssembledCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles FactoryAssembledCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.FactoryAssembledVRCleats <> FactoryAssembledCheck.Value Then
            m_ThisRule.FactoryAssembledVRCleats = FactoryAssembledCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub
End Class
