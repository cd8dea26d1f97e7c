''' <summary>
''' Edits the fin-plate dimensions and weld size of an UltraVRatColumn rule through its joint.
''' Assigning CurrentRule stores the rule and calls UpdateDisplay. UpdateDisplay reloads the rule
''' with Joint.LoadData, copies six values into the edits and enables them only when the fixing
''' method is "FinPlate". Each edit's handler writes its value to the rule, saves it with
''' Joint.SaveData, calls UpdateDrivenConstruction and then refreshes the page. The shared
''' m_IsInitialising flag makes the handlers ignore changes raised while UpdateDisplay is writing
''' the controls.
''' </summary>
Public Class UltraVRatColumnFixingparametersPage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region "Variables"
    ''' <summary>
    ''' Typed UltraVRatColumn while CurrentRule takes ASRuleBase, so the setter's assignment is a
    ''' narrowing conversion made at run time, and a rule of any other type throws
    ''' InvalidCastException.
    ''' </summary>
    Private m_ThisRule As UltraVRatColumn
    ''' <summary>
    ''' True only while UpdateDisplay runs; every handler checks it first, so values the page writes
    ''' itself are not saved back to the rule.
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
            ' The display is not refreshed for Nothing; every handler reads members of m_ThisRule,
            ' so edits only take effect once a rule has been set.
            If m_ThisRule Is Nothing Then Exit Property
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        ' Reloading before reading means every refresh shows what the joint holds, including the
        ' refresh that follows each save.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        PlateThicknessEdit.DoubleValue = m_ThisRule.VRatColumnPlateThickness
        PlateWidthEdit.DoubleValue = m_ThisRule.VRatColumnPlateWidth
        PlateEndDistanceEdit.DoubleValue = m_ThisRule.VRatColumnPlateEndDistance
        GapEdit.DoubleValue = m_ThisRule.VRatColumnGap
        EndDistanceEdit.DoubleValue = m_ThisRule.VRatColumnEndDistance
        WeldSizeEdit.DoubleValue = m_ThisRule.FinPlateWeldSize

        ' The fin plate settings are only used by the FinPlate fixing method.
        For Each edit In {PlateThicknessEdit, PlateWidthEdit, PlateEndDistanceEdit, GapEdit, EndDistanceEdit, WeldSizeEdit}
            ' Disabled edits still show their values; for example, with method "RailCleat" all six
            ' show their numbers but cannot be changed.
            edit.Enabled = (m_ThisRule.VRatColumnFixingMethod = "FinPlate")
        Next

        m_IsInitialising = False
    End Sub
#End Region 'Initialise

#Region "Individual Control's events"
    Private Sub PlateThicknessEdit_ValueChanged(sender As Object, e As EventArgs) Handles PlateThicknessEdit.ValueChanged
        ' The value comparison skips edits that change nothing: re-entering 10 when
        ' VRatColumnPlateThickness is already 10 causes no save and no rebuild.
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnPlateThickness <> PlateThicknessEdit.DoubleValue Then
            m_ThisRule.VRatColumnPlateThickness = PlateThicknessEdit.DoubleValue
            ' The save comes before the rebuild and the refresh, because the refresh reloads from
            ' the joint through LoadData.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub PlateWidthEdit_ValueChanged(sender As Object, e As EventArgs) Handles PlateWidthEdit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnPlateWidth <> PlateWidthEdit.DoubleValue Then
            m_ThisRule.VRatColumnPlateWidth = PlateWidthEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub PlateEndDistanceEdit_ValueChanged(sender As Object, e As EventArgs) Handles PlateEndDistanceEdit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnPlateEndDistance <> PlateEndDistanceEdit.DoubleValue Then
            m_ThisRule.VRatColumnPlateEndDistance = PlateEndDistanceEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub GapEdit_ValueChanged(sender As Object, e As EventArgs) Handles GapEdit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnGap <> GapEdit.DoubleValue Then
            m_ThisRule.VRatColumnGap = GapEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub EndDistanceEdit_ValueChanged(sender As Object, e As EventArgs) Handles EndDistanceEdit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.VRatColumnEndDistance <> EndDistanceEdit.DoubleValue Then
            m_ThisRule.VRatColumnEndDistance = EndDistanceEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Same cycle as the other handlers, but the value is stored in FinPlateWeldSize.
    ''' </summary>
    Private Sub WeldSizeEdit_ValueChanged(sender As Object, e As EventArgs) Handles WeldSizeEdit.ValueChanged
        If Not m_IsInitialising AndAlso m_ThisRule.FinPlateWeldSize <> WeldSizeEdit.DoubleValue Then
            m_ThisRule.FinPlateWeldSize = WeldSizeEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub
#End Region 'Individual Control's events

End Class
