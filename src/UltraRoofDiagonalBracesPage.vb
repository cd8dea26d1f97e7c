' Binds a roof rule's diagonal brace settings to the page's controls and writes user edits back to
' it. Assigning CurrentRule fills the purlin level list, points the connection list at its table
' and calls UpdateDisplay. UpdateDisplay reloads the rule from its joint and copies the values
' into the controls while m_IsInitialising is set. Each change handler copies its control's value
' into the rule, saves the joint, rebuilds the driven construction, then redisplays.
#Region "Imports"

Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports DSCODBCCOMLib
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

#End Region

Public Class UltraRoofDiagonalBracesPage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region "Private Members"

    Private m_ThisRule As UltraRoofAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay writes the controls, so the change handlers ignore the events
    ''' those writes raise.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

#End Region

#Region "Protected Interface"

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASRuleBase)
            m_ThisRule = value

            If m_ThisRule IsNot Nothing Then
                ' One item per gap between purlins, e.g. 4 purlins give items 1 to 3; with one
                ' purlin or fewer, no item is added.
                For i As Integer = 1 To m_ThisRule.NumberOfPurlins - 1
                    DbPurlinLevelsList.AddItems(DatabaseUtilities.GetUPSString(83905) & " " & CStr(i))
                Next

                ' Runs on every assignment of a non-null rule, combining the list's current table
                ' name with the rules DSN.
                DiagonalBraceConnectionList.tableName = AddAstorRulesDSNToTableName(DiagonalBraceConnectionList.tableName)
                Me.UpdateDisplay()
            End If
        End Set
    End Property

#End Region

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        ' Loads the joint's stored data into the rule first, so the controls show what was last
        ' saved rather than unsaved rule state.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        DbDesignRuleCheck.Value = m_ThisRule.DiagonalBraceUseDesingRule
        DbPurlinLevelsList.Levels = m_ThisRule.DiagonalBracePurlinLevels
        DiagonalBraceConnectionList.stringKey = m_ThisRule.DiagonalBraceConnection
        SettingOutXEdit.DoubleValue = m_ThisRule.DiagonalBraceSetOutX
        SettingOutYEdit.DoubleValue = m_ThisRule.DiagonalBraceSetOutY

        ' When the design rule is on, the purlin levels are not edited by hand, so the list is
        ' disabled.
        If DbDesignRuleCheck.Value = True Then
            DbPurlinLevelsList.Enabled = False
        Else
            DbPurlinLevelsList.Enabled = True
        End If

        ' Set-out distances only apply to the "Rafter" connection; for any other key both edits
        ' are disabled.
        If DiagonalBraceConnectionList.stringKey = "Rafter" Then
            SettingOutXEdit.Enabled = True
            SettingOutYEdit.Enabled = True
        Else
            SettingOutXEdit.Enabled = False
            SettingOutYEdit.Enabled = False
        End If

        m_IsInitialising = False
    End Sub

#Region "Private Methods"

#Region "Event Handlers"

    ''' <summary>
    ''' Clicking the page background closes the purlin level list's drop-down.
    ''' </summary>
    Private Sub UltraRoofDiagonalBracesPage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        DbPurlinLevelsList.ListVisible = False
    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles DbDesignRuleCheck.ClickEvent
        If Not m_IsInitialising Then
            ' Skipping equal values avoids a save and rebuild when the check is clicked back to
            ' its stored state.
            If m_ThisRule.DiagonalBraceUseDesingRule <> DbDesignRuleCheck.Value Then

                m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value
                ' Order matters: save the joint before rebuilding, and redisplay last because
                ' UpdateDisplay reloads from the joint.
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                DbDesignRuleCheck.Focus()
            End If
        End If
    End Sub

    Private Sub DbPurlinLevelsList_ChangeCompleted() Handles DbPurlinLevelsList.ChangeCompleted
        ' process the change of the purlin levels
        If (CurrentRule IsNot Nothing) AndAlso (DbPurlinLevelsList IsNot Nothing) AndAlso Not m_IsInitialising Then
            If m_ThisRule.DiagonalBracePurlinLevels <> DbPurlinLevelsList.Levels Then
                m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                DbPurlinLevelsList.Focus()
            End If
        End If
    End Sub

    Private Sub DiagonalBraceConnectionList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles DiagonalBraceConnectionList.SelChange
        If Not m_IsInitialising Then
            If m_ThisRule.DiagonalBraceConnection <> DiagonalBraceConnectionList.stringKey Then
                m_ThisRule.DiagonalBraceConnection = DiagonalBraceConnectionList.stringKey
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                DiagonalBraceConnectionList.Focus()
            End If
        End If
    End Sub

    Private Sub SettingOutXEdit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOutXEdit.ValueChanged
        If Not m_IsInitialising Then
            ' Exact double comparison, so any difference in the entered value triggers a save and
            ' rebuild.
            If m_ThisRule.DiagonalBraceSetOutX <> SettingOutXEdit.DoubleValue Then
                m_ThisRule.DiagonalBraceSetOutX = SettingOutXEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                SettingOutXEdit.Focus()
            End If
        End If
    End Sub

    Private Sub SettingOutYEdit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOutYEdit.ValueChanged
        If Not m_IsInitialising Then
            ' Same save, rebuild and redisplay sequence as the X set-out, applied to the Y
            ' distance.
            If m_ThisRule.DiagonalBraceSetOutY <> SettingOutYEdit.DoubleValue Then
                m_ThisRule.DiagonalBraceSetOutY = SettingOutYEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                SettingOutYEdit.Focus()
            End If
        End If
    End Sub


#End Region

#End Region

End Class
