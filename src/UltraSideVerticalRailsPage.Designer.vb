<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UltraSideVerticalRailsPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraSideVerticalRailsPage))
        Me.FixingFaceList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.PCRSectionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SwapFirstTypeCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.FactoryAssembledCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet3Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.FixingFaceList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PCRSectionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapFirstTypeCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FactoryAssembledCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FixingFaceList
        '
        Me.FixingFaceList.Location = New System.Drawing.Point(12, 3)
        Me.FixingFaceList.Name = "FixingFaceList"
        Me.FixingFaceList.OcxState = CType(resources.GetObject("FixingFaceList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FixingFaceList.tableName = "UK_SPT_CR_VerticalRailFixingFace"
        Me.FixingFaceList.Size = New System.Drawing.Size(295, 21)
        Me.FixingFaceList.TabIndex = 1
        '
        'PCRSectionList
        '
        Me.PCRSectionList.Location = New System.Drawing.Point(12, 25)
        Me.PCRSectionList.Name = "PCRSectionList"
        Me.PCRSectionList.OcxState = CType(resources.GetObject("PCRSectionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PCRSectionList.tableName = "UK_SPT_CR_VerticalRailPCRSection"
        Me.PCRSectionList.Size = New System.Drawing.Size(295, 21)
        Me.PCRSectionList.TabIndex = 2
        '
        'SwapFirstTypeCheck
        '
        Me.SwapFirstTypeCheck.Location = New System.Drawing.Point(12, 47)
        Me.SwapFirstTypeCheck.Name = "SwapFirstTypeCheck"
        Me.SwapFirstTypeCheck.OcxState = CType(resources.GetObject("SwapFirstTypeCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapFirstTypeCheck.Text = "Swap first type"
        Me.SwapFirstTypeCheck.Size = New System.Drawing.Size(275, 21)
        Me.SwapFirstTypeCheck.TabIndex = 3
        '
        'FactoryAssembledCheck
        '
        Me.FactoryAssembledCheck.Location = New System.Drawing.Point(12, 69)
        Me.FactoryAssembledCheck.Name = "FactoryAssembledCheck"
        Me.FactoryAssembledCheck.OcxState = CType(resources.GetObject("FactoryAssembledCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FactoryAssembledCheck.Text = "Factory assembled cleats"
        Me.FactoryAssembledCheck.Size = New System.Drawing.Size(275, 21)
        Me.FactoryAssembledCheck.TabIndex = 4
        '
        'Sheet3Bitmap
        '
        Me.Sheet3Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet3Bitmap.Name = "Sheet3Bitmap"
        Me.Sheet3Bitmap.OcxState = CType(resources.GetObject("Sheet3Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet3Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet3Bitmap.TabIndex = 5
        '
        'UltraSideVerticalRailsPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet3Bitmap)
        Me.Controls.Add(Me.FactoryAssembledCheck)
        Me.Controls.Add(Me.SwapFirstTypeCheck)
        Me.Controls.Add(Me.PCRSectionList)
        Me.Controls.Add(Me.FixingFaceList)
        Me.Name = "UltraSideVerticalRailsPage"
        CType(Me.FixingFaceList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PCRSectionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapFirstTypeCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FactoryAssembledCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FixingFaceList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents PCRSectionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SwapFirstTypeCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents FactoryAssembledCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet3Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
