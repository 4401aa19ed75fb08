' Stand-in for the CAD host's automation type library (AstSTEELAUTOMATIONLib): enumerations.
' One member per spelling used by the rules; spellings of one meaning share one value.
Namespace AstSTEELAUTOMATIONLib

    ''' <summary>200 any beam, 203 straight beam, 209 bent beam, 301 plate, 406 bolt, 501 hole, 701 notch, 801 weld.</summary>
    Public Enum eClassType
        classTypeBeam = 200
        classTypeStraightBeam = 203
        CLASS_STRAIGHT_BEAM = 203
        StraightBeam = 203
        ACAD_OBJ_ISTRAIGHTBEAM = 203
        eStraightBeam = 203
        ClassType_StraightBeam = 203
        eStraightBeamType = 203
        cltStraightBeam = 203
        eIStraightBeam = 203
        eStraightBeamObject = 203
        eClassBeam = 203
        BEAM_MIDDLE_PART = 203
        classTypeCoolProfCircularBent = 209
        cltPlate = 301
        CLASS_BOLT = 406
        Bolt = 406
        eClassBolt = 406
        ACAD_OBJ_IBOLT = 406
        ObjTypeBoltAssembly = 406
        AST_BOLTONBEAM = 406
        AST_BOLTSARRAY = 406
        AST_BOLT = 406
        ClassType_Anchor = 406
        ClassType_RectWasher = 406
        ClassType_RoundWasher = 406
        eIHole = 501
        eHoleObject = 501
        cltBeamMultiContourNotch = 701
        classTypeWeld = 801
        ObjTypeGeneralWeld = 801
    End Enum

    Public Enum eBeamEnd
        eEndNotDefined = 0
        eNoBeamEnd = 0
        beamStart = 1
        BEAM_END_FLANGE = 1
        startBeam = 1
        ObjectStartOfAxis = 1
        eBEFrom = 1
        eStartPoint = 1
        eStart = 1
        eBeamStart = 1
        BE_EndStart = 1
        eEndStart = 1
        eBeamEndStart = 1
        beamEnd = 2
        BEAM_END_NORMAL = 2
        EndBeam = 2
        ObjectEndOfAxis = 2
        eBETo = 2
        eEndPoint = 2
        eEnd = 2
        eBeamStop = 2
        BE_EndEnd = 2
        eEndEnd = 2
        END_BEAM_END = 2
    End Enum

    ''' <summary>Imported by type in one piece that names eStartBeam/eEndBeam bare; values equal eBeamEnd's.</summary>
    Public Enum eEndType
        eStartBeam = 1
        eEndBeam = 2
    End Enum

    ''' <summary>1 shop, 2 site.</summary>
    Public Enum eAssembleLocation
        assembleLocShop = 1
        ASSEMBLE_LOCATION_MATERIAL_FLANGE_1 = 1
        KIJP = 1
        FromLower = 1
        eAssL_Sequence1 = 1
        eInShopAssembly = 1
        AL_SECONDARY = 1
        eFab = 1
        eShop = 1
        MAIN_PART_ASSEMBLY = 1
        byThisSideObjects = 2
        ASSEMBLE_LOCATION_DEFAULT = 2
        IJK = 2
        FromHigher = 2
        ASSEMBLE_CREATE = 2
        eAssL_Sequence0 = 2
        eOnSiteAssembly = 2
        ON_SITE_ASSEMBLY = 2
        eTOP = 2
        AL_PRIMARY = 2
        eAssy = 2
    End Enum

    ''' <summary>Imported by type in one piece that names AssembleOnFirst/Second bare; values equal eAssembleLocation's.</summary>
    Public Enum eSide
        AssembleOnSecond = 1
        AssembleOnFirst = 2
    End Enum

    Public Enum eWeldSeam
        eWeldSeamMainFirst = 0
        eTopSeam = 0
        ePrimaryWeld = 0
        eUpperSeam = 0
        UPPERSEAM = 0
        WSEAM_UPPER = 0
        WELD_SEAM1 = 0
        SeamA = 0
        First = 0
        eWeld_Main_flg = 0
        eWeldSeamMainSecond = 1
        eBottomSeam = 1
        eSecondaryWeld = 1
        eLowerSeam = 1
        LOWERSEAM = 1
        WSEAM_LOWER = 1
        WELD_SEAM2 = 1
        SeamB = 1
        Second = 1
        eWeld_Section_married_flg = 1
    End Enum

    Public Enum eWeldType
        eWeldTypeFillet = 0
    End Enum
    Public Enum eWeldSurface
        eWeldSurfaceFlat = 0
    End Enum
    Public Enum eWeldSeamExecType
        eWeldSeamExecNone = 0
    End Enum

    Public Enum eHoleType
        eRound = 1
        eBHole = 1
        eRoundHole = 1
        eNomHole = 1
        RoundHole = 1
        VLOT = 1
        ROUND_HOLE = 1
        eHoleRound = 1
        Normal = 1
        eHClearance = 1
        CountersunkHeadInside = 2
        VSOT = 2
        COUNTER_SUNK_ROUND_HOLE = 2
        eHoleSunkHexed = 2
        SlottedWithCircularEndFull = 2
        eHTranslated = 2
        ASTSUNKHOLE = 2
        eSLOTTED = 3
        eSlottedHole = 3
        ROUND_SLOT_HOLE = 3
        eHoleSlotted = 3
        ASTOVALHOLE = 3
    End Enum

    Public Enum ePatternArranger
        eRectangular = 1
        eRectangularArranger = 1
    End Enum

    Public Enum eAxisDirection
        eXAxisDir = 1
        ASTDIRECTION_Y = 2
        eZAxisDir = 3
        Z_Axis = 3
        W = 3
    End Enum

    ''' <summary>Profile dimension codes: 1 depth (h), 2 width (b), 3 web thickness, 4 flange thickness, 6 lip length. The spellings
    ''' the rules read a plate's thickness by (h, PROF_H, Depth_h, t1, LSecondDim, ISTRAIGHT_PROF_WIDTH) read the depth,
    ''' which is a flat's thickness.</summary>
    Public Enum eProfCommonData
        profDepth = 1
        eProfCD_Height = 1
        h = 1
        PROF_H = 1
        Depth_h = 1
        t1 = 1
        LSecondDim = 1
        ISTRAIGHT_PROF_WIDTH = 1
        profWidth = 2
        eProfWidth = 2
        b = 2
        PCD_WIDTH = 2
        ePCD_PROF_WIDTH = 2
        eWidth = 2
        ISTRAIGHT_PROF_FLANGE_WIDTH = 2
        eDataCode_bflange = 2
        eDataCode_tflange = 2
        eWebThickness = 3
        eFlangeThickness = 4
        eLipLength = 6
    End Enum

    ''' <summary>Reference axis on the section, value = 3·row + column: row 0 top (+Z), 1 centre, 2 bottom (−Z);
    ''' column 0 left (−Y), 1 centre, 2 right (+Y).</summary>
    Public Enum eProfRefAxis
        eProfLeftTop = 0
        eUpperFlge = 1
        ISTRAIGHT_BEAM_FLANGE = 1
        eProfRightTop = 2
        PROF_RefAxis_Z = 2
        SuperiorExternalAngularfAxis = 2
        WebMaxZTopFlangeMaxY = 2
        Abs_Y = 2
        eRefAxisY = 2
        ISTRAIGHT_BEAM_WEB = 3
        CENTRE_CENTRE = 4
        PRA_GC = 4
        PROF_RefAxis_Standard = 4
        XAxis = 4
        eRefAxisX = 4
        CENTRE_BOTTOM = 7
    End Enum

    Public Enum eBodyContext
        BC_NULL = 0
        kNormal = 0
        kNormalBody = 0
        eGeneral = 0
        eNormal = 0
        eBody = 0
        eBodyUncut = 1
        bodyContextMaxDetailed = 2
        eTwinGeometry = 3
    End Enum

    Public Enum eAttributeCodes
        eAtt_CreateObjects = 101
        BOLT_ICD_TYPE_BGEO = 102
        ABA_BOLT_HOLETOL = 103
        AttribJointOverlapBeam = 104
        attribRoofWeldPlant = 243
        attribRoofWeldReservation = 248
        attribRoofWeldReservedString = 249
    End Enum

    Public Enum eSinglePartUsedForBOM
        SinglePartNotUsedForBOM = 0
    End Enum
    Public Enum eSinglePartUsedForNumbering
        SinglePartNotUsedForNumbering = 0
    End Enum
    Public Enum eMainPartUsedForBOM
        MainPartNotUsedForBOM = 0
    End Enum
    Public Enum eMainPartUsedForNumbering
        MainPartNotUsedForNumbering = 0
    End Enum

    Public Enum eAstColorMethod
        eACMUsingColorIndex = 0
        eACMUsingRGBColor = 1
    End Enum
    Public Enum AstColorIndex
        aciByLayer = 256
    End Enum

    Public Enum eRuleExportDataType
        eRuleExportDataType_enum = 0
        eRuleExportDataType_boolean = 1
    End Enum

    ' Imported by type in one piece; nothing is named from them.
    Public Enum eEquivalenceCode
        eEquivalenceNone = 0
    End Enum
    Public Enum ePointLocation
        ePointLocationNone = 0
    End Enum
    Public Enum eMirrorFace
        eMirrorFaceNone = 0
    End Enum
    Public Enum eProfGeomData
        eProfGeomDataNone = 0
    End Enum
    Public Enum eRefSteeredAxis
        eRefSteeredAxisNone = 0
    End Enum
    Public Enum eRotate
        eRotateNone = 0
    End Enum
    Public Enum eSymbolObjectTag
        eSymbolObjectTagNone = 0
    End Enum
    Public Enum eUnion
        eUnionNone = 0
    End Enum

End Namespace
