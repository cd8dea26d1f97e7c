Public Class UltraVRatColumnFixingparametersPage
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
            UpdateDisplay()
        End Set
    End Property

    ' Each edit's Tag names the rule property it shows.
    Private ReadOnly Property UnitEdits As AxASTCONTROLSLib.AxAstUnitControl()
        Get
            Return {PlateThicknessEdit, PlateWidthEdit, PlateEndDistanceEdit, GapEdit, EndDistanceEdit, WeldSizeEdit}
        End Get
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' The fin plate settings are only used by the FinPlate fixing method.
        For Each edit In UnitEdits
            edit.DoubleValue = CallByName(m_ThisRule, CStr(edit.Tag), CallType.Get)
            edit.Enabled = (m_ThisRule.VRatColumnFixingMethod = "FinPlate")
        Next

        m_IsInitialising = False
    End Sub
#End Region 'Initialise

#Region "Individual Control's events"
    Private Sub UnitEdit_ValueChanged(sender As Object, e As EventArgs) Handles PlateThicknessEdit.ValueChanged, PlateWidthEdit.ValueChanged, PlateEndDistanceEdit.ValueChanged, GapEdit.ValueChanged, EndDistanceEdit.ValueChanged, WeldSizeEdit.ValueChanged
        Dim edit As AxASTCONTROLSLib.AxAstUnitControl = sender
        If Not m_IsInitialising AndAlso CallByName(m_ThisRule, CStr(edit.Tag), CallType.Get) <> edit.DoubleValue Then
            CallByName(m_ThisRule, CStr(edit.Tag), CallType.Let, edit.DoubleValue)
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub
#End Region 'Individual Control's events

End Class
