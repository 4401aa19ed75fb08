<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexVRatColumnVerticalRailsPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexVRatColumnVerticalRailsPage))
        Me.VerticalRailFixingFaceList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VerticalRailFixingFaceList
        '
        Me.VerticalRailFixingFaceList.Location = New System.Drawing.Point(12, 12)
        Me.VerticalRailFixingFaceList.Name = "VerticalRailFixingFaceList"
        Me.VerticalRailFixingFaceList.OcxState = CType(resources.GetObject("VerticalRailFixingFaceList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalRailFixingFaceList.Size = New System.Drawing.Size(295, 21)
        Me.VerticalRailFixingFaceList.TabIndex = 17
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(309, 14)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 40
        '
        'TalvedexVRatColumnVerticalRailsPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.VerticalRailFixingFaceList)
        Me.Name = "TalvedexVRatColumnVerticalRailsPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents VerticalRailFixingFaceList As AxASTCONTROLSLib.AxAstComboTableControl '17
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls '40
End Class
