' A property page that edits per-node lacing settings of a lattice beam rule: whether an
' additional lacing is inserted, its free end distance, its profile class and section, and whether
' it is rotated. The position spinner chooses a node, and 0 means no node, which disables the
' editing controls. Each edit handler writes into the rule's per-node arrays, saves the rule
' through its Joint, rebuilds the driven construction, and then calls UpdateDisplay. Whenever code
' fills the controls, m_IsInitialising is raised so their change events do not write back.
' Choosing a node paints the adjacent created objects red, and UpdateDisplay paints every created
' object back to ByLayer.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Public Class TalvedexLatticeBeamPage2
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' Every handler dereferences this rule without a null check, so it must be set through
    ''' CurrentRule before the controls raise events.
    ''' </summary>
    Private m_ThisRule                          As TalvedexLatticeBeam
    ''' <summary>
    ''' True while controls are being filled from code, so the edit handlers ignore the events this
    ''' causes.
    ''' </summary>
    Private m_IsInitialising                    As Boolean = False

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Overrides Property CurrentRule As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASRuleBase)

            ' Refreshing the outgoing rule resets its created objects to ByLayer before the page
            ' switches rules.
            If m_ThisRule IsNot Nothing Then
                UpdateDisplay()
            End If

            m_ThisRule = value

            If m_ThisRule IsNot Nothing Then
                'Filter the profile selection based on the section class
                LacingProfileList.UseFilterClass = True
                ' Only the four cold-formed hollow section classes below are offered for
                ' additional lacings.
                LacingProfileList.ShowHideAllSections = True
                LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10210-2 1990")
                LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10210-2 1990")
                LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10219-2 1997")
                LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10219-2 1997")
                m_ThisRule.Joint.LoadData(m_ThisRule)
                SelectPositionUpDown.Minimum = 0
                ' Spinner values 1 to NumberOfNodes are used directly as indexes into the rule's
                ' per-node arrays, so those arrays must accept index NumberOfNodes.
                SelectPositionUpDown.Maximum = m_ThisRule.NumberOfNodes

                UpdateDisplay()
            End If

        End Set
    End Property


    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        ' Reloading through the Joint pulls the rule's current data before the page is redrawn.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' With no node chosen, there is no array slot for the per-node controls to edit.
        If SelectPositionUpDown.Value = 0 Then
            CreateAdditionalLacingCheck.Enabled = False
            FreeEndDistanceEdit.Enabled = False
            LacingProfileList.Enabled = False
            RotateLacingsCheck.Enabled = False
        Else
            CreateAdditionalLacingCheck.Enabled = True
            FreeEndDistanceEdit.Enabled = True
            LacingProfileList.Enabled = True
            RotateLacingsCheck.Enabled = True
        End If

        Dim MyColor As AstSTEELAUTOMATIONLib.astColor
        MyColor = m_ThisRule.Joint.CreateAstColor(AstSTEELAUTOMATIONLib.eAstColorMethod.eACMUsingColorIndex)
        ' This undoes the red highlight applied when a node was chosen.
        MyColor.ColorIndex = AstColorIndex.aciByLayer  'Reset colour to by layer

        Dim MyObjs As AstSTEELAUTOMATIONLib.AstObjectsArr
        MyObjs = m_ThisRule.Joint.CreatedObjects
        For Each Obj As AstSTEELAUTOMATIONLib.AstObject In MyObjs
            Obj.Color = MyColor
        Next

        m_ThisRule.Joint.FocusToAcad()

        m_IsInitialising = False
    End Sub

    Private Sub CreateAdditionalLacingCheck_ClickEvent(sender As Object, e As EventArgs) Handles CreateAdditionalLacingCheck.ClickEvent
        If m_IsInitialising = False Then
            ' The save and rebuild run only when the value actually differs from the stored value.
            If m_ThisRule.m_LacingInserted(SelectPositionUpDown.Value).Value = CreateAdditionalLacingCheck.Value Then
                'do nothing
            Else
                m_ThisRule.m_LacingInserted(SelectPositionUpDown.Value).Value = CreateAdditionalLacingCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                ' UpdateDisplay clears the highlight after the rebuild, and focus then goes back
                ' to the edited control.
                UpdateDisplay()
                CreateAdditionalLacingCheck.Focus()
            End If
        End If
    End Sub

    Private Sub FreeEndDistanceEdit_ValueChanged(sender As Object, e As EventArgs) Handles FreeEndDistanceEdit.ValueChanged
        If m_IsInitialising = False Then
            If m_ThisRule.m_FreeEdnDistances(SelectPositionUpDown.Value).Value = FreeEndDistanceEdit.DoubleValue Then
                'do nothing
            Else
                m_ThisRule.m_FreeEdnDistances(SelectPositionUpDown.Value).Value = FreeEndDistanceEdit.DoubleValue
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                FreeEndDistanceEdit.Focus()
            End If
        End If
    End Sub

    Private Sub TalvedexLatticeBeamPage2_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Each show or hide starts from no node chosen.
        SelectPositionUpDown.Value = 0
        If Not m_ThisRule Is Nothing Then
            If Me.Visible = True Then
                ' Calling the handler directly refreshes the page even when the spinner was
                ' already 0 and raised no change.
                SelectPositionUpDown_ValueChanged(SelectPositionUpDown, New System.EventArgs)
            Else
                ' When the page is hidden, this leaves the created objects at ByLayer.
                UpdateDisplay()
            End If

        End If
    End Sub

    Private Sub LacingProfileList_ProfileChanged(sender As Object, e As EventArgs) Handles LacingProfileList.ProfileChanged
        If m_IsInitialising = False Then
            ' The save is skipped only when both the class and the section are unchanged.
            If m_ThisRule.m_AdditionalLaceClassNames(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentClass AndAlso m_ThisRule.m_AdditionalLaceSectionNames(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentSection Then
                'do nothing
            Else
                m_ThisRule.m_AdditionalLaceClassNames(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentClass
                m_ThisRule.m_AdditionalLaceSectionNames(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentSection
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                LacingProfileList.Focus()
            End If
        End If
    End Sub

    Private Sub SelectPositionUpDown_ValueChanged(sender As Object, e As EventArgs) Handles SelectPositionUpDown.ValueChanged
        ' The page is refreshed and colours are reset first, then the flag is raised so that
        ' filling the controls below does not save.
        UpdateDisplay()

        m_IsInitialising = True
        If SelectPositionUpDown.Value > 0 Then

            Dim index As Integer = CInt(SelectPositionUpDown.Value)

            CreateAdditionalLacingCheck.Value = CBool(m_ThisRule.m_LacingInserted(index).Value)
            FreeEndDistanceEdit.DoubleValue = CDbl(m_ThisRule.m_FreeEdnDistances(index).Value)
            LacingProfileList.CurrentClass = CStr(m_ThisRule.m_AdditionalLaceClassNames(index).Value)
            LacingProfileList.CurrentSection = CStr(m_ThisRule.m_AdditionalLaceSectionNames(index).Value)
            RotateLacingsCheck.Value = CBool(m_ThisRule.m_RotateAdditionalLacings(index).Value)

            Dim MyObjs As AstSTEELAUTOMATIONLib.AstObjectsArr
            MyObjs = m_ThisRule.Joint.CreatedObjects
            Dim MyColor As AstSTEELAUTOMATIONLib.astColor
            MyColor = m_ThisRule.Joint.CreateAstColor(AstSTEELAUTOMATIONLib.eAstColorMethod.eACMUsingRGBColor)
            MyColor.setRGBColor(255, 0, 0)
            ' Node i sits between created objects i-2 and i-1, so node 1 colours only object 0,
            ' and the last node colours only object NumberOfNodes-2. For example, node 3 of 5
            ' colours objects 1 and 2.
            If index = 1 Then
                'index = 1
                MyObjs.Item(index - 1).Color = MyColor
            ElseIf index = m_ThisRule.NumberOfNodes Then
                'index = last
                MyObjs.Item(index - 2).Color = MyColor
            Else
                MyObjs.Item(index - 1).Color = MyColor
                MyObjs.Item(index - 2).Color = MyColor
            End If

            m_ThisRule.Joint.FocusToAcad()
        Else
            ' At position 0 the controls are cleared but the profile list is left as it is, since
            ' it is disabled anyway.
            CreateAdditionalLacingCheck.Value = False
            FreeEndDistanceEdit.DoubleValue = 0.0#
            RotateLacingsCheck.Value = False
        End If
        SelectPositionUpDown.Focus()
        m_IsInitialising = False
    End Sub

    Private Sub RotateLacingsCheck_ClickEvent(sender As Object, e As EventArgs) Handles RotateLacingsCheck.ClickEvent
        If m_IsInitialising = False Then
            ' This follows the same compare, save, rebuild and refresh pattern as the other edit
            ' handlers.
            If m_ThisRule.m_RotateAdditionalLacings(SelectPositionUpDown.Value).Value = RotateLacingsCheck.Value Then
                'do nothing
            Else
                m_ThisRule.m_RotateAdditionalLacings(SelectPositionUpDown.Value).Value = RotateLacingsCheck.Value
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                UpdateDisplay()
                RotateLacingsCheck.Focus()
            End If
        End If
    End Sub
End Class
