<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraVRatColumnFixingparametersPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraVRatColumnFixingparametersPage))
        Me.Sheet3Bitmap = New AxASTCONTROLSLib.AxAstControls()
        Me.PlateThicknessEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.PlateWidthEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.PlateEndDistanceEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.GapEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.EndDistanceEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.WeldSizeEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateThicknessEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateWidthEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateEndDistanceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GapEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndDistanceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WeldSizeEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Sheet3Bitmap
        '
        Me.Sheet3Bitmap.Location = New System.Drawing.Point(307, 15)
        Me.Sheet3Bitmap.Name = "Sheet3Bitmap"
        Me.Sheet3Bitmap.OcxState = CType(resources.GetObject("Sheet3Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet3Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet3Bitmap.TabIndex = 47
        '
        'PlateThicknessEdit
        '
        Me.PlateThicknessEdit.Location = New System.Drawing.Point(10, 13)
        Me.PlateThicknessEdit.Name = "PlateThicknessEdit"
        Me.PlateThicknessEdit.OcxState = CType(resources.GetObject("PlateThicknessEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateThicknessEdit.Text = "Plate thickness"
        Me.PlateThicknessEdit.Size = New System.Drawing.Size(275, 21)
        Me.PlateThicknessEdit.TabIndex = 41
        '
        'PlateWidthEdit
        '
        Me.PlateWidthEdit.Location = New System.Drawing.Point(10, 40)
        Me.PlateWidthEdit.Name = "PlateWidthEdit"
        Me.PlateWidthEdit.OcxState = CType(resources.GetObject("PlateWidthEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateWidthEdit.Text = "Plate width"
        Me.PlateWidthEdit.Size = New System.Drawing.Size(275, 21)
        Me.PlateWidthEdit.TabIndex = 42
        '
        'PlateEndDistanceEdit
        '
        Me.PlateEndDistanceEdit.Location = New System.Drawing.Point(10, 67)
        Me.PlateEndDistanceEdit.Name = "PlateEndDistanceEdit"
        Me.PlateEndDistanceEdit.OcxState = CType(resources.GetObject("PlateEndDistanceEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateEndDistanceEdit.Text = "Plate end distance"
        Me.PlateEndDistanceEdit.Size = New System.Drawing.Size(275, 21)
        Me.PlateEndDistanceEdit.TabIndex = 43
        '
        'GapEdit
        '
        Me.GapEdit.Location = New System.Drawing.Point(10, 94)
        Me.GapEdit.Name = "GapEdit"
        Me.GapEdit.OcxState = CType(resources.GetObject("GapEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GapEdit.Text = "Gap"
        Me.GapEdit.Size = New System.Drawing.Size(275, 21)
        Me.GapEdit.TabIndex = 44
        '
        'EndDistanceEdit
        '
        Me.EndDistanceEdit.Location = New System.Drawing.Point(10, 121)
        Me.EndDistanceEdit.Name = "EndDistanceEdit"
        Me.EndDistanceEdit.OcxState = CType(resources.GetObject("EndDistanceEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EndDistanceEdit.Text = "End distance"
        Me.EndDistanceEdit.Size = New System.Drawing.Size(275, 21)
        Me.EndDistanceEdit.TabIndex = 45
        '
        'WeldSizeEdit
        '
        Me.WeldSizeEdit.Location = New System.Drawing.Point(10, 148)
        Me.WeldSizeEdit.Name = "WeldSizeEdit"
        Me.WeldSizeEdit.OcxState = CType(resources.GetObject("WeldSizeEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.WeldSizeEdit.Text = "Weld size"
        Me.WeldSizeEdit.Size = New System.Drawing.Size(275, 21)
        Me.WeldSizeEdit.TabIndex = 46
        '
        'UltraVRatColumnFixingparametersPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet3Bitmap)
        Me.Controls.Add(Me.PlateThicknessEdit)
        Me.Controls.Add(Me.PlateWidthEdit)
        Me.Controls.Add(Me.PlateEndDistanceEdit)
        Me.Controls.Add(Me.GapEdit)
        Me.Controls.Add(Me.EndDistanceEdit)
        Me.Controls.Add(Me.WeldSizeEdit)
        Me.Name = "UltraVRatColumnFixingparametersPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateThicknessEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateWidthEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateEndDistanceEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GapEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndDistanceEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WeldSizeEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Sheet3Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents PlateThicknessEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents PlateWidthEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents PlateEndDistanceEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents GapEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EndDistanceEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents WeldSizeEdit As AxASTCONTROLSLib.AxAstUnitControl

End Class
