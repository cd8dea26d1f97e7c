''' <summary>
''' Edits the diagonal-brace settings of an UltraSideRailAntiSag rule: whether the design rule
''' applies, which rail levels get braces, and the top fixing type, bolt position and setting-out
''' offsets for the left and right sides. Assigning CurrentRule fills the rail-level list and calls
''' UpdateDisplay, which copies the rule's settings into the controls and enables only the controls
''' that apply. Each change handler writes its control's value back to the rule only when it
''' differs, saves the joint, updates driven construction, redraws through UpdateDisplay and returns
''' focus to the control. The m_IsInitialising flag is shared by all of them, so events raised while
''' UpdateDisplay fills the controls are ignored.
''' </summary>
Public Class UltraSideDiagonalBracesPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' The rule being edited, held as the concrete type so its diagonal-brace members can be read
    ''' directly. It is Nothing until CurrentRule is set, and only DbRailLevelsList_ChangeCompleted
    ''' checks for that, so the other handlers expect a rule to be assigned.
    ''' </summary>
    Private m_ThisRule As UltraSideRailAntiSag

    ''' <summary>
    ''' True only while UpdateDisplay writes into the controls. Without it each value assigned there
    ''' would fire a handler that saves and calls UpdateDisplay again.
    ''' </summary>
    Private m_IsInitialising As Boolean = False


    Public Overrides Property CurrentRule As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(value As ASBaseLibrary.ASRuleBase)
            ' CType throws an InvalidCastException for any other rule type. Nothing passes through
            ' and skips the setup below.
            m_ThisRule = CType(value, UltraSideRailAntiSag)
            If Not m_ThisRule Is Nothing Then
                ' One entry per gap between rails: with NumberOfRails = 4 the loop runs for 1, 2
                ' and 3. With one rail or none it adds nothing.
                For LoopCount As Integer = 1 To m_ThisRule.NumberOfRails - 1
                    ' Each label is a string fetched by id through the database utilities, then a
                    ' space and the level number.
                    DbRailLevelsList.AddItems(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetUPSString(83905) + " " + CStr(LoopCount))
                Next
                ' The table names of both fixing lists are qualified with the rules DSN before
                ' UpdateDisplay first sets their keys.
                TopFixingLeftList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(TopFixingLeftList.tableName)
                TopFixingRightList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(TopFixingRightList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property


    '===========================================================================================
    '   Implementation
    '===========================================================================================

    '-----------------------------------------------------------------------------------------------
    Public Overrides Sub UpdateDisplay()

        ' Set first, so that every control assignment below is ignored by the change handlers.
        m_IsInitialising = True

        ' The joint's LoadData runs on the rule before any setting is read into the controls.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        DbDesignRuleCheck.Value = m_ThisRule.DiagonalBraceUseDesingRule
        DbRailLevelsList.Levels = m_ThisRule.DiagonalBraceRailLevels
        TopFixingLeftList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingLeft
        BoltPositionXLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXLeft
        SettingOutXLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutXLeft
        SettingOutYLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutYLeft
        TopFixingEqualBothSidesCheck.Value = m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides
        TopFixingRightList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingRight
        BoltPositionXRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXRight
        SettingOutXRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutXRight
        SettingOutYRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutYRight

        ' While the design rule is used, the rail-level list is locked and the user cannot choose
        ' levels by hand.
        If m_ThisRule.DiagonalBraceUseDesingRule Then
            DbRailLevelsList.Enabled = False
        Else
            DbRailLevelsList.Enabled = True
        End If

        ' The fixing controls are usable only once a rail level is chosen. When Levels is Nothing
        ' or empty, the Else branch disables every fixing control, including the equal-both-sides
        ' check.
        If (Not m_ThisRule.DiagonalBraceRailLevels Is Nothing) AndAlso (m_ThisRule.DiagonalBraceRailLevels <> "") Then
            TopFixingEqualBothSidesCheck.Enabled = True
            TopFixingLeftList.Enabled = True
            TopFixingRightList.Enabled = True
            ' With equal-both-sides ticked, the right fixing list stays disabled and only the left
            ' list can be changed.
            If TopFixingEqualBothSidesCheck.Value = True Then
                TopFixingRightList.Enabled = False
            Else
                TopFixingRightList.Enabled = True
            End If
            ' The left fixing key decides which numeric fields apply. "RailCleatNonStandard"
            ' enables only the bolt position X. "ColumnFixing" enables only the setting-out X and
            ' Y. Any other key enables none.
            If TopFixingLeftList.stringKey = "RailCleatNonStandard" Then
                BoltPositionXLeftEdit.Enabled = True
                SettingOutXLeftEdit.Enabled = False
                SettingOutYLeftEdit.Enabled = False
            ElseIf TopFixingLeftList.stringKey = "ColumnFixing" Then
                BoltPositionXLeftEdit.Enabled = False
                SettingOutXLeftEdit.Enabled = True
                SettingOutYLeftEdit.Enabled = True
            Else
                BoltPositionXLeftEdit.Enabled = False
                SettingOutXLeftEdit.Enabled = False
                SettingOutYLeftEdit.Enabled = False
            End If
            ' Same choice for the right side, but only while equal-both-sides is off. For example,
            ' a right key of "ColumnFixing" with the check ticked falls to the Else branch, and
            ' all three right edits are disabled.
            If TopFixingRightList.stringKey = "RailCleatNonStandard" AndAlso TopFixingEqualBothSidesCheck.Value = False Then
                BoltPositionXRightEdit.Enabled = True
                SettingOutXRightEdit.Enabled = False
                SettingOutYRightEdit.Enabled = False
            ElseIf TopFixingRightList.stringKey = "ColumnFixing" AndAlso TopFixingEqualBothSidesCheck.Value = False Then
                BoltPositionXRightEdit.Enabled = False
                SettingOutXRightEdit.Enabled = True
                SettingOutYRightEdit.Enabled = True
            Else
                BoltPositionXRightEdit.Enabled = False
                SettingOutXRightEdit.Enabled = False
                SettingOutYRightEdit.Enabled = False
            End If
        Else
            TopFixingLeftList.Enabled = False
            BoltPositionXLeftEdit.Enabled = False
            SettingOutXLeftEdit.Enabled = False
            SettingOutYLeftEdit.Enabled = False
            TopFixingRightList.Enabled = False
            BoltPositionXRightEdit.Enabled = False
            SettingOutXRightEdit.Enabled = False
            SettingOutYRightEdit.Enabled = False
            TopFixingEqualBothSidesCheck.Enabled = False
        End If

        ' Cleared only after every value and enabled state is set, so the handlers respond again
        ' to user input.
        m_IsInitialising = False

    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent(sender As Object, e As EventArgs) Handles DbDesignRuleCheck.ClickEvent
        If Not m_IsInitialising Then
            ' Nothing is saved or rebuilt when the control already matches the rule.
            If Not m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value Then
                m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value
                ' The joint is saved before UpdateDrivenConstruction runs, and only then is the
                ' page redrawn.
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                ' The redraw changes which controls are enabled, since this flag locks or unlocks
                ' the rail-level list. Focus is then put back on the check.
                Me.UpdateDisplay()
                DbDesignRuleCheck.Focus()
            End If
        End If
    End Sub

    Private Sub UltraSideDiagonalBracesPage_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' Clicking the page background closes the open rail-level drop-down.
        DbRailLevelsList.ListVisible = False
    End Sub

    Private Sub DbRailLevelsList_ChangeCompleted() Handles DbRailLevelsList.ChangeCompleted
        ' This is the only handler that checks for a rule and for the list, so it does nothing if
        ' the list reports a change before CurrentRule is set.
        If Not CurrentRule Is Nothing Then
            If Not DbRailLevelsList Is Nothing Then
                If Not m_IsInitialising Then
                    ' Levels is compared as a whole string. A change of selection writes it back,
                    ' and the redraw then enables or disables the fixing controls depending on
                    ' whether the string is empty.
                    If m_ThisRule.DiagonalBraceRailLevels <> DbRailLevelsList.Levels Then
                        m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels
                        m_ThisRule.Joint.SaveData(m_ThisRule)
                        m_ThisRule.Joint.UpdateDrivenConstruction()
                        Me.UpdateDisplay()
                        DbRailLevelsList.Focus()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Changing the left fixing type redraws the page, which switches between the bolt-position
    ''' field and the setting-out fields.
    ''' </summary>
    Private Sub TopFixingLeftList_SelChange(sender As Object, e As EventArgs) Handles TopFixingLeftList.SelChange
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey Then
                m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                ' sender is typed Object, so Focus is a late-bound call, which only compiles with
                ' Option Strict Off.
                sender.Focus()
            End If
        End If
    End Sub

    Private Sub BoltPositionXLeftEdit_ValueChanged(sender As Object, e As EventArgs) Handles BoltPositionXLeftEdit.ValueChanged
        If Not m_IsInitialising Then
            ' Doubles are compared exactly, so any difference at all counts as a change and
            ' triggers a save and rebuild.
            If Not m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue Then
                m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting-out X on the left is editable only under "ColumnFixing", so this fires only from
    ''' user input in that state.
    ''' </summary>
    Private Sub SettingOutXLeftEdit_ValueChanged(sender As Object, e As EventArgs) Handles SettingOutXLeftEdit.ValueChanged
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceSettingOutXLeft = SettingOutXLeftEdit.DoubleValue Then
                m_ThisRule.SideDiagonalBraceSettingOutXLeft = SettingOutXLeftEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as setting-out X: the value is written back only when it differs from the rule,
    ''' then the joint is saved and rebuilt.
    ''' </summary>
    Private Sub SettingOutYLeftEdit_ValueChanged(sender As Object, e As EventArgs) Handles SettingOutYLeftEdit.ValueChanged
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceSettingOutYLeft = SettingOutYLeftEdit.DoubleValue Then
                m_ThisRule.SideDiagonalBraceSettingOutYLeft = SettingOutYLeftEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bolt position X on the right is editable only for "RailCleatNonStandard" with
    ''' equal-both-sides off.
    ''' </summary>
    Private Sub BoltPositionXRightEdit_ValueChanged(sender As Object, e As EventArgs) Handles BoltPositionXRightEdit.ValueChanged
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue Then
                m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting-out X on the right is enabled only for "ColumnFixing" while equal-both-sides is off.
    ''' </summary>
    Private Sub SettingOutXRightEdit_ValueChanged(sender As Object, e As EventArgs) Handles SettingOutXRightEdit.ValueChanged
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceSettingOutXRight = SettingOutXRightEdit.DoubleValue Then
                m_ThisRule.SideDiagonalBraceSettingOutXRight = SettingOutXRightEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The same rule as setting-out X on the right; the redraw after saving keeps both right
    ''' setting-out fields enabled or disabled together.
    ''' </summary>
    Private Sub SettingOutYRightEdit_ValueChanged(sender As Object, e As EventArgs) Handles SettingOutYRightEdit.ValueChanged
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceSettingOutYRight = SettingOutYRightEdit.DoubleValue Then
                m_ThisRule.SideDiagonalBraceSettingOutYRight = SettingOutYRightEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The right list is enabled only while equal-both-sides is off, so a right fixing change comes
    ''' only in that state.
    ''' </summary>
    Private Sub TopFixingRightList_SelChange(sender As Object, e As EventArgs) Handles TopFixingRightList.SelChange
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey Then
                m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggling equal-both-sides changes nothing else in the rule here. The redraw disables or
    ''' re-enables the right list and the right numeric fields to match the check.
    ''' </summary>
    Private Sub TopFixingEqualBothSidesCheck_ClickEvent(sender As Object, e As EventArgs) Handles TopFixingEqualBothSidesCheck.ClickEvent
        If Not m_IsInitialising Then
            If Not m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value Then
                m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Me.UpdateDisplay()
                sender.Focus()
            End If
        End If
    End Sub

End Class
