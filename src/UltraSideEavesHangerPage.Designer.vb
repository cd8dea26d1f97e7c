<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UltraSideEavesHangerPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraSideEavesHangerPage))
        Me.SupportHangerCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.EavesBraceCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.ChangeHandCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.CounterSunkBoltsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet4Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.SupportHangerCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChangeHandCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CounterSunkBoltsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SupportHangerCheck
        '
        Me.SupportHangerCheck.Location = New System.Drawing.Point(12, 3)
        Me.SupportHangerCheck.Name = "SupportHangerCheck"
        Me.SupportHangerCheck.OcxState = CType(resources.GetObject("SupportHangerCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SupportHangerCheck.Text = "Eaves hanger"
        Me.SupportHangerCheck.Size = New System.Drawing.Size(275, 21)
        Me.SupportHangerCheck.TabIndex = 1
        '
        'EavesBraceCleatCheck
        '
        Me.EavesBraceCleatCheck.Location = New System.Drawing.Point(12, 25)
        Me.EavesBraceCleatCheck.Name = "EavesBraceCleatCheck"
        Me.EavesBraceCleatCheck.OcxState = CType(resources.GetObject("EavesBraceCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCleatCheck.Text = "Eaves brace cleat"
        Me.EavesBraceCleatCheck.Size = New System.Drawing.Size(275, 21)
        Me.EavesBraceCleatCheck.TabIndex = 2
        '
        'ChangeHandCheck
        '
        Me.ChangeHandCheck.Location = New System.Drawing.Point(12, 47)
        Me.ChangeHandCheck.Name = "ChangeHandCheck"
        Me.ChangeHandCheck.OcxState = CType(resources.GetObject("ChangeHandCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ChangeHandCheck.Text = "Change hand"
        Me.ChangeHandCheck.Size = New System.Drawing.Size(275, 21)
        Me.ChangeHandCheck.TabIndex = 3
        '
        'CounterSunkBoltsCheck
        '
        Me.CounterSunkBoltsCheck.Location = New System.Drawing.Point(12, 69)
        Me.CounterSunkBoltsCheck.Name = "CounterSunkBoltsCheck"
        Me.CounterSunkBoltsCheck.OcxState = CType(resources.GetObject("CounterSunkBoltsCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CounterSunkBoltsCheck.Text = "Countersunk bolts"
        Me.CounterSunkBoltsCheck.Size = New System.Drawing.Size(275, 21)
        Me.CounterSunkBoltsCheck.TabIndex = 4
        '
        'Sheet4Bitmap
        '
        Me.Sheet4Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet4Bitmap.Name = "Sheet4Bitmap"
        Me.Sheet4Bitmap.OcxState = CType(resources.GetObject("Sheet4Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet4Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet4Bitmap.TabIndex = 5
        '
        'UltraSideEavesHangerPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet4Bitmap)
        Me.Controls.Add(Me.CounterSunkBoltsCheck)
        Me.Controls.Add(Me.ChangeHandCheck)
        Me.Controls.Add(Me.EavesBraceCleatCheck)
        Me.Controls.Add(Me.SupportHangerCheck)
        Me.Name = "UltraSideEavesHangerPage"
        CType(Me.SupportHangerCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChangeHandCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CounterSunkBoltsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SupportHangerCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents EavesBraceCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents ChangeHandCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents CounterSunkBoltsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet4Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
