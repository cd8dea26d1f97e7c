<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraVRatColumnVerticalRailsPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraVRatColumnVerticalRailsPage))
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
        Me.FactoryAssembledCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.PCRSectionList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.FixingFaceList = New AxASTCONTROLSLib.AxAstComboTableControl()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FactoryAssembledCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PCRSectionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FixingFaceList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(307, 15)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 44
        '
        'FactoryAssembledCheck
        '
        Me.FactoryAssembledCheck.Location = New System.Drawing.Point(10, 67)
        Me.FactoryAssembledCheck.Name = "FactoryAssembledCheck"
        Me.FactoryAssembledCheck.OcxState = CType(resources.GetObject("FactoryAssembledCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FactoryAssembledCheck.Text = "Factory assembled cleats"
        Me.FactoryAssembledCheck.Size = New System.Drawing.Size(184, 20)
        Me.FactoryAssembledCheck.TabIndex = 43
        '
        'PCRSectionList
        '
        Me.PCRSectionList.Location = New System.Drawing.Point(10, 40)
        Me.PCRSectionList.Name = "PCRSectionList"
        Me.PCRSectionList.OcxState = CType(resources.GetObject("PCRSectionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PCRSectionList.tableName = "UK_SPT_CR_VerticalRailPCRSection"
        Me.PCRSectionList.Size = New System.Drawing.Size(295, 21)
        Me.PCRSectionList.TabIndex = 42
        '
        'FixingFaceList
        '
        Me.FixingFaceList.Location = New System.Drawing.Point(10, 13)
        Me.FixingFaceList.Name = "FixingFaceList"
        Me.FixingFaceList.OcxState = CType(resources.GetObject("FixingFaceList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FixingFaceList.tableName = "UK_SPT_CR_VRFixingFace"
        Me.FixingFaceList.Size = New System.Drawing.Size(295, 21)
        Me.FixingFaceList.TabIndex = 41
        '
        'UltraVRatColumnVerticalRailsPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.FactoryAssembledCheck)
        Me.Controls.Add(Me.PCRSectionList)
        Me.Controls.Add(Me.FixingFaceList)
        Me.Name = "UltraVRatColumnVerticalRailsPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FactoryAssembledCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PCRSectionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FixingFaceList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents FactoryAssembledCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents PCRSectionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents FixingFaceList As AxASTCONTROLSLib.AxAstComboTableControl

End Class
