''' <summary>
''' Shows a roof anti-sag rule on a property page and writes the user's edits back to it. Setting
''' CurrentRule casts the rule, runs the four list controls' table names through a DSN helper and
''' calls UpdateDisplay. UpdateDisplay loads joint data into the rule, copies the rule's values into
''' the controls, then enables or disables controls by system type, cleat counts, roof condition,
''' cladding type and slope. Each change handler stores the new value on the rule, saves it to the
''' joint, updates driven construction and redisplays. The shared m_IsInitialising flag stops
''' UpdateDisplay's own control assignments from being handled as edits.
''' </summary>
Public Class TalvedexRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = value
            ' CType throws if the value is not an TalvedexRoofAntiSag; with Nothing, no table names
            ' are changed and nothing is displayed.
            m_ThisRule = CType(value, TalvedexRoofAntiSag)
            If (Not m_CurrentRule Is Nothing) Then
                ' Each helper result replaces the stored table name, so a later assignment of a
                ' rule passes the already-processed name into the helper again.
                SagBarTypeList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(SagBarTypeList.tableName)
                TypeList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(TypeList.tableName)
                CladdingTypeList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(CladdingTypeList.tableName)
                RoofConditionList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(RoofConditionList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        ' Raised first so that the control assignments below, which can fire SelChange,
        ' ValueChanged or ClickEvent, are ignored by the handlers.
        m_IsInitialising = True
        ' Runs before any rule value is read, so the controls show whatever LoadData leaves in the
        ' rule.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' Both lists start enabled here, and the blocks below decide their final state; the last
        ' assignment to a control wins.
        SagBarTypeList.Enabled = True
        CladdingTypeList.Enabled = True

        TypeList.stringKey = m_ThisRule.RoofSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        RoofConditionList.stringKey = m_ThisRule.RoofCondition
        SagBarTypeList.stringKey = m_ThisRule.SagbarType
        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        EavesBraceCSKboltCheck.Value = m_ThisRule.EavesBeamCSKbolt


        'we don't allow use of this setting out spread sheet yet, as the related geometry creation is still under development
        SettingOut4Edit.Enabled = False

        ' The setting-out edits unlock only for "UserDefined" with no lower or upper cleats. With
        ' "UserDefined", 0 lower and 2 upper cleats, the else branch runs and also locks TypeList
        ' and the check box. With another type and 0 of each, only the edits are locked.
        If TypeList.stringKey = "UserDefined" AndAlso m_ThisRule.NumberOfLowerEbCleats <= 0 AndAlso m_ThisRule.NumberOfUpperEbCleats <= 0 Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
            TypeList.Enabled = True
            EavesBraceCSKboltCheck.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
            If m_ThisRule.NumberOfLowerEbCleats > 0 OrElse m_ThisRule.NumberOfUpperEbCleats > 0 Then
                TypeList.Enabled = False
                EavesBraceCSKboltCheck.Enabled = False
            Else
                TypeList.Enabled = True
                EavesBraceCSKboltCheck.Enabled = True
            End If
        End If

        ' The key comparisons are exact and case-sensitive string matches.
        If m_ThisRule.RoofCondition = "Tiled" Then
            'For tiled roofs, no options available for Cladding Type or Sagbar type.
            CladdingTypeList.Enabled = False
            SagBarTypeList.Enabled = False
        Else
            'Cladding Type used for all other roof types apart from tiled.
            CladdingTypeList.Enabled = True
            If SagBarTypeList.Enabled = False Then
                SagBarTypeList.Enabled = True
            End If
        End If

        'Only enable sagbar type when Cladding types is restrained and the roof cladding type is not tiled.
        If m_ThisRule.CladdingType = "Restrained" Then
            ' This block can override the one above. If the roof is not "Tiled" and the cladding
            ' is not "Restrained", the first block enables SagBarTypeList and the second disables
            ' it.
            If m_ThisRule.RoofCondition <> "Tiled" Then
                SagBarTypeList.Enabled = True
            End If
        Else
            SagBarTypeList.Enabled = False
        End If

        ' Checked last, so it overrides both blocks above. A slope of 30 locks both lists, while 5
        ' and 25 themselves pass through.
        If (m_ThisRule.RoofSlope < 5 OrElse m_ThisRule.RoofSlope > 25) Then
            SagBarTypeList.Enabled = False
            CladdingTypeList.Enabled = False
        End If

        ' Cleared only after every control is set, so later user changes reach the handlers.
        m_IsInitialising = False
    End Sub

    Private Sub TypeList_SelChange(sender As Object, e As EventArgs) Handles TypeList.SelChange
        ' Each handler follows the same order: store on the rule, SaveData,
        ' UpdateDrivenConstruction, then UpdateDisplay, which reloads from the joint. The
        ' inequality test skips all four steps when the control already matches the rule.
        If (Not m_IsInitialising AndAlso m_ThisRule.RoofSystemType <> TypeList.stringKey) Then
            m_ThisRule.RoofSystemType = TypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut1Edit_ValueChanged(sender As Object, e As EventArgs) Handles SettingOut1Edit.ValueChanged
        ' The Doubles are compared exactly, so any difference in the edit, however small, triggers
        ' a save and a rebuild.
        If (Not m_IsInitialising AndAlso m_ThisRule.SettingOut1 <> SettingOut1Edit.DoubleValue) Then
            m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut2Edit_ValueChanged(sender As Object, e As EventArgs) Handles SettingOut2Edit.ValueChanged
        If (Not m_IsInitialising AndAlso m_ThisRule.SettingOut2 <> SettingOut2Edit.DoubleValue) Then
            m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SettingOut3Edit_ValueChanged(sender As Object, e As EventArgs) Handles SettingOut3Edit.ValueChanged
        If (Not m_IsInitialising AndAlso m_ThisRule.SettingOut3 <> SettingOut3Edit.DoubleValue) Then
            m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Changing the roof condition can toggle the cladding and sag bar lists when UpdateDisplay
    ''' reruns.
    ''' </summary>
    Private Sub RoofConditionList_SelChange(sender As Object, e As EventArgs) Handles RoofConditionList.SelChange
        If (Not m_IsInitialising AndAlso m_ThisRule.RoofCondition <> RoofConditionList.stringKey) Then
            m_ThisRule.RoofCondition = RoofConditionList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SagBarTypeList_SelChange(sender As Object, e As EventArgs) Handles SagBarTypeList.SelChange
        If (Not m_IsInitialising AndAlso m_ThisRule.SagbarType <> SagBarTypeList.stringKey) Then
            m_ThisRule.SagbarType = SagBarTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' The cladding choice decides, through UpdateDisplay, whether the sag bar list stays enabled.
    ''' </summary>
    Private Sub CladdingTypeList_SelChange(sender As Object, e As EventArgs) Handles CladdingTypeList.SelChange
        If (Not m_IsInitialising AndAlso m_ThisRule.CladdingType <> CladdingTypeList.stringKey) Then
            m_ThisRule.CladdingType = CladdingTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' The check box reports its change through ClickEvent rather than a value-changed event.
    ''' </summary>
    Private Sub EavesBraceCSKboltCheck_ClickEvent(sender As Object, e As EventArgs) Handles EavesBraceCSKboltCheck.ClickEvent
        If (Not m_IsInitialising AndAlso m_ThisRule.EavesBeamCSKbolt <> EavesBraceCSKboltCheck.Value) Then
            m_ThisRule.EavesBeamCSKbolt = EavesBraceCSKboltCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' The same object as m_CurrentRule, typed for direct access. It is Nothing until CurrentRule
    ''' is set, and UpdateDisplay and every handler dereference it.
    ''' </summary>
    Private m_ThisRule As TalvedexRoofAntiSag
    Private m_IsInitialising As Boolean = False

End Class
