' Exposes a COM-visible steel-detailing component that extends SideAntiSagBase2 and supplies its
' named settings and their defaults. The constructor sets identity and table names, then calls
' SupplyProperties, which adds this class's entries to JointProperties after the base class has
' added its own. Every typed property reads or writes one of those entries through the Me(name)
' indexer, so the names in SupplyProperties and in the accessors have to match exactly. Boolean
' options are stored as the integers 1 and 0, except SideDiagonalBraceTopFixingEqualBothSides,
' which is stored as a real Boolean. Properties that cover several part kinds follow a fixed set
' of name suffixes.
<ComClass(TalvedexSideRailAntiSag.ClassId, TalvedexSideRailAntiSag.InterfaceId, TalvedexSideRailAntiSag.EventsId)> _
Partial Public Class TalvedexSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2


    ''' <summary>
    ''' These three GUIDs are passed to the ComClass attribute as the class, interface and events
    ''' identities. Changing any of them gives the type a new COM identity, so clients registered
    ''' against the old values stop binding to it.
    ''' </summary>
    Public Const ClassId As String = "429249aa-909e-431d-819b-a7b2f8e57125"
    Public Const InterfaceId As String = "99a54d68-25a5-425e-a5de-899440a699e0"
    Public Const EventsId As String = "4e66b0fd-dfe9-44de-a693-b5c298cf913b"

    ''' <summary>
    ''' Role handles from the automation library, one field per part kind. Their names match the
    ''' property groups registered below: bolts, diagonal brace, cleats, welds, SRS, HCS and packing
    ''' plate.
    ''' </summary>
    Private m_BoltsRole As AstSTEELAUTOMATIONLib.Role
    Private m_DiagonalBraceRole As AstSTEELAUTOMATIONLib.Role
    Private m_EavesStiffenerCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_EavesBraceCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_WeldsRole As AstSTEELAUTOMATIONLib.Role
    Private m_StrutEndCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_SRSRole As AstSTEELAUTOMATIONLib.Role
    Private m_HCSRole As AstSTEELAUTOMATIONLib.Role
    Private m_PackingPlateRole As AstSTEELAUTOMATIONLib.Role

    ''' <summary>
    ''' The main strut description and an alternative one, both of type ColdRolledStrut.
    ''' </summary>
    Private m_StrutData As ASBaseLibrary.ColdRolledStrut
    Private m_AltStrutData As ASBaseLibrary.ColdRolledStrut
    ''' <summary>
    ''' Holds the diagonal brace description used for the brace parts whose settings are registered
    ''' below.
    ''' </summary>
    Private m_DiagonalBrace As ASBaseLibrary.DiagonalBrace
    ''' <summary>
    ''' Collection of automation objects for the eaves brace cleats.
    ''' </summary>
    Private m_EavesBraceCleats As AstSTEELAUTOMATIONLib.AstObjectsArr


    ''' <summary>
    ''' Sets the component's identity values and then registers its settings. ApplicationPrompt is a
    ''' numeric identifier taken as it stands.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Version = 6
        ManufacturerName = "Talvedex"
        DefaultsTableName = "UK2_DFT_TalvedexCRAccessories"
        TemplateTableName = "UK2_TPT_TalvedexSideAntiSag"
        ApplicationPrompt = 83966
        ' This call comes last, after the table names are set. Every accessor below looks up an
        ' entry by name, so the entries must be registered before any accessor is used.
        SupplyProperties()

    End Sub

    ''' <summary>
    ''' Calls the base implementation first so the inherited entries exist. It then adds this
    ''' class's entries to the same JointProperties collection.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()

        ' Each Add passes a name, a default value and a persistency kind, followed by a number,
        ' Nothing and two flags. The defaults set here are what the accessors return until
        ' something else is stored.
        With JointProperties

            'Joint Property Options
            .Add("SideRailRestraintType", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            ' SideRailRestraintType and SideRailFlushWeb are strings that default to empty. Their
            ' accessors return "" until a value is assigned.
            .Add("SideRailFlushWeb", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            ' The default 1 is the stored form of True. The Boolean wrapper further down compares
            ' the stored value against 1.
            .Add("UseTurnedSRS", 1, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            .Add("VerticalRailFixingFace", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            .Add("SwapFirstType", 0, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            .Add("EavesHangerStrut", 1, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            .Add("EavesBraceCleat", 1, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            .Add("CounterSunkBolts", 1, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            ' EavesBraceCleatChangeHand and IsCSection are the only options in this block whose
            ' two trailing flags are both False.
            .Add("EavesBraceCleatChangeHand", 0, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, False, False)
            .Add("DiagonalBraceUseDesingRule", 1, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            .Add("DiagonalBraceRailLevels", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, True)
            ' The left and right top-fixing and bolt-position entries pass 5 in the fourth
            ' argument, and the equal-both-sides entry passes 6. Every other entry passes 1.
            .Add("SideDiagonalBraceTopFixingLeft", "RailCleatStandard", ASBaseLibrary.ePersistency.JointProperty, 5, Nothing, True, True)
            .Add("SideDiagonalBraceBoltPositionXLeft", 33.0, ASBaseLibrary.ePersistency.JointProperty, 5, Nothing, True, True)
            ' This is stored as a Boolean False, not 0. That is why its accessor converts with
            ' CBool instead of comparing against 1.
            .Add("SideDiagonalBraceTopFixingEqualBothSides", False, ASBaseLibrary.ePersistency.JointProperty, 6, Nothing, True, True)
            .Add("SideDiagonalBraceTopFixingRight", "RailCleatStandard", ASBaseLibrary.ePersistency.JointProperty, 5, Nothing, True, True)
            .Add("SideDiagonalBraceBoltPositionXRight", 33.0, ASBaseLibrary.ePersistency.JointProperty, 5, Nothing, True, True)
            ' From here to the end of the list, every entry passes False as the final flag.
            .Add("MinAngleOfDiagonalBrace", 0.0, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("MaxAngleOfDiagonalBrace", 0.0, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("LotOrPhase", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("IsCSection", 0, ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, False, False)

            ' SRS Specific
            .Add("SRSMaterial", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("SRSCoating", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("SRSName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("SRSCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("SRSModelRoleName", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("SRSPrefix", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("SRSOthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            'PJR Specific
            .Add("PJRMaterial", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PJRCoating", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PJRName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PJRCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PJRModelRoleName", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("PJRPrefix", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PJROthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            'HCS Specific
            .Add("HCSMaterial", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("HCSCoating", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("HCSName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("HCSCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("HCSModelRoleName", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("HCSPrefix", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("HCSOthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)


            ' The RCR group uses the same seven suffixes and the same persistency split as the
            ' SRS, PJR and HCS groups.
            .Add("RCRMaterial", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("RCRCoating", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("RCRName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("RCRCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("RCRModelRoleName", "", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("RCRPrefix", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("RCROthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)


            ' The cleat and packing-plate groups register no Prefix entry. They default to
            ' ColdRolled and Galvanised instead of empty strings.
            .Add("EavesStiffenerCleatMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesStiffenerCleatCoating", "Galvanised", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesStiffenerCleatName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesStiffenerCleatCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesStiffenerCleatModelRoleName", "Cold_Rolled_Acc", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("EavesStiffenerCleatOthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            .Add("EavesBraceCleatMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesBraceCleatCoating", "Galvanised", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesBraceCleatName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesBraceCleatCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("EavesBraceCleatModelRoleName", "Cold_Rolled_Acc", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("EavesBraceCleatOthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            .Add("PackingPlateMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PackingPlateCoating", "Galvanised", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PackingPlateName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("PackingPlateCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            ' The packing plate defaults to the Cold_Rolled_Strut role, while the cleat groups
            ' default to Cold_Rolled_Acc.
            .Add("PackingPlateModelRoleName", "Cold_Rolled_Strut", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("PackingPlateOthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            .Add("StrutEndCleatMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("StrutEndCleatCoating", "Galvanised", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("StrutEndCleatName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("StrutEndCleatCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)
            .Add("StrutEndCleatOthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)


            .Add("DiagonalBraceMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("DiagonalBraceCoating", "Galvanised", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("DiagonalBraceName", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("DiagonalBraceCommodity", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            ' Of the accessory groups, only the diagonal brace has a non-empty prefix default,
            ' "SG".
            .Add("DiagonalBraceModelRoleName", "Cold_Rolled_Tie", ASBaseLibrary.ePersistency.JointProperty, 1, Nothing, True, False)

            .Add("DiagonalBracePrefix", "SG", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("DiagonalBraceOthers", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            'Welds,Bolts
            .Add("BoltsType", "SET", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("BoltsGrade", "8.8", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("BoltsAssembly", "Standard", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("BoltsCoating", "BZP", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("BoltsModelRoleName", "Bolt", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            ' The upper and lower weld sets share the same type, surface, preparation and size
            ' defaults. Only the lower set adds a distance from the upper weld.
            .Add("UpperWeldType", 9, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("UpperWeldSurfaceShape", 0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("UpperWeldPreparation", 0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("UpperWeldSize", 6.0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            .Add("LowerWeldType", 9, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("LowerWeldSurfaceShape", 0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("LowerWeldPreparation", 0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("LowerWeldSize", 6.0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("LowerWeldDistanceFromUpper", 0.1, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

            ' These weld settings apply to the weld as a whole, not to the upper or lower side.
            .Add("WeldLocation", "Shop", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("WeldSingleLength", 0.0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("WeldContinuous", 0, ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)
            .Add("WeldText", "", ASBaseLibrary.ePersistency.ModelsTable, 1, Nothing, True, False)

        End With
    End Sub

    ''' <summary>
    ''' Maps the stored integer to a Boolean. Only a stored 1 reads as True, so a stored 2, for
    ''' example, reads as False. The setter only ever writes 1 or 0, so values written through it
    ''' round-trip exactly.
    ''' </summary>
    Public Property IsCSection() As Boolean
        Get
            If Me("IsCSection").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("IsCSection").Value = 1
            Else
                Me("IsCSection").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Converts the stored value with CStr, so a new instance returns the registered default "".
    ''' </summary>
    Public Property SideRailRestraintType() As String
        Get
            Return CStr(Me("SideRailRestraintType").Value)
        End Get
        Set(ByVal value As String)
            Me("SideRailRestraintType").Value = value
        End Set
    End Property

    Public Property SideRailFlushWeb() As String
        Get
            Return CStr(Me("SideRailFlushWeb").Value)
        End Get
        Set(ByVal value As String)
            Me("SideRailFlushWeb").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The registered default is 1, so this reads True on a new instance unless the value is
    ''' changed.
    ''' </summary>
    Public Property UseTurnedSRS() As Boolean
        Get
            If Me("UseTurnedSRS").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("UseTurnedSRS").Value = 1
            Else
                Me("UseTurnedSRS").Value = 0
            End If
        End Set
    End Property

    Public Property VerticalRailFixingFace() As String
        Get
            Return CStr(Me("VerticalRailFixingFace").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailFixingFace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The registered default is 0, so this reads False until it is set.
    ''' </summary>
    Public Property SwapFirstType() As Boolean
        Get
            If Me("SwapFirstType").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("SwapFirstType").Value = 1
            Else
                Me("SwapFirstType").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1, so a new instance reports True. It uses the same 1/0 encoding as the other
    ''' integer-backed flags.
    ''' </summary>
    Public Property EavesHangerStrut() As Boolean
        Get
            If Me("EavesHangerStrut").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("EavesHangerStrut").Value = 1
            Else
                Me("EavesHangerStrut").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1, so countersunk bolts read as enabled on a new instance.
    ''' </summary>
    Public Property CounterSunkBolts() As Boolean
        Get
            If Me("CounterSunkBolts").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("CounterSunkBolts").Value = 1
            Else
                Me("CounterSunkBolts").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1, so this reads True until it is cleared.
    ''' </summary>
    Public Property EavesBraceCleat() As Boolean
        Get
            If Me("EavesBraceCleat").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("EavesBraceCleat").Value = 1
            Else
                Me("EavesBraceCleat").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0. Its entry is registered with both trailing flags False, like IsCSection.
    ''' </summary>
    Public Property EavesBraceCleatChangeHand() As Boolean
        Get
            If Me("EavesBraceCleatChangeHand").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("EavesBraceCleatChangeHand").Value = 1
            Else
                Me("EavesBraceCleatChangeHand").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property name spells the word the same way as the registered key. Renaming either one
    ''' without the other breaks the lookup.
    ''' </summary>
    Public Property DiagonalBraceUseDesingRule() As Boolean
        Get
            If Me("DiagonalBraceUseDesingRule").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("DiagonalBraceUseDesingRule").Value = 1
            Else
                Me("DiagonalBraceUseDesingRule").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to an empty string.
    ''' </summary>
    Public Property DiagonalBraceRailLevels() As String
        Get
            Return CStr(Me("DiagonalBraceRailLevels").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceRailLevels").Value = value
        End Set
    End Property

    Public Property SideDiagonalBraceTopFixingLeft() As String
        Get
            Return CStr(Me("SideDiagonalBraceTopFixingLeft").Value)
        End Get
        Set(ByVal value As String)
            Me("SideDiagonalBraceTopFixingLeft").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Converts the stored value with CDbl, so it returns 33.0 until changed. A stored text that is
    ''' not numeric makes CDbl throw InvalidCastException.
    ''' </summary>
    Public Property SideDiagonalBraceBoltPositionXLeft() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceBoltPositionXLeft").Value)
        End Get
        Set(ByVal value As Double)
            Me("SideDiagonalBraceBoltPositionXLeft").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the 1/0 flags, this converts with CBool, so any non-zero stored number reads True.
    ''' The setter stores the Boolean value itself.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingEqualBothSides() As Boolean
        Get
            Return CBool(Me("SideDiagonalBraceTopFixingEqualBothSides").Value)
        End Get
        Set(ByVal value As Boolean)
            Me("SideDiagonalBraceTopFixingEqualBothSides").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to "RailCleatStandard", the same as the left side.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingRight() As String
        Get
            Return CStr(Me("SideDiagonalBraceTopFixingRight").Value)
        End Get
        Set(ByVal value As String)
            Me("SideDiagonalBraceTopFixingRight").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 33.0, the same as the left bolt position, and uses the same CDbl conversion.
    ''' </summary>
    Public Property SideDiagonalBraceBoltPositionXRight() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceBoltPositionXRight").Value)
        End Get
        Set(ByVal value As Double)
            Me("SideDiagonalBraceBoltPositionXRight").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Both angle limits default to 0.0. Any check that relies on them only has meaning once real
    ''' values have been assigned.
    ''' </summary>
    Public Property MinAngleOfDiagonalBrace() As Double
        Get
            Return CDbl(Me("MinAngleOfDiagonalBrace").Value)
        End Get
        Set(ByVal value As Double)
            Me("MinAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    Public Property MaxAngleOfDiagonalBrace() As Double
        Get
            Return CDbl(Me("MaxAngleOfDiagonalBrace").Value)
        End Get
        Set(ByVal value As Double)
            Me("MaxAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to an empty string.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            Return CStr(Me("LotOrPhase").Value)
        End Get
        Set(ByVal value As String)
            Me("LotOrPhase").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The SRS accessors each wrap one models-table entry registered under the same name. They all
    ''' start empty.
    ''' </summary>
    Public Property SRSMaterial() As String
        Get
            Return CStr(Me("SRSMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSMaterial").Value = value
        End Set
    End Property

    Public Property SRSCoating() As String
        Get
            Return CStr(Me("SRSCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSCoating").Value = value
        End Set
    End Property

    Public Property SRSName() As String
        Get
            Return CStr(Me("SRSName").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSName").Value = value
        End Set
    End Property

    Public Property SRSCommodity() As String
        Get
            Return CStr(Me("SRSCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSCommodity").Value = value
        End Set
    End Property

    Public Property SRSPrefix() As String
        Get
            Return CStr(Me("SRSPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property is called SRSRoleName, but it reads and writes the entry registered as
    ''' SRSModelRoleName. Code that uses the indexer directly must use the longer key.
    ''' </summary>
    Public Property SRSRoleName() As String
        Get
            Return CStr(Me("SRSModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSModelRoleName").Value = value
        End Set
    End Property

    Public Property SRSOthers() As String
        Get
            Return CStr(Me("SRSOthers").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The PJR accessors mirror the SRS group one for one and return "" until set.
    ''' </summary>
    Public Property PJRMaterial() As String
        Get
            Return CStr(Me("PJRMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("PJRMaterial").Value = value
        End Set
    End Property

    Public Property PJRCoating() As String
        Get
            Return CStr(Me("PJRCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("PJRCoating").Value = value
        End Set
    End Property

    Public Property PJRName() As String
        Get
            Return CStr(Me("PJRName").Value)
        End Get
        Set(ByVal value As String)
            Me("PJRName").Value = value
        End Set
    End Property

    Public Property PJRCommodity() As String
        Get
            Return CStr(Me("PJRCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("PJRCommodity").Value = value
        End Set
    End Property

    Public Property PJRPrefix() As String
        Get
            Return CStr(Me("PJRPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("PJRPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by the PJRModelRoleName entry, which is a joint property, not a models-table entry.
    ''' </summary>
    Public Property PJRRoleName() As String
        Get
            Return CStr(Me("PJRModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("PJRModelRoleName").Value = value
        End Set
    End Property

    Public Property PJROthers() As String
        Get
            Return CStr(Me("PJROthers").Value)
        End Get
        Set(ByVal value As String)
            Me("PJROthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The HCS accessors follow the same pattern as the SRS and PJR groups.
    ''' </summary>
    Public Property HCSMaterial() As String
        Get
            Return CStr(Me("HCSMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("HCSMaterial").Value = value
        End Set
    End Property

    Public Property HCSCoating() As String
        Get
            Return CStr(Me("HCSCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("HCSCoating").Value = value
        End Set
    End Property

    Public Property HCSName() As String
        Get
            Return CStr(Me("HCSName").Value)
        End Get
        Set(ByVal value As String)
            Me("HCSName").Value = value
        End Set
    End Property

    Public Property HCSCommodity() As String
        Get
            Return CStr(Me("HCSCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("HCSCommodity").Value = value
        End Set
    End Property

    Public Property HCSPrefix() As String
        Get
            Return CStr(Me("HCSPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("HCSPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the HCSModelRoleName key, so the property name and the registered key
    ''' differ here too.
    ''' </summary>
    Public Property HCSRoleName() As String
        Get
            Return CStr(Me("HCSModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("HCSModelRoleName").Value = value
        End Set
    End Property

End Class
