<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraRoofRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraRoofRestraintSystemPage))
        Me.RoofSystemTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut5Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.CladdingTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.CladdingFixingList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.SagbarTypeAdjacentToSRSList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.DecreaseNoOfStandardRowsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.MainStrutTypeText = New AxASTCONTROLSLib.AxAstStaticDBTextControl()
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RoofSystemTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SagbarTypeAdjacentToSRSList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DecreaseNoOfStandardRowsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainStrutTypeText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RoofSystemTypeList
        '
        Me.RoofSystemTypeList.Location = New System.Drawing.Point(12, 3)
        Me.RoofSystemTypeList.Name = "RoofSystemTypeList"
        Me.RoofSystemTypeList.OcxState = CType(resources.GetObject("RoofSystemTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RoofSystemTypeList.tableName = "UK_SPT_CR_RoofSystemType"
        Me.RoofSystemTypeList.Size = New System.Drawing.Size(295, 21)
        Me.RoofSystemTypeList.TabIndex = 0
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(12, 25)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Text = "Setting out 1"
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 1
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(12, 47)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Text = "Setting out 2"
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 2
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(12, 69)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Text = "Setting out 3"
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 3
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(12, 91)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Text = "Setting out 4"
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 4
        '
        'SettingOut5Edit
        '
        Me.SettingOut5Edit.Location = New System.Drawing.Point(12, 113)
        Me.SettingOut5Edit.Name = "SettingOut5Edit"
        Me.SettingOut5Edit.OcxState = CType(resources.GetObject("SettingOut5Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut5Edit.Text = "Setting out 5"
        Me.SettingOut5Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut5Edit.TabIndex = 5
        '
        'CladdingTypeList
        '
        Me.CladdingTypeList.Location = New System.Drawing.Point(12, 135)
        Me.CladdingTypeList.Name = "CladdingTypeList"
        Me.CladdingTypeList.OcxState = CType(resources.GetObject("CladdingTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingTypeList.tableName = "UK_SPT_CR_RoofCladdingType"
        Me.CladdingTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingTypeList.TabIndex = 6
        '
        'CladdingFixingList
        '
        Me.CladdingFixingList.Location = New System.Drawing.Point(12, 157)
        Me.CladdingFixingList.Name = "CladdingFixingList"
        Me.CladdingFixingList.OcxState = CType(resources.GetObject("CladdingFixingList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingFixingList.tableName = "UK_SPT_CR_RoofCladdingFixing"
        Me.CladdingFixingList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingFixingList.TabIndex = 7
        '
        'SagbarTypeAdjacentToSRSList
        '
        Me.SagbarTypeAdjacentToSRSList.Location = New System.Drawing.Point(12, 179)
        Me.SagbarTypeAdjacentToSRSList.Name = "SagbarTypeAdjacentToSRSList"
        Me.SagbarTypeAdjacentToSRSList.OcxState = CType(resources.GetObject("SagbarTypeAdjacentToSRSList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SagbarTypeAdjacentToSRSList.tableName = "UK_SPT_CR_SagbarTypeAdjacentToSRS"
        Me.SagbarTypeAdjacentToSRSList.Size = New System.Drawing.Size(295, 21)
        Me.SagbarTypeAdjacentToSRSList.TabIndex = 8
        '
        'DecreaseNoOfStandardRowsCheck
        '
        Me.DecreaseNoOfStandardRowsCheck.Location = New System.Drawing.Point(12, 201)
        Me.DecreaseNoOfStandardRowsCheck.Name = "DecreaseNoOfStandardRowsCheck"
        Me.DecreaseNoOfStandardRowsCheck.OcxState = CType(resources.GetObject("DecreaseNoOfStandardRowsCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DecreaseNoOfStandardRowsCheck.Text = "Decrease the number of standard rows"
        Me.DecreaseNoOfStandardRowsCheck.Size = New System.Drawing.Size(295, 21)
        Me.DecreaseNoOfStandardRowsCheck.TabIndex = 9
        '
        'MainStrutTypeText
        '
        Me.MainStrutTypeText.Location = New System.Drawing.Point(12, 223)
        Me.MainStrutTypeText.Name = "MainStrutTypeText"
        Me.MainStrutTypeText.OcxState = CType(resources.GetObject("MainStrutTypeText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MainStrutTypeText.Size = New System.Drawing.Size(295, 21)
        Me.MainStrutTypeText.TabIndex = 10
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 11
        '
        'UltraRoofRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 250)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.MainStrutTypeText)
        Me.Controls.Add(Me.DecreaseNoOfStandardRowsCheck)
        Me.Controls.Add(Me.SagbarTypeAdjacentToSRSList)
        Me.Controls.Add(Me.CladdingFixingList)
        Me.Controls.Add(Me.CladdingTypeList)
        Me.Controls.Add(Me.SettingOut5Edit)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.RoofSystemTypeList)
        Me.Name = "UltraRoofRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RoofSystemTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SagbarTypeAdjacentToSRSList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DecreaseNoOfStandardRowsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainStrutTypeText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RoofSystemTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut5Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents CladdingTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingFixingList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SagbarTypeAdjacentToSRSList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents DecreaseNoOfStandardRowsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents MainStrutTypeText As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
