' Defines a COM-visible joint type, built only when TARGET_DB is "UK", that holds the settings for
' a vertical rail fixed at a column. The constructor sets the inherited version, manufacturer
' name, defaults and template table names and prompt, then calls SupplyProperties to register
' every named entry in JointProperties with its default value and persistency. Each typed property
' reads or writes one of those entries by its string key, so the registered keys and the accessor
' keys must match. Boolean settings are stored as 1 or 0. GetFeatureName and Query answer the base
' class's calls.
#If TARGET_DB = "UK" Then
Imports AstSTEELAUTOMATIONLib
Imports DSCPROFILESACCESSCOMLib
Imports DSCODBCCOMLib
Imports System.Runtime.InteropServices
Imports ASBaseLibrary

<ComClass(TalvedexVRatColumn.ClassId, TalvedexVRatColumn.InterfaceId, TalvedexVRatColumn.EventsId)>
Partial Public Class TalvedexVRatColumn
    Inherits VCRAtColumnBase1


    ''' <summary>
    ''' Role objects from AstSTEELAUTOMATIONLib, one field per kind of item its name refers to. They
    ''' are instance fields, not JointProperties entries, so SupplyProperties neither registers them
    ''' nor gives them defaults or persistency.
    ''' </summary>
    Private m_PJRRole As AstSTEELAUTOMATIONLib.Role
    Private m_HCSRole As AstSTEELAUTOMATIONLib.Role
    Private m_FinPlateRole As AstSTEELAUTOMATIONLib.Role
    Private m_BoltsRole As AstSTEELAUTOMATIONLib.Role
    Private m_LeftStrutEndCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_RightStrutEndCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_WeldsRole As AstSTEELAUTOMATIONLib.Role
    Private m_FinPlateWeldsRole As AstSTEELAUTOMATIONLib.Role
    ''' <summary>
    ''' ColdRolledStrut values for the strut and the eaves hanger. Like the Role fields, they live
    ''' on the instance rather than in the JointProperties collection that the typed properties use.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_EavesHangerData As ColdRolledStrut

    'Class Id identifies the class in any version of the class, used GUID generator
    Public Const ClassId As String = "0fd97d79-ccdc-42cb-b5f9-2b83ded71eac"

    'Interface Id identifies the default interface
    Public Const InterfaceId As String = "3da38da4-c5aa-48e8-9239-09fce308c3e4"

    'The EventsId identifies the event interface
    Public Const EventsId As String = "1761c6e3-f25a-47ed-a867-2a7f64da1005"

    Sub New()
        ' Assigns the inherited Version and manufacturer-name members before any properties exist.
        ' The table names and prompt that follow are also set before SupplyProperties runs.
        Version = 3
        m_ManufacturerName = "Talvedex"
        'Specific fields for TPL queries
        DefaultsTableName = "UK2_DFT_TalvedexCRAccessories"
        ' initialise properties and thereby templates
        TemplateTableName = "UK2_TPT_TalvedexCRVerticalRailatColumn"
        'Label to load the form with
        ApplicationPrompt = 83976
        ' Runs last, after the table names and prompt are set. Every typed property below indexes
        ' JointProperties by a key that this call registers, so the registration has to happen
        ' while the object is being built, before any accessor is used.
        SupplyProperties()
    End Sub

    ''' <summary>
    ''' Stored as an integer flag under "IsCSection", registered with default 0, so a new joint
    ''' reads False. The getter tests for exactly 1: a stored 1 gives True, and 0 or any other
    ''' number, such as 2, gives False. The setter writes only 1 or 0, so a value set through this
    ''' property reads back unchanged.
    ''' </summary>
    Public Property IsCSection As Boolean
        Get
            If JointProperties("IsCSection").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If (value) Then
                JointProperties("IsCSection").Value = 1
            Else
                JointProperties("IsCSection").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain string pass-through with default "". It is registered with flags True, False, while
    ''' most rail settings use True, True, so it is not handled the same way as those settings.
    ''' </summary>
    Public Property LotOrPhase As String
        Get
            Return JointProperties("LotOrPhase").Value
        End Get
        Set(value As String)
            JointProperties("LotOrPhase").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The public name is shortened but the stored key is the full "VerticalRailatColumnFixingFace"
    ''' registered in SupplyProperties. Renaming either side breaks the lookup unless the other side
    ''' changes with it. The same applies to every VRatColumn property below.
    ''' </summary>
    Public Property VRatColumnFixingFace As String
        Get
            Return JointProperties("VerticalRailatColumnFixingFace").Value
        End Get
        Set(value As String)
            JointProperties("VerticalRailatColumnFixingFace").Value = value
        End Set
    End Property

    Public Property VRatColumnFixingMethod As String
        Get
            Return JointProperties("VerticalRailatColumnFixingMethod").Value
        End Get
        Set(value As String)
            JointProperties("VerticalRailatColumnFixingMethod").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Same 1/0 scheme as IsCSection, under the key "VerticalRailatColumnChangeHanding" with
    ''' default 0. A new joint therefore reads False, and only a stored 1 reads as True.
    ''' </summary>
    Public Property VRatColumnChangeHanding As Boolean
        Get
            If JointProperties("VerticalRailatColumnChangeHanding").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value Then
                JointProperties("VerticalRailatColumnChangeHanding").Value = 1
            Else
                JointProperties("VerticalRailatColumnChangeHanding").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Numeric rail settings are stored under their full key with a registered default of 0.0. The
    ''' getter returns whatever JointProperties holds, and the setter writes the Double straight
    ''' back without range checks.
    ''' </summary>
    Public Property VRatColumnOffset As Double
        Get
            Return JointProperties("VerticalRailatColumnOffset").Value
        End Get
        Set(value As Double)
            JointProperties("VerticalRailatColumnOffset").Value = value
        End Set
    End Property

    Public Property VRatColumnPlateThickness As Double
        Get
            Return JointProperties("VerticalRailatColumnPlateThickness").Value
        End Get
        Set(value As Double)
            JointProperties("VerticalRailatColumnPlateThickness").Value = value
        End Set
    End Property

    Public Property VRatColumnPlateWidth As Double
        Get
            Return JointProperties("VerticalRailatColumnPlateWidth").Value
        End Get
        Set(value As Double)
            JointProperties("VerticalRailatColumnPlateWidth").Value = value
        End Set
    End Property

    Public Property VRatColumnPlateEndDistance As Double
        Get
            Return JointProperties("VerticalRailatColumnPlateEndDistance").Value
        End Get
        Set(value As Double)
            JointProperties("VerticalRailatColumnPlateEndDistance").Value = value
        End Set
    End Property

    Public Property VRatColumnGap As Double
        Get
            Return JointProperties("VerticalRailatColumnGap").Value
        End Get
        Set(value As Double)
            JointProperties("VerticalRailatColumnGap").Value = value
        End Set
    End Property

    Public Property VRatColumnEndDistance As Double
        Get
            Return JointProperties("VerticalRailatColumnEndDistance").Value
        End Get
        Set(value As Double)
            JointProperties("VerticalRailatColumnEndDistance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The fin plate weld values are Primary entries registered with flags True, True, unlike the
    ''' general Upper/Lower weld settings further down, which are Auxiliary entries with True,
    ''' False.
    ''' </summary>
    Public Property FinPlateWeldSize As Double
        Get
            Return JointProperties("FinPlateWeldSize").Value
        End Get
        Set(value As Double)
            JointProperties("FinPlateWeldSize").Value = value
        End Set
    End Property

    Public Property FinPlateLowerWeldDistanceFromUpper As Double
        Get
            Return JointProperties("FinPlateLowerWeldDistanceFromUpper").Value
        End Get
        Set(value As Double)
            JointProperties("FinPlateLowerWeldDistanceFromUpper").Value = value
        End Set
    End Property

    Public Property FinPlateWeldSingleLength As Double
        Get
            Return JointProperties("FinPlateWeldSingleLength").Value
        End Get
        Set(value As Double)
            JointProperties("FinPlateWeldSingleLength").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer, not as a Boolean wrapper like IsCSection, so values other than 0 and 1
    ''' can be set and read back as they are. The registered default is 0.
    ''' </summary>
    Public Property FinPlateWeldContinuous As Integer
        Get
            Return JointProperties("FinPlateWeldContinuous").Value
        End Get
        Set(value As Integer)
            JointProperties("FinPlateWeldContinuous").Value = value
        End Set
    End Property

    Public Property FinPlateWeldText As String
        Get
            Return JointProperties("FinPlateWeldText").Value
        End Get
        Set(value As String)
            JointProperties("FinPlateWeldText").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The PJR, HCS, FinPlate and StrutEndCleat property groups follow the same pattern: string
    ''' pass-throughs to Auxiliary entries with default "", except where SupplyProperties gives
    ''' another default.
    ''' </summary>
    Public Property PJRMaterial As String
        Get
            Return JointProperties("PJRMaterial").Value
        End Get
        Set(value As String)
            JointProperties("PJRMaterial").Value = value
        End Set
    End Property

    Public Property PJRCoating As String
        Get
            Return JointProperties("PJRCoating").Value
        End Get
        Set(value As String)
            JointProperties("PJRCoating").Value = value
        End Set
    End Property

    Public Property PJRName As String
        Get
            Return JointProperties("PJRName").Value
        End Get
        Set(value As String)
            JointProperties("PJRName").Value = value
        End Set
    End Property

    Public Property PJRCommodity As String
        Get
            Return JointProperties("PJRCommodity").Value
        End Get
        Set(value As String)
            JointProperties("PJRCommodity").Value = value
        End Set
    End Property

    Public Property PJRPrefix As String
        Get
            Return JointProperties("PJRPrefix").Value
        End Get
        Set(value As String)
            JointProperties("PJRPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The public name ends in RoleName, but the key is "PJRModelRoleName". Unlike the other PJR
    ''' entries, that key is registered as Primary rather than Auxiliary.
    ''' </summary>
    Public Property PJRRoleName As String
        Get
            Return JointProperties("PJRModelRoleName").Value
        End Get
        Set(value As String)
            JointProperties("PJRModelRoleName").Value = value
        End Set
    End Property

    Public Property PJROthers As String
        Get
            Return JointProperties("PJROthers").Value
        End Get
        Set(value As String)
            JointProperties("PJROthers").Value = value
        End Set
    End Property

    Public Property HCSMaterial As String
        Get
            Return JointProperties("HCSMaterial").Value
        End Get
        Set(value As String)
            JointProperties("HCSMaterial").Value = value
        End Set
    End Property

    Public Property HCSCoating As String
        Get
            Return JointProperties("HCSCoating").Value
        End Get
        Set(value As String)
            JointProperties("HCSCoating").Value = value
        End Set
    End Property

    Public Property HCSName As String
        Get
            Return JointProperties("HCSName").Value
        End Get
        Set(value As String)
            JointProperties("HCSName").Value = value
        End Set
    End Property

    Public Property HCSCommodity As String
        Get
            Return JointProperties("HCSCommodity").Value
        End Get
        Set(value As String)
            JointProperties("HCSCommodity").Value = value
        End Set
    End Property

    Public Property HCSPrefix As String
        Get
            Return JointProperties("HCSPrefix").Value
        End Get
        Set(value As String)
            JointProperties("HCSPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to "HCSModelRoleName", which is the only HCS entry registered as Primary. The other HCS
    ''' entries are Auxiliary.
    ''' </summary>
    Public Property HCSRoleName As String
        Get
            Return JointProperties("HCSModelRoleName").Value
        End Get
        Set(value As String)
            JointProperties("HCSModelRoleName").Value = value
        End Set
    End Property

    Public Property HCSOthers As String
        Get
            Return JointProperties("HCSOthers").Value
        End Get
        Set(value As String)
            JointProperties("HCSOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Registered default is "ColdRolled". FinPlateCoating defaults to "Galvanised", so a new joint
    ''' reports these values until they are overwritten.
    ''' </summary>
    Public Property FinPlateMaterial As String
        Get
            Return JointProperties("FinPlateMaterial").Value
        End Get
        Set(value As String)
            JointProperties("FinPlateMaterial").Value = value
        End Set
    End Property

    Public Property FinPlateCoating As String
        Get
            Return JointProperties("FinPlateCoating").Value
        End Get
        Set(value As String)
            JointProperties("FinPlateCoating").Value = value
        End Set
    End Property

    Public Property FinPlateName As String
        Get
            Return JointProperties("FinPlateName").Value
        End Get
        Set(value As String)
            JointProperties("FinPlateName").Value = value
        End Set
    End Property

    Public Property FinPlateCommodity As String
        Get
            Return JointProperties("FinPlateCommodity").Value
        End Get
        Set(value As String)
            JointProperties("FinPlateCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to "FinPlateModelRoleName", a Primary entry whose default is "Cold_Rolled_Tie". The
    ''' other FinPlate entries are Auxiliary.
    ''' </summary>
    Public Property FinPlateRoleName As String
        Get
            Return JointProperties("FinPlateModelRoleName").Value
        End Get
        Set(value As String)
            JointProperties("FinPlateModelRoleName").Value = value
        End Set
    End Property

    Public Property FinPlateOthers As String
        Get
            Return JointProperties("FinPlateOthers").Value
        End Get
        Set(value As String)
            JointProperties("FinPlateOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Bolt entries default to "SET", "8.8", "Standard" and "BZP". All five bolt keys, including
    ''' the model role name, are Auxiliary.
    ''' </summary>
    Public Property BoltsType As String
        Get
            Return JointProperties("BoltsType").Value
        End Get
        Set(value As String)
            JointProperties("BoltsType").Value = value
        End Set
    End Property

    Public Property BoltsGrade As String
        Get
            Return JointProperties("BoltsGrade").Value
        End Get
        Set(value As String)
            JointProperties("BoltsGrade").Value = value
        End Set
    End Property

    Public Property BoltsAssembly As String
        Get
            Return JointProperties("BoltsAssembly").Value
        End Get
        Set(value As String)
            JointProperties("BoltsAssembly").Value = value
        End Set
    End Property

    Public Property BoltsCoating As String
        Get
            Return JointProperties("BoltsCoating").Value
        End Get
        Set(value As String)
            JointProperties("BoltsCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the PJR, HCS, FinPlate and StrutEndCleat role names, "BoltsModelRoleName" is
    ''' registered as Auxiliary, and it defaults to "Bolt" rather than "".
    ''' </summary>
    Public Property BoltsModelRoleName As String
        Get
            Return JointProperties("BoltsModelRoleName").Value
        End Get
        Set(value As String)
            JointProperties("BoltsModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Weld type, surface shape and preparation are stored as integers. Both weld types default to
    ''' 9 and both sizes to 6.0, and the setters write the value through without checks.
    ''' </summary>
    Public Property UpperWeldType As Integer
        Get
            Return JointProperties("UpperWeldType").Value
        End Get
        Set(value As Integer)
            JointProperties("UpperWeldType").Value = value
        End Set
    End Property

    Public Property UpperWeldSurfaceShape As Integer
        Get
            Return JointProperties("UpperWeldSurfaceShape").Value
        End Get
        Set(value As Integer)
            JointProperties("UpperWeldSurfaceShape").Value = value
        End Set
    End Property

    Public Property UpperWeldPreparation As Integer
        Get
            Return JointProperties("UpperWeldPreparation").Value
        End Get
        Set(value As Integer)
            JointProperties("UpperWeldPreparation").Value = value
        End Set
    End Property

    Public Property UpperWeldSize As Double
        Get
            Return JointProperties("UpperWeldSize").Value
        End Get
        Set(value As Double)
            JointProperties("UpperWeldSize").Value = value
        End Set
    End Property

    Public Property LowerWeldType As Integer
        Get
            Return JointProperties("LowerWeldType").Value
        End Get
        Set(value As Integer)
            JointProperties("LowerWeldType").Value = value
        End Set
    End Property

    Public Property LowerWeldSurfaceShape As Integer
        Get
            Return JointProperties("LowerWeldSurfaceShape").Value
        End Get
        Set(value As Integer)
            JointProperties("LowerWeldSurfaceShape").Value = value
        End Set
    End Property

    Public Property LowerWeldPreparation As Integer
        Get
            Return JointProperties("LowerWeldPreparation").Value
        End Get
        Set(value As Integer)
            JointProperties("LowerWeldPreparation").Value = value
        End Set
    End Property

    Public Property LowerWeldSize As Double
        Get
            Return JointProperties("LowerWeldSize").Value
        End Get
        Set(value As Double)
            JointProperties("LowerWeldSize").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Registered default is 0.1, while the fin plate counterpart
    ''' FinPlateLowerWeldDistanceFromUpper defaults to 0.0. The two are separate keys and do not
    ''' affect each other.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper As Double
        Get
            Return JointProperties("LowerWeldDistanceFromUpper").Value
        End Get
        Set(value As Double)
            JointProperties("LowerWeldDistanceFromUpper").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Registered default is "Shop". It is a free string, so any text set here is stored as it is.
    ''' </summary>
    Public Property WeldLocation As String
        Get
            Return JointProperties("WeldLocation").Value
        End Get
        Set(value As String)
            JointProperties("WeldLocation").Value = value
        End Set
    End Property

    Public Property WeldSingleLength As Double
        Get
            Return JointProperties("WeldSingleLength").Value
        End Get
        Set(value As Double)
            JointProperties("WeldSingleLength").Value = value
        End Set
    End Property

    Public Property WeldContinuous As Integer
        Get
            Return JointProperties("WeldContinuous").Value
        End Get
        Set(value As Integer)
            JointProperties("WeldContinuous").Value = value
        End Set
    End Property

    Public Property WeldText As String
        Get
            Return JointProperties("WeldText").Value
        End Get
        Set(value As String)
            JointProperties("WeldText").Value = value
        End Set
    End Property

    ''' <summary>
    ''' StrutEndCleat settings default to "ColdRolled" and "Galvanised", matching the fin plate
    ''' defaults, but they are stored under separate keys.
    ''' </summary>
    Public Property StrutEndCleatMaterial As String
        Get
            Return JointProperties("StrutEndCleatMaterial").Value
        End Get
        Set(value As String)
            JointProperties("StrutEndCleatMaterial").Value = value
        End Set
    End Property

    Public Property StrutEndCleatCoating As String
        Get
            Return JointProperties("StrutEndCleatCoating").Value
        End Get
        Set(value As String)
            JointProperties("StrutEndCleatCoating").Value = value
        End Set
    End Property

    Public Property StrutEndCleatName As String
        Get
            Return JointProperties("StrutEndCleatName").Value
        End Get
        Set(value As String)
            JointProperties("StrutEndCleatName").Value = value
        End Set
    End Property

    Public Property StrutEndCleatCommodity As String
        Get
            Return JointProperties("StrutEndCleatCommodity").Value
        End Get
        Set(value As String)
            JointProperties("StrutEndCleatCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to "StrutEndCleatModelRoleName", a Primary entry with default "Cold_Rolled_Acc".
    ''' </summary>
    Public Property StrutEndCleatRoleName As String
        Get
            Return JointProperties("StrutEndCleatModelRoleName").Value
        End Get
        Set(value As String)
            JointProperties("StrutEndCleatModelRoleName").Value = value
        End Set
    End Property

    Public Property StrutEndCleatOthers As String
        Get
            Return JointProperties("StrutEndCleatOthers").Value
        End Get
        Set(value As String)
            JointProperties("StrutEndCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Registered with default 1, so a new joint reads True until it is cleared. Like IsCSection,
    ''' its entry uses flags False, False, not the True flags given to the rail settings.
    ''' </summary>
    Public Property EnableRailEndGap As Boolean
        Get
            If JointProperties("EnableRailEndGap").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value Then
                JointProperties("EnableRailEndGap").Value = 1
            Else
                JointProperties("EnableRailEndGap").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Key default is 1, so the option starts on. The getter returns True only for a stored 1, and
    ''' the setter writes 1 or 0.
    ''' </summary>
    Public Property VRCCreateOppositeHolesOnColumn As Boolean
        'UK only
        Get
            If JointProperties("VerticalRailatColumnCreateOppositeHolesOnColumn").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                JointProperties("VerticalRailatColumnCreateOppositeHolesOnColumn").Value = 1
            Else
                JointProperties("VerticalRailatColumnCreateOppositeHolesOnColumn").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern and default as the column option above, but under its own key, so the two can
    ''' be switched independently.
    ''' </summary>
    Public Property VRCCreateOppositeHolesOnEavesBeam As Boolean
        'UK only
        Get
            If JointProperties("VerticalRailatColumnCreateOppositeHolesOnEavesBeam").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                JointProperties("VerticalRailatColumnCreateOppositeHolesOnEavesBeam").Value = 1
            Else
                JointProperties("VerticalRailatColumnCreateOppositeHolesOnEavesBeam").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Registers every key used by the accessors in this class, each with a default value, a
    ''' persistency and two boolean flags. The first block holds Primary rail and fin plate weld
    ''' settings. The second block holds mostly Auxiliary item settings, with the model role names
    ''' for PJR, HCS, FinPlate and StrutEndCleat registered as Primary.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()

        ' Calls the base first so that its entries are registered before this joint's own entries
        ' are added.
        MyBase.SupplyProperties()

        With JointProperties
            ' Default 1 means the rail end gap option is on for a new joint. The trailing False,
            ' False flags differ from the True, True used for the rail settings below.
            .Add("EnableRailEndGap", 1, ePersistency.Primary, ePropertyType.NonRedundant, , False, False)

            .Add("VerticalRailatColumnFixingFace", "", ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnFixingMethod", "", ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnChangeHanding", 0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnOffset", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            ' Both opposite-hole options default to 1, so the column and eaves beam options start
            ' enabled.
            .Add("VerticalRailatColumnCreateOppositeHolesOnColumn", 1, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnCreateOppositeHolesOnEavesBeam", 1, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            ' Default 0 makes IsCSection read False until it is set. It shares the False, False
            ' flags with EnableRailEndGap.
            .Add("IsCSection", 0, ePersistency.Primary, ePropertyType.NonRedundant, , False, False)
            ' LotOrPhase is the only entry in this block registered with flags True, False.
            .Add("LotOrPhase", "", ePersistency.Primary, ePropertyType.NonRedundant, , True, False)
            .Add("VerticalRailatColumnPlateThickness", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnPlateWidth", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnPlateEndDistance", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnGap", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("VerticalRailatColumnEndDistance", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)

            .Add("FinPlateWeldSize", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("FinPlateLowerWeldDistanceFromUpper", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("FinPlateWeldSingleLength", 0.0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("FinPlateWeldContinuous", 0, ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
            .Add("FinPlateWeldText", "", ePersistency.Primary, ePropertyType.NonRedundant, , True, True)
        End With

        ' Second registration block. Most entries here are Auxiliary with flags True, False. The
        ' exceptions are the four ModelRoleName keys noted at their accessors, which are Primary.
        With JointProperties
            .Add("PJRMaterial", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("PJRCoating", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("PJRName", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("PJRCommodity", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("PJRModelRoleName", "", ePersistency.Primary, ePropertyType.NonRedundant, , True, False)
            .Add("PJRPrefix", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("PJROthers", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)

            .Add("HCSMaterial", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("HCSCoating", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("HCSName", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("HCSCommodity", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("HCSModelRoleName", "", ePersistency.Primary, ePropertyType.NonRedundant, , True, False)
            .Add("HCSPrefix", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("HCSOthers", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)

            ' Non-empty defaults here and below ("ColdRolled", "Galvanised", "Cold_Rolled_Tie",
            ' bolt and weld values) are what the typed properties return before anything is
            ' assigned.
            .Add("FinPlateMaterial", "ColdRolled", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("FinPlateCoating", "Galvanised", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("FinPlateName", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("FinPlateCommodity", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("FinPlateModelRoleName", "Cold_Rolled_Tie", ePersistency.Primary, ePropertyType.NonRedundant, , True, False)
            .Add("FinPlateOthers", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)

            .Add("BoltsType", "SET", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("BoltsGrade", "8.8", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("BoltsAssembly", "Standard", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("BoltsCoating", "BZP", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("BoltsModelRoleName", "Bolt", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)

            ' Upper and lower welds get the same defaults: type 9, shape 0, preparation 0 and size
            ' 6.0. LowerWeldDistanceFromUpper starts at 0.1.
            .Add("UpperWeldType", 9, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("UpperWeldSurfaceShape", 0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("UpperWeldPreparation", 0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("UpperWeldSize", 6.0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("LowerWeldType", 9, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("LowerWeldPreparation", 0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("LowerWeldSize", 6.0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("WeldLocation", "Shop", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("WeldContinuous", 0, ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("WeldText", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)

            .Add("StrutEndCleatMaterial", "ColdRolled", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("StrutEndCleatCoating", "Galvanised", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("StrutEndCleatName", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("StrutEndCleatCommodity", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.Primary, ePropertyType.NonRedundant, , True, False)
            .Add("StrutEndCleatOthers", "", ePersistency.Auxiliary, ePropertyType.NonRedundant, , True, False)
        End With
    End Sub

    ''' <summary>
    ''' Always overwrites the caller's ByRef FeatureName with "HSColdRolledJoints" and returns True,
    ''' whatever value was passed in.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    ''' <summary>
    ''' Passes the same AstUI straight to the base Query and does nothing more. Joint-specific work
    ''' added here would need to go before or after that call.
    ''' </summary>
    Public Overrides Sub Query(pAstUI As AstUI)
        MyBase.Query(pAstUI)
    End Sub

End Class
#End If
