<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexVRatColumnFixingMethodPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexVRatColumnFixingMethodPage))
        Me.OffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.ChangeHandingCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.FixingMethodList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.Sheet2Bitmap = New AxASTCONTROLSLib.AxAstControls()
        Me.OppositeHolesOnColumnCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.OppositeHolesOnEavesBeamCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FixingMethodList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OppositeHolesOnColumnCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OppositeHolesOnEavesBeamCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OffsetEdit
        '
        Me.OffsetEdit.Location = New System.Drawing.Point(12, 65)
        Me.OffsetEdit.Name = "OffsetEdit"
        Me.OffsetEdit.OcxState = CType(resources.GetObject("OffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OffsetEdit.Size = New System.Drawing.Size(275, 21)
        Me.OffsetEdit.TabIndex = 22
        '
        'ChangeHandingCheck
        '
        Me.ChangeHandingCheck.Location = New System.Drawing.Point(12, 39)
        Me.ChangeHandingCheck.Name = "ChangeHandingCheck"
        Me.ChangeHandingCheck.OcxState = CType(resources.GetObject("ChangeHandingCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ChangeHandingCheck.Size = New System.Drawing.Size(184, 20)
        Me.ChangeHandingCheck.TabIndex = 21
        '
        'FixingMethodList
        '
        Me.FixingMethodList.Location = New System.Drawing.Point(12, 12)
        Me.FixingMethodList.Name = "FixingMethodList"
        Me.FixingMethodList.OcxState = CType(resources.GetObject("FixingMethodList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FixingMethodList.Size = New System.Drawing.Size(295, 21)
        Me.FixingMethodList.TabIndex = 20
        '
        'Sheet2Bitmap
        '
        Me.Sheet2Bitmap.Location = New System.Drawing.Point(309, 14)
        Me.Sheet2Bitmap.Name = "Sheet2Bitmap"
        Me.Sheet2Bitmap.OcxState = CType(resources.GetObject("Sheet2Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet2Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet2Bitmap.TabIndex = 40
        '
        'OppositeHolesOnColumnCheck
        '
        Me.OppositeHolesOnColumnCheck.Location = New System.Drawing.Point(12, 92)
        Me.OppositeHolesOnColumnCheck.Name = "OppositeHolesOnColumnCheck"
        Me.OppositeHolesOnColumnCheck.OcxState = CType(resources.GetObject("OppositeHolesOnColumnCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OppositeHolesOnColumnCheck.Size = New System.Drawing.Size(202, 20)
        Me.OppositeHolesOnColumnCheck.TabIndex = 41
        '
        'OppositeHolesOnEavesBeamCheck
        '
        Me.OppositeHolesOnEavesBeamCheck.Location = New System.Drawing.Point(12, 118)
        Me.OppositeHolesOnEavesBeamCheck.Name = "OppositeHolesOnEavesBeamCheck"
        Me.OppositeHolesOnEavesBeamCheck.OcxState = CType(resources.GetObject("OppositeHolesOnEavesBeamCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OppositeHolesOnEavesBeamCheck.Size = New System.Drawing.Size(202, 20)
        Me.OppositeHolesOnEavesBeamCheck.TabIndex = 42
        '
        'TalvedexVRatColumnFixingMethodPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.OppositeHolesOnEavesBeamCheck)
        Me.Controls.Add(Me.OppositeHolesOnColumnCheck)
        Me.Controls.Add(Me.Sheet2Bitmap)
        Me.Controls.Add(Me.OffsetEdit)
        Me.Controls.Add(Me.ChangeHandingCheck)
        Me.Controls.Add(Me.FixingMethodList)
        Me.Name = "TalvedexVRatColumnFixingMethodPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FixingMethodList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OppositeHolesOnColumnCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OppositeHolesOnEavesBeamCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents ChangeHandingCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents FixingMethodList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet2Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents OppositeHolesOnColumnCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents OppositeHolesOnEavesBeamCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
