' Exposes the joint's settings as typed properties that read and write entries of the object's own
' string-keyed parameter collection, and runs the rule life cycle on top of SideAntiSagBase2.
' Query clears the eaves brace cleat hand flag before the base query runs. GetUserPages builds the
' dialog pages, adding the eaves hanger page only for an eaves beam. CreateObjects runs the base
' creation, then fills a new eaves brace cleat array through TalvedexCreateObjects and merges
' those cleats with ResultObjects into the joint's created objects. It then saves the parameters
' to the joint and refreshes the dialog displays.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Each property in this class is a thin typed view over one parameter entry. The getter
    ''' converts the stored value with CStr, CInt or CDbl, and the setter writes the value back
    ''' unchanged with no range or content checks. A stored value that the conversion cannot handle
    ''' makes the getter throw InvalidCastException.
    ''' </summary>
    Public Property HCSOthers As String
        Get
            Return CStr(Me("HCSOthers").Value)
        End Get
        Set(value As String)
            Me("HCSOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The RCR group follows the Material, Coating, Name, Commodity, RoleName, Others pattern used
    ''' by the cleat, packing plate and brace groups below. Only RCR and the diagonal brace group
    ''' also carry a Prefix entry.
    ''' </summary>
    Public Property RCRMaterial As String
        Get
            Return CStr(Me("RCRMaterial").Value)
        End Get
        Set(value As String)
            Me("RCRMaterial").Value = value
        End Set
    End Property

    Public Property RCRCoating As String
        Get
            Return CStr(Me("RCRCoating").Value)
        End Get
        Set(value As String)
            Me("RCRCoating").Value = value
        End Set
    End Property

    Public Property RCRName As String
        Get
            Return CStr(Me("RCRName").Value)
        End Get
        Set(value As String)
            Me("RCRName").Value = value
        End Set
    End Property

    Public Property RCRCommodity As String
        Get
            Return CStr(Me("RCRCommodity").Value)
        End Get
        Set(value As String)
            Me("RCRCommodity").Value = value
        End Set
    End Property

    Public Property RCRPrefix As String
        Get
            Return CStr(Me("RCRPrefix").Value)
        End Get
        Set(value As String)
            Me("RCRPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property name leaves out the word Model and reads the key RCRModelRoleName, so code that
    ''' looks the entry up by key must use the longer name. The same holds for every RoleName
    ''' property in this class except BoltsModelRoleName, whose key matches its name.
    ''' </summary>
    Public Property RCRRoleName As String
        Get
            Return CStr(Me("RCRModelRoleName").Value)
        End Get
        Set(value As String)
            Me("RCRModelRoleName").Value = value
        End Set
    End Property

    Public Property RCROthers As String
        Get
            Return CStr(Me("RCROthers").Value)
        End Get
        Set(value As String)
            Me("RCROthers").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatMaterial As String
        Get
            Return CStr(Me("EavesStiffenerCleatMaterial").Value)
        End Get
        Set(value As String)
            Me("EavesStiffenerCleatMaterial").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatCoating As String
        Get
            Return CStr(Me("EavesStiffenerCleatCoating").Value)
        End Get
        Set(value As String)
            Me("EavesStiffenerCleatCoating").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatName As String
        Get
            Return CStr(Me("EavesStiffenerCleatName").Value)
        End Get
        Set(value As String)
            Me("EavesStiffenerCleatName").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatCommodity As String
        Get
            Return CStr(Me("EavesStiffenerCleatCommodity").Value)
        End Get
        Set(value As String)
            Me("EavesStiffenerCleatCommodity").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatRoleName As String
        Get
            Return CStr(Me("EavesStiffenerCleatModelRoleName").Value)
        End Get
        Set(value As String)
            Me("EavesStiffenerCleatModelRoleName").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatOthers As String
        Get
            Return CStr(Me("EavesStiffenerCleatOthers").Value)
        End Get
        Set(value As String)
            Me("EavesStiffenerCleatOthers").Value = value
        End Set
    End Property

    Public Property EavesBraceCleatMaterial As String
        Get
            Return CStr(Me("EavesBraceCleatMaterial").Value)
        End Get
        Set(value As String)
            Me("EavesBraceCleatMaterial").Value = value
        End Set
    End Property

    Public Property EavesBraceCleatCoating As String
        Get
            Return CStr(Me("EavesBraceCleatCoating").Value)
        End Get
        Set(value As String)
            Me("EavesBraceCleatCoating").Value = value
        End Set
    End Property

    Public Property EavesBraceCleatName As String
        Get
            Return CStr(Me("EavesBraceCleatName").Value)
        End Get
        Set(value As String)
            Me("EavesBraceCleatName").Value = value
        End Set
    End Property

    Public Property EavesBraceCleatCommodity As String
        Get
            Return CStr(Me("EavesBraceCleatCommodity").Value)
        End Get
        Set(value As String)
            Me("EavesBraceCleatCommodity").Value = value
        End Set
    End Property

    Public Property EavesBraceCleatRoleName As String
        Get
            Return CStr(Me("EavesBraceCleatModelRoleName").Value)
        End Get
        Set(value As String)
            Me("EavesBraceCleatModelRoleName").Value = value
        End Set
    End Property

    Public Property EavesBraceCleatOthers As String
        Get
            Return CStr(Me("EavesBraceCleatOthers").Value)
        End Get
        Set(value As String)
            Me("EavesBraceCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Packing plate settings use the same entry pattern as the cleat groups, without a Prefix.
    ''' </summary>
    Public Property PackingPlateMaterial As String
        Get
            Return CStr(Me("PackingPlateMaterial").Value)
        End Get
        Set(value As String)
            Me("PackingPlateMaterial").Value = value
        End Set
    End Property

    Public Property PackingPlateCoating As String
        Get
            Return CStr(Me("PackingPlateCoating").Value)
        End Get
        Set(value As String)
            Me("PackingPlateCoating").Value = value
        End Set
    End Property

    Public Property PackingPlateName As String
        Get
            Return CStr(Me("PackingPlateName").Value)
        End Get
        Set(value As String)
            Me("PackingPlateName").Value = value
        End Set
    End Property

    Public Property PackingPlateCommodity As String
        Get
            Return CStr(Me("PackingPlateCommodity").Value)
        End Get
        Set(value As String)
            Me("PackingPlateCommodity").Value = value
        End Set
    End Property

    Public Property PackingPlateRoleName As String
        Get
            Return CStr(Me("PackingPlateModelRoleName").Value)
        End Get
        Set(value As String)
            Me("PackingPlateModelRoleName").Value = value
        End Set
    End Property

    Public Property PackingPlateOthers As String
        Get
            Return CStr(Me("PackingPlateOthers").Value)
        End Get
        Set(value As String)
            Me("PackingPlateOthers").Value = value
        End Set
    End Property

    Public Property StrutEndCleatMaterial As String
        Get
            Return CStr(Me("StrutEndCleatMaterial").Value)
        End Get
        Set(value As String)
            Me("StrutEndCleatMaterial").Value = value
        End Set
    End Property

    Public Property StrutEndCleatCoating As String
        Get
            Return CStr(Me("StrutEndCleatCoating").Value)
        End Get
        Set(value As String)
            Me("StrutEndCleatCoating").Value = value
        End Set
    End Property

    Public Property StrutEndCleatName As String
        Get
            Return CStr(Me("StrutEndCleatName").Value)
        End Get
        Set(value As String)
            Me("StrutEndCleatName").Value = value
        End Set
    End Property

    Public Property StrutEndCleatCommodity As String
        Get
            Return CStr(Me("StrutEndCleatCommodity").Value)
        End Get
        Set(value As String)
            Me("StrutEndCleatCommodity").Value = value
        End Set
    End Property

    Public Property StrutEndCleatRoleName As String
        Get
            Return CStr(Me("StrutEndCleatModelRoleName").Value)
        End Get
        Set(value As String)
            Me("StrutEndCleatModelRoleName").Value = value
        End Set
    End Property

    Public Property StrutEndCleatOthers As String
        Get
            Return CStr(Me("StrutEndCleatOthers").Value)
        End Get
        Set(value As String)
            Me("StrutEndCleatOthers").Value = value
        End Set
    End Property

    Public Property DiagonalBraceMaterial As String
        Get
            Return CStr(Me("DiagonalBraceMaterial").Value)
        End Get
        Set(value As String)
            Me("DiagonalBraceMaterial").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCoating As String
        Get
            Return CStr(Me("DiagonalBraceCoating").Value)
        End Get
        Set(value As String)
            Me("DiagonalBraceCoating").Value = value
        End Set
    End Property

    Public Property DiagonalBraceName As String
        Get
            Return CStr(Me("DiagonalBraceName").Value)
        End Get
        Set(value As String)
            Me("DiagonalBraceName").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCommodity As String
        Get
            Return CStr(Me("DiagonalBraceCommodity").Value)
        End Get
        Set(value As String)
            Me("DiagonalBraceCommodity").Value = value
        End Set
    End Property

    Public Property DiagonalBracePrefix As String
        Get
            Return CStr(Me("DiagonalBracePrefix").Value)
        End Get
        Set(value As String)
            Me("DiagonalBracePrefix").Value = value
        End Set
    End Property

    Public Property DiagonalBraceRoleName As String
        Get
            Return CStr(Me("DiagonalBraceModelRoleName").Value)
        End Get
        Set(value As String)
            Me("DiagonalBraceModelRoleName").Value = value
        End Set
    End Property

    Public Property DiagonalBraceOthers As String
        Get
            Return CStr(Me("DiagonalBraceOthers").Value)
        End Get
        Set(value As String)
            Me("DiagonalBraceOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Bolt settings are plain strings. BoltsModelRoleName is read by TalvedexCreateAllRoles to
    ''' name the bolt role.
    ''' </summary>
    Public Property BoltsType As String
        Get
            Return CStr(Me("BoltsType").Value)
        End Get
        Set(value As String)
            Me("BoltsType").Value = value
        End Set
    End Property

    Public Property BoltsGrade As String
        Get
            Return CStr(Me("BoltsGrade").Value)
        End Get
        Set(value As String)
            Me("BoltsGrade").Value = value
        End Set
    End Property

    Public Property BoltsAssembly As String
        Get
            Return CStr(Me("BoltsAssembly").Value)
        End Get
        Set(value As String)
            Me("BoltsAssembly").Value = value
        End Set
    End Property

    Public Property BoltsCoating As String
        Get
            Return CStr(Me("BoltsCoating").Value)
        End Get
        Set(value As String)
            Me("BoltsCoating").Value = value
        End Set
    End Property

    Public Property BoltsModelRoleName As String
        Get
            Return CStr(Me("BoltsModelRoleName").Value)
        End Get
        Set(value As String)
            Me("BoltsModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Weld type, surface shape and preparation are stored as integer codes. CInt rounds a
    ''' fractional stored value to the nearest integer and sends halves to the even one, so 2.5
    ''' reads back as 2 and 3.5 as 4.
    ''' </summary>
    Public Property UpperWeldType As Integer
        Get
            Return CInt(Me("UpperWeldType").Value)
        End Get
        Set(value As Integer)
            Me("UpperWeldType").Value = value
        End Set
    End Property

    Public Property UpperWeldSurfaceShape As Integer
        Get
            Return CInt(Me("UpperWeldSurfaceShape").Value)
        End Get
        Set(value As Integer)
            Me("UpperWeldSurfaceShape").Value = value
        End Set
    End Property

    Public Property UpperWeldPreparation As Integer
        Get
            Return CInt(Me("UpperWeldPreparation").Value)
        End Get
        Set(value As Integer)
            Me("UpperWeldPreparation").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Sizes and distances are read through CDbl, so a value stored as an Integer or a numeric
    ''' string still comes back as a Double.
    ''' </summary>
    Public Property UpperWeldSize As Double
        Get
            Return CDbl(Me("UpperWeldSize").Value)
        End Get
        Set(value As Double)
            Me("UpperWeldSize").Value = value
        End Set
    End Property

    Public Property LowerWeldType As Integer
        Get
            Return CInt(Me("LowerWeldType").Value)
        End Get
        Set(value As Integer)
            Me("LowerWeldType").Value = value
        End Set
    End Property

    Public Property LowerWeldSurfaceShape As Integer
        Get
            Return CInt(Me("LowerWeldSurfaceShape").Value)
        End Get
        Set(value As Integer)
            Me("LowerWeldSurfaceShape").Value = value
        End Set
    End Property

    Public Property LowerWeldPreparation As Integer
        Get
            Return CInt(Me("LowerWeldPreparation").Value)
        End Get
        Set(value As Integer)
            Me("LowerWeldPreparation").Value = value
        End Set
    End Property

    Public Property LowerWeldSize As Double
        Get
            Return CDbl(Me("LowerWeldSize").Value)
        End Get
        Set(value As Double)
            Me("LowerWeldSize").Value = value
        End Set
    End Property

    Public Property LowerWeldDistanceFromUpper As Double
        Get
            Return CDbl(Me("LowerWeldDistanceFromUpper").Value)
        End Get
        Set(value As Double)
            Me("LowerWeldDistanceFromUpper").Value = value
        End Set
    End Property

    Public Property WeldLocation As String
        Get
            Return CStr(Me("WeldLocation").Value)
        End Get
        Set(value As String)
            Me("WeldLocation").Value = value
        End Set
    End Property

    Public Property WeldSingleLength As Double
        Get
            Return CDbl(Me("WeldSingleLength").Value)
        End Get
        Set(value As Double)
            Me("WeldSingleLength").Value = value
        End Set
    End Property

    Public Property WeldContinuous As Integer
        Get
            Return CInt(Me("WeldContinuous").Value)
        End Get
        Set(value As Integer)
            Me("WeldContinuous").Value = value
        End Set
    End Property

    Public Property WeldText As String
        Get
            Return CStr(Me("WeldText").Value)
        End Get
        Set(value As String)
            Me("WeldText").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Clears EavesBraceCleatChangeHand before delegating, so the base query starts with the hand
    ''' flag off whatever value an earlier run left.
    ''' </summary>
    Public Overrides Sub Query(pAstUI As AstUI)
        Me.EavesBraceCleatChangeHand = False
        MyBase.Query(pAstUI)
    End Sub

    Public Overrides Sub GetUserPages(pagesRet As RulePageArray, pPropSheetData As PropertySheetData)
        ' Any exception while building the pages is shown in a message box and not rethrown. The
        ' caller then continues with whatever pages were added before the failure.
        Try
            'Set the general title for the user pages
            ApplicationPrompt = 83966
            ' The prompt is assigned first because the main title is copied from it.
            Me.Dialogs.MainTitle = Me.ApplicationPrompt

            'Set the first page bitmap
            Me.Dialogs.FirstPageBitmap = 21031

            ' Pages are added in a fixed order, so this method adds three pages for a non-eaves
            ' beam and four for an eaves beam.
            Me.Dialogs.Add(New TalvedexSideRestraintSystemPage, 83815)
            Me.Dialogs.Add(New TalvedexSideVerticalRailsPage, 83961)
            ' When IsEavesBeam is True, the eaves hanger page goes between the vertical rails and
            ' diagonal braces pages.
            If Me.IsEavesBeam Then
                Me.Dialogs.Add(New TalvedexSideEavesHangerPage, 83947)
            End If
            Me.Dialogs.Add(New TalvedexSideDiagonalBracesPage, 83936)

            ' The base call comes after this method's pages are registered, so it works with the
            ' full Dialogs list.
            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation + vbOKOnly, Me.ApplicationTitle)
        End Try
    End Sub

    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        ' The name is fixed and the function always reports success, whatever the joint's settings
        ' are.
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    Public Overrides Sub CreateObjects()
        Try
            ' Base objects are created first. ResultObjects, which is merged below, is read only
            ' after both this call and TalvedexCreateObjects have run.
            MyBase.CreateObjects()
            'IJoint::MCreateObjectsArray Method (IJoint)
            'Creates an object array to define the Joint Defined Logical Group object when 
            'passed to IJoint::MCreatedObjects property.
            m_EavesBraceCleats = ThisJoint.CreateObjectsArray()
            ' m_EavesBraceCleats is replaced with a new array from the joint just before this
            ' call, so cleats from an earlier run are not carried into this one.
            TalvedexCreateObjects()

            'IJoint::MCreateObjectsArray Method (IJoint)
            'Creates an object array to define the Joint Defined Logical Group object when 
            'passed to IJoint::MCreatedObjects property.
            Dim colObj As AstObjectsArr = ThisJoint.CreateObjectsArray()

            ' The merged array holds the eaves brace cleats first and then ResultObjects, each in
            ' its own index order. For example, 2 cleats and 5 results give 7 entries, with the
            ' cleats at positions 0 and 1.
            Dim Counter As Integer
            ' When Count is 0 the loop runs from 0 to -1 and adds nothing, so an empty source is
            ' skipped without a special case.
            For Counter = 0 To m_EavesBraceCleats.Count - 1
                colObj.Add(m_EavesBraceCleats(Counter))
            Next

            For Counter = 0 To ResultObjects.Count - 1
                colObj.Add(ResultObjects(Counter))
            Next

            'IJoint::MCreatedObjects Property (IJoint)
            'When reading this property, returns the Joint Defined Logical Group object from 
            'the last time the IJoint::MSaveData method was following IJoint::MUpdateCreatedObjects during 
            'the execution of a rule. 
            'When writing to this property, it updates the Joint Defined Logical Group object. The object
            'array required to define the Joint Defined Logical Group object is created with 
            'IJoint::MCreateObjectsArray Method.
            ThisJoint.CreatedObjects = colObj
            'IJoint::MSaveData Method (IJoint)
            'Saves user input data to the system. The system saves the various pieces of data in
            'order to recreate the object during future modifications. 
            'The method should be called when the parameters collection has completed 
            'construction and all reference objects (Roles, Points) have been created.
            ThisJoint.SaveData(Me)

            'IDialogs::MUpdateDisplays Method (IDialogs)
            'Updates the display of parameter objects in the UI after the rule is executed. 
            'This is called in order to coordinate the variables that are defined in the 
            'GetUserPages method to the actual objects in the parameter collection.
            Me.Dialogs.UpdateDisplays()


            'IJoint::MUpdateDrivenConstruction Method (IJoint)
            'Ensures that all objects attached to the joint are correctly updated following 
            'the execution of a rule. Typically called after initial creation
            If Me.Status.IsFirstRun Then
                ' Driven construction is updated only on the first run. Later runs skip this call
                ' and rely on SaveData and UpdateDisplays above.
                ThisJoint.UpdateDrivenConstruction()
            End If

        Catch comex As System.Runtime.InteropServices.COMException
            ' A COM error is shown and then rethrown with a bare Throw, which keeps the original
            ' exception and its stack trace for the caller.
            MsgBox(comex.Message, vbExclamation + vbOKOnly, Me.ApplicationTitle)
            Throw
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation + vbOKOnly, Me.ApplicationTitle)
            ' Any other exception is shown and then replaced by CancelRuleException. Callers see a
            ' cancel rather than the original exception type, whose message appears only in the
            ' message box.
            Throw New CancelRuleException
        End Try
    End Sub

    Private Sub TalvedexCreateAllRoles()
        ' The role name is the configured model role name with #1 appended, so a
        ' BoltsModelRoleName of Bolts gives the role name Bolts#1.
        m_BoltsRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(Me.BoltsModelRoleName & "#1", eClassType.ObjTypeBoltAssembly, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)

        ' Unlike the bolt role, the weld role has a fixed name that comes from no property. Three
        ' numbered attributes on it are then each set to 1.
        m_WeldsRole = ASBaseLibrary.ConstructionHelpers.ConstructRole("Weld#11", eClassType.ObjTypeGeneralWeld, False)
        m_WeldsRole.Attribute(243) = 1
        m_WeldsRole.Attribute(249) = 1
        m_WeldsRole.Attribute(248) = 1

    End Sub

End Class
