Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexCantileverSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Visual Basic Component Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents RestraintOffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents PositionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesBraceCSKboltCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents SagBarTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents RoofConditionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(TalvedexCantileverSystemPage))
        Me.RestraintOffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.PositionList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.EavesBraceCSKboltCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.SagBarTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.CladdingTypeList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.RoofConditionList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestraintOffsetEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PositionList, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCSKboltCheck, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SagBarTypeList, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingTypeList, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RoofConditionList, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RestraintOffsetEdit
        '
        Me.RestraintOffsetEdit.Location = New System.Drawing.Point(8, 32)
        Me.RestraintOffsetEdit.Name = "RestraintOffsetEdit"
        Me.RestraintOffsetEdit.OcxState = CType(resources.GetObject("RestraintOffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintOffsetEdit.Size = New System.Drawing.Size(275, 21)
        Me.RestraintOffsetEdit.TabIndex = 4
        '
        'PositionList
        '
        Me.PositionList.Location = New System.Drawing.Point(8, 8)
        Me.PositionList.Name = "PositionList"
        Me.PositionList.OcxState = CType(resources.GetObject("PositionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PositionList.Size = New System.Drawing.Size(295, 21)
        Me.PositionList.TabIndex = 3
        '
        'EavesBraceCSKboltCheck
        '
        Me.EavesBraceCSKboltCheck.Location = New System.Drawing.Point(8, 128)
        Me.EavesBraceCSKboltCheck.Name = "EavesBraceCSKboltCheck"
        Me.EavesBraceCSKboltCheck.OcxState = CType(resources.GetObject("EavesBraceCSKboltCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCSKboltCheck.Size = New System.Drawing.Size(183, 24)
        Me.EavesBraceCSKboltCheck.TabIndex = 12
        '
        'SagBarTypeList
        '
        Me.SagBarTypeList.Location = New System.Drawing.Point(8, 80)
        Me.SagBarTypeList.Name = "SagBarTypeList"
        Me.SagBarTypeList.OcxState = CType(resources.GetObject("SagBarTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SagBarTypeList.Size = New System.Drawing.Size(295, 21)
        Me.SagBarTypeList.TabIndex = 10
        '
        'CladdingTypeList
        '
        Me.CladdingTypeList.Location = New System.Drawing.Point(8, 104)
        Me.CladdingTypeList.Name = "CladdingTypeList"
        Me.CladdingTypeList.OcxState = CType(resources.GetObject("CladdingTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingTypeList.TabIndex = 11
        '
        'RoofConditionList
        '
        Me.RoofConditionList.Location = New System.Drawing.Point(8, 56)
        Me.RoofConditionList.Name = "RoofConditionList"
        Me.RoofConditionList.OcxState = CType(resources.GetObject("RoofConditionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RoofConditionList.Size = New System.Drawing.Size(295, 21)
        Me.RoofConditionList.TabIndex = 9
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(309, 8)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 19
        '
        'TalvedexCantileverSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.EavesBraceCSKboltCheck)
        Me.Controls.Add(Me.SagBarTypeList)
        Me.Controls.Add(Me.CladdingTypeList)
        Me.Controls.Add(Me.RoofConditionList)
        Me.Controls.Add(Me.RestraintOffsetEdit)
        Me.Controls.Add(Me.PositionList)
        Me.Name = "TalvedexCantileverSystemPage"
        CType(Me.InvalidInputIndicator, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestraintOffsetEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PositionList, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCSKboltCheck, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SagBarTypeList, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingTypeList, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RoofConditionList, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
