''' <summary>
''' A property page that shows and edits two settings of a side-rail anti-sag rule: the vertical
''' rail fixing face and the swap-first-type flag. Assigning CurrentRule stores the rule and
''' refreshes the controls through UpdateDisplay. Each control handler writes the new value to the
''' rule, saves it through the joint, rebuilds the driven construction and redisplays.
''' m_IsInitialising makes the handlers ignore events raised while UpdateDisplay is setting the
''' controls.
''' </summary>
Public Class TalvedexSideVerticalRailsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexSideRailAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASBaseLibrary.ASRuleBase)

            m_ThisRule = value
            ' Assigning Nothing stores it but leaves the controls as they were.
            If Not m_ThisRule Is Nothing Then
                'Set connection strings for the comboboxes
                VerticalRailFixingFaceList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(VerticalRailFixingFaceList.tableName)
                UpdateDisplay()
            End If

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The joint reloads its stored data into the rule first, so the controls show persisted
        ' values.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        VerticalRailFixingFaceList.stringKey = m_ThisRule.VerticalRailFixingFace
        SwapFirstTypeCheck.Value = m_ThisRule.SwapFirstType
        ' Both controls are enabled only for "Verticalrail"; within that, the swap checkbox stays
        ' enabled only when the face is "Alternate".
        If m_ThisRule.SideRailRestraintType = "Verticalrail" Then
            VerticalRailFixingFaceList.Enabled = True
            SwapFirstTypeCheck.Enabled = True
            If m_ThisRule.VerticalRailFixingFace <> "Alternate" Then
                SwapFirstTypeCheck.Enabled = False
            End If
        Else
            VerticalRailFixingFaceList.Enabled = False
            SwapFirstTypeCheck.Enabled = False
        End If
        m_IsInitialising = False
    End Sub

    Private Sub VerticalRailFixingFaceList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailFixingFaceList.SelChange
        If Not m_IsInitialising Then
            ' Skipping unchanged values avoids a needless save and construction rebuild.
            If (m_ThisRule.VerticalRailFixingFace <> VerticalRailFixingFaceList.stringKey) Then
                m_ThisRule.VerticalRailFixingFace = VerticalRailFixingFaceList.stringKey
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                ' Redisplaying re-evaluates enabling, so choosing "Alternate" makes the swap
                ' checkbox available at once.
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub SwapFirstTypeCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapFirstTypeCheck.ClickEvent
        If Not m_IsInitialising Then
            If (m_ThisRule.SwapFirstType <> SwapFirstTypeCheck.Value) Then
                m_ThisRule.SwapFirstType = SwapFirstTypeCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

End Class
