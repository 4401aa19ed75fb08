<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexSideDiagonalBracesPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexSideDiagonalBracesPage))
        Me.AxAstStaticDBTextControl1 = New AxASTCONTROLSLib.AxAstStaticDBTextControl()
        Me.DbDesignRuleCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.DbRailLevelsList = New ASBaseLibrary.DiagonalBraceLevelList()
        Me.Sheet4Bitmap = New AxASTCONTROLSLib.AxAstControls()
        Me.TopFixingEqualBothSidesCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.BoltPositionXRightEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.TopFixingRightList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.BoltPositionXLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.TopFixingLeftList = New AxASTCONTROLSLib.AxAstComboTableControl()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxAstStaticDBTextControl1
        '
        Me.AxAstStaticDBTextControl1.Location = New System.Drawing.Point(12, 39)
        Me.AxAstStaticDBTextControl1.Name = "AxAstStaticDBTextControl1"
        Me.AxAstStaticDBTextControl1.OcxState = CType(resources.GetObject("AxAstStaticDBTextControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAstStaticDBTextControl1.Size = New System.Drawing.Size(148, 21)
        Me.AxAstStaticDBTextControl1.TabIndex = 41
        '
        'DbDesignRuleCheck
        '
        Me.DbDesignRuleCheck.Location = New System.Drawing.Point(12, 12)
        Me.DbDesignRuleCheck.Name = "DbDesignRuleCheck"
        Me.DbDesignRuleCheck.OcxState = CType(resources.GetObject("DbDesignRuleCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DbDesignRuleCheck.Size = New System.Drawing.Size(184, 21)
        Me.DbDesignRuleCheck.TabIndex = 1
        '
        'DbRailLevelsList
        '
        Me.DbRailLevelsList.Levels = ""
        Me.DbRailLevelsList.ListVisible = False
        Me.DbRailLevelsList.Location = New System.Drawing.Point(182, 39)
        Me.DbRailLevelsList.MaximumSize = New System.Drawing.Size(125, 150)
        Me.DbRailLevelsList.Name = "DbRailLevelsList"
        Me.DbRailLevelsList.Size = New System.Drawing.Size(125, 150)
        Me.DbRailLevelsList.TabIndex = 2
        '
        'Sheet4Bitmap
        '
        Me.Sheet4Bitmap.Location = New System.Drawing.Point(313, 12)
        Me.Sheet4Bitmap.Name = "Sheet4Bitmap"
        Me.Sheet4Bitmap.OcxState = CType(resources.GetObject("Sheet4Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet4Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet4Bitmap.TabIndex = 43
        '
        'TopFixingEqualBothSidesCheck
        '
        Me.TopFixingEqualBothSidesCheck.Location = New System.Drawing.Point(12, 120)
        Me.TopFixingEqualBothSidesCheck.Name = "TopFixingEqualBothSidesCheck"
        Me.TopFixingEqualBothSidesCheck.OcxState = CType(resources.GetObject("TopFixingEqualBothSidesCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingEqualBothSidesCheck.Size = New System.Drawing.Size(184, 21)
        Me.TopFixingEqualBothSidesCheck.TabIndex = 7
        '
        'BoltPositionXRightEdit
        '
        Me.BoltPositionXRightEdit.Location = New System.Drawing.Point(12, 174)
        Me.BoltPositionXRightEdit.Name = "BoltPositionXRightEdit"
        Me.BoltPositionXRightEdit.OcxState = CType(resources.GetObject("BoltPositionXRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltPositionXRightEdit.Size = New System.Drawing.Size(275, 21)
        Me.BoltPositionXRightEdit.TabIndex = 9
        '
        'TopFixingRightList
        '
        Me.TopFixingRightList.Location = New System.Drawing.Point(12, 147)
        Me.TopFixingRightList.Name = "TopFixingRightList"
        Me.TopFixingRightList.OcxState = CType(resources.GetObject("TopFixingRightList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingRightList.Size = New System.Drawing.Size(295, 21)
        Me.TopFixingRightList.TabIndex = 8
        '
        'BoltPositionXLeftEdit
        '
        Me.BoltPositionXLeftEdit.Location = New System.Drawing.Point(12, 93)
        Me.BoltPositionXLeftEdit.Name = "BoltPositionXLeftEdit"
        Me.BoltPositionXLeftEdit.OcxState = CType(resources.GetObject("BoltPositionXLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltPositionXLeftEdit.Size = New System.Drawing.Size(275, 21)
        Me.BoltPositionXLeftEdit.TabIndex = 4
        '
        'TopFixingLeftList
        '
        Me.TopFixingLeftList.Location = New System.Drawing.Point(12, 66)
        Me.TopFixingLeftList.Name = "TopFixingLeftList"
        Me.TopFixingLeftList.OcxState = CType(resources.GetObject("TopFixingLeftList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingLeftList.Size = New System.Drawing.Size(295, 21)
        Me.TopFixingLeftList.TabIndex = 3
        '
        'TalvedexSideDiagonalBracesPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 239)
        Me.Controls.Add(Me.TopFixingEqualBothSidesCheck)
        Me.Controls.Add(Me.BoltPositionXRightEdit)
        Me.Controls.Add(Me.TopFixingRightList)
        Me.Controls.Add(Me.BoltPositionXLeftEdit)
        Me.Controls.Add(Me.TopFixingLeftList)
        Me.Controls.Add(Me.Sheet4Bitmap)
        Me.Controls.Add(Me.AxAstStaticDBTextControl1)
        Me.Controls.Add(Me.DbDesignRuleCheck)
        Me.Controls.Add(Me.DbRailLevelsList)
        Me.Name = "TalvedexSideDiagonalBracesPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AxAstStaticDBTextControl1 As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Friend WithEvents DbDesignRuleCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents DbRailLevelsList As ASBaseLibrary.DiagonalBraceLevelList
    Friend WithEvents Sheet4Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents TopFixingEqualBothSidesCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents BoltPositionXRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TopFixingRightList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BoltPositionXLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TopFixingLeftList As AxASTCONTROLSLib.AxAstComboTableControl
End Class
