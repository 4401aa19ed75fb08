<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexRoofApexTiePage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexRoofApexTiePage))
        Me.MirrorApexTieCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.CladdingTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.RestraintTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MirrorApexTieCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestraintTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MirrorApexTieCheck
        '
        Me.MirrorApexTieCheck.Location = New System.Drawing.Point(12, 162)
        Me.MirrorApexTieCheck.Name = "MirrorApexTieCheck"
        Me.MirrorApexTieCheck.OcxState = CType(resources.GetObject("MirrorApexTieCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MirrorApexTieCheck.Size = New System.Drawing.Size(184, 21)
        Me.MirrorApexTieCheck.TabIndex = 15
        '
        'CladdingTypeList
        '
        Me.CladdingTypeList.Location = New System.Drawing.Point(12, 135)
        Me.CladdingTypeList.Name = "CladdingTypeList"
        Me.CladdingTypeList.OcxState = CType(resources.GetObject("CladdingTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingTypeList.TabIndex = 14
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(12, 84)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 13
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(12, 60)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 12
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(12, 36)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 11
        '
        'RestraintTypeList
        '
        Me.RestraintTypeList.Location = New System.Drawing.Point(12, 12)
        Me.RestraintTypeList.Name = "RestraintTypeList"
        Me.RestraintTypeList.OcxState = CType(resources.GetObject("RestraintTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintTypeList.Size = New System.Drawing.Size(295, 21)
        Me.RestraintTypeList.TabIndex = 10
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(12, 108)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 16
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(313, 12)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 199)
        Me.Sheet1Bitmap.TabIndex = 17
        '
        'TalvedexRoofApexTiePage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.MirrorApexTieCheck)
        Me.Controls.Add(Me.CladdingTypeList)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.RestraintTypeList)
        Me.Name = "TalvedexRoofApexTiePage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MirrorApexTieCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestraintTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MirrorApexTieCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents CladdingTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents RestraintTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
