Imports AstSTEELAUTOMATIONLib

''' <summary>
''' Page for the fin plate and rail spacing values; each edit saves the joint and rebuilds it.
''' </summary>
Public Class TalvedexVRatColumnFixingparametersPage
    Inherits ASBaseLibrary.ASPropertyPageBase
    Dim m_IsInitialising As Boolean = False 'Added to Handle new UC events

    Dim m_ThisRule As TalvedexVRatColumn

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value
            If m_ThisRule IsNot Nothing Then
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        ' Assigning DoubleValue raises ValueChanged; the flag keeps those events from saving while
        ' values are loaded.
        m_IsInitialising = True 'Added to Handle new UC events

        ' Reload first so the page shows what the joint holds, including values stored by the last
        ' rebuild.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        PlateThicknessEdit.DoubleValue = m_ThisRule.VRatColumnPlateThickness
        PlateWidthEdit.DoubleValue = m_ThisRule.VRatColumnPlateWidth
        PlateEndDistanceEdit.DoubleValue = m_ThisRule.VRatColumnPlateEndDistance
        ' Weld size edits the rule's FinPlateWeldSize, not a column-specific value.
        WeldSizeEdit.DoubleValue = m_ThisRule.FinPlateWeldSize

        VerticalRailGapEdit.DoubleValue = m_ThisRule.VRatColumnGap
        VerticalRailEndDistanceEdit.DoubleValue = m_ThisRule.VRatColumnEndDistance

        ' Only FinPlate uses all six values, so all six are editable only then.
        If m_ThisRule.VRatColumnFixingMethod = "FinPlate" Then

            ' The ActiveX controls take Enabled as a number: 1 enables, 0 disables.
            PlateThicknessEdit.Enabled = 1
            PlateWidthEdit.Enabled = 1
            PlateEndDistanceEdit.Enabled = 1
            WeldSizeEdit.Enabled = 1

            VerticalRailGapEdit.Enabled = 1
            VerticalRailEndDistanceEdit.Enabled = 1


        Else
            PlateThicknessEdit.Enabled = 0
            PlateWidthEdit.Enabled = 0
            PlateEndDistanceEdit.Enabled = 0
            WeldSizeEdit.Enabled = 0


            ' Other methods use no plate, so plate values and rail end distance stay shown but
            ' read-only.
            VerticalRailEndDistanceEdit.Enabled = 0

            ' ColumnCleat always allows a rail gap; other non-fin-plate methods allow it only when
            ' EnableRailEndGap is set.
            If m_ThisRule.VRatColumnFixingMethod = "ColumnCleat" Then
                VerticalRailGapEdit.Enabled = 1
            Else
                If m_ThisRule.EnableRailEndGap Then
                    VerticalRailGapEdit.Enabled = 1
                Else
                    VerticalRailGapEdit.Enabled = 0
                End If

            End If

        End If


        m_IsInitialising = False 'Added to Handle new UC events

    End Sub

    Private Sub PlateThicknessEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles PlateThicknessEdit.ValueChanged
        'Handle property changes
        'Call Update() AFTER state has been changed.

        'Added to Handle new UC events
        If m_IsInitialising Then
            Exit Sub
        End If

        ' Skips the save and rebuild when the control reports the value the rule already holds.
        If m_ThisRule.VRatColumnPlateThickness <> PlateThicknessEdit.DoubleValue Then
            m_ThisRule.VRatColumnPlateThickness = PlateThicknessEdit.DoubleValue

            ' Save before rebuilding so the rebuild uses the new value, then redisplay to show the
            ' joint's state afterwards.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            UpdateDisplay()

        End If


    End Sub
    Private Sub PlateWidthEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles PlateWidthEdit.ValueChanged
        'Handle property changes
        'Call Update() AFTER state has been changed.

        'Added to Handle new UC events
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.VRatColumnPlateWidth <> PlateWidthEdit.DoubleValue Then
            m_ThisRule.VRatColumnPlateWidth = PlateWidthEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            UpdateDisplay()

        End If


    End Sub
    Private Sub PlateEndDistanceEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles PlateEndDistanceEdit.ValueChanged
        'Handle property changes
        'Call Update() AFTER state has been changed.

        'Added to Handle new UC events
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.VRatColumnPlateEndDistance <> PlateEndDistanceEdit.DoubleValue Then
            m_ThisRule.VRatColumnPlateEndDistance = PlateEndDistanceEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            UpdateDisplay()

        End If


    End Sub
    Private Sub WeldSizeEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles WeldSizeEdit.ValueChanged
        'Handle property changes
        'Call Update() AFTER state has been changed.

        'Added to Handle new UC events
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.FinPlateWeldSize <> WeldSizeEdit.DoubleValue Then
            m_ThisRule.FinPlateWeldSize = WeldSizeEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            UpdateDisplay()

        End If


    End Sub

    Private Sub VerticalRailGapEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles VerticalRailGapEdit.ValueChanged
        'Handle property changes
        'Call Update() AFTER state has been changed.

        'Added to Handle new UC events
        If m_IsInitialising Then
            Exit Sub
        End If

        ' The gap is also edited for ColumnCleat and when EnableRailEndGap is set, not only for
        ' FinPlate.
        If m_ThisRule.VRatColumnGap <> VerticalRailGapEdit.DoubleValue Then
            m_ThisRule.VRatColumnGap = VerticalRailGapEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            UpdateDisplay()

        End If


    End Sub
    Private Sub VerticalRailEndDistanceEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles VerticalRailEndDistanceEdit.ValueChanged
        'Handle property changes
        'Call Update() AFTER state has been changed.

        'Added to Handle new UC events
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.VRatColumnEndDistance <> VerticalRailEndDistanceEdit.DoubleValue Then
            m_ThisRule.VRatColumnEndDistance = VerticalRailEndDistanceEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            UpdateDisplay()

        End If


    End Sub

End Class
