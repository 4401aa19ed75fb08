' Binds a TalvedexRoofApexTie rule's apex system type, cladding type, setting-out distances and
' mirror flag to controls on a property page. Assigning CurrentRule passes both lookup lists'
' table names through AddAstorRulesDSNToTableName and fills the controls through UpdateDisplay.
' Each control handler writes one changed value into the rule, saves it through the joint,
' rebuilds the driven construction and then redisplays. While UpdateDisplay writes the controls,
' it raises m_IsInitialising, and the handlers check this flag so those writes do not start
' another save.
Imports System
Imports System.Windows.Forms
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary.GeneralHelpers


Partial Public Class TalvedexRoofApexTiePage
    Inherits ASBaseLibrary.ASPropertyPageBase
    ''' <summary>
    ''' True only while UpdateDisplay is writing controls; every handler exits at once while it is
    ''' set, so programmatic value changes are not taken as user edits.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexRoofApexTie

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_ThisRule = Value
            ' Assigning Nothing stores it but skips the table setup and the redisplay.
            If (Not (m_ThisRule Is Nothing)) Then
                Me.CladdingTypeList.tableName = AddAstorRulesDSNToTableName(Me.CladdingTypeList.tableName)
                Me.RestraintTypeList.tableName = AddAstorRulesDSNToTableName(Me.RestraintTypeList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The joint loads data into the rule before any property is read, so the controls show
        ' what LoadData leaves in the rule.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        Me.RestraintTypeList.stringKey = m_ThisRule.ApexSystemType
        Me.SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        Me.SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        Me.SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        Me.SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        Me.CladdingTypeList.stringKey = m_ThisRule.CladdingType
        Me.MirrorApexTieCheck.Value = m_ThisRule.MirrorApexTie
        ' Setting-out 4 is the rest of the span, worked out from the other three on each build, so it is shown only.
        Me.SettingOut4Edit.Enabled = False

        ' Setting-outs 1 to 3 are editable only when the selected system type is "UserDefined".
        If (RestraintTypeList.stringKey = "UserDefined") Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
        End If

        ' Existing items lock the type and setting-out choices. The else branch re-enables only
        ' the two lists and leaves the setting-out edits as the block above set them. For example,
        ' "UserDefined" with 0 items keeps the edits enabled, while 2 items disables them all.
        If (m_ThisRule.NumberOfExistingItems > 0) Then
            Me.RestraintTypeList.Enabled = False
            Me.SettingOut1Edit.Enabled = False
            Me.SettingOut2Edit.Enabled = False
            Me.SettingOut3Edit.Enabled = False
            Me.CladdingTypeList.Enabled = False
        Else
            Me.RestraintTypeList.Enabled = True
            Me.CladdingTypeList.Enabled = True
        End If

        ' This test reads RestraintType, which is a different property from the ApexSystemType
        ' shown in RestraintTypeList.
        If m_ThisRule.RestraintType = "AR" Then
            Me.MirrorApexTieCheck.Enabled = False
        Else
            Me.MirrorApexTieCheck.Enabled = True
        End If

        ' Cleared last, so handlers react only to changes made after the display is complete.
        m_IsInitialising = False
    End Sub

    Private Sub RestraintTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestraintTypeList.SelChange
        If (m_IsInitialising) Then Exit Sub
        ' An unchanged selection returns early, which avoids a save and a rebuild.
        If (m_ThisRule.ApexSystemType = Me.RestraintTypeList.stringKey) Then Exit Sub
        m_ThisRule.ApexSystemType = Me.RestraintTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Redisplay is needed because a new system type changes which setting-out edits are
        ' enabled.
        UpdateDisplay()
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(sender As System.Object, e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        If (m_IsInitialising) Then Exit Sub
        ' The exact double comparison means any difference at all counts as a change.
        If (m_ThisRule.SettingOut1 = Me.SettingOut1Edit.DoubleValue) Then Exit Sub
        m_ThisRule.SettingOut1 = Me.SettingOut1Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(sender As System.Object, e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If (m_IsInitialising) Then Exit Sub
        If (m_ThisRule.SettingOut2 = Me.SettingOut2Edit.DoubleValue) Then Exit Sub
        m_ThisRule.SettingOut2 = Me.SettingOut2Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(sender As System.Object, e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        If (m_IsInitialising) Then Exit Sub
        If (m_ThisRule.SettingOut3 = Me.SettingOut3Edit.DoubleValue) Then Exit Sub
        m_ThisRule.SettingOut3 = Me.SettingOut3Edit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CladdingTypeList_SelChange(sender As System.Object, e As System.EventArgs) Handles CladdingTypeList.SelChange
        If (m_IsInitialising) Then Exit Sub
        If (m_ThisRule.CladdingType = Me.CladdingTypeList.stringKey) Then Exit Sub
        m_ThisRule.CladdingType = Me.CladdingTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub MirrorApexTieCheck_ClickEvent(sender As System.Object, e As System.EventArgs) Handles MirrorApexTieCheck.ClickEvent
        If (m_IsInitialising) Then Exit Sub
        ' Same pattern as the other handlers: ignore redisplay writes and unchanged values, then
        ' save, rebuild and redisplay.
        If (m_ThisRule.MirrorApexTie = Me.MirrorApexTieCheck.Value) Then Exit Sub
        m_ThisRule.MirrorApexTie = Me.MirrorApexTieCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
End Class
