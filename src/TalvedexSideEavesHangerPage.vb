' Displays and edits the eaves hanger options of a TalvedexSideRailAntiSag rule through a set of
' checkboxes. Assigning CurrentRule stores the rule, attaches a fixed message to the handing
' checkbox and calls UpdateDisplay. UpdateDisplay reloads the rule from its joint, copies its
' flags into the checkboxes and enables each one according to the flags it depends on. Each click
' handler writes the changed flag back, saves it through the joint, rebuilds the driven
' construction and refreshes the page. The m_IsInitialising flag is shared by all of these so that
' value changes made by UpdateDisplay are not handled as user clicks.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Public Class TalvedexSideEavesHangerPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay is writing checkbox values, so the click handlers ignore those
    ''' writes instead of saving them back.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexSideRailAntiSag

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            ' CType throws if the value is not an TalvedexSideRailAntiSag. Nothing leaves the page
            ' without a rule and nothing is displayed.
            m_ThisRule = CType(Value, TalvedexSideRailAntiSag)
            If Not m_ThisRule Is Nothing Then
                ' The text is loaded by numeric id, and String.Format puts a carriage return into
                ' any {0} placeholder so the message can span two lines.
                Dim sTempString As String = GeneralHelpers.DatabaseUtilities.GetGUIString(83591)
                sTempString = String.Format(sTempString, vbCr)
                ' The error icon is set whenever a rule is assigned, whatever the checkbox value,
                ' so it serves as a standing note beside the handing option.
                Me.InvalidInputIndicator.SetIconAlignment(Me.ChangeHandingCheck, ErrorIconAlignment.MiddleLeft)
                Me.InvalidInputIndicator.SetError(Me.ChangeHandingCheck, sTempString)
                Me.InvalidInputIndicator.SetIconPadding(Me.ChangeHandingCheck, 5)
                UpdateDisplay()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Needs m_ThisRule to be set. LoadData runs first so the checkboxes show the joint's stored
    ''' values rather than stale values in memory.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        m_ThisRule.Joint.LoadData(m_ThisRule)
        EavesHangerStrutCheck.Value = m_ThisRule.EavesHangerStrut
        EavesBraceCleatCheck.Value = m_ThisRule.EavesBraceCleat
        EavesBraceCounterSunkBoltCheck.Value = m_ThisRule.CounterSunkBolts
        ChangeHandingCheck.Value = m_ThisRule.EavesBraceCleatChangeHand
        UseTurnedSRSCheck.Value = m_ThisRule.UseTurnedSRS
        ' The strut flag gates the bolt and cleat options, and the cleat flag gates handing. With
        ' the strut on and the cleat off, bolts and cleat are enabled and handing is disabled.
        If (EavesHangerStrutCheck.Value = True) Then
            EavesBraceCounterSunkBoltCheck.Enabled = True
            EavesBraceCleatCheck.Enabled = True
            If (EavesBraceCleatCheck.Value = True) Then
                ChangeHandingCheck.Enabled = True
            Else
                ChangeHandingCheck.Enabled = False
            End If
        Else
            EavesBraceCounterSunkBoltCheck.Enabled = False
            EavesBraceCleatCheck.Enabled = False
            ChangeHandingCheck.Enabled = False
        End If

        ' Turned SRS can be chosen only when the restraint type is exactly "SRS" or "RCR", the
        ' rule is on an eaves beam, and the strut is checked. In every other case it is disabled.
        If m_ThisRule.SideRailRestraintType = "SRS" OrElse m_ThisRule.SideRailRestraintType = "RCR" Then
            If m_ThisRule.IsEavesBeam Then
                If EavesHangerStrutCheck.Value = True Then
                    UseTurnedSRSCheck.Enabled = True
                Else
                    UseTurnedSRSCheck.Enabled = False
                End If
            Else
                UseTurnedSRSCheck.Enabled = False
            End If
        Else
            UseTurnedSRSCheck.Enabled = False
        End If
        ' If an earlier line throws, this reset is skipped and every handler keeps ignoring
        ' clicks.
        m_IsInitialising = False
    End Sub

    ''' <summary>
    ''' The comparison skips the save and rebuild when the value already matches the rule. The order
    ''' matters: the save comes before the construction update, and UpdateDisplay runs last so it
    ''' reloads the saved data and enables the dependent options again.
    ''' </summary>
    Private Sub EavesHangerStrutCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesHangerStrutCheck.ClickEvent
        If Not m_IsInitialising Then
            If (Not (m_ThisRule.EavesHangerStrut = EavesHangerStrutCheck.Value)) Then
                m_ThisRule.EavesHangerStrut = EavesHangerStrutCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same save, rebuild and redisplay sequence as the strut handler, applied to the countersunk
    ''' bolt flag.
    ''' </summary>
    Private Sub EavesBraceCounterSunkBoltCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCounterSunkBoltCheck.ClickEvent
        If Not m_IsInitialising Then
            If (Not (m_ThisRule.CounterSunkBolts = EavesBraceCounterSunkBoltCheck.Value)) Then
                m_ThisRule.CounterSunkBolts = EavesBraceCounterSunkBoltCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A change here decides whether UpdateDisplay then enables the handing checkbox.
    ''' </summary>
    Private Sub EavesBraceCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCleatCheck.ClickEvent
        If Not m_IsInitialising Then
            If (Not (m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value)) Then
                m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub

    Private Sub ChangeHandingCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeHandingCheck.ClickEvent
        If Not m_IsInitialising Then
            If (Not (m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value)) Then
                m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This checkbox can only be clicked when UpdateDisplay has enabled it, which requires SRS or
    ''' RCR, an eaves beam and a checked strut.
    ''' </summary>
    Private Sub UseTurnedSRSCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles UseTurnedSRSCheck.ClickEvent
        If Not m_IsInitialising Then
            If (Not (m_ThisRule.UseTurnedSRS = UseTurnedSRSCheck.Value)) Then
                m_ThisRule.UseTurnedSRS = UseTurnedSRSCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
            End If
        End If
    End Sub
End Class
