''' <summary>
''' Binds the settings of a TalvedexRoofAntiSag rule to a set of list, edit and check controls.
''' Setting CurrentRule points the list controls' tables at the rules data source and calls
''' UpdateDisplay. UpdateDisplay reloads the joint, copies the rule's values into the controls and
''' enables or disables controls based on stub flags, roof condition, cladding type and slope. Each
''' control handler writes a changed value back to the rule, saves it to the joint, rebuilds the
''' driven construction and redisplays. The shared m_IsInitialising flag stops handlers from acting
''' while UpdateDisplay is setting control values.
''' </summary>
Public Class TalvedexCantileverSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Private m_ThisRule As TalvedexRoofAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay runs. Every handler checks it first, so values set in code are
    ''' not written back and do not start another save and redisplay.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Set(ByVal NewVal As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = NewVal
            ' DirectCast throws if the rule is not a TalvedexRoofAntiSag. Nothing passes through
            ' as Nothing.
            m_ThisRule = DirectCast(NewVal, TalvedexRoofAntiSag)
            ' A Nothing rule skips UpdateDisplay, so the display is never built from a null
            ' m_ThisRule here.
            If (m_CurrentRule Is Nothing = False) Then
                PositionList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(PositionList.tableName)
                SagBarTypeList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(SagBarTypeList.tableName)
                CladdingTypeList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(CladdingTypeList.tableName)
                RoofConditionList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(RoofConditionList.tableName)
                UpdateDisplay()
            End If
        End Set
        Get
            Return m_CurrentRule
        End Get
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The joint is reloaded from the rule before the rule's values are copied into the
        ' controls.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' Both lists start enabled, and each check below can override the ones before it, so the
        ' last matching check decides their final state.
        SagBarTypeList.Enabled = True
        CladdingTypeList.Enabled = True

        PositionList.stringKey = m_ThisRule.CantileverPosition
        RestraintOffsetEdit.DoubleValue = m_ThisRule.CantileverOffset
        RoofConditionList.stringKey = m_ThisRule.RoofCondition
        SagBarTypeList.stringKey = m_ThisRule.SagbarType
        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        EavesBraceCSKboltCheck.Value = m_ThisRule.EavesBeamCSKbolt

        ' Position can be edited only when both stub flags are True. If either is False, it is
        ' locked.
        If (m_ThisRule.IsCantileverLeftStub = False) OrElse (m_ThisRule.IsCantileverRightStub = False) Then
            PositionList.Enabled = False
        Else
            PositionList.Enabled = True
        End If

        If m_ThisRule.RoofCondition = "Tiled" Then
            CladdingTypeList.Enabled = False
            SagBarTypeList.Enabled = False
        Else
            CladdingTypeList.Enabled = True
            If (SagBarTypeList.Enabled = False) Then SagBarTypeList.Enabled = True
        End If

        ' The sag bar list ends up enabled only for "Restrained" cladding on a roof that is not
        ' "Tiled". Any other cladding disables it, even on a non-tiled roof.
        If (m_ThisRule.CladdingType = "Restrained") Then
            If (m_ThisRule.RoofCondition <> "Tiled") Then
                SagBarTypeList.Enabled = True
            End If
        Else
            SagBarTypeList.Enabled = False
        End If

        ' A slope outside 5 to 25 inclusive disables both lists whatever came before. For example,
        ' a slope of 4 or 26 disables them, while 5 or 25 leaves the earlier result.
        If m_ThisRule.RoofSlope < 5 OrElse m_ThisRule.RoofSlope > 25 Then
            SagBarTypeList.Enabled = False
            CladdingTypeList.Enabled = False
        End If

        ' Cleared last so that user edits made after this point reach the handlers.
        m_IsInitialising = False
    End Sub

    Private Sub PositionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles PositionList.SelChange
        If m_IsInitialising = True Then Exit Sub

        ' Comparing first skips the save and rebuild when the selection did not change.
        If m_ThisRule.CantileverPosition <> PositionList.stringKey Then
            m_ThisRule.CantileverPosition = PositionList.stringKey
            ' The joint must hold the new value before the driven construction is rebuilt. The
            ' redisplay then reapplies enable rules that may depend on the new value.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub RestraintOffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestraintOffsetEdit.ValueChanged
        If m_IsInitialising = True Then Exit Sub

        If m_ThisRule.CantileverOffset <> RestraintOffsetEdit.DoubleValue Then
            m_ThisRule.CantileverOffset = RestraintOffsetEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub RoofConditionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles RoofConditionList.SelChange
        If m_IsInitialising = True Then Exit Sub

        If m_ThisRule.RoofCondition <> RoofConditionList.stringKey Then
            ' A new roof condition can change which lists UpdateDisplay enables.
            m_ThisRule.RoofCondition = RoofConditionList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub SagBarTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles SagBarTypeList.SelChange
        If m_IsInitialising = True Then Exit Sub

        If m_ThisRule.SagbarType <> SagBarTypeList.stringKey Then
            m_ThisRule.SagbarType = SagBarTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        If m_IsInitialising = True Then Exit Sub

        If m_ThisRule.CladdingType <> CladdingTypeList.stringKey Then
            m_ThisRule.CladdingType = CladdingTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub EavesBraceCSKboltCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCSKboltCheck.ClickEvent
        ' AndAlso means the rule is not read or compared at all while initialising.
        If (m_IsInitialising = False) AndAlso (m_ThisRule.EavesBeamCSKbolt <> EavesBraceCSKboltCheck.Value) Then
            m_ThisRule.EavesBeamCSKbolt = EavesBraceCSKboltCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

End Class
