' Property page for a TalvedexRoofAntiSag rule's diagonal-brace design-rule flag and purlin
' levels. Setting CurrentRule fills the level list and calls UpdateDisplay, which reloads the rule
' through its Joint and copies its values into the controls. Each change handler writes back only
' a changed value, saves through the Joint, updates driven construction, then refreshes.
' m_IsInitialising stops the handlers from reacting while the display is being refreshed.
Option Explicit On 

Public Class TalvedexRoofDiagonalsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Private m_ThisRule As TalvedexRoofAntiSag
    Private m_IsInitialising As Boolean = False

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Rule As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Rule
            ' The base-typed rule is converted to the typed field, so a rule of another type fails
            ' here.
            m_ThisRule = Rule
            Dim i As Integer

            If Not m_CurrentRule Is Nothing Then
                'fill levels load list
                For i = 1 To m_ThisRule.NumberOfPurlins - 1
                    DbPurlinLevelsList.AddItems(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetUPSString(83905) & " " & i)
                Next

                UpdateDisplay()

            End If

        End Set

    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True

        m_ThisRule.Joint.LoadData(m_ThisRule)

        DbDesignRuleCheck.Value = m_ThisRule.DiagonaBraceDesingRule
        DbPurlinLevelsList.Levels = m_ThisRule.DiagonalBracePurlinLevels

        ' With the design rule checked, the levels cannot be edited by hand.
        If DbDesignRuleCheck.Value = True Then
            DbPurlinLevelsList.Enabled = False
        Else
            DbPurlinLevelsList.Enabled = True
        End If

        m_IsInitialising = False

    End Sub

    Private Sub TalvedexRoofDiagonalsPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

        ' Clicking the page background closes the open level list.
        DbPurlinLevelsList.ListVisible = False

    End Sub

    Private Sub DbPurlinLevelsList_ChangeCompleted() Handles DbPurlinLevelsList.ChangeCompleted
        If Not Me.CurrentRule Is Nothing AndAlso Not DbPurlinLevelsList Is Nothing AndAlso Not Me.m_IsInitialising Then

            ' Skips the save and rebuild when the levels did not change.
            If m_ThisRule.DiagonalBracePurlinLevels <> DbPurlinLevelsList.Levels Then

                m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()

                UpdateDisplay()
            End If

        End If
    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles DbDesignRuleCheck.ClickEvent

        If Not m_IsInitialising Then

            If m_ThisRule.DiagonaBraceDesingRule <> DbDesignRuleCheck.Value Then

                m_ThisRule.DiagonaBraceDesingRule = DbDesignRuleCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()

                UpdateDisplay()

            End If
        End If

    End Sub

End Class
