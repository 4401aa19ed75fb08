<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexLatticeBeamPage1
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexLatticeBeamPage1))
    Me.LacingProfileList = New AxASTCONTROLSLib.AxAstComboProfile()
    Me.GapEdit = New AxASTCONTROLSLib.AxAstUnitControl()
    Me.SwapLacingSlopeDirectionCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
    Me.RotateLacingsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
    Me.MirrorLacingsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
    Me.FabricationToleranceEdit = New AxASTCONTROLSLib.AxAstUnitControl()
    Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
    Me.TrimSystemLinesCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
    CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LacingProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GapEdit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.SwapLacingSlopeDirectionCheck, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RotateLacingsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.MirrorLacingsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.FabricationToleranceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.TrimSystemLinesCheck, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'LacingProfileList
    '
    Me.LacingProfileList.Location = New System.Drawing.Point(12, 12)
    Me.LacingProfileList.Name = "LacingProfileList"
    Me.LacingProfileList.OcxState = CType(resources.GetObject("LacingProfileList.OcxState"), System.Windows.Forms.AxHost.State)
    Me.LacingProfileList.Size = New System.Drawing.Size(294, 52)
    Me.LacingProfileList.TabIndex = 1
    '
    'GapEdit
    '
    Me.GapEdit.Location = New System.Drawing.Point(12, 66)
    Me.GapEdit.Name = "GapEdit"
    Me.GapEdit.OcxState = CType(resources.GetObject("GapEdit.OcxState"), System.Windows.Forms.AxHost.State)
    Me.GapEdit.Size = New System.Drawing.Size(275, 21)
    Me.GapEdit.TabIndex = 2
    '
    'SwapLacingSlopeDirectionCheck
    '
    Me.SwapLacingSlopeDirectionCheck.Location = New System.Drawing.Point(12, 93)
    Me.SwapLacingSlopeDirectionCheck.Name = "SwapLacingSlopeDirectionCheck"
    Me.SwapLacingSlopeDirectionCheck.OcxState = CType(resources.GetObject("SwapLacingSlopeDirectionCheck.OcxState"), System.Windows.Forms.AxHost.State)
    Me.SwapLacingSlopeDirectionCheck.Size = New System.Drawing.Size(170, 21)
    Me.SwapLacingSlopeDirectionCheck.TabIndex = 3
    '
    'RotateLacingsCheck
    '
    Me.RotateLacingsCheck.Location = New System.Drawing.Point(12, 120)
    Me.RotateLacingsCheck.Name = "RotateLacingsCheck"
    Me.RotateLacingsCheck.OcxState = CType(resources.GetObject("RotateLacingsCheck.OcxState"), System.Windows.Forms.AxHost.State)
    Me.RotateLacingsCheck.Size = New System.Drawing.Size(170, 21)
    Me.RotateLacingsCheck.TabIndex = 4
    '
    'MirrorLacingsCheck
    '
    Me.MirrorLacingsCheck.Location = New System.Drawing.Point(12, 201)
    Me.MirrorLacingsCheck.Name = "MirrorLacingsCheck"
    Me.MirrorLacingsCheck.OcxState = CType(resources.GetObject("MirrorLacingsCheck.OcxState"), System.Windows.Forms.AxHost.State)
    Me.MirrorLacingsCheck.Size = New System.Drawing.Size(170, 21)
    Me.MirrorLacingsCheck.TabIndex = 5
    Me.MirrorLacingsCheck.Visible = False
    '
    'FabricationToleranceEdit
    '
    Me.FabricationToleranceEdit.Location = New System.Drawing.Point(12, 147)
    Me.FabricationToleranceEdit.Name = "FabricationToleranceEdit"
    Me.FabricationToleranceEdit.OcxState = CType(resources.GetObject("FabricationToleranceEdit.OcxState"), System.Windows.Forms.AxHost.State)
    Me.FabricationToleranceEdit.Size = New System.Drawing.Size(275, 21)
    Me.FabricationToleranceEdit.TabIndex = 6
    '
    'Sheet1Bitmap
    '
    Me.Sheet1Bitmap.Location = New System.Drawing.Point(312, 14)
    Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
    Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
    Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
    Me.Sheet1Bitmap.TabIndex = 20
    '
    'TrimSystemLinesCheck
    '
    Me.TrimSystemLinesCheck.Location = New System.Drawing.Point(12, 174)
    Me.TrimSystemLinesCheck.Name = "TrimSystemLinesCheck"
    Me.TrimSystemLinesCheck.OcxState = CType(resources.GetObject("TrimSystemLinesCheck.OcxState"), System.Windows.Forms.AxHost.State)
    Me.TrimSystemLinesCheck.Size = New System.Drawing.Size(170, 21)
    Me.TrimSystemLinesCheck.TabIndex = 7
    '
    'TalvedexLatticeBeamPage1
    '
    Me.ClientSize = New System.Drawing.Size(517, 229)
    Me.Controls.Add(Me.TrimSystemLinesCheck)
    Me.Controls.Add(Me.Sheet1Bitmap)
    Me.Controls.Add(Me.FabricationToleranceEdit)
    Me.Controls.Add(Me.MirrorLacingsCheck)
    Me.Controls.Add(Me.RotateLacingsCheck)
    Me.Controls.Add(Me.SwapLacingSlopeDirectionCheck)
    Me.Controls.Add(Me.GapEdit)
    Me.Controls.Add(Me.LacingProfileList)
    Me.Name = "TalvedexLatticeBeamPage1"
    CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LacingProfileList, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GapEdit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.SwapLacingSlopeDirectionCheck, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RotateLacingsCheck, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.MirrorLacingsCheck, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.FabricationToleranceEdit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.TrimSystemLinesCheck, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents LacingProfileList As AxASTCONTROLSLib.AxAstComboProfile
  Private WithEvents GapEdit As AxASTCONTROLSLib.AxAstUnitControl
  Private WithEvents SwapLacingSlopeDirectionCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
  Private WithEvents RotateLacingsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
  Private WithEvents MirrorLacingsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
  Private WithEvents FabricationToleranceEdit As AxASTCONTROLSLib.AxAstUnitControl
  Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
  Private WithEvents TrimSystemLinesCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
