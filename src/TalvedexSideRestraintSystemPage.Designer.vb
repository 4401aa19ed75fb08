<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TalvedexSideRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Visual Basic Forms Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Visual Basic Forms Designer
    'It can be modified using the Visual Basic Forms Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexSideRestraintSystemPage))
        Me.FlushWebList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.StrutTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.SystemTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FlushWebList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StrutTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlushWebList
        '
        Me.FlushWebList.Location = New System.Drawing.Point(12, 162)
        Me.FlushWebList.Name = "FlushWebList"
        Me.FlushWebList.OcxState = CType(resources.GetObject("FlushWebList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FlushWebList.Size = New System.Drawing.Size(295, 21)
        Me.FlushWebList.TabIndex = 19
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(12, 137)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 17
        '
        'StrutTypeList
        '
        Me.StrutTypeList.Location = New System.Drawing.Point(12, 12)
        Me.StrutTypeList.Name = "StrutTypeList"
        Me.StrutTypeList.OcxState = CType(resources.GetObject("StrutTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StrutTypeList.Size = New System.Drawing.Size(295, 21)
        Me.StrutTypeList.TabIndex = 16
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(12, 112)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 15
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(12, 87)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 14
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(12, 62)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 13
        '
        'SystemTypeList
        '
        Me.SystemTypeList.Location = New System.Drawing.Point(12, 37)
        Me.SystemTypeList.Name = "SystemTypeList"
        Me.SystemTypeList.OcxState = CType(resources.GetObject("SystemTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemTypeList.Size = New System.Drawing.Size(295, 21)
        Me.SystemTypeList.TabIndex = 12
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(313, 12)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 38
        '
        'TalvedexSideRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.FlushWebList)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.StrutTypeList)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.SystemTypeList)
        Me.Name = "TalvedexSideRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FlushWebList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StrutTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlushWebList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents StrutTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SystemTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
