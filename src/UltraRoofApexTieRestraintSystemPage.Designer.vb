<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UltraRoofApexTieRestraintSystemPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraRoofApexTieRestraintSystemPage))
        Me.TypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut5Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.CladdingFixingList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.MirrorCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MirrorCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TypeList
        '
        Me.TypeList.Location = New System.Drawing.Point(12, 3)
        Me.TypeList.Name = "TypeList"
        Me.TypeList.OcxState = CType(resources.GetObject("TypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypeList.tableName = "UK_SPT_CR_RoofSystemType"
        Me.TypeList.Size = New System.Drawing.Size(295, 21)
        Me.TypeList.TabIndex = 0
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(12, 27)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Text = "Setting out 1"
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 1
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(12, 49)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Text = "Setting out 2"
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 2
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(12, 71)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Text = "Setting out 3"
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 3
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(12, 93)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Text = "Setting out 4"
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 4
        '
        'SettingOut5Edit
        '
        Me.SettingOut5Edit.Location = New System.Drawing.Point(12, 115)
        Me.SettingOut5Edit.Name = "SettingOut5Edit"
        Me.SettingOut5Edit.OcxState = CType(resources.GetObject("SettingOut5Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut5Edit.Text = "Setting out 5"
        Me.SettingOut5Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut5Edit.TabIndex = 5
        '
        'CladdingFixingList
        '
        Me.CladdingFixingList.Location = New System.Drawing.Point(12, 139)
        Me.CladdingFixingList.Name = "CladdingFixingList"
        Me.CladdingFixingList.OcxState = CType(resources.GetObject("CladdingFixingList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingFixingList.tableName = "UK_SPT_CR_RoofCladdingFixing"
        Me.CladdingFixingList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingFixingList.TabIndex = 6
        '
        'MirrorCheck
        '
        Me.MirrorCheck.Location = New System.Drawing.Point(12, 163)
        Me.MirrorCheck.Name = "MirrorCheck"
        Me.MirrorCheck.OcxState = CType(resources.GetObject("MirrorCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MirrorCheck.Text = "Mirror apex tie"
        Me.MirrorCheck.Size = New System.Drawing.Size(184, 20)
        Me.MirrorCheck.TabIndex = 7
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 8
        '
        'UltraRoofApexTieRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.MirrorCheck)
        Me.Controls.Add(Me.CladdingFixingList)
        Me.Controls.Add(Me.SettingOut5Edit)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.TypeList)
        Me.Name = "UltraRoofApexTieRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MirrorCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut5Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents CladdingFixingList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents MirrorCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
