''' <summary>Base of the roof anti-sag rule: Query picks the purlins, the optional eaves and ridge beams and the existing
''' eaves-brace cleats; CreateObjects derives from them, on every run, the roof's frame, purlin data, setting-outs and roles.
''' Its Shared helpers serve the other rules too.</summary>
Public Class RoofAntiSagBase1
    Inherits ASRuleBase

    Private Const BeamAttributesCode As Integer = 1, BoltAttributesCode As Integer = 2

    Public Class Enumerations
        Public Enum CheckboxState
            UnChecked = 0
            Checked = 1
        End Enum
        Public Enum Prompts
            AntiSag_Talvedex_App = 83945
            SelectPurlins = 83991
            SelectEavesBeam = 83992
            SelectRidgeBeam = 83993
            SelectEavesCleats = 83994
            SelectRidgeCleats = 83995
            PurlinsOfOneSection = 83996
        End Enum
    End Class

    Public Property ManufacturerName As String = ""
    Public Property ReferenceProfileHint As String = ""
    Public Property AllowSelectingMixedSections As Boolean = True
    Public Property IsLowerEavesStiffenerSelectionRequired As Boolean
    Public Property IsUpperEavesStiffenerSelectionRequired As Boolean
    Public Property IsCantileverRoofConditionTobeChange As Boolean
    ''' <summary>Sections of the existing eaves-brace cleats the user may pick.</summary>
    Protected m_EavesBraceCleats As String() = {}

    ' Derived on every run by CreateObjects.
    Public ReadOnly Property Purlins As New List(Of StraightBeam)
    Public ReadOnly Property LowerEavesBraceCleats As New List(Of StraightBeam)
    Public ReadOnly Property UpperEavesBraceCleats As New List(Of StraightBeam)
    Public Property EavesBeam As StraightBeam
    Public Property RidgeEavesBeam As StraightBeam
    Public Property IsRidgeHotRolled As Boolean
    ''' <summary>X along the purlins from the bay start, Y up the slope from eaves to ridge, Z the roof normal with z = 0
    ''' at the purlins' bottom face (where the gauge lines are measured from).</summary>
    Public Property SystemCS As New CS3d
    Public Property PurlinData As MemberSectionData
    Public Property RoofSlope As Double
    Public Property RoofBaySpan As Double
    Protected m_SettingOut As Double()
    Protected m_NumberOfRows, m_PurlinCount, m_RowCount As Integer
    Protected m_IsDiagonalBrace As Boolean(,)
    Protected m_StrutData, m_DBStrutData, m_AdjDbStrutData As ColdRolledStrut
    Protected m_DiagonalBrace As DiagonalBrace
    Protected m_EavesBrace, m_RidgeEaves As EavesBrace
    Protected m_StrutFixingBolts As Bolt(,)
    Protected m_EavesBoltsRole, m_EavesStiffBoltsRole, m_StrutBoltsRole, m_DiagonalBraceBoltsRole, m_WeldRole As Role
    Protected m_SagBarRole, m_EavesBraceCleatRole, m_EavesBraceRole, m_FBCleatRole, m_DiagonalBraceStadardRole, m_StrutEndCleatRole, m_StrutRole As Role
    Protected BoltType, BoltGrade, BoltAssembly, WeldText As String
    Protected UpperWeldType, UpperWeldShape, UpperWeldPreparation, LowerWeldType, LowerWeldShape, LowerWeldPreparation, WeldContinuous As Integer
    Protected UpperWeldSize, LowerWeldSize, LowerWeldUpperDist, WeldSingleLength As Double

    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("RoofSystemType", "MidSpan", ePersistency.Persistent)
            .Add("RoofCondition", "Standard", ePersistency.Persistent)
            For i As Integer = 1 To 4
                .Add("SettingOut" & i, 0.0, ePersistency.Persistent)
            Next
            .Add("CantileverPosition", "Left", ePersistency.Persistent)
            .Add("CantileverOffset", 500.0, ePersistency.Persistent)
            ' Counts of the input objects: purlins, eaves beam, ridge beam, eaves cleats, ridge cleats.
            .Add("InputLayout", "", ePersistency.Persistent, , , False)
            .Add("BoltType", "", ePersistency.ManyTime)
            .Add("BoltGrade", "", ePersistency.ManyTime)
            .Add("BoltAssembly", "", ePersistency.ManyTime)
            .Add("WeldText", "", ePersistency.ManyTime)
            For Each k As String In {"UpperWeldType", "UpperWeldShape", "UpperWeldPreparation", "LowerWeldType", "LowerWeldShape", "LowerWeldPreparation", "WeldContinuous"}
                .Add(k, 0, ePersistency.ManyTime)
            Next
            For Each k As String In {"UpperWeldSize", "LowerWeldSize", "LowerWeldUpperDist", "WeldSingleLength"}
                .Add(k, 0.0, ePersistency.ManyTime)
            Next
        End With
    End Sub

#Region "Settings"
    Public Property RoofSystemType As String
        Get
            Return Item("RoofSystemType").Value
        End Get
        Set(value As String)
            Item("RoofSystemType").Value = value
        End Set
    End Property
    Public Property RoofCondition As String
        Get
            Return Item("RoofCondition").Value
        End Get
        Set(value As String)
            Item("RoofCondition").Value = value
        End Set
    End Property
    Public Property SettingOut1 As Double
        Get
            Return Item("SettingOut1").Value
        End Get
        Set(value As Double)
            Item("SettingOut1").Value = value
        End Set
    End Property
    Public Property SettingOut2 As Double
        Get
            Return Item("SettingOut2").Value
        End Get
        Set(value As Double)
            Item("SettingOut2").Value = value
        End Set
    End Property
    Public Property SettingOut3 As Double
        Get
            Return Item("SettingOut3").Value
        End Get
        Set(value As Double)
            Item("SettingOut3").Value = value
        End Set
    End Property
    Public Property SettingOut4 As Double
        Get
            Return Item("SettingOut4").Value
        End Get
        Set(value As Double)
            Item("SettingOut4").Value = value
        End Set
    End Property
    Public Property CantileverPosition As String
        Get
            Return Item("CantileverPosition").Value
        End Get
        Set(value As String)
            Item("CantileverPosition").Value = value
        End Set
    End Property
    Public Property CantileverOffset As Double
        Get
            Return Item("CantileverOffset").Value
        End Get
        Set(value As Double)
            Item("CantileverOffset").Value = value
        End Set
    End Property
#End Region

#Region "Derived state"
    Public ReadOnly Property NumberOfPurlins As Integer
        Get
            Return Purlins.Count
        End Get
    End Property
    Public ReadOnly Property NumberOfLowerEbCleats As Integer
        Get
            Return LowerEavesBraceCleats.Count
        End Get
    End Property
    Public ReadOnly Property NumberOfUpperEbCleats As Integer
        Get
            Return UpperEavesBraceCleats.Count
        End Get
    End Property
    Public ReadOnly Property IsEavesBeam As Boolean
        Get
            Return EavesBeam IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property IsRidgeEavesBeam As Boolean
        Get
            Return RidgeEavesBeam IsNot Nothing
        End Get
    End Property
    ''' <summary>A cantilever roof: its restraint row sits CantileverOffset from the stub end chosen by CantileverPosition.</summary>
    Public ReadOnly Property IsCantilever As Boolean
        Get
            Return RoofCondition = "Cantilever"
        End Get
    End Property
    ' Without the rafters the stub side cannot be told from the model: both ends may carry the stub.
    Public ReadOnly Property IsCantileverLeftStub As Boolean
        Get
            Return IsCantilever
        End Get
    End Property
    Public ReadOnly Property IsCantileverRightStub As Boolean
        Get
            Return IsCantilever
        End Get
    End Property
#End Region

    ''' <summary>Picks the purlins (two or more, of one section unless mixed sections are allowed), the eaves beam and
    ''' the ridge beam (each optional) and, when asked, the existing eaves-brace cleats beside each; keeps them as the
    ''' joint's input objects. Picked cleats also fix the setting-outs, so the system becomes user defined.</summary>
    Public Overrides Sub Query(ByVal pAstUI As AstUI)
        MyBase.Query(pAstUI)
        Dim picked As New AstObjectsArr, lower As New AstObjectsArr, upper As New AstObjectsArr
        Dim eaves As IBeam = Nothing, ridge As IBeam = Nothing, beamEnd As eBeamEnd
        SelectMultipleObjects(pAstUI, eClassType.classTypeStraightBeam, picked, Enumerations.Prompts.SelectPurlins, True)
        Dim mixed As Boolean = False
        For Each b As IBeam In picked
            If b.getProfType().getSectionName() <> CType(picked(0), IBeam).getProfType().getSectionName() Then mixed = True
        Next
        If picked.Count < 2 OrElse (mixed AndAlso Not AllowSelectingMixedSections) Then
            Throw New CancelRuleException(DatabaseUtilities.GetGUIString(Enumerations.Prompts.PurlinsOfOneSection))
        End If
        SelectSingleBeamWihtEnd(pAstUI, eClassType.classTypeStraightBeam, eaves, beamEnd, Enumerations.Prompts.SelectEavesBeam, False)
        SelectSingleBeamWihtEnd(pAstUI, eClassType.classTypeStraightBeam, ridge, beamEnd, Enumerations.Prompts.SelectRidgeBeam, False)
        If eaves IsNot Nothing AndAlso IsLowerEavesStiffenerSelectionRequired Then SelectCleats(pAstUI, lower, Enumerations.Prompts.SelectEavesCleats)
        If ridge IsNot Nothing AndAlso IsUpperEavesStiffenerSelectionRequired Then SelectCleats(pAstUI, upper, Enumerations.Prompts.SelectRidgeCleats)
        Dim input As New AstObjectsArr
        For Each objects As IEnumerable In New IEnumerable() {picked, New AstObject() {eaves, ridge}, lower, upper}
            For Each o As AstObject In objects
                If o IsNot Nothing Then input.Add(o)
            Next
        Next
        ThisJoint.InputObjects = input
        Item("InputLayout").Value = String.Join(",", picked.Count, If(eaves Is Nothing, 0, 1), If(ridge Is Nothing, 0, 1), lower.Count, upper.Count)
        If lower.Count + upper.Count > 0 Then RoofSystemType = "UserDefined"
    End Sub

    ''' <summary>Picks cleats, keeping those of an eaves-brace cleat section.</summary>
    Private Sub SelectCleats(pAstUI As AstUI, cleats As AstObjectsArr, prompt As Integer)
        Dim picked As New AstObjectsArr
        SelectMultipleObjects(pAstUI, eClassType.classTypeStraightBeam, picked, prompt, False)
        For Each o As IBeam In picked
            For Each section As String In m_EavesBraceCleats
                If String.Equals(section, o.getProfType().getSectionName(), StringComparison.OrdinalIgnoreCase) Then
                    cleats.Add(o)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>Derives the rule's state from the input objects and the settings (the host rebuilds without Query).</summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        Dim counts As String() = CStr(Item("InputLayout").Value).Split(","c)
        Dim n(counts.Length - 1) As Integer
        For i As Integer = 0 To counts.Length - 1
            n(i) = CInt(counts(i))
        Next
        Dim inp As New List(Of StraightBeam)
        For Each b As StraightBeam In ThisJoint.InputObjects
            inp.Add(b)
        Next
        Purlins.Clear()
        LowerEavesBraceCleats.Clear()
        UpperEavesBraceCleats.Clear()
        Dim heights As New List(Of Double)
        For i As Integer = 0 To inp.Count - 1
            If i < n(0) Then
                Purlins.Add(inp(i))
                heights.Add(CrossSectionCentre(inp(i)).z + CrossSectionCentre(inp(i), eBeamEnd.beamEnd).z)
            ElseIf i >= n(0) + n(1) + n(2) + n(3) Then
                UpperEavesBraceCleats.Add(inp(i))
            ElseIf i >= n(0) + n(1) + n(2) Then
                LowerEavesBraceCleats.Add(inp(i))
            End If
        Next
        ' Eaves to ridge: rising height (the pick order where the roof is flat).
        SortByKeys(Purlins, heights)
        EavesBeam = If(n(1) > 0, inp(n(0)), Nothing)
        RidgeEavesBeam = If(n(2) > 0, inp(n(0) + n(1)), Nothing)

        Dim first As StraightBeam = Purlins(0), prof As ProfType = first.getProfType()
        Dim x As Vector3d = first.EndPoint.Subtract(first.StartPoint), y As Vector3d = CrossSectionCentre(Purlins(NumberOfPurlins - 1)).Subtract(CrossSectionCentre(first))
        x.Normalize()
        Dim along As Vector3d = ConstructVector3d(x.x, x.y, x.z)
        along.Multiply(y.DotProduct(x))
        y = ConstructVector3d(y.x - along.x, y.y - along.y, y.z - along.z)
        y.Normalize()
        Dim origin As Point3d = first.StartPoint, z As Vector3d = x.CrossProduct(y)
        If z.z < 0 Then
            x.Multiply(-1)
            z.Multiply(-1)
            origin = first.EndPoint
        End If
        Dim down As Vector3d = ConstructVector3d(z.x, z.y, z.z)
        down.Multiply(-prof.getGeometricalData(eProfCommonData.profDepth) / 2)
        origin.Add(down)
        SystemCS = New CS3d With {.Origin = origin, .XAxis = x, .YAxis = y, .ZAxis = z}
        ' Row by row along the bay, as the setting-outs are.
        For Each cleats As List(Of StraightBeam) In {LowerEavesBraceCleats, UpperEavesBraceCleats}
            Dim positions As New List(Of Double)
            For Each c As StraightBeam In cleats
                positions.Add(c.getSysCSMid().Origin.Subtract(SystemCS.Origin).DotProduct(SystemCS.XAxis))
            Next
            SortByKeys(cleats, positions)
        Next
        RoofSlope = Math.Asin(Math.Min(1, Math.Abs(y.z))) * 180 / Math.PI
        RoofBaySpan = first.StartPoint.DistanceTo(first.EndPoint)

        PurlinData = MemberSectionData.ForSection(prof)
        ' Hot-rolled: a ridge beam that is not one of the cold-rolled sections of the accessory tables.
        Dim accessories As New DSCODBCCOMLib.OdbcTable
        accessories.SetCurrent("UK_SPT_CR_Accessories")
        IsRidgeHotRolled = IsRidgeEavesBeam AndAlso accessories.SetCurrentKey(RidgeEavesBeam.getProfType().getSectionName()) < 0

        If IsCantilever Then
            SettingOut1 = If(CantileverPosition = "Right", RoofBaySpan - CantileverOffset, CantileverOffset)
            SettingOut2 = RoofBaySpan - SettingOut1
            SettingOut3 = 0
            SettingOut4 = 0
        ElseIf RoofSystemType = "MidSpan" Then
            SettingOut1 = RoofBaySpan / 2
            SettingOut2 = RoofBaySpan / 2
            SettingOut3 = 0
            SettingOut4 = 0
        End If
        m_SettingOut = New Double(3) {}
        m_StrutFixingBolts = New Bolt(3, NumberOfPurlins) {}

        m_EavesBoltsRole = ConstructRole("EavesBolts")
        m_EavesStiffBoltsRole = ConstructRole("EavesStiffenerBolts")
        m_StrutBoltsRole = ConstructRole("StrutBolts")
        m_DiagonalBraceBoltsRole = ConstructRole("DiagonalBraceBolts")
        m_WeldRole = ConstructRole("Weld")
        For Each r As Role In {m_EavesBoltsRole, m_EavesStiffBoltsRole, m_StrutBoltsRole, m_DiagonalBraceBoltsRole}
            EnableBoltAttributes(r)
        Next

        BoltType = Item("BoltType").Value
        BoltGrade = Item("BoltGrade").Value
        BoltAssembly = Item("BoltAssembly").Value
        WeldText = Item("WeldText").Value
        WeldContinuous = Item("WeldContinuous").Value
        WeldSingleLength = Item("WeldSingleLength").Value
        UpperWeldType = Item("UpperWeldType").Value
        UpperWeldShape = Item("UpperWeldShape").Value
        UpperWeldPreparation = Item("UpperWeldPreparation").Value
        UpperWeldSize = Item("UpperWeldSize").Value
        LowerWeldType = Item("LowerWeldType").Value
        LowerWeldShape = Item("LowerWeldShape").Value
        LowerWeldPreparation = Item("LowerWeldPreparation").Value
        LowerWeldSize = Item("LowerWeldSize").Value
        LowerWeldUpperDist = Item("LowerWeldUpperDist").Value
    End Sub

    ''' <summary>Lets beams made with this role carry the rule's attributes (material, coating, name, ...).</summary>
    Public Shared Sub EnableBeamAttributes(role As Role)
        role.Attribute(BeamAttributesCode) = True
    End Sub

    ''' <summary>Lets bolts made with this role carry the rule's attributes (grade, type, assembly).</summary>
    Public Shared Sub EnableBoltAttributes(role As Role)
        role.Attribute(BoltAttributesCode) = True
    End Sub

    ''' <summary>Fills data with the strut, cleat and bolt data of a strut section.</summary>
    Public Shared Sub GetStrutData(sectionName As String, data As ColdRolledStrut)
        FillFromTable(data, "UK_SPT_CR_Accessories_Struts", sectionName)
    End Sub

    ''' <summary>Fills data with the eaves brace data of a variant ("Standard", "Standard_1", ...).</summary>
    Public Shared Sub GetEavesBraceData(ByRef data As EavesBrace, variantName As String)
        If data Is Nothing Then data = New EavesBrace
        FillFromTable(data, "UK_SPT_CR_Accessories_EavesBrace", variantName)
    End Sub
End Class
