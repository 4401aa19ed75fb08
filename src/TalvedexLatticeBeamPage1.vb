Imports ASBaseLibrary
Public Class TalvedexLatticeBeamPage1
  '===============================================================================================================
  'Class variables
  '===============================================================================================================
  Private m_ThisRule As TalvedexLatticeBeam
  ''' <summary>
  ''' Set True while UpdateDisplay fills the controls so that the change and click events those
  ''' assignments raise are ignored by every handler below.
  ''' </summary>
  Private m_IsInitialising As Boolean = False
  '===============================================================================================================
  'Properties
  '===============================================================================================================
  Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
    Get
      Return m_ThisRule
    End Get
    Set(value As ASBaseLibrary.ASRuleBase)
      ' CType throws if the rule is not an TalvedexLatticeBeam. Nothing leaves the controls
      ' unfilled.
      m_ThisRule = CType(value, TalvedexLatticeBeam)
      ' A Nothing rule skips the filter setup and UpdateDisplay, which would otherwise fail on its
      ' first access to m_ThisRule.Joint.
      If m_ThisRule IsNot Nothing Then
        ' The list's class filter is switched on and then given the four section class names that
        ' the lacing profile may be chosen from; any class not appended is outside that set.
        LacingProfileList.UseFilterClass = True
        LacingProfileList.ShowHideAllSections = True
        LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10210-2 1990")
        LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10210-2 1990")
        LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10219-2 1997")
        LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10219-2 1997")
        UpdateDisplay()
      End If
    End Set
  End Property
  '===============================================================================================================
  Public Overrides Sub UpdateDisplay()
    ' UpdateDisplay needs m_ThisRule to be set. Without this flag, each assignment below could
    ' fire a handler that saves, rebuilds and calls UpdateDisplay again part-way through filling
    ' the form.
    m_IsInitialising = True
    ' LoadData runs before any property is read, so the controls show whatever state it leaves in
    ' the rule.
    m_ThisRule.Joint.LoadData(m_ThisRule)
    LacingProfileList.CurrentClass = m_ThisRule.LacingProfileClassName
    LacingProfileList.CurrentSection = m_ThisRule.LacingProfileSectionName
    SwapLacingSlopeDirectionCheck.Value = m_ThisRule.SwapLacingSlopeDirection
    RotateLacingsCheck.Value = m_ThisRule.RotateLacings
    GapEdit.DoubleValue = m_ThisRule.GapBetweenLacings
    FabricationToleranceEdit.DoubleValue = m_ThisRule.FabricationTolerance
    TrimSystemLinesCheck.Value = m_ThisRule.TrimSystemLinesToChordFace
    ' The flag is cleared only after every control is filled, so the user's later edits reach the
    ' handlers.
    m_IsInitialising = False
  End Sub
  '===============================================================================================================
  Private Sub LacingProfileList_ProfileChanged(sender As Object, e As EventArgs) Handles LacingProfileList.ProfileChanged
    ' A change to either the class or the section counts. Picking a new section in the same class,
    ' such as a different size in the same standard, still saves and rebuilds.
    If m_IsInitialising = False Then
      If m_ThisRule.LacingProfileClassName <> LacingProfileList.CurrentClass OrElse m_ThisRule.LacingProfileSectionName <> LacingProfileList.CurrentSection Then
        m_ThisRule.LacingProfileClassName = LacingProfileList.CurrentClass
        m_ThisRule.LacingProfileSectionName = LacingProfileList.CurrentSection
        ' Each handler follows the same order: write the rule, SaveData, UpdateDrivenConstruction,
        ' then UpdateDisplay. The refresh reloads the controls from the rule after the rebuild,
        ' under the initialising flag.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
      End If
    End If
  End Sub

  Private Sub GapEdit_ValueChanged(sender As Object, e As EventArgs) Handles GapEdit.ValueChanged
    ' The exact comparison skips a save and rebuild when the edit holds the value the rule already
    ' has. For example, re-entering 10 over a stored 10 does nothing.
    If m_IsInitialising = False AndAlso m_ThisRule.GapBetweenLacings <> GapEdit.DoubleValue Then
      m_ThisRule.GapBetweenLacings = GapEdit.DoubleValue
      m_ThisRule.Joint.SaveData(m_ThisRule)
      m_ThisRule.Joint.UpdateDrivenConstruction()
      UpdateDisplay()
    End If
  End Sub

  Private Sub SwapLacingSlopeDirectionCheck_ClickEvent(sender As Object, e As EventArgs) Handles SwapLacingSlopeDirectionCheck.ClickEvent
    ' Slope swap is a boolean flag. The value check means a click that leaves the check box
    ' matching the rule causes no rebuild.
    If m_IsInitialising = False AndAlso m_ThisRule.SwapLacingSlopeDirection <> SwapLacingSlopeDirectionCheck.Value Then
      m_ThisRule.SwapLacingSlopeDirection = SwapLacingSlopeDirectionCheck.Value
      m_ThisRule.Joint.SaveData(m_ThisRule)
      m_ThisRule.Joint.UpdateDrivenConstruction()
      UpdateDisplay()
    End If
  End Sub

  Private Sub RotateLacingsCheck_ClickEvent(sender As Object, e As EventArgs) Handles RotateLacingsCheck.ClickEvent
    ' Same write, save, rebuild and refresh sequence as the other handlers, applied to the lacing
    ' rotation flag.
    If m_IsInitialising = False AndAlso m_ThisRule.RotateLacings <> RotateLacingsCheck.Value Then
      m_ThisRule.RotateLacings = RotateLacingsCheck.Value
      m_ThisRule.Joint.SaveData(m_ThisRule)
      m_ThisRule.Joint.UpdateDrivenConstruction()
      UpdateDisplay()
    End If
  End Sub

  Private Sub FabricationToleranceEdit_ValueChanged(sender As Object, e As EventArgs) Handles FabricationToleranceEdit.ValueChanged
    ' Same sequence for the fabrication tolerance; an unchanged double is ignored.
    If m_IsInitialising = False AndAlso m_ThisRule.FabricationTolerance <> FabricationToleranceEdit.DoubleValue Then
      m_ThisRule.FabricationTolerance = FabricationToleranceEdit.DoubleValue
      m_ThisRule.Joint.SaveData(m_ThisRule)
      m_ThisRule.Joint.UpdateDrivenConstruction()
      UpdateDisplay()
    End If
  End Sub

  Private Sub TrimSystemLinesCheck_ClickEvent(sender As Object, e As EventArgs) Handles TrimSystemLinesCheck.ClickEvent
    ' Same sequence for trimming system lines to the chord face.
    If m_IsInitialising = False AndAlso m_ThisRule.TrimSystemLinesToChordFace <> TrimSystemLinesCheck.Value Then
      m_ThisRule.TrimSystemLinesToChordFace = TrimSystemLinesCheck.Value
      m_ThisRule.Joint.SaveData(m_ThisRule)
      m_ThisRule.Joint.UpdateDrivenConstruction()
      UpdateDisplay()
    End If
  End Sub
  '===============================================================================================================

End Class
