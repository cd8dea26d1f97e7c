Imports ASBaseLibrary

''' <summary>
''' Edits the side-rail hanger and eaves brace cleat options of a side anti-sag rule through four
''' check boxes. UpdateDisplay loads the rule from its joint and sets the boxes. Each click handler
''' writes one box back, saves to the joint, rebuilds the driven construction and refreshes the
''' page.
''' </summary>
Public Class UltraSideEavesHangerPage
    Inherits ASPropertyPageBase

    Private m_ThisRule As UltraSideRailAntiSag

    ''' <summary>
    ''' Set while UpdateDisplay fills the boxes, so the click handlers ignore those programmatic
    ''' changes.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            ' A Nothing rule is stored but leaves the boxes as they were.
            If Not m_ThisRule Is Nothing Then UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' Loading first makes the boxes reflect the joint's stored values.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        SupportHangerCheck.Value = m_ThisRule.SideRailSupportHanger
        EavesBraceCleatCheck.Value = m_ThisRule.EavesBraceCleat
        ChangeHandCheck.Value = m_ThisRule.EavesBraceCleatChangeHand
        CounterSunkBoltsCheck.Value = m_ThisRule.CounterSunkBolts

        ' The cleat can change hand only where there is one.
        ChangeHandCheck.Enabled = m_ThisRule.EavesBraceCleat
        m_IsInitialising = False
    End Sub

    ''' <summary>
    ''' Saving before UpdateDrivenConstruction lets the rebuild use the new value.
    ''' </summary>
    Private Sub SupportHangerCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles SupportHangerCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.SideRailSupportHanger <> SupportHangerCheck.Value Then
            m_ThisRule.SideRailSupportHanger = SupportHangerCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Refreshing afterwards re-evaluates whether ChangeHandCheck is enabled. Clearing the cleat
    ''' leaves EavesBraceCleatChangeHand as it was in the rule.
    ''' </summary>
    Private Sub EavesBraceCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles EavesBraceCleatCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceCleat <> EavesBraceCleatCheck.Value Then
            m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub ChangeHandCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeHandCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.EavesBraceCleatChangeHand <> ChangeHandCheck.Value Then
            m_ThisRule.EavesBraceCleatChangeHand = ChangeHandCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same guard, save, rebuild and refresh order as the other handlers.
    ''' </summary>
    Private Sub CounterSunkBoltsCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles CounterSunkBoltsCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.CounterSunkBolts <> CounterSunkBoltsCheck.Value Then
            m_ThisRule.CounterSunkBolts = CounterSunkBoltsCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub
End Class
