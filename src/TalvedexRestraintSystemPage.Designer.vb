<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexRestraintSystemPage))
        Me.AxAstUnitControl1 = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SagBarTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CladdingTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.RoofConditionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.TypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EavesBraceCSKboltCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAstUnitControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SagBarTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCSKboltCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxAstUnitControl1
        '
        Me.AxAstUnitControl1.Location = New System.Drawing.Point(0, 0)
        Me.AxAstUnitControl1.Name = "AxAstUnitControl1"
        Me.AxAstUnitControl1.OcxState = CType(resources.GetObject("AxAstUnitControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAstUnitControl1.Size = New System.Drawing.Size(100, 50)
        Me.AxAstUnitControl1.TabIndex = 0
        '
        'SagBarTypeList
        '
        Me.SagBarTypeList.Location = New System.Drawing.Point(8, 150)
        Me.SagBarTypeList.Name = "SagBarTypeList"
        Me.SagBarTypeList.OcxState = CType(resources.GetObject("SagBarTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SagBarTypeList.Size = New System.Drawing.Size(295, 21)
        Me.SagBarTypeList.TabIndex = 6
        '
        'CladdingTypeList
        '
        Me.CladdingTypeList.Location = New System.Drawing.Point(8, 174)
        Me.CladdingTypeList.Name = "CladdingTypeList"
        Me.CladdingTypeList.OcxState = CType(resources.GetObject("CladdingTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingTypeList.TabIndex = 7
        '
        'RoofConditionList
        '
        Me.RoofConditionList.Location = New System.Drawing.Point(8, 126)
        Me.RoofConditionList.Name = "RoofConditionList"
        Me.RoofConditionList.OcxState = CType(resources.GetObject("RoofConditionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RoofConditionList.Size = New System.Drawing.Size(295, 21)
        Me.RoofConditionList.TabIndex = 5
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(8, 78)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 3
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(8, 54)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 2
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(8, 30)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 1
        '
        'TypeList
        '
        Me.TypeList.Location = New System.Drawing.Point(8, 6)
        Me.TypeList.Name = "TypeList"
        Me.TypeList.OcxState = CType(resources.GetObject("TypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypeList.Size = New System.Drawing.Size(295, 21)
        Me.TypeList.TabIndex = 0
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(8, 102)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 4
        '
        'EavesBraceCSKboltCheck
        '
        Me.EavesBraceCSKboltCheck.Location = New System.Drawing.Point(8, 197)
        Me.EavesBraceCSKboltCheck.Name = "EavesBraceCSKboltCheck"
        Me.EavesBraceCSKboltCheck.OcxState = CType(resources.GetObject("EavesBraceCSKboltCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCSKboltCheck.Size = New System.Drawing.Size(183, 24)
        Me.EavesBraceCSKboltCheck.TabIndex = 8
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(309, 6)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 18
        '
        'TalvedexRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.EavesBraceCSKboltCheck)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.SagBarTypeList)
        Me.Controls.Add(Me.CladdingTypeList)
        Me.Controls.Add(Me.RoofConditionList)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.TypeList)
        Me.Name = "TalvedexRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAstUnitControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SagBarTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCSKboltCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents AxAstUnitControl1 As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SagBarTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents RoofConditionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesBraceCSKboltCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
