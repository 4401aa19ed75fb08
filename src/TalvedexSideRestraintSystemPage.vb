''' <summary>
''' Shows one side-rail restraint rule's settings in list and numeric controls and writes the user's
''' edits back to the rule. Setting CurrentRule prefixes the three lists' table names and then calls
''' UpdateDisplay, which reloads the rule from its joint and fills the controls. Each change handler
''' copies one control value into the rule, saves it through the joint, rebuilds the driven
''' construction, and then redisplays. While the controls are being filled, the m_IsInitialising
''' flag stops the handlers from writing back values that the code itself has just loaded.
''' </summary>
Public Class TalvedexSideRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set only during UpdateDisplay, so that the control events it raises are ignored.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' The setter converts any assigned ASRuleBase to this type, so the value must be a
    ''' TalvedexSideRailAntiSag or Nothing.
    ''' </summary>
    Private m_ThisRule As TalvedexSideRailAntiSag


    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = value

            ' When the rule is Nothing, the table names and controls are left unchanged.
            If (Not m_ThisRule Is Nothing) Then
                ' The helper is applied to each list's current table name every time a non-null
                ' rule is assigned.
                FlushWebList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(FlushWebList.tableName)
                StrutTypeList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(StrutTypeList.tableName)
                SystemTypeList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(SystemTypeList.tableName)

                UpdateDisplay()
            End If

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True

        ' Reading from the joint first means the controls show what was last saved. m_ThisRule
        ' must not be Nothing here.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        StrutTypeList.stringKey = m_ThisRule.SideRailRestraintType
        SystemTypeList.stringKey = m_ThisRule.SideRailSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        FlushWebList.stringKey = m_ThisRule.SideRailFlushWeb

        ' The fourth setting-out value is shown but can never be edited on this page.
        SettingOut4Edit.Enabled = False

        ' Only the key "UserDefined" enables the first three setting-out edits. Any other system
        ' type locks them.
        If SystemTypeList.stringKey = "UserDefined" Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
        End If

        ' If LoadData or a control assignment throws, the flag stays True and every handler
        ' ignores edits.
        m_IsInitialising = False

    End Sub

    '   Event Handlers

    Private Sub StrutTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles StrutTypeList.SelChange
        ' Skipping unchanged values stops a redisplay from saving again and rebuilding again. The
        ' order of the steps is set rule, save, rebuild, then redisplay. The redisplay reloads
        ' from the joint, so the controls show the saved state.
        If (Not m_IsInitialising) AndAlso m_ThisRule.SideRailRestraintType <> StrutTypeList.stringKey Then
            m_ThisRule.SideRailRestraintType = StrutTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SystemTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemTypeList.SelChange
        ' Choosing "UserDefined" here enables edits 1 to 3 through the redisplay that follows.
        If (Not m_IsInitialising) AndAlso m_ThisRule.SideRailSystemType <> SystemTypeList.stringKey Then
            m_ThisRule.SideRailSystemType = SystemTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        ' The doubles are compared exactly, so any difference at all counts as a change.
        If (Not m_IsInitialising AndAlso m_ThisRule.SettingOut1 <> SettingOut1Edit.DoubleValue) Then
            m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        If (Not m_IsInitialising AndAlso m_ThisRule.SettingOut2 <> SettingOut2Edit.DoubleValue) Then
            m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        If (Not m_IsInitialising AndAlso m_ThisRule.SettingOut3 <> SettingOut3Edit.DoubleValue) Then
            m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub FlushWebList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlushWebList.SelChange
        ' Same pattern as the other handlers, applied to the flush-web key.
        If (Not m_IsInitialising AndAlso m_ThisRule.SideRailFlushWeb <> FlushWebList.stringKey) Then
            m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

End Class
