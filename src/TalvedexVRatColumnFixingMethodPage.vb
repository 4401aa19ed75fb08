Option Explicit On

Imports ASBaseLibrary

Public Class TalvedexVRatColumnFixingMethodPage
    Inherits ASPropertyPageBase


    ''' <summary>
    ''' Set while UpdateDisplay writes to the controls, so the change events those writes raise are
    ''' ignored instead of saving and rebuilding again.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TalvedexVRatColumn

    Public Sub New()
        InitializeComponent()
    End Sub


    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal NewRule As ASRuleBase)
            ' The new rule must be an TalvedexVRatColumn or this assignment throws. A null rule is
            ' stored but the controls are left as they are.
            m_ThisRule = NewRule
            If Not m_ThisRule Is Nothing Then
                ' The table name is set before UpdateDisplay picks a key from the list.
                FixingMethodList.tableName = AddAstorRulesDSNToTableName(FixingMethodList.tableName)
                UpdateDisplay()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True

        ' Reload the rule from the joint first, so the controls show what was last saved.
        m_ThisRule.Joint.LoadData(m_ThisRule)


        FixingMethodList.stringKey = m_ThisRule.VRatColumnFixingMethod
        ChangeHandingCheck.value = m_ThisRule.VRatColumnChangeHanding

        OffsetEdit.DoubleValue = m_ThisRule.VRatColumnOffset

        OppositeHolesOnColumnCheck.Value = m_ThisRule.VRCCreateOppositeHolesOnColumn
        OppositeHolesOnEavesBeamCheck.Value = m_ThisRule.VRCCreateOppositeHolesOnEavesBeam

        ' The offset only applies to FinPlate and ColumnCleat.
        If m_ThisRule.VRatColumnFixingMethod = "FinPlate" OrElse m_ThisRule.VRatColumnFixingMethod = "ColumnCleat" Then
            OffsetEdit.Enabled = True
        Else
            OffsetEdit.Enabled = False
        End If

        ' Column holes are only offered for ColumnCleat; eaves beam holes for every method other
        ' than FinPlate and ColumnCleat.
        If m_ThisRule.VRatColumnFixingMethod = "FinPlate" Then
            OppositeHolesOnColumnCheck.Enabled = False
            OppositeHolesOnEavesBeamCheck.Enabled = False
        Else
            If m_ThisRule.VRatColumnFixingMethod = "ColumnCleat" Then
                OppositeHolesOnColumnCheck.Enabled = True
                OppositeHolesOnEavesBeamCheck.Enabled = False
            Else
                OppositeHolesOnColumnCheck.Enabled = False
                OppositeHolesOnEavesBeamCheck.Enabled = True
            End If
        End If

        m_IsInitialising = False

    End Sub

    Private Sub FixingMethodList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixingMethodList.SelChange
        ' Write back the list change to the appropriate variable (and then write it back to the joint to get the whole thing moving.
        ' If m_IsInitialising then things are not yet properly set up so wait for a while...
        If Not m_IsInitialising Then
            ' Nothing to do when the list already matches the rule, which also stops a second save
            ' and rebuild when the key is put back below.
            If m_ThisRule.VRatColumnFixingMethod = FixingMethodList.stringKey Then Exit Sub
            ' If we go from a 3 sided section to a rail cleat 3, we need to catch the change. This should be prevented by the vertical rat column macro, but just in case...
            If m_ThisRule.VRatColumnFixingFace = "Narrow" AndAlso FixingMethodList.stringKey = "RailCleat3" Then
                ' Putting the old key back may raise SelChange again; the check above then exits
                ' because the rule and the list agree.
                FixingMethodList.stringKey = m_ThisRule.VRatColumnFixingMethod
                Exit Sub
            End If
            m_ThisRule.VRatColumnFixingMethod = FixingMethodList.stringKey
            ' Save before rebuilding so the rebuild uses the new value; UpdateDisplay then reloads
            ' it and resets which controls are enabled.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub ChangeHandingCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeHandingCheck.ClickEvent
        ' Write back the list change to the appropriate variable (and then write it back to the joint to get the whole thing moving.
        ' If m_IsInitialising then things are not yet properly set up so wait for a while...
        If Not m_IsInitialising Then
            ' An unchanged value is skipped so it causes no save or rebuild.
            If m_ThisRule.VRatColumnChangeHanding = ChangeHandingCheck.Value Then Exit Sub
            m_ThisRule.VRatColumnChangeHanding = ChangeHandingCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub OffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OffsetEdit.ValueChanged
        ' Write back the edit change to the appropriate variable (and then write it back to the joint to get the whole thing moving.
        ' If m_IsInitialising then things are not yet properly set up so wait for a while...
        If Not m_IsInitialising Then
            If m_ThisRule.VRatColumnOffset = OffsetEdit.DoubleValue Then Exit Sub
            m_ThisRule.VRatColumnOffset = OffsetEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub OppositeHolesOnColumnCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles OppositeHolesOnColumnCheck.ClickEvent
        ' Write back the list change to the appropriate variable (and then write it back to the joint to get the whole thing moving.
        ' If m_IsInitialising then things are not yet properly set up so wait for a while...
        If Not m_IsInitialising Then
            If m_ThisRule.VRCCreateOppositeHolesOnColumn = OppositeHolesOnColumnCheck.Value Then Exit Sub
            m_ThisRule.VRCCreateOppositeHolesOnColumn = OppositeHolesOnColumnCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

    Private Sub OppositeHolesOnEavesBeamCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles OppositeHolesOnEavesBeamCheck.ClickEvent
        ' Write back the list change to the appropriate variable (and then write it back to the joint to get the whole thing moving.
        ' If m_IsInitialising then things are not yet properly set up so wait for a while...
        If Not m_IsInitialising Then
            If m_ThisRule.VRCCreateOppositeHolesOnEavesBeam = OppositeHolesOnEavesBeamCheck.Value Then Exit Sub
            m_ThisRule.VRCCreateOppositeHolesOnEavesBeam = OppositeHolesOnEavesBeamCheck.Value
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            UpdateDisplay()
        End If
    End Sub

End Class
