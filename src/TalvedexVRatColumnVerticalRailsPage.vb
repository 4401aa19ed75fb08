' Shows and edits the fixing face of the vertical rail for a column rule. Setting the rule passes
' the list's table name through a helper and fills the list from values reloaded from the joint. A
' selection change writes the face back, saves it to the joint, rebuilds the driven construction
' and redisplays. m_IsInitialising stops the handler from acting while UpdateDisplay sets the
' list.
Imports AstSTEELAUTOMATIONLib

Public Class TalvedexVRatColumnVerticalRailsPage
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
                VerticalRailFixingFaceList.tableName = ASBaseLibrary.GeneralHelpers.AddAstorRulesDSNToTableName(VerticalRailFixingFaceList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True 'Added to Handle new UC events

        m_ThisRule.Joint.LoadData(m_ThisRule)

        VerticalRailFixingFaceList.stringKey = m_ThisRule.VRatColumnFixingFace

        m_IsInitialising = False 'Added to Handle new UC events

    End Sub

    Private Sub VerticalRailFixingFaceList_SelChange(sender As Object, e As System.EventArgs) Handles VerticalRailFixingFaceList.SelChange
        'Handle property changes
        'Call Update() AFTER state has been changed.

        'Added to Handle new UC events
        If m_IsInitialising Then
            Exit Sub
        End If

        ' Only a real change goes on, so if resetting the key in this handler raises SelChange
        ' again, the equal values end it.
        If m_ThisRule.VRatColumnFixingFace <> VerticalRailFixingFaceList.stringKey Then

            ' For RailCleat3 the Narrow face is refused: the list goes back to the stored face and
            ' nothing is saved.
            If m_ThisRule.VRatColumnFixingMethod = "RailCleat3" AndAlso VerticalRailFixingFaceList.stringKey = "Narrow" Then

                VerticalRailFixingFaceList.stringKey = m_ThisRule.VRatColumnFixingFace

            Else

                m_ThisRule.VRatColumnFixingFace = VerticalRailFixingFaceList.stringKey

                ' Saving comes before the rebuild and the redisplay, so the reload in
                ' UpdateDisplay reads the new face.
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()

                UpdateDisplay()

            End If
        End If

    End Sub

End Class
