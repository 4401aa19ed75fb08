<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexVRatColumnFixingparametersPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexVRatColumnFixingparametersPage))
        Me.VerticalRailEndDistanceEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.VerticalRailGapEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.WeldSizeEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.PlateEndDistanceEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.PlateWidthEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.PlateThicknessEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.Sheet3Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerticalRailEndDistanceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerticalRailGapEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WeldSizeEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateEndDistanceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateWidthEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateThicknessEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VerticalRailEndDistanceEdit
        '
        Me.VerticalRailEndDistanceEdit.Location = New System.Drawing.Point(12, 147)
        Me.VerticalRailEndDistanceEdit.Name = "VerticalRailEndDistanceEdit"
        Me.VerticalRailEndDistanceEdit.OcxState = CType(resources.GetObject("VerticalRailEndDistanceEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalRailEndDistanceEdit.Size = New System.Drawing.Size(275, 21)
        Me.VerticalRailEndDistanceEdit.TabIndex = 31
        '
        'VerticalRailGapEdit
        '
        Me.VerticalRailGapEdit.Location = New System.Drawing.Point(12, 120)
        Me.VerticalRailGapEdit.Name = "VerticalRailGapEdit"
        Me.VerticalRailGapEdit.OcxState = CType(resources.GetObject("VerticalRailGapEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalRailGapEdit.Size = New System.Drawing.Size(275, 21)
        Me.VerticalRailGapEdit.TabIndex = 30
        '
        'WeldSizeEdit
        '
        Me.WeldSizeEdit.Location = New System.Drawing.Point(12, 93)
        Me.WeldSizeEdit.Name = "WeldSizeEdit"
        Me.WeldSizeEdit.OcxState = CType(resources.GetObject("WeldSizeEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.WeldSizeEdit.Size = New System.Drawing.Size(275, 21)
        Me.WeldSizeEdit.TabIndex = 29
        '
        'PlateEndDistanceEdit
        '
        Me.PlateEndDistanceEdit.Location = New System.Drawing.Point(12, 66)
        Me.PlateEndDistanceEdit.Name = "PlateEndDistanceEdit"
        Me.PlateEndDistanceEdit.OcxState = CType(resources.GetObject("PlateEndDistanceEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateEndDistanceEdit.Size = New System.Drawing.Size(275, 21)
        Me.PlateEndDistanceEdit.TabIndex = 28
        '
        'PlateWidthEdit
        '
        Me.PlateWidthEdit.Location = New System.Drawing.Point(12, 39)
        Me.PlateWidthEdit.Name = "PlateWidthEdit"
        Me.PlateWidthEdit.OcxState = CType(resources.GetObject("PlateWidthEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateWidthEdit.Size = New System.Drawing.Size(275, 21)
        Me.PlateWidthEdit.TabIndex = 27
        '
        'PlateThicknessEdit
        '
        Me.PlateThicknessEdit.Location = New System.Drawing.Point(12, 12)
        Me.PlateThicknessEdit.Name = "PlateThicknessEdit"
        Me.PlateThicknessEdit.OcxState = CType(resources.GetObject("PlateThicknessEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateThicknessEdit.Size = New System.Drawing.Size(275, 21)
        Me.PlateThicknessEdit.TabIndex = 26
        '
        'Sheet3Bitmap
        '
        Me.Sheet3Bitmap.Location = New System.Drawing.Point(298, 14)
        Me.Sheet3Bitmap.Name = "Sheet3Bitmap"
        Me.Sheet3Bitmap.OcxState = CType(resources.GetObject("Sheet3Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet3Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet3Bitmap.TabIndex = 40
        '
        'TalvedexVRatColumnFixingparametersPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet3Bitmap)
        Me.Controls.Add(Me.VerticalRailEndDistanceEdit)
        Me.Controls.Add(Me.VerticalRailGapEdit)
        Me.Controls.Add(Me.WeldSizeEdit)
        Me.Controls.Add(Me.PlateEndDistanceEdit)
        Me.Controls.Add(Me.PlateWidthEdit)
        Me.Controls.Add(Me.PlateThicknessEdit)
        Me.Name = "TalvedexVRatColumnFixingparametersPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerticalRailEndDistanceEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerticalRailGapEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WeldSizeEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateEndDistanceEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateWidthEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateThicknessEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents VerticalRailEndDistanceEdit As AxASTCONTROLSLib.AxAstUnitControl '31
    Friend WithEvents VerticalRailGapEdit As AxASTCONTROLSLib.AxAstUnitControl '30

    Friend WithEvents WeldSizeEdit As AxASTCONTROLSLib.AxAstUnitControl '29
    Friend WithEvents PlateEndDistanceEdit As AxASTCONTROLSLib.AxAstUnitControl '28
    Friend WithEvents PlateWidthEdit As AxASTCONTROLSLib.AxAstUnitControl '27
    Friend WithEvents PlateThicknessEdit As AxASTCONTROLSLib.AxAstUnitControl '26


    Friend WithEvents Sheet3Bitmap As AxASTCONTROLSLib.AxAstControls '40

End Class
