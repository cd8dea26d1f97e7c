<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UltraSideRestraintSystemPage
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraSideRestraintSystemPage))
        Me.TypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.StrutTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.CladdingFixingList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CladdingWtList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.FlushWebList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.RestraintPageTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StrutTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingWtList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FlushWebList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InvalidInputIndicator
        '
        Me.InvalidInputIndicator.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        '
        'TypeList
        '
        Me.TypeList.Location = New System.Drawing.Point(12, 25)
        Me.TypeList.Name = "TypeList"
        Me.TypeList.OcxState = CType(resources.GetObject("TypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypeList.tableName = "UK_SPT_CR_SideRailSystemType"
        Me.TypeList.Size = New System.Drawing.Size(295, 21)
        Me.TypeList.TabIndex = 1
        '
        'StrutTypeList
        '
        Me.StrutTypeList.Location = New System.Drawing.Point(12, 3)
        Me.StrutTypeList.Name = "StrutTypeList"
        Me.StrutTypeList.OcxState = CType(resources.GetObject("StrutTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StrutTypeList.tableName = "UK_SPT_CR_SideRailStrutType"
        Me.StrutTypeList.Size = New System.Drawing.Size(295, 21)
        Me.StrutTypeList.TabIndex = 2
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(12, 113)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Text = "Setting out 4"
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 8
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(12, 91)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Text = "Setting out 3"
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 7
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(12, 69)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Text = "Setting out 2"
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 6
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(12, 47)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Text = "Setting out 1"
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 5
        '
        'CladdingFixingList
        '
        Me.CladdingFixingList.Location = New System.Drawing.Point(12, 135)
        Me.CladdingFixingList.Name = "CladdingFixingList"
        Me.CladdingFixingList.OcxState = CType(resources.GetObject("CladdingFixingList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingFixingList.tableName = "UK_SPT_CR_SideRailCladdingFixing"
        Me.CladdingFixingList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingFixingList.TabIndex = 11
        '
        'CladdingWtList
        '
        Me.CladdingWtList.Location = New System.Drawing.Point(12, 157)
        Me.CladdingWtList.Name = "CladdingWtList"
        Me.CladdingWtList.OcxState = CType(resources.GetObject("CladdingWtList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingWtList.tableName = "UK_SPT_CR_SideRailCladdingWt"
        Me.CladdingWtList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingWtList.TabIndex = 12
        '
        'FlushWebList
        '
        Me.FlushWebList.Location = New System.Drawing.Point(12, 179)
        Me.FlushWebList.Name = "FlushWebList"
        Me.FlushWebList.OcxState = CType(resources.GetObject("FlushWebList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FlushWebList.tableName = "UK_SPT_CR_SideRailFlushWeb"
        Me.FlushWebList.Size = New System.Drawing.Size(295, 21)
        Me.FlushWebList.TabIndex = 15
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 39
        '
        'RestraintPageTip
        '
        Me.RestraintPageTip.IsBalloon = True
        Me.RestraintPageTip.ShowAlways = True
        Me.RestraintPageTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'UltraSideRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.FlushWebList)
        Me.Controls.Add(Me.CladdingWtList)
        Me.Controls.Add(Me.CladdingFixingList)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.StrutTypeList)
        Me.Controls.Add(Me.TypeList)
        Me.Name = "UltraSideRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StrutTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingWtList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FlushWebList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents StrutTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents CladdingFixingList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingWtList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents FlushWebList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents RestraintPageTip As System.Windows.Forms.ToolTip
End Class
