''' <summary>
''' Edits the vertical-rail settings of an UltraVRatColumn rule: the fixing face, the PCR section
''' and whether the rail cleats are factory assembled. Assigning a rule first points both table
''' lists at their DSN-qualified tables, then calls UpdateDisplay. UpdateDisplay reloads the rule
''' from its joint and selects the stored keys. Each control's handler follows the same cycle of
''' write, SaveData, UpdateDrivenConstruction and refresh, gated by m_IsInitialising and by a
''' comparison with the rule's current value.
''' </summary>
Public Class UltraVRatColumnVerticalRailsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region "Variables"
    Private m_ThisRule As UltraVRatColumn
    Private m_IsInitialising As Boolean = False
#End Region 'Variables

#Region "Initialise"
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal theValue As ASBaseLibrary.ASRuleBase)
            m_ThisRule = theValue
            If m_ThisRule Is Nothing Then Exit Property

            ' Runs on every assignment of a rule that is not Nothing, taking the list's current
            ' tableName as input. It comes before UpdateDisplay so that the keys are set on lists
            ' already bound to the qualified tables.
            FixingFaceList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(FixingFaceList.tableName)
            PCRSectionList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(PCRSectionList.tableName)

            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        m_ThisRule.Joint.LoadData(m_ThisRule)

        FixingFaceList.stringKey = m_ThisRule.VRatColumnFixingFace
        PCRSectionList.stringKey = m_ThisRule.VerticalRailPCRSection
        FactoryAssembledCheck.Value = m_ThisRule.FactoryAssembledVRCleats

        ' The PCR section is only searched for rail cleats on the wide face.
        PCRSectionList.Enabled = (m_ThisRule.VRatColumnFixingFace = "Wide" AndAlso m_ThisRule.VRatColumnFixingMethod = "RailCleat")

        m_IsInitialising = False
    End Sub
#End Region 'Initialise

#Region "Individual Control's events"
    Private Sub FixingFaceList_SelChange(sender As Object, e As EventArgs) Handles FixingFaceList.SelChange
        ' A face change refreshes the page, which re-evaluates PCRSectionList.Enabled. Moving away
        ' from "Wide" disables the list, while VerticalRailPCRSection keeps its stored key.
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnFixingFace <> FixingFaceList.stringKey Then
            m_ThisRule.VRatColumnFixingFace = FixingFaceList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub PCRSectionList_SelChange(sender As Object, e As EventArgs) Handles PCRSectionList.SelChange
        If Not m_IsInitialising AndAlso m_ThisRule.VerticalRailPCRSection <> PCRSectionList.stringKey Then
            m_ThisRule.VerticalRailPCRSection = PCRSectionList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub FactoryAssembledCheck_ClickEvent(sender As Object, e As EventArgs) Handles FactoryAssembledCheck.ClickEvent
        ' A click that leaves Value equal to FactoryAssembledVRCleats saves nothing and triggers
        ' no rebuild.
        If Not m_IsInitialising AndAlso m_ThisRule.FactoryAssembledVRCleats <> FactoryAssembledCheck.Value Then
            m_ThisRule.FactoryAssembledVRCleats = FactoryAssembledCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub
#End Region 'Individual Control's events

End Class
