<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraRoofEavesBracePage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraRoofEavesBracePage))
        Me.EavesBraceSystemTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.EavesBraceSettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.EavesBraceSettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.EavesBraceSettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.EavesBraceSettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.EavesBraceSettingOut5Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.EavesBraceTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.EavesBraceTopTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.EavesBraceCSKBoltCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.EavesBraceSiffenerCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.UnderPurlinCleatGapEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.ShopAssemblyForUnderPurlinCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.Sheet3Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceSystemTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceSettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceSettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceSettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceSettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceSettingOut5Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceTopTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCSKBoltCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceSiffenerCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnderPurlinCleatGapEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShopAssemblyForUnderPurlinCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EavesBraceSystemTypeList
        '
        Me.EavesBraceSystemTypeList.Location = New System.Drawing.Point(12, 3)
        Me.EavesBraceSystemTypeList.Name = "EavesBraceSystemTypeList"
        Me.EavesBraceSystemTypeList.OcxState = CType(resources.GetObject("EavesBraceSystemTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceSystemTypeList.tableName = "UK_SPT_CR_EavesBraceSystemType"
        Me.EavesBraceSystemTypeList.Size = New System.Drawing.Size(295, 21)
        Me.EavesBraceSystemTypeList.TabIndex = 0
        '
        'EavesBraceSettingOut1Edit
        '
        Me.EavesBraceSettingOut1Edit.Location = New System.Drawing.Point(12, 25)
        Me.EavesBraceSettingOut1Edit.Name = "EavesBraceSettingOut1Edit"
        Me.EavesBraceSettingOut1Edit.OcxState = CType(resources.GetObject("EavesBraceSettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceSettingOut1Edit.Text = "Setting out 1"
        Me.EavesBraceSettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.EavesBraceSettingOut1Edit.TabIndex = 1
        '
        'EavesBraceSettingOut2Edit
        '
        Me.EavesBraceSettingOut2Edit.Location = New System.Drawing.Point(12, 47)
        Me.EavesBraceSettingOut2Edit.Name = "EavesBraceSettingOut2Edit"
        Me.EavesBraceSettingOut2Edit.OcxState = CType(resources.GetObject("EavesBraceSettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceSettingOut2Edit.Text = "Setting out 2"
        Me.EavesBraceSettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.EavesBraceSettingOut2Edit.TabIndex = 2
        '
        'EavesBraceSettingOut3Edit
        '
        Me.EavesBraceSettingOut3Edit.Location = New System.Drawing.Point(12, 69)
        Me.EavesBraceSettingOut3Edit.Name = "EavesBraceSettingOut3Edit"
        Me.EavesBraceSettingOut3Edit.OcxState = CType(resources.GetObject("EavesBraceSettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceSettingOut3Edit.Text = "Setting out 3"
        Me.EavesBraceSettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.EavesBraceSettingOut3Edit.TabIndex = 3
        '
        'EavesBraceSettingOut4Edit
        '
        Me.EavesBraceSettingOut4Edit.Location = New System.Drawing.Point(12, 91)
        Me.EavesBraceSettingOut4Edit.Name = "EavesBraceSettingOut4Edit"
        Me.EavesBraceSettingOut4Edit.OcxState = CType(resources.GetObject("EavesBraceSettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceSettingOut4Edit.Text = "Setting out 4"
        Me.EavesBraceSettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.EavesBraceSettingOut4Edit.TabIndex = 4
        '
        'EavesBraceSettingOut5Edit
        '
        Me.EavesBraceSettingOut5Edit.Location = New System.Drawing.Point(12, 113)
        Me.EavesBraceSettingOut5Edit.Name = "EavesBraceSettingOut5Edit"
        Me.EavesBraceSettingOut5Edit.OcxState = CType(resources.GetObject("EavesBraceSettingOut5Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceSettingOut5Edit.Text = "Setting out 5"
        Me.EavesBraceSettingOut5Edit.Size = New System.Drawing.Size(275, 21)
        Me.EavesBraceSettingOut5Edit.TabIndex = 5
        '
        'EavesBraceTypeList
        '
        Me.EavesBraceTypeList.Location = New System.Drawing.Point(12, 135)
        Me.EavesBraceTypeList.Name = "EavesBraceTypeList"
        Me.EavesBraceTypeList.OcxState = CType(resources.GetObject("EavesBraceTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceTypeList.tableName = "UK_SPT_CR_EavesBraceType"
        Me.EavesBraceTypeList.Size = New System.Drawing.Size(295, 21)
        Me.EavesBraceTypeList.TabIndex = 6
        '
        'EavesBraceTopTypeList
        '
        Me.EavesBraceTopTypeList.Location = New System.Drawing.Point(12, 157)
        Me.EavesBraceTopTypeList.Name = "EavesBraceTopTypeList"
        Me.EavesBraceTopTypeList.OcxState = CType(resources.GetObject("EavesBraceTopTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceTopTypeList.tableName = "UK_SPT_CR_EavesBraceTopType"
        Me.EavesBraceTopTypeList.Size = New System.Drawing.Size(295, 21)
        Me.EavesBraceTopTypeList.TabIndex = 7
        '
        'EavesBraceCSKBoltCheck
        '
        Me.EavesBraceCSKBoltCheck.Location = New System.Drawing.Point(12, 179)
        Me.EavesBraceCSKBoltCheck.Name = "EavesBraceCSKBoltCheck"
        Me.EavesBraceCSKBoltCheck.OcxState = CType(resources.GetObject("EavesBraceCSKBoltCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCSKBoltCheck.Text = "Countersunk web bolts"
        Me.EavesBraceCSKBoltCheck.Size = New System.Drawing.Size(295, 21)
        Me.EavesBraceCSKBoltCheck.TabIndex = 8
        '
        'EavesBraceSiffenerCheck
        '
        Me.EavesBraceSiffenerCheck.Location = New System.Drawing.Point(12, 201)
        Me.EavesBraceSiffenerCheck.Name = "EavesBraceSiffenerCheck"
        Me.EavesBraceSiffenerCheck.OcxState = CType(resources.GetObject("EavesBraceSiffenerCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceSiffenerCheck.Text = "Stiffener"
        Me.EavesBraceSiffenerCheck.Size = New System.Drawing.Size(295, 21)
        Me.EavesBraceSiffenerCheck.TabIndex = 9
        '
        'UnderPurlinCleatGapEdit
        '
        Me.UnderPurlinCleatGapEdit.Location = New System.Drawing.Point(12, 223)
        Me.UnderPurlinCleatGapEdit.Name = "UnderPurlinCleatGapEdit"
        Me.UnderPurlinCleatGapEdit.OcxState = CType(resources.GetObject("UnderPurlinCleatGapEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UnderPurlinCleatGapEdit.Text = "Under purlin cleat gap"
        Me.UnderPurlinCleatGapEdit.Size = New System.Drawing.Size(275, 21)
        Me.UnderPurlinCleatGapEdit.TabIndex = 10
        '
        'ShopAssemblyForUnderPurlinCleatCheck
        '
        Me.ShopAssemblyForUnderPurlinCleatCheck.Location = New System.Drawing.Point(12, 245)
        Me.ShopAssemblyForUnderPurlinCleatCheck.Name = "ShopAssemblyForUnderPurlinCleatCheck"
        Me.ShopAssemblyForUnderPurlinCleatCheck.OcxState = CType(resources.GetObject("ShopAssemblyForUnderPurlinCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ShopAssemblyForUnderPurlinCleatCheck.Text = "Shop assembly"
        Me.ShopAssemblyForUnderPurlinCleatCheck.Size = New System.Drawing.Size(295, 21)
        Me.ShopAssemblyForUnderPurlinCleatCheck.TabIndex = 11
        '
        'Sheet3Bitmap
        '
        Me.Sheet3Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet3Bitmap.Name = "Sheet3Bitmap"
        Me.Sheet3Bitmap.OcxState = CType(resources.GetObject("Sheet3Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet3Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet3Bitmap.TabIndex = 12
        '
        'UltraRoofEavesBracePage
        '
        Me.ClientSize = New System.Drawing.Size(517, 290)
        Me.Controls.Add(Me.Sheet3Bitmap)
        Me.Controls.Add(Me.ShopAssemblyForUnderPurlinCleatCheck)
        Me.Controls.Add(Me.UnderPurlinCleatGapEdit)
        Me.Controls.Add(Me.EavesBraceSiffenerCheck)
        Me.Controls.Add(Me.EavesBraceCSKBoltCheck)
        Me.Controls.Add(Me.EavesBraceTopTypeList)
        Me.Controls.Add(Me.EavesBraceTypeList)
        Me.Controls.Add(Me.EavesBraceSettingOut5Edit)
        Me.Controls.Add(Me.EavesBraceSettingOut4Edit)
        Me.Controls.Add(Me.EavesBraceSettingOut3Edit)
        Me.Controls.Add(Me.EavesBraceSettingOut2Edit)
        Me.Controls.Add(Me.EavesBraceSettingOut1Edit)
        Me.Controls.Add(Me.EavesBraceSystemTypeList)
        Me.Name = "UltraRoofEavesBracePage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceSystemTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceSettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceSettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceSettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceSettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceSettingOut5Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceTopTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCSKBoltCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceSiffenerCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnderPurlinCleatGapEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShopAssemblyForUnderPurlinCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents EavesBraceSystemTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesBraceSettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesBraceSettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesBraceSettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesBraceSettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesBraceSettingOut5Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesBraceTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesBraceTopTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesBraceCSKBoltCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents EavesBraceSiffenerCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents UnderPurlinCleatGapEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents ShopAssemblyForUnderPurlinCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet3Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
