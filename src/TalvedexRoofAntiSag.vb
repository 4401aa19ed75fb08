' Defines a COM-visible roof anti-sag joint for the Talvedex manufacturer, whose settings are kept
' as keyed entries in the inherited JointProperties collection. The constructor sets identity
' fields and lookup table names, then calls SupplyProperties. That method lets the base add its
' entries first and then adds the sag bar, cladding, diagonal brace, eaves brace and strut end
' cleat entries. The constructor then adds the eaves brace bolt, angle strut, eaves strut and
' packing plate entries directly. Each COM property is a thin wrapper that reads or writes
' Item(key).Value for a key registered in one of those two places. Query fixes the roof system
' type to "MidSpan" before handing control to the base query.
Imports DSCPROFILESACCESSCOMLib
Imports DSCODBCCOMLib


<ComClass(TalvedexRoofAntiSag.ClassId, TalvedexRoofAntiSag.InterfaceId, TalvedexRoofAntiSag.EventsId)>
Public Partial Class TalvedexRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1
    Implements _TalvedexRoofAntiSag

#Region "COM GUIDs"
    ''' <summary>
    ''' These three GUIDs feed the ComClass attribute above and give the class, its default
    ''' interface and its events interface their COM identities. They must stay distinct from each
    ''' other, and changing any of them changes what COM clients bind to.
    ''' </summary>
    Public Const ClassId As String = "b3840c43-ad24-4371-b4c3-ea7189a8e77d"
    Public Const InterfaceId As String = "53dbec0c-9bf0-47df-9629-41d16241e911"
    Public Const EventsId As String = "7eecb4e8-d934-4ccf-b3cd-44740cc114a7"
#End Region

#Region "Properies"
    ''' <summary>
    ''' Runs the base registration first so that the entries added below extend, rather than
    ''' precede, whatever the base supplies. The constructor calls this method explicitly before
    ''' adding its own extra keys. A key added here and again in the constructor would be added
    ''' twice to the same collection.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        ' Each Add takes a key, a default value, a persistency kind and optional further
        ' arguments. The key strings are what the COM properties later pass to Item. Renaming a
        ' key here without renaming it in the matching property breaks that property's get and
        ' set.
        With JointProperties
            .Add("SagBarType", "Springfix", ASBaseLibrary.ePersistency.Persistent, ASBaseLibrary.eDirty.Dirty, , , True)
            .Add("RoofCladdingType", "Restrained", ASBaseLibrary.ePersistency.Persistent, ASBaseLibrary.eDirty.Dirty, , , True)
            ' The checkbox state is stored as an enumeration member, not as a Boolean.
            ' DiagonaBraceDesingRule converts between the two, and any stored value other than
            ' Checked reads back as False.
            .Add("DiagonalBraceUseDesingRule", Enumerations.CheckboxState.Checked, ASBaseLibrary.ePersistency.Persistent, ASBaseLibrary.eDirty.Dirty, , , True)
            .Add("DiagonalBracePurlinLevels", New String(""), ASBaseLibrary.ePersistency.Persistent, ASBaseLibrary.eDirty.Dirty, , , True)
            ' The two diagonal brace angle limits default to 27.5 and 47.5. They are ManyTime
            ' entries with no dirty flag, unlike the Persistent and Dirty entries above. They are
            ' exposed as Doubles through MinimumDiagonalBraceAngle and MaximumDiagonalBraceAngle.
            ' Nothing in this class checks that the minimum stays below the maximum.
            .Add("MinAngleOfDiagonalBrace", 27.5, ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("MaxAngleOfDiagonalBrace", 47.5, ASBaseLibrary.ePersistency.ManyTime, , , , False)
            ' LotOrPhase is the only entry in this method registered with eDirty.Everything rather
            ' than eDirty.Dirty or no dirty argument.
            .Add("LotOrPhase", "", ASBaseLibrary.ePersistency.Persistent, ASBaseLibrary.eDirty.Everything, , , False)

            ' Each component group from here on follows the same pattern: Material, Coating, Name,
            ' Commodity, a Persistent ModelRoleName, and Others, with a Prefix in some groups.
            ' Material defaults to "ColdRolled" and Coating to "Galvanised". Name, Commodity and
            ' Others start empty.
            .Add("SagBarMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("SagBarCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("SagBarName", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("SagBarCommodity", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("SagBarModelRoleName", "Cold_Rolled_Tie", ASBaseLibrary.ePersistency.Persistent, , , , False)
            .Add("SagBarPrefix", "SG", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("SagBarOthers", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)

            .Add("EavesBraceMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceName", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceCommodity", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceModelRoleName", "Cold_Rolled_Strut", ASBaseLibrary.ePersistency.Persistent, , , , False)
            .Add("EavesBracePrefix", "ER", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceOthers", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)

            ' The eaves brace cleat and strut end cleat groups register no Prefix key. For that
            ' reason no Prefix property exists for them below.
            .Add("EavesBraceCleatMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceCleatCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceCleatName", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceCleatCommodity", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesBraceCleatModelRoleName", "Cold_Rolled_Acc", ASBaseLibrary.ePersistency.Persistent, , , , False)
            .Add("EavesBraceCleatOthers", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)

            .Add("StrutEndCleatMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("StrutEndCleatCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("StrutEndCleatName", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("StrutEndCleatCommodity", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", ASBaseLibrary.ePersistency.Persistent, , , , False)
            .Add("StrutEndCleatOthers", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)

            .Add("DiagonalBraceMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("DiagonalBraceCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("DiagonalBraceName", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("DiagonalBraceCommodity", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("DiagonalBraceModelRoleName", "Cold_Rolled_Diag_Tie", ASBaseLibrary.ePersistency.Persistent, , , , False)
            .Add("DiagonalBracePrefix", "DB", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("DiagonalBraceOthers", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
        End With

    End Sub
#End Region

#Region "Add-In Properties"
    ''' <summary>
    ''' The property names are members of the _TalvedexRoofAntiSag COM interface, while the strings
    ''' passed to Item are JointProperties keys. The two are spelled independently, and each must
    ''' keep its own spelling.
    ''' </summary>
    Public Overloads Property SagbarType As String Implements _TalvedexRoofAntiSag.SagbarType
        Get
            ' Value is read back from the collection and assigned to the String result. The stored
            ' default "Springfix" is therefore what a fresh instance returns.
            SagbarType = Item("SagBarType").Value
        End Get

        Set
            Item("SagBarType").Value = Value
        End Set
    End Property

    Public Overloads Property CladdingType As String Implements _TalvedexRoofAntiSag.CladdingType
        Get
            ' The COM name CladdingType maps to the key "RoofCladdingType", so the key cannot be
            ' derived from the property name.
            CladdingType = Item("RoofCladdingType").Value
        End Get

        Set
            Item("RoofCladdingType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name and its key "DiagonalBraceUseDesingRule" are spelled differently. Both
    ''' spellings must be kept as they are, because the interface member and the collection key are
    ''' matched separately.
    ''' </summary>
    Public Property DiagonaBraceDesingRule As Boolean Implements _TalvedexRoofAntiSag.DiagonaBraceDesingRule
        Get
            ' The stored value is compared only against Checked. For example, with the default of
            ' Checked this returns True, and after the setter writes UnChecked it returns False.
            If Item("DiagonalBraceUseDesingRule").Value = Enumerations.CheckboxState.Checked Then
                DiagonaBraceDesingRule = True
            Else
                DiagonaBraceDesingRule = False
            End If
        End Get

        Set
            ' The Boolean is written back as a CheckboxState member, not as True or False. This
            ' keeps the stored value in the same form that SupplyProperties registered and that
            ' the getter compares against.
            If Value = True Then
                Item("DiagonalBraceUseDesingRule").Value =
                    Enumerations.CheckboxState.Checked
            Else
                Item("DiagonalBraceUseDesingRule").Value =
                    Enumerations.CheckboxState.UnChecked
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default is an empty string. The property passes the level list through unchanged; no
    ''' parsing or validation happens in this class.
    ''' </summary>
    Public Overloads Property DiagonalBracePurlinLevels As String Implements _TalvedexRoofAntiSag.DiagonalBracePurlinLevels
        Get
            DiagonalBracePurlinLevels = Item("DiagonalBracePurlinLevels").Value
        End Get

        Set
            Item("DiagonalBracePurlinLevels").Value = Value
        End Set
    End Property

    Public Overloads Property LotOrPhase As String Implements _TalvedexRoofAntiSag.LotOrPhase
        Get
            LotOrPhase = Item("LotOrPhase").Value
        End Get
        Set(value As String)
            Item("LotOrPhase").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The COM name MinimumDiagonalBraceAngle maps to the key "MinAngleOfDiagonalBrace". The stored
    ''' value is returned as a Double, so a fresh instance reads 27.5.
    ''' </summary>
    Public Overloads Property MinimumDiagonalBraceAngle As Double Implements _TalvedexRoofAntiSag.MinimumDiagonalBraceAngle
        Get
            MinimumDiagonalBraceAngle = Item("MinAngleOfDiagonalBrace").Value
        End Get
        Set(value As Double)
            Item("MinAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The COM name MaximumDiagonalBraceAngle maps to the key "MaxAngleOfDiagonalBrace". A fresh
    ''' instance reads 47.5, and no range check ties it to the minimum angle.
    ''' </summary>
    Public Overloads Property MaximumDiagonalBraceAngle As Double Implements _TalvedexRoofAntiSag.MaximumDiagonalBraceAngle
        Get
            MaximumDiagonalBraceAngle = Item("MaxAngleOfDiagonalBrace").Value
        End Get
        Set(value As Double)
            Item("MaxAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    Public Overloads Property SagbarMaterial As String Implements _TalvedexRoofAntiSag.SagbarMaterial
        Get
            SagbarMaterial = Item("SagBarMaterial").Value
        End Get
        Set(value As String)
            Item("SagBarMaterial").Value = value
        End Set
    End Property

    Public Overloads Property SagbarCoating As String Implements _TalvedexRoofAntiSag.SagbarCoating
        Get
            SagbarCoating = Item("SagBarCoating").Value
        End Get
        Set(value As String)
            Item("SagBarCoating").Value = value
        End Set
    End Property

    Public Overloads Property SagbarName As String Implements _TalvedexRoofAntiSag.SagbarName
        Get
            SagbarName = Item("SagBarName").Value
        End Get
        Set(value As String)
            Item("SagBarName").Value = value
        End Set
    End Property

    Public Overloads Property SagbarCommodity As String Implements _TalvedexRoofAntiSag.SagbarCommodity
        Get
            SagbarCommodity = Item("SagBarCommodity").Value
        End Get
        Set(value As String)
            Item("SagBarCommodity").Value = value
        End Set
    End Property

    Public Overloads Property SagbarPrefix As String Implements _TalvedexRoofAntiSag.SagbarPrefix
        Get
            SagbarPrefix = Item("SagBarPrefix").Value
        End Get
        Set(value As String)
            Item("SagBarPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Every RoleName property reads the key with "Model" inserted, here "SagBarModelRoleName". The
    ''' SagBar role entry defaults to "Cold_Rolled_Tie".
    ''' </summary>
    Public Overloads Property SagbarRoleName As String Implements _TalvedexRoofAntiSag.SagbarRoleName
        Get
            SagbarRoleName = Item("SagBarModelRoleName").Value
        End Get
        Set(value As String)
            Item("SagBarModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property SagbarOthers As String Implements _TalvedexRoofAntiSag.SagbarOthers
        Get
            SagbarOthers = Item("SagBarOthers").Value
        End Get
        Set(value As String)
            Item("SagBarOthers").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceMaterial As String Implements _TalvedexRoofAntiSag.EavesBraceMaterial
        Get
            EavesBraceMaterial = Item("EavesBraceMaterial").Value
        End Get
        Set(value As String)
            Item("EavesBraceMaterial").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceCoating As String Implements _TalvedexRoofAntiSag.EavesBraceCoating
        Get
            EavesBraceCoating = Item("EavesBraceCoating").Value
        End Get
        Set(value As String)
            Item("EavesBraceCoating").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceName As String Implements _TalvedexRoofAntiSag.EavesBraceName
        Get
            EavesBraceName = Item("EavesBraceName").Value
        End Get
        Set(value As String)
            Item("EavesBraceName").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceCommodity As String Implements _TalvedexRoofAntiSag.EavesBraceCommodity
        Get
            EavesBraceCommodity = Item("EavesBraceCommodity").Value
        End Get
        Set(value As String)
            Item("EavesBraceCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The eaves brace prefix defaults to "ER", the same default the constructor gives the eaves
    ''' strut prefix. With defaults, both groups therefore report the same prefix.
    ''' </summary>
    Public Overloads Property EavesBracePrefix As String Implements _TalvedexRoofAntiSag.EavesBracePrefix
        Get
            EavesBracePrefix = Item("EavesBracePrefix").Value
        End Get
        Set(value As String)
            Item("EavesBracePrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The eaves brace role entry defaults to "Cold_Rolled_Strut". The role entries of the eaves
    ''' strut, angle strut and packing plate groups share that default.
    ''' </summary>
    Public Overloads Property EavesBraceRoleName As String Implements _TalvedexRoofAntiSag.EavesBraceRoleName
        Get
            EavesBraceRoleName = Item("EavesBraceModelRoleName").Value
        End Get
        Set(value As String)
            Item("EavesBraceModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceOthers As String Implements _TalvedexRoofAntiSag.EavesBraceOthers
        Get
            EavesBraceOthers = Item("EavesBraceOthers").Value
        End Get
        Set(value As String)
            Item("EavesBraceOthers").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceCleatMaterial As String Implements _TalvedexRoofAntiSag.EavesBraceCleatMaterial
        Get
            EavesBraceCleatMaterial = Item("EavesBraceCleatMaterial").Value
        End Get
        Set(value As String)
            Item("EavesBraceCleatMaterial").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceCleatCoating As String Implements _TalvedexRoofAntiSag.EavesBraceCleatCoating
        Get
            EavesBraceCleatCoating = Item("EavesBraceCleatCoating").Value
        End Get
        Set(value As String)
            Item("EavesBraceCleatCoating").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceCleatName As String Implements _TalvedexRoofAntiSag.EavesBraceCleatName
        Get
            EavesBraceCleatName = Item("EavesBraceCleatName").Value
        End Get
        Set(value As String)
            Item("EavesBraceCleatName").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceCleatCommodity As String Implements _TalvedexRoofAntiSag.EavesBraceCleatCommodity
        Get
            EavesBraceCleatCommodity = Item("EavesBraceCleatCommodity").Value
        End Get
        Set(value As String)
            Item("EavesBraceCleatCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The eaves brace cleat and strut end cleat role entries both default to "Cold_Rolled_Acc".
    ''' </summary>
    Public Overloads Property EavesBraceCleatRoleName As String Implements _TalvedexRoofAntiSag.EavesBraceCleatRoleName
        Get
            EavesBraceCleatRoleName = Item("EavesBraceCleatModelRoleName").Value
        End Get
        Set(value As String)
            Item("EavesBraceCleatModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property EavesBraceCleatOthers As String Implements _TalvedexRoofAntiSag.EavesBraceCleatOthers
        Get
            EavesBraceCleatOthers = Item("EavesBraceCleatOthers").Value
        End Get
        Set(value As String)
            Item("EavesBraceCleatOthers").Value = value
        End Set
    End Property

    Public Overloads Property StrutEndCleatMaterial As String Implements _TalvedexRoofAntiSag.StrutEndCleatMaterial
        Get
            StrutEndCleatMaterial = Item("StrutEndCleatMaterial").Value
        End Get
        Set(value As String)
            Item("StrutEndCleatMaterial").Value = value
        End Set
    End Property

    Public Overloads Property StrutEndCleatCoating As String Implements _TalvedexRoofAntiSag.StrutEndCleatCoating
        Get
            StrutEndCleatCoating = Item("StrutEndCleatCoating").Value
        End Get
        Set(value As String)
            Item("StrutEndCleatCoating").Value = value
        End Set
    End Property

    Public Overloads Property StrutEndCleatName As String Implements _TalvedexRoofAntiSag.StrutEndCleatName
        Get
            StrutEndCleatName = Item("StrutEndCleatName").Value
        End Get
        Set(value As String)
            Item("StrutEndCleatName").Value = value
        End Set
    End Property

    Public Overloads Property StrutEndCleatCommodity As String Implements _TalvedexRoofAntiSag.StrutEndCleatCommodity
        Get
            StrutEndCleatCommodity = Item("StrutEndCleatCommodity").Value
        End Get
        Set(value As String)
            Item("StrutEndCleatCommodity").Value = value
        End Set
    End Property

    Public Overloads Property StrutEndCleatRoleName As String Implements _TalvedexRoofAntiSag.StrutEndCleatRoleName
        Get
            StrutEndCleatRoleName = Item("StrutEndCleatModelRoleName").Value
        End Get
        Set(value As String)
            Item("StrutEndCleatModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property StrutEndCleatOthers As String Implements _TalvedexRoofAntiSag.StrutEndCleatOthers
        Get
            StrutEndCleatOthers = Item("StrutEndCleatOthers").Value
        End Get
        Set(value As String)
            Item("StrutEndCleatOthers").Value = value
        End Set
    End Property

    Public Overloads Property DiagonalBraceMaterial As String Implements _TalvedexRoofAntiSag.DiagonalBraceMaterial
        Get
            DiagonalBraceMaterial = Item("DiagonalBraceMaterial").Value
        End Get
        Set(value As String)
            Item("DiagonalBraceMaterial").Value = value
        End Set
    End Property

    Public Overloads Property DiagonalBraceCoating As String Implements _TalvedexRoofAntiSag.DiagonalBraceCoating
        Get
            DiagonalBraceCoating = Item("DiagonalBraceCoating").Value
        End Get
        Set(value As String)
            Item("DiagonalBraceCoating").Value = value
        End Set
    End Property

    Public Overloads Property DiagonalBraceName As String Implements _TalvedexRoofAntiSag.DiagonalBraceName
        Get
            DiagonalBraceName = Item("DiagonalBraceName").Value
        End Get
        Set(value As String)
            Item("DiagonalBraceName").Value = value
        End Set
    End Property

    Public Overloads Property DiagonalBraceCommodity As String Implements _TalvedexRoofAntiSag.DiagonalBraceCommodity
        Get
            DiagonalBraceCommodity = Item("DiagonalBraceCommodity").Value
        End Get
        Set(value As String)
            Item("DiagonalBraceCommodity").Value = value
        End Set
    End Property

    Public Overloads Property DiagonalBracePrefix As String Implements _TalvedexRoofAntiSag.DiagonalBracePrefix
        Get
            DiagonalBracePrefix = Item("DiagonalBracePrefix").Value
        End Get
        Set(value As String)
            Item("DiagonalBracePrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The diagonal brace role entry defaults to "Cold_Rolled_Diag_Tie", which differs from the sag
    ''' bar's "Cold_Rolled_Tie".
    ''' </summary>
    Public Overloads Property DiagonalBraceRoleName As String Implements _TalvedexRoofAntiSag.DiagonalBraceRoleName
        Get
            DiagonalBraceRoleName = Item("DiagonalBraceModelRoleName").Value
        End Get
        Set(value As String)
            Item("DiagonalBraceModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property DiagonalBraceOthers As String Implements _TalvedexRoofAntiSag.DiagonalBraceOthers
        Get
            DiagonalBraceOthers = Item("DiagonalBraceOthers").Value
        End Get
        Set(value As String)
            Item("DiagonalBraceOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The angle strut keys, unlike the groups above, are registered in the constructor and not in
    ''' SupplyProperties.
    ''' </summary>
    Public Overloads Property AngleStrutMaterial As String Implements _TalvedexRoofAntiSag.AngleStrutMaterial
        Get
            AngleStrutMaterial = Item("AngleStrutMaterial").Value
        End Get
        Set(value As String)
            Item("AngleStrutMaterial").Value = value
        End Set
    End Property

    Public Overloads Property AngleStrutCoating As String Implements _TalvedexRoofAntiSag.AngleStrutCoating
        Get
            AngleStrutCoating = Item("AngleStrutCoating").Value
        End Get
        Set(value As String)
            Item("AngleStrutCoating").Value = value
        End Set
    End Property

    Public Overloads Property AngleStrutName As String Implements _TalvedexRoofAntiSag.AngleStrutName
        Get
            AngleStrutName = Item("AngleStrutName").Value
        End Get
        Set(value As String)
            Item("AngleStrutName").Value = value
        End Set
    End Property

    Public Overloads Property AngleStrutCommodity As String Implements _TalvedexRoofAntiSag.AngleStrutCommodity
        Get
            AngleStrutCommodity = Item("AngleStrutCommodity").Value
        End Get
        Set(value As String)
            Item("AngleStrutCommodity").Value = value
        End Set
    End Property

    Public Overloads Property AngleStrutPrefix As String Implements _TalvedexRoofAntiSag.AngleStrutPrefix
        Get
            AngleStrutPrefix = Item("AngleStrutPrefix").Value
        End Get
        Set(value As String)
            Item("AngleStrutPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the only role property whose COM name keeps "Model" and so matches its key exactly.
    ''' The other RoleName properties drop it.
    ''' </summary>
    Public Overloads Property AngleStrutModelRoleName As String Implements _TalvedexRoofAntiSag.AngleStrutModelRoleName
        Get
            AngleStrutModelRoleName = Item("AngleStrutModelRoleName").Value
        End Get
        Set(value As String)
            Item("AngleStrutModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property AngleStrutOthers As String Implements _TalvedexRoofAntiSag.AngleStrutOthers
        Get
            AngleStrutOthers = Item("AngleStrutOthers").Value
        End Get
        Set(value As String)
            Item("AngleStrutOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The COM name says EavesBeam while the key says "EavesBraceCSKBolt". The key is registered in
    ''' the constructor with a default of Checked, so a fresh instance reads True.
    ''' </summary>
    Public Overloads Property EavesBeamCSKbolt As Boolean Implements _TalvedexRoofAntiSag.EavesBeamCSKbolt
        Get
            ' Reads True only for Checked, with the same rule as the diagonal brace design rule
            ' property.
            If Item("EavesBraceCSKBolt").Value = Enumerations.CheckboxState.Checked Then
                EavesBeamCSKbolt = True
            Else
                EavesBeamCSKbolt = False
            End If
        End Get

        Set
            If Value = True Then
                Item("EavesBraceCSKBolt").Value =
                    Enumerations.CheckboxState.Checked
            Else
                Item("EavesBraceCSKBolt").Value =
                    Enumerations.CheckboxState.UnChecked
            End If
        End Set
    End Property

    ''' <summary>
    ''' The eaves strut keys are registered in the constructor, after SupplyProperties has run.
    ''' </summary>
    Public Overloads Property EavesStrutMaterial As String Implements _TalvedexRoofAntiSag.EavesStrutMaterial
        Get
            EavesStrutMaterial = Item("EavesStrutMaterial").Value
        End Get
        Set(value As String)
            Item("EavesStrutMaterial").Value = value
        End Set
    End Property

    Public Overloads Property EavesStrutCoating As String Implements _TalvedexRoofAntiSag.EavesStrutCoating
        Get
            EavesStrutCoating = Item("EavesStrutCoating").Value
        End Get
        Set(value As String)
            Item("EavesStrutCoating").Value = value
        End Set
    End Property

    Public Overloads Property EavesStrutName As String Implements _TalvedexRoofAntiSag.EavesStrutName
        Get
            EavesStrutName = Item("EavesStrutName").Value
        End Get
        Set(value As String)
            Item("EavesStrutName").Value = value
        End Set
    End Property

    Public Overloads Property EavesStrutCommodity As String Implements _TalvedexRoofAntiSag.EavesStrutCommodity
        Get
            EavesStrutCommodity = Item("EavesStrutCommodity").Value
        End Get
        Set(value As String)
            Item("EavesStrutCommodity").Value = value
        End Set
    End Property

    Public Overloads Property EavesStrutRoleName As String Implements _TalvedexRoofAntiSag.EavesStrutRoleName
        Get
            EavesStrutRoleName = Item("EavesStrutModelRoleName").Value
        End Get
        Set(value As String)
            Item("EavesStrutModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property EavesStrutPrefix As String Implements _TalvedexRoofAntiSag.EavesStrutPrefix
        Get
            EavesStrutPrefix = Item("EavesStrutPrefix").Value
        End Get
        Set(value As String)
            Item("EavesStrutPrefix").Value = value
        End Set
    End Property

    Public Overloads Property EavesStrutOthers As String Implements _TalvedexRoofAntiSag.EavesStrutOthers
        Get
            EavesStrutOthers = Item("EavesStrutOthers").Value
        End Get
        Set(value As String)
            Item("EavesStrutOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The packing plate group, registered in the constructor, has no Prefix entry and therefore no
    ''' Prefix property.
    ''' </summary>
    Public Overloads Property PackingPlateMaterial As String Implements _TalvedexRoofAntiSag.PackingPlateMaterial
        Get
            PackingPlateMaterial = Item("PackingPlateMaterial").Value
        End Get
        Set(value As String)
            Item("PackingPlateMaterial").Value = value
        End Set
    End Property

    Public Overloads Property PackingPlateCoating As String Implements _TalvedexRoofAntiSag.PackingPlateCoating
        Get
            PackingPlateCoating = Item("PackingPlateCoating").Value
        End Get
        Set(value As String)
            Item("PackingPlateCoating").Value = value
        End Set
    End Property

    Public Overloads Property PackingPlateName As String Implements _TalvedexRoofAntiSag.PackingPlateName
        Get
            PackingPlateName = Item("PackingPlateName").Value
        End Get
        Set(value As String)
            Item("PackingPlateName").Value = value
        End Set
    End Property

    Public Overloads Property PackingPlateCommodity As String Implements _TalvedexRoofAntiSag.PackingPlateCommodity
        Get
            PackingPlateCommodity = Item("PackingPlateCommodity").Value
        End Get
        Set(value As String)
            Item("PackingPlateCommodity").Value = value
        End Set
    End Property

    Public Overloads Property PackingPlateRoleName As String Implements _TalvedexRoofAntiSag.PackingPlateRoleName
        Get
            PackingPlateRoleName = Item("PackingPlateModelRoleName").Value
        End Get
        Set(value As String)
            Item("PackingPlateModelRoleName").Value = value
        End Set
    End Property

    Public Overloads Property PackingPlateOthers As String Implements _TalvedexRoofAntiSag.PackingPlateOthers
        Get
            PackingPlateOthers = Item("PackingPlateOthers").Value
        End Get
        Set(value As String)
            Item("PackingPlateOthers").Value = value
        End Set
    End Property

#End Region


#Region "Methods"
    ''' <summary>
    ''' Sets the joint's identity and table names, then builds the property set in two stages:
    ''' SupplyProperties, then the extra keys below. The property wrappers need every key from both
    ''' stages to be present before they are used.
    ''' </summary>
    Public Sub New()
        ' The base constructor runs first, so any values it sets for the fields below are replaced
        ' by the assignments that follow.
        MyBase.New()
        Version = 5
        ApplicationPrompt = Enumerations.Prompts.AntiSag_Talvedex_App
        ManufacturerName = "Talvedex"
        ' These table names select the defaults table and the template table used for this
        ' manufacturer's cold-rolled accessories.
        DefaultsTableName = "UK2_DFT_TalvedexCRAccessories"
        TemplateTableName = "UK2_TPT_TalvedexRoofAntiSag"
        ' Mixed section selection is switched off for this joint.
        AllowSelectingMixedSections = False

        ' The reference profile hint is set to an empty string rather than left to any earlier
        ' value.
        ReferenceProfileHint = ""

#Region "Settings"
        ' SupplyProperties is called here directly, after the identity fields are set. This
        ' registers the base entries and the groups declared in that method before the constructor
        ' adds its own keys.
        SupplyProperties()
        ' These flags are assigned after SupplyProperties, so they hold these values once
        ' construction finishes.
        IsLowerEavesStiffenerSelectionRequired = True
        IsUpperEavesStiffenerSelectionRequired = True
        IsCantileverRoofConditionTobeChange = False
#End Region
        ' The keys added in this block are registered only here, so SupplyProperties on its own
        ' does not supply them. Moving them into SupplyProperties would add them twice during
        ' construction unless they were also removed from here.
        With JointProperties
            .Add("EavesBraceCSKBolt", Enumerations.CheckboxState.Checked, ASBaseLibrary.ePersistency.Persistent, ASBaseLibrary.eDirty.Dirty, , , True)
            ' The seven angle strut entries pass 4 as the fourth argument. The other entries
            ' either pass an eDirty member there or leave it out.
            .Add("AngleStrutMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, 4, , , False)
            .Add("AngleStrutCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, 4, , , False)
            .Add("AngleStrutName", "", ASBaseLibrary.ePersistency.ManyTime, 4, , , False)
            .Add("AngleStrutCommodity", "", ASBaseLibrary.ePersistency.ManyTime, 4, , , False)
            .Add("AngleStrutModelRoleName", "Cold_Rolled_Strut", ASBaseLibrary.ePersistency.Persistent, 4, , , False)
            ' The angle strut prefix defaults to "RF".
            .Add("AngleStrutPrefix", "RF", ASBaseLibrary.ePersistency.ManyTime, 4, , , False)
            .Add("AngleStrutOthers", "", ASBaseLibrary.ePersistency.ManyTime, 4, , , False)

            .Add("EavesStrutMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesStrutCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesStrutName", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesStrutCommodity", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesStrutModelRoleName", "Cold_Rolled_Strut", ASBaseLibrary.ePersistency.Persistent, , , , False)
            .Add("EavesStrutPrefix", "ER", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("EavesStrutOthers", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)

            ' The packing plate entries follow the same Material, Coating, Name, Commodity,
            ' ModelRoleName and Others pattern, without a Prefix.
            .Add("PackingPlateMaterial", "ColdRolled", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("PackingPlateCoating", "Galvanised", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("PackingPlateName", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("PackingPlateCommodity", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
            .Add("PackingPlateModelRoleName", "Cold_Rolled_Strut", ASBaseLibrary.ePersistency.Persistent, , , , False)
            .Add("PackingPlateOthers", "", ASBaseLibrary.ePersistency.ManyTime, , , , False)
        End With
        ' Assigned after all property registration, this array lists the four eaves brace cleat
        ' designations available to this joint, in the order shown.
        m_EavesBraceCleats = {"MET EBC170", "MET EBC230", "MET EBC270", "MET EBC330"}

    End Sub


    ''' <summary>
    ''' Overrides the base query only to fix the roof system type before delegating.
    ''' </summary>
    Public Overrides Sub Query(pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        ' The type is set to "MidSpan" on every call, before the base Query runs. Any value set
        ' earlier is overwritten, so the base query always sees "MidSpan".
        Me.RoofSystemType = "MidSpan"
        ' All remaining query work, including use of pAstUI, is left to the base implementation.
        MyBase.Query(pAstUI)

    End Sub

#End Region

End Class
