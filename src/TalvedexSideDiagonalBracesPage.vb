' Provides a property page that shows and edits the side diagonal brace settings of a rail
' anti-sag rule. Setting CurrentRule stores the rule, fills the rail-level list and qualifies the
' two fixing lists' table names, then calls UpdateDisplay. UpdateDisplay reloads the rule through
' its Joint, copies each value into its control and works out which controls are enabled. Each
' control's change handler writes its value back to the rule, saves through the Joint, rebuilds
' the driven construction and redisplays. m_IsInitialising is shared by all of these so that a
' refresh does not feed back into the handlers.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib


Public Class TalvedexSideDiagonalBracesPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' Set to True for the whole of UpdateDisplay, so that change events raised while controls are
    ''' filled in are ignored by every handler.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    ''' <summary>
    ''' This must be set through CurrentRule before any handler or UpdateDisplay runs, because they
    ''' dereference it without a check, apart from the rail-levels handler.
    ''' </summary>
    Private m_ThisRule As TalvedexSideRailAntiSag

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASRuleBase)
            m_ThisRule = value
            If (m_ThisRule IsNot Nothing) Then

                Dim i As Integer  = 1

                ' The list gets one entry for each i from 1 to NumberOfRails − 1. For example, 4
                ' rails give entries ending " 1", " 2" and " 3", and a rule with one rail or none
                ' gets no entries.
                For i = 1 To (m_ThisRule.NumberOfRails - 1)
                    DbRailLevelsList.AddItems(GeneralHelpers.DatabaseUtilities.GetUPSString(83905) & " " & i.ToString)
                Next

                TopFixingRightList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(TopFixingRightList.tableName)

                TopFixingLeftList.tableName = GeneralHelpers.AddAstorRulesDSNToTableName(TopFixingLeftList.tableName)

                UpdateDisplay()
            End If

        End Set
    End Property
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The rule is reloaded from its Joint first, so the controls show the stored values and
        ' not whatever was last assigned in memory.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' A "-" is cleared to empty on the rule, so the level list and the emptiness test below
        ' both treat it as no levels chosen.
        If m_ThisRule.DiagonalBraceRailLevels = "-" Then
            m_ThisRule.DiagonalBraceRailLevels = ""
        End If

        DbDesignRuleCheck.Value = m_ThisRule.DiagonalBraceUseDesingRule
        DbRailLevelsList.Levels = m_ThisRule.DiagonalBraceRailLevels

        TopFixingLeftList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingLeft
        BoltPositionXLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXLeft
        TopFixingEqualBothSidesCheck.Value = m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides
        TopFixingRightList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingRight
        BoltPositionXRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXRight


        ' When the design rule is ticked, the levels cannot be picked by hand.
        If DbDesignRuleCheck.Value Then DbRailLevelsList.Enabled = False Else DbRailLevelsList.Enabled = True


        ' The top-fixing controls only make sense once at least one rail level is chosen. A null
        ' or empty level string disables all five of them.
        If (m_ThisRule.DiagonalBraceRailLevels IsNot Nothing) AndAlso (m_ThisRule.DiagonalBraceRailLevels <> "") Then

            TopFixingLeftList.Enabled = True
            TopFixingRightList.Enabled = True
            TopFixingEqualBothSidesCheck.Enabled = True

            ' A bolt X position can only be edited when that side's fixing key is
            ' "RailCleatNonStandard". Any other key disables the edit box.
            If m_ThisRule.SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then BoltPositionXLeftEdit.Enabled = True Else BoltPositionXLeftEdit.Enabled = False
            ' When equal fixing on both sides is set, both right-side controls are disabled
            ' whatever the right-side key is.
            If (m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides) Then
                TopFixingRightList.Enabled = False
                BoltPositionXRightEdit.Enabled = False
            Else
                If m_ThisRule.SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then BoltPositionXRightEdit.Enabled = True Else BoltPositionXRightEdit.Enabled = False

            End If

        Else
            TopFixingLeftList.Enabled = False
            TopFixingRightList.Enabled = False
            BoltPositionXLeftEdit.Enabled = False
            BoltPositionXRightEdit.Enabled = False
            TopFixingEqualBothSidesCheck.Enabled = False
        End If

        m_IsInitialising = False
    End Sub

    Private Sub TalvedexSideDiagonalBracesPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Clicking the page background closes the rail-level drop-down if it is open.
        DbRailLevelsList.ListVisible = False
    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles DbDesignRuleCheck.ClickEvent
        If Not m_IsInitialising Then
            ' The comparison skips the save and rebuild when the event carries the value the rule
            ' already holds.
            If m_ThisRule.DiagonalBraceUseDesingRule <> DbDesignRuleCheck.Value Then
                m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value
                ' The rule is saved before the rebuild. UpdateDisplay then reloads it, because the
                ' enabled states depend on the new value.
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub DbRailLevelsList_ChangeCompleted() Handles DbRailLevelsList.ChangeCompleted
        If Not m_IsInitialising Then
            ' This is the only handler that checks for a null rule or list before using them.
            If (Not m_ThisRule Is Nothing) AndAlso (Not DbRailLevelsList Is Nothing) Then

                ' The levels are compared as whole strings, so a reordered but otherwise equal
                ' selection still counts as a change.
                If m_ThisRule.DiagonalBraceRailLevels <> DbRailLevelsList.Levels Then
                    m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels
                    m_ThisRule.Joint.SaveData(m_ThisRule)
                    m_ThisRule.Joint.UpdateDrivenConstruction()
                    UpdateDisplay()
                End If

            End If
        End If
    End Sub
    Private Sub TopFixingLeftList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopFixingLeftList.SelChange
        If Not m_IsInitialising Then
            If (m_ThisRule.SideDiagonalBraceTopFixingLeft <> TopFixingLeftList.stringKey) Then
                m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub BoltPositionXLeftEdit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltPositionXLeftEdit.ValueChanged
        If Not m_IsInitialising Then
            ' The doubles are compared exactly, so any difference at all, however small, triggers
            ' a save and a rebuild.
            If (m_ThisRule.SideDiagonalBraceBoltPositionXLeft <> BoltPositionXLeftEdit.DoubleValue) Then
                m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub TopFixingEqualBothSidesCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles TopFixingEqualBothSidesCheck.ClickEvent
        If Not m_IsInitialising Then
            ' Changing this flag reruns UpdateDisplay, which turns the right-side controls on or
            ' off.
            If m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides <> TopFixingEqualBothSidesCheck.Value Then
                m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub TopFixingRightList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopFixingRightList.SelChange
        If Not m_IsInitialising Then
            If (m_ThisRule.SideDiagonalBraceTopFixingRight <> TopFixingRightList.stringKey) Then
                m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub BoltPositionXRightEdit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoltPositionXRightEdit.ValueChanged
        If Not m_IsInitialising Then
            ' This follows the same steps as the left bolt position, but applies to the right-side
            ' value.
            If (m_ThisRule.SideDiagonalBraceBoltPositionXRight <> BoltPositionXRightEdit.DoubleValue) Then
                m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue

                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

End Class
