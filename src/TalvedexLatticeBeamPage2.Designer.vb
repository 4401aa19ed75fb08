<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TalvedexLatticeBeamPage2
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Dialog overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexLatticeBeamPage2))
        Me.CreateAdditionalLacingCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.AxAstStaticDBTextControl1 = New AxASTCONTROLSLib.AxAstStaticDBTextControl()
        Me.FreeEndDistanceEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.LacingProfileList = New AxASTCONTROLSLib.AxAstComboProfile()
        Me.SelectPositionUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
        Me.MirrorLacingsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.RotateLacingsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreateAdditionalLacingCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FreeEndDistanceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LacingProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelectPositionUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MirrorLacingsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RotateLacingsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CreateAdditionalLacingCheck
        '
        Me.CreateAdditionalLacingCheck.Location = New System.Drawing.Point(12, 97)
        Me.CreateAdditionalLacingCheck.Name = "CreateAdditionalLacingCheck"
        Me.CreateAdditionalLacingCheck.OcxState = CType(resources.GetObject("CreateAdditionalLacingCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CreateAdditionalLacingCheck.Size = New System.Drawing.Size(183, 21)
        Me.CreateAdditionalLacingCheck.TabIndex = 3
        '
        'AxAstStaticDBTextControl1
        '
        Me.AxAstStaticDBTextControl1.Location = New System.Drawing.Point(12, 12)
        Me.AxAstStaticDBTextControl1.Name = "AxAstStaticDBTextControl1"
        Me.AxAstStaticDBTextControl1.OcxState = CType(resources.GetObject("AxAstStaticDBTextControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAstStaticDBTextControl1.Size = New System.Drawing.Size(150, 21)
        Me.AxAstStaticDBTextControl1.TabIndex = 2
        Me.AxAstStaticDBTextControl1.TabStop = False
        '
        'FreeEndDistanceEdit
        '
        Me.FreeEndDistanceEdit.Location = New System.Drawing.Point(12, 124)
        Me.FreeEndDistanceEdit.Name = "FreeEndDistanceEdit"
        Me.FreeEndDistanceEdit.OcxState = CType(resources.GetObject("FreeEndDistanceEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FreeEndDistanceEdit.Size = New System.Drawing.Size(275, 21)
        Me.FreeEndDistanceEdit.TabIndex = 4
        '
        'LacingProfileList
        '
        Me.LacingProfileList.Location = New System.Drawing.Point(13, 39)
        Me.LacingProfileList.Name = "LacingProfileList"
        Me.LacingProfileList.OcxState = CType(resources.GetObject("LacingProfileList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.LacingProfileList.Size = New System.Drawing.Size(294, 52)
        Me.LacingProfileList.TabIndex = 2
        '
        'SelectPositionUpDown
        '
        Me.SelectPositionUpDown.Location = New System.Drawing.Point(182, 12)
        Me.SelectPositionUpDown.Name = "SelectPositionUpDown"
        Me.SelectPositionUpDown.Size = New System.Drawing.Size(104, 20)
        Me.SelectPositionUpDown.TabIndex = 1
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(312, 14)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 21
        '
        'MirrorLacingsCheck
        '
        Me.MirrorLacingsCheck.Location = New System.Drawing.Point(13, 178)
        Me.MirrorLacingsCheck.Name = "MirrorLacingsCheck"
        Me.MirrorLacingsCheck.OcxState = CType(resources.GetObject("MirrorLacingsCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MirrorLacingsCheck.Size = New System.Drawing.Size(183, 21)
        Me.MirrorLacingsCheck.TabIndex = 23
        Me.MirrorLacingsCheck.Visible = False
        '
        'RotateLacingsCheck
        '
        Me.RotateLacingsCheck.Location = New System.Drawing.Point(12, 151)
        Me.RotateLacingsCheck.Name = "RotateLacingsCheck"
        Me.RotateLacingsCheck.OcxState = CType(resources.GetObject("RotateLacingsCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RotateLacingsCheck.Size = New System.Drawing.Size(183, 21)
        Me.RotateLacingsCheck.TabIndex = 22
        '
        'TalvedexLatticeBeamPage2
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.MirrorLacingsCheck)
        Me.Controls.Add(Me.RotateLacingsCheck)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.SelectPositionUpDown)
        Me.Controls.Add(Me.LacingProfileList)
        Me.Controls.Add(Me.FreeEndDistanceEdit)
        Me.Controls.Add(Me.AxAstStaticDBTextControl1)
        Me.Controls.Add(Me.CreateAdditionalLacingCheck)
        Me.Name = "TalvedexLatticeBeamPage2"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreateAdditionalLacingCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FreeEndDistanceEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LacingProfileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelectPositionUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MirrorLacingsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RotateLacingsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents CreateAdditionalLacingCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Private WithEvents AxAstStaticDBTextControl1 As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Private WithEvents FreeEndDistanceEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents LacingProfileList As AxASTCONTROLSLib.AxAstComboProfile
    Private WithEvents SelectPositionUpDown As NumericUpDown
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
    Private WithEvents MirrorLacingsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Private WithEvents RotateLacingsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl


End Class
