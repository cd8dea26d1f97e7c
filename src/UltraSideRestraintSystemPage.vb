' Shows the settings of an UltraSideRailAntiSag rule in list and numeric edit controls and writes
' user changes back to it. Assigning CurrentRule qualifies each list's table name with the rules
' DSN and then fills the controls through UpdateDisplay. Each change handler copies the control's
' new value into the rule, saves it through the rule's Joint, asks the Joint to update driven
' construction, then calls UpdateDisplay to refresh values, enabling and the strut warning. The
' m_IsInitialising flag is raised during UpdateDisplay so the change events its own control
' updates raise are ignored.
Imports ASBaseLibrary
Imports System.Windows.Forms
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib

Public Class UltraSideRestraintSystemPage
    Inherits ASPropertyPageBase


    ''' <summary>
    ''' The rule being edited, set only through CurrentRule. UpdateDisplay and the handlers use it
    ''' without a null check, so a rule must be assigned before any control raises a change event
    ''' outside initialisation.
    ''' </summary>
    Private m_ThisRule As UltraSideRailAntiSag

    'MS.net generates repeated Validated events if an error
    'condition exists and user clicks between controls.
    'to avoid this skip handling events unless user has changed the value

    Private m_IsInitialising As Boolean = False


    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            ' Assigning Nothing only clears the rule; table names and control contents are left as
            ' they were.
            If Not m_ThisRule Is Nothing Then
                ' Table names are qualified with the rules DSN before UpdateDisplay sets the
                ' lists' keys.
                TypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(TypeList.tableName)
                StrutTypeList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(StrutTypeList.tableName)

                CladdingWtList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(CladdingWtList.tableName)
                FlushWebList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(FlushWebList.tableName)
                CladdingFixingList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(CladdingFixingList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        ' Stays True until the end of this method, so the SelChange and ValueChanged events raised
        ' by setting control values below return without saving.
        m_IsInitialising = True

        ' LoadData refreshes the rule from the Joint before its values are copied into the
        ' controls.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        'load controls
        StrutTypeList.stringKey = m_ThisRule.SideRailStrutType
        TypeList.stringKey = m_ThisRule.SideRailSystemType

        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4

        CladdingFixingList.stringKey = m_ThisRule.SideRailCladdingFixingType
        CladdingWtList.stringKey = m_ThisRule.SideRailCladdingWt
        FlushWebList.stringKey = m_ThisRule.SideRailFlushWeb

        ' The fourth setting-out value is only displayed; it is never enabled and has no change
        ' handler.
        SettingOut4Edit.Enabled = False

        ' Only the "UserDefined" system type lets the first three setting-out values be edited.
        ' Any other type shows the rule's values read-only.
        If TypeList.stringKey = "UserDefined" Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
            TypeList.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
        End If
        ' The cladding weight list applies only with the "ScrewFix" fixing type.
        If CladdingFixingList.stringKey = "ScrewFix" Then
            CladdingWtList.Enabled = True
        Else
            CladdingWtList.Enabled = False
        End If
        ' The flush web option is offered only when the rule reports a C section.
        If m_ThisRule.IsCSection Then
            FlushWebList.Enabled = True
        Else
            FlushWebList.Enabled = False
        End If
        'Add support
        InvalidInputIndicator.Clear()
        ' The indicator is cleared first, so only the "SRS" and "Tubular" strut types show a
        ' warning. Each warning is three GUI strings joined by carriage returns. Only the first
        ' string differs: 83613 for SRS and 83616 for Tubular. Both share 83614 and 83615.
        If StrutTypeList.stringKey = "SRS" Then
            InvalidInputIndicator.SetError(StrutTypeList, GeneralHelpers.DatabaseUtilities.GetGUIString(83613) + ControlChars.Cr + _
             GeneralHelpers.DatabaseUtilities.GetGUIString(83614) + ControlChars.Cr + GeneralHelpers.DatabaseUtilities.GetGUIString(83615))
        ElseIf StrutTypeList.stringKey = "Tubular" Then
            InvalidInputIndicator.SetError(StrutTypeList, GeneralHelpers.DatabaseUtilities.GetGUIString(83616) + ControlChars.Cr + _
             GeneralHelpers.DatabaseUtilities.GetGUIString(83614) + ControlChars.Cr + GeneralHelpers.DatabaseUtilities.GetGUIString(83615))
        End If
        m_IsInitialising = False

    End Sub

    Private Sub StrutTypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles StrutTypeList.SelChange

        If Not m_IsInitialising Then
            ' Comparing with the rule's current value skips saving when the event fires without a
            ' real change, as the class comment describes.
            If m_ThisRule.SideRailStrutType <> StrutTypeList.stringKey Then

                m_ThisRule.SideRailStrutType = StrutTypeList.stringKey
                ' The order is save, then update driven construction, then redisplay. The page
                ' then reloads from the Joint after construction has been updated, and enabling is
                ' recomputed from the new key.
                m_ThisRule.Joint.SaveData(m_ThisRule)

                m_ThisRule.Joint.UpdateDrivenConstruction()

                ' UpdateDisplay re-sets this list under the m_IsInitialising guard, so this
                ' handler is not re-entered.
                UpdateDisplay()
            End If
        End If

    End Sub

    Private Sub TypeList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles TypeList.SelChange
        If Not m_IsInitialising Then
            ' A new system type can enable or disable the setting-out edits on redisplay.
            If m_ThisRule.SideRailSystemType <> TypeList.stringKey Then

                m_ThisRule.SideRailSystemType = TypeList.stringKey

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If

    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut1Edit.ValueChanged
        If Not m_IsInitialising Then
            ' Doubles are compared exactly, so any difference, however small, triggers a save and
            ' a construction update.
            If m_ThisRule.SettingOut1 <> SettingOut1Edit.DoubleValue Then

                m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If

    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut2Edit.ValueChanged
        If Not m_IsInitialising Then
            If m_ThisRule.SettingOut2 <> SettingOut2Edit.DoubleValue Then

                m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingOut3Edit.ValueChanged
        If Not m_IsInitialising Then
            If m_ThisRule.SettingOut3 <> SettingOut3Edit.DoubleValue Then

                m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub CladdingFixingList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles CladdingFixingList.SelChange
        If Not m_IsInitialising Then
            ' A new fixing type can enable or disable the cladding weight list on redisplay.
            If m_ThisRule.SideRailCladdingFixingType <> CladdingFixingList.stringKey Then

                m_ThisRule.SideRailCladdingFixingType = CladdingFixingList.stringKey

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub CladdingWtList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles CladdingWtList.SelChange
        If Not m_IsInitialising Then
            If m_ThisRule.SideRailCladdingWt <> CladdingWtList.stringKey Then

                m_ThisRule.SideRailCladdingWt = CladdingWtList.stringKey

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub FlushWebList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles FlushWebList.SelChange
        If Not m_IsInitialising Then
            ' The flush web value is saved whenever it changes, though the list is enabled only
            ' for C sections.
            If m_ThisRule.SideRailFlushWeb <> FlushWebList.stringKey Then

                m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub


End Class
