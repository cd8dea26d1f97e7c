''' <summary>
''' Property page that shows and edits three settings of an UltraVRatColumn rule: its fixing method,
''' its change-handing flag and its offset. Assigning CurrentRule points the fixing-method list's
''' table at the rules DSN and fills the controls through UpdateDisplay. UpdateDisplay reloads the
''' rule from its joint, then copies the values into the controls while m_IsInitialising is set.
''' When a control's value differs from the rule, its handler writes it to the rule, saves through
''' the joint, rebuilds the driven construction and redisplays.
''' </summary>
Public Class UltraVRatColumnFixingMethodPage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region "Variables"
    Private m_ThisRule As UltraVRatColumn
    ''' <summary>
    ''' While True, the change events raised by UpdateDisplay's own assignments are ignored, so
    ''' refreshing the controls never writes back to the rule.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
#End Region 'Variables

#Region "Initialise"
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal theValue As ASBaseLibrary.ASRuleBase)
            m_ThisRule = theValue
            ' A Nothing rule skips setup, but UpdateDisplay and the handlers dereference
            ' m_ThisRule, so they need a rule to have been set.
            If m_ThisRule Is Nothing Then Exit Property

            FixingMethodList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(FixingMethodList.tableName)

            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        ' Loading from the joint first means the controls show the stored values rather than
        ' whatever the rule held in memory.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        FixingMethodList.stringKey = m_ThisRule.VRatColumnFixingMethod
        ChangeHandingCheck.Value = m_ThisRule.VRatColumnChangeHanding
        OffsetEdit.DoubleValue = m_ThisRule.VRatColumnOffset

        m_IsInitialising = False
    End Sub
#End Region 'Initialise

#Region "Event handlers"
#Region "Ok/Cancel button overrides"
#End Region 'Ok/Cancel button overrides

#Region "Individual Control's events"
    Private Sub FixingMethodList_SelChange(sender As Object, e As EventArgs) Handles FixingMethodList.SelChange
        ' Only a real change is saved; reselecting the same key triggers no save or rebuild.
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnFixingMethod <> FixingMethodList.stringKey Then
            m_ThisRule.VRatColumnFixingMethod = FixingMethodList.stringKey
            ' The handler saves, then rebuilds, then redisplays, so the page reflects the values
            ' as reloaded from the joint.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub ChangeHandingCheck_ClickEvent(sender As Object, e As EventArgs) Handles ChangeHandingCheck.ClickEvent
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnChangeHanding <> ChangeHandingCheck.Value Then
            m_ThisRule.VRatColumnChangeHanding = ChangeHandingCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub OffsetEdit_ValueChanged(sender As Object, e As EventArgs) Handles OffsetEdit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnOffset <> OffsetEdit.DoubleValue Then
            m_ThisRule.VRatColumnOffset = OffsetEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub
#End Region 'Individual Control's events
#End Region 'Event handlers

End Class
