' Registers and exposes the named settings that UltraSideRailAntiSag keeps for its side rail
' restraint joint, and builds the dialog pages used to edit them. SupplyProperties first lets the
' base class register its own entries. It then adds this joint's entries to JointProperties under
' string keys with default values, using ePersistency.Constant for the part-catalogue groups
' (materials, coatings, names, bolts, welds) and ePersistency.Persistent for the other settings.
' The typed properties at the top read and write some of those entries through the joint's string
' indexer, so each key they use must match a key registered in SupplyProperties. Query,
' GetUserPages and the filer overrides each call the base implementation, and Query also copies
' the strut type into its "Old" slot afterwards.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib


Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ' New 1.5.3
    '__________________________________________________________________________________________
    ' Properties for stantions
    '__________________________________________________________________________________________

    Public Property EavesStiffenerCleatOthers As String
        Get
            ' Each wrapper looks up its entry by the exact string passed to Me(...). Renaming the
            ' property leaves the key unchanged, but changing the string breaks the link to the
            ' entry registered in SupplyProperties. In this file, only the Eaves Stiffener
            ' "Others" entry, the Eaves Brace Cleat, End Cleat, bolt and weld entries have typed
            ' wrappers.
            Return Me("EavesStiffenerCleatOthers").Value
        End Get
        Set(value As String)
            Me("EavesStiffenerCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The six EavesBraceCleat wrappers mirror the six keys in the Eaves Brace Cleat block below.
    ''' Each reads an empty string until something assigns it.
    ''' </summary>
    Public Property EavesBraceCleatMaterial As String
        Get
            Return Me("EavesBraceCleatMaterial").Value
        End Get
        Set(value As String)
            Me("EavesBraceCleatMaterial").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatCoating As String
        Get
            Return Me("EavesBraceCleatCoating").Value
        End Get
        Set(value As String)
            Me("EavesBraceCleatCoating").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatName As String
        Get
            Return Me("EavesBraceCleatName").Value
        End Get
        Set(value As String)
            Me("EavesBraceCleatName").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatCommodity As String
        Get
            Return Me("EavesBraceCleatCommodity").Value
        End Get
        Set(value As String)
            Me("EavesBraceCleatCommodity").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatModelRoleName As String
        Get
            Return Me("EavesBraceCleatModelRoleName").Value
        End Get
        Set(value As String)
            Me("EavesBraceCleatModelRoleName").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatOthers As String
        Get
            Return Me("EavesBraceCleatOthers").Value
        End Get
        Set(value As String)
            Me("EavesBraceCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the End Cleat entries: the getter returns the stored Value and the setter
    ''' replaces it, with no check on the text.
    ''' </summary>
    Public Property EndCleatMaterial As String
        Get
            Return Me("EndCleatMaterial").Value
        End Get
        Set(value As String)
            Me("EndCleatMaterial").Value = value
        End Set
    End Property
    Public Property EndCleatCoating As String
        Get
            Return Me("EndCleatCoating").Value
        End Get
        Set(value As String)
            Me("EndCleatCoating").Value = value
        End Set
    End Property
    Public Property EndCleatName As String
        Get
            Return Me("EndCleatName").Value
        End Get
        Set(value As String)
            Me("EndCleatName").Value = value
        End Set
    End Property
    Public Property EndCleatCommodity As String
        Get
            Return Me("EndCleatCommodity").Value
        End Get
        Set(value As String)
            Me("EndCleatCommodity").Value = value
        End Set
    End Property
    Public Property EndCleatModelRoleName As String
        Get
            Return Me("EndCleatModelRoleName").Value
        End Get
        Set(value As String)
            Me("EndCleatModelRoleName").Value = value
        End Set
    End Property
    Public Property EndCleatOthers As String
        Get
            Return Me("EndCleatOthers").Value
        End Get
        Set(value As String)
            Me("EndCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Bolt wrappers start from the defaults registered below. A fresh joint reads BoltsType "SET",
    ''' BoltsGrade "8.8", BoltsAssembly "Standard", BoltsCoating "BZP" and BoltsModelRoleName
    ''' "Bolt".
    ''' </summary>
    Public Property BoltsType As String
        Get
            Return Me("BoltsType").Value
        End Get
        Set(value As String)
            Me("BoltsType").Value = value
        End Set
    End Property
    Public Property BoltsGrade As String
        Get
            Return Me("BoltsGrade").Value
        End Get
        Set(value As String)
            Me("BoltsGrade").Value = value
        End Set
    End Property
    Public Property BoltsAssembly As String
        Get
            Return Me("BoltsAssembly").Value
        End Get
        Set(value As String)
            Me("BoltsAssembly").Value = value
        End Set
    End Property
    Public Property BoltsCoating As String
        Get
            Return Me("BoltsCoating").Value
        End Get
        Set(value As String)
            Me("BoltsCoating").Value = value
        End Set
    End Property
    Public Property BoltsModelRoleName As String
        Get
            Return Me("BoltsModelRoleName").Value
        End Get
        Set(value As String)
            Me("BoltsModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Weld type, surface shape and preparation are stored as plain integers, and nothing here
    ''' interprets their codes. A new joint reads 9 for UpperWeldType and 0 for shape and
    ''' preparation.
    ''' </summary>
    Public Property UpperWeldType As Integer
        Get
            Return Me("UpperWeldType").Value
        End Get
        Set(value As Integer)
            Me("UpperWeldType").Value = value
        End Set
    End Property
    Public Property UpperWeldSurfaceShape As Integer
        Get
            Return Me("UpperWeldSurfaceShape").Value
        End Get
        Set(value As Integer)
            Me("UpperWeldSurfaceShape").Value = value
        End Set
    End Property
    Public Property UpperWeldPreparation As Integer
        Get
            Return Me("UpperWeldPreparation").Value
        End Get
        Set(value As Integer)
            Me("UpperWeldPreparation").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The registered default is 6.0, so an unchanged joint returns 6.0 here.
    ''' </summary>
    Public Property UpperWeldSize As Double
        Get
            Return Me("UpperWeldSize").Value
        End Get
        Set(value As Double)
            Me("UpperWeldSize").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The lower weld set mirrors the upper one key for key and starts from the same defaults: type
    ''' 9, shape 0, preparation 0, size 6.0.
    ''' </summary>
    Public Property LowerWeldType As Integer
        Get
            Return Me("LowerWeldType").Value
        End Get
        Set(value As Integer)
            Me("LowerWeldType").Value = value
        End Set
    End Property
    Public Property LowerWeldSurfaceShape As Integer
        Get
            Return Me("LowerWeldSurfaceShape").Value
        End Get
        Set(value As Integer)
            Me("LowerWeldSurfaceShape").Value = value
        End Set
    End Property
    Public Property LowerWeldPreparation As Integer
        Get
            Return Me("LowerWeldPreparation").Value
        End Get
        Set(value As Integer)
            Me("LowerWeldPreparation").Value = value
        End Set
    End Property
    Public Property LowerWeldSize As Double
        Get
            Return Me("LowerWeldSize").Value
        End Get
        Set(value As Double)
            Me("LowerWeldSize").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0.1. It is a separate entry from the two weld sizes, so setting either size
    ''' leaves it unchanged.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper As Double
        Get
            Return Me("LowerWeldDistanceFromUpper").Value
        End Get
        Set(value As Double)
            Me("LowerWeldDistanceFromUpper").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Free text with default "Shop"; this wrapper enforces no list of allowed values.
    ''' </summary>
    Public Property WeldLocation As String
        Get
            Return Me("WeldLocation").Value
        End Get
        Set(value As String)
            Me("WeldLocation").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0.0 and accepts any Double, including zero or negative lengths.
    ''' </summary>
    Public Property WeldSingleLength As Double
        Get
            Return Me("WeldSingleLength").Value
        End Get
        Set(value As Double)
            Me("WeldSingleLength").Value = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer entry rather than a Boolean, defaulting to 0.
    ''' </summary>
    Public Property WeldContinuous As Integer
        Get
            Return Me("WeldContinuous").Value
        End Get
        Set(value As Integer)
            Me("WeldContinuous").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to an empty string.
    ''' </summary>
    Public Property WeldText As String
        Get
            Return Me("WeldText").Value
        End Get
        Set(value As String)
            Me("WeldText").Value = value
        End Set
    End Property

    ' End

    Protected Overrides Sub SupplyProperties()
        ' The base registration runs first, so every entry below is added on top of whatever
        ' SideAntiSagBase2 registers.
        MyBase.SupplyProperties()

        ' Each Add gives a key, a default, a persistency mode, an optional property kind, a
        ' skipped argument and two Boolean flags. The default sets the starting value the wrappers
        ' read back: strings start as "", numbers as 0 or 0.0, and flags as False unless shown
        ' otherwise.
        With Me.JointProperties
            ' In this group every entry starts as an empty string except SwapFirstType, which
            ' starts at 1.
            .Add("SideRailStrutType", "", ePersistency.Persistent, , , True, True)
            ' Registered with both trailing flags False, unlike SideRailStrutType. Query
            ' overwrites it with a copy of SideRailStrutType after each base query.
            .Add("SideRailStrutTypeOld", "", ePersistency.Persistent, , , False, False)
            .Add("SideRailCladdingFixingType", "", ePersistency.Persistent, , , True, True)
            .Add("SideRailCladdingWt", "", ePersistency.Persistent, , , True, True)
            .Add("SideRailFlushWeb", "", ePersistency.Persistent, , , True, True)
            .Add("VerticalRailFixingFace", "", ePersistency.Persistent, , , True, True)
            .Add("VerticalRailPCRSection", "", ePersistency.Persistent, , , True, True)
            .Add("SwapFirstType", 1, ePersistency.Persistent, , , True, True)

            ' These four switches, and EavesBraceCleatChangeHand, start at 0. The change-hand
            ' entry is the only one here whose trailing flags are both False.
            .Add("FactoryAssembledVRCleats", 0, ePersistency.Persistent, , , True, True)
            .Add("SideRailSupportHanger", 0, ePersistency.Persistent, , , True, True)
            .Add("EavesBraceCleat", 0, ePersistency.Persistent, , , True, True)
            .Add("CounterSunkBolts", 0, ePersistency.Persistent, , , True, True)
            .Add("EavesBraceCleatChangeHand", 0, ePersistency.Persistent, , , False, False)

            ' The key is spelled "DiagonalBraceUseDesingRule", and any lookup must use that exact
            ' spelling. It starts at 0, and DiagonalBraceRailLevels starts empty.
            .Add("DiagonalBraceUseDesingRule", 0, ePersistency.Persistent, , , True, True)
            .Add("DiagonalBraceRailLevels", "", ePersistency.Persistent, , , True, True)

            ' Left-hand diagonal brace settings start at "RailCleatStandard" for the top fixing,
            ' 33.0 for bolt position X, 50.0 for setting-out X and 150.0 for setting-out Y.
            .Add("SideDiagonalBraceTopFixingLeft", "RailCleatStandard", ePersistency.Persistent, ePropertyKind.Enum, , True, True)
            .Add("SideDiagonalBraceBoltPositionXLeft", 33.0, ePersistency.Persistent, ePropertyKind.Enum, , True, True)
            .Add("SideDiagonalBraceSettingOutXLeft", 50.0, ePersistency.Persistent, ePropertyKind.Enum, , True, True)
            .Add("SideDiagonalBraceSettingOutYLeft", 150.0, ePersistency.Persistent, ePropertyKind.Enum, , True, True)
            ' Starts False and is the only entry in these two groups registered as
            ' ePropertyKind.Boolean.
            .Add("SideDiagonalBraceTopFixingEqualBothSides", False, ePersistency.Persistent, ePropertyKind.Boolean, , True, True)

            ' The same four keys with a "Right" suffix and identical defaults, so a fresh joint
            ' starts with matching left and right fixings whatever the equal-sides flag holds.
            .Add("SideDiagonalBraceTopFixingRight", "RailCleatStandard", ePersistency.Persistent, ePropertyKind.Enum, , True, True)
            .Add("SideDiagonalBraceBoltPositionXRight", 33.0, ePersistency.Persistent, ePropertyKind.Enum, , True, True)
            .Add("SideDiagonalBraceSettingOutXRight", 50.0, ePersistency.Persistent, ePropertyKind.Enum, , True, True)
            .Add("SideDiagonalBraceSettingOutYRight", 150.0, ePersistency.Persistent, ePropertyKind.Enum, , True, True)

            ' Both angle limits start at 0.0 and carry True then False in the trailing flags,
            ' unlike the True, True entries above.
            .Add("MinAngleOfDiagonalBrace", 0.0, ePersistency.Persistent, , , True, False)
            .Add("MaxAngleOfDiagonalBrace", 0.0, ePersistency.Persistent, , , True, False)

            ' LotOrPhase starts empty with flags True, False. The three Is... entries that follow
            ' start False and have both trailing flags False.
            .Add("LotOrPhase", "", ePersistency.Persistent, , , True, False)
            .Add("IsCSection", False, ePersistency.Persistent, , , False, False)
            .Add("IsPCRdrawn", False, ePersistency.Persistent, 4, , False, False)
            .Add("IsHDSDTB", False, ePersistency.Persistent, ePropertyKind.Enum, , False, False)


            ' New properties of the Ultra rail 18.02.2026
            '__________________________________________________________________________________________
            ' New properties for part summaries in Catalogues
            '__________________________________________________________________________________________
            ' Side Rail Strut
            .Add("SRSMaterial", "", ePersistency.Constant, , , True, False)
            ' Each catalogue part group from here on registers Material, Coating, Name, Commodity
            ' and ModelRoleName, then Prefix for the strut, rail and brace groups, then Others.
            ' All start as empty strings, use ePersistency.Constant, and carry True, False in the
            ' trailing flags.
            .Add("SRSCoating", "", ePersistency.Constant, , , True, False)
            .Add("SRSName", "", ePersistency.Constant, , , True, False)
            .Add("SRSCommodity", "", ePersistency.Constant, , , True, False)
            .Add("SRSModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("SRSPrefix", "", ePersistency.Constant, , , True, False)
            .Add("SRSOthers", "", ePersistency.Constant, , , True, False)


            ' Tubular Strut
            .Add("TubularStrutMaterial", "", ePersistency.Constant, , , True, False)
            ' Tubular strut keys follow the SRS pattern exactly, including Prefix.
            .Add("TubularStrutCoating", "", ePersistency.Constant, , , True, False)
            .Add("TubularStrutName", "", ePersistency.Constant, , , True, False)
            .Add("TubularStrutCommodity", "", ePersistency.Constant, , , True, False)
            .Add("TubularStrutModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("TubularStrutPrefix", "", ePersistency.Constant, , , True, False)
            .Add("TubularStrutOthers", "", ePersistency.Constant, , , True, False)

            ' PCR
            .Add("PCRMaterial", "", ePersistency.Constant, , , True, False)
            ' PCR keys follow the same seven-key pattern.
            .Add("PCRCoating", "", ePersistency.Constant, , , True, False)
            .Add("PCRName", "", ePersistency.Constant, , , True, False)
            .Add("PCRCommodity", "", ePersistency.Constant, , , True, False)
            .Add("PCRModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("PCRPrefix", "", ePersistency.Constant, , , True, False)
            .Add("PCROthers", "", ePersistency.Constant, , , True, False)

            ' PCS 2.1.0
            .Add("PCSMaterial", "", ePersistency.Constant, , , True, False)
            ' PCS keys follow the same seven-key pattern as PCR, differing only in the key prefix.
            .Add("PCSCoating", "", ePersistency.Constant, , , True, False)
            .Add("PCSName", "", ePersistency.Constant, , , True, False)
            .Add("PCSCommodity", "", ePersistency.Constant, , , True, False)
            .Add("PCSModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("PCSPrefix", "", ePersistency.Constant, , , True, False)
            .Add("PCSOthers", "", ePersistency.Constant, , , True, False)

            ' Vertical Rail 1.3.1
            .Add("VerticalRailMaterial", "", ePersistency.Constant, , , True, False)
            ' Vertical rail keys follow the same seven-key pattern.
            .Add("VerticalRailCoating", "", ePersistency.Constant, , , True, False)
            .Add("VerticalRailName", "", ePersistency.Constant, , , True, False)
            .Add("VerticalRailCommodity", "", ePersistency.Constant, , , True, False)
            .Add("VerticalRailModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("VerticalRailPrefix", "", ePersistency.Constant, , , True, False)
            .Add("VerticalRailOthers", "", ePersistency.Constant, , , True, False)


            ' Heavy Duty Strut
            .Add("HeavyDutyStrutMaterial", "", ePersistency.Constant, , , True, False)
            ' Heavy duty strut keys follow the same seven-key pattern.
            .Add("HeavyDutyStrutCoating", "", ePersistency.Constant, , , True, False)
            .Add("HeavyDutyStrutName", "", ePersistency.Constant, , , True, False)
            .Add("HeavyDutyStrutCommodity", "", ePersistency.Constant, , , True, False)
            .Add("HeavyDutyStrutModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("HeavyDutyStrutPrefix", "", ePersistency.Constant, , , True, False)
            .Add("HeavyDutyStrutOthers", "", ePersistency.Constant, , , True, False)

            ' Diagonal Brace of DB
            .Add("DiagonalBraceMaterial(DB)", "", ePersistency.Constant, , , True, False)
            ' These keys carry the literal suffix "(DB)" inside the string, for example
            ' "DiagonalBraceCoating(DB)", so any lookup must include the parentheses.
            .Add("DiagonalBraceCoating(DB)", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceName(DB)", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceCommodity(DB)", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceModelRoleName(DB)", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBracePrefix(DB)", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceOthers(DB)", "", ePersistency.Constant, , , True, False)

            ' End Cleat of Diagonal Brace
            .Add("DiagonalBraceEndCleatMaterial", "", ePersistency.Constant, , , True, False)
            ' From here to the bolts, the cleat groups register no Prefix key, only the other six
            ' suffixes.
            .Add("DiagonalBraceEndCleatCoating", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceEndCleatName", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceEndCleatCommodity", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceEndCleatModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("DiagonalBraceEndCleatOthers", "", ePersistency.Constant, , , True, False)

            ' Eaves Stiffener Cleat
            .Add("EavesStiffenerCleatMaterial", "", ePersistency.Constant, , , True, False)
            ' Of this group, only EavesStiffenerCleatOthers has a typed wrapper in this file.
            .Add("EavesStiffenerCleatCoating", "", ePersistency.Constant, , , True, False)
            .Add("EavesStiffenerCleatName", "", ePersistency.Constant, , , True, False)
            .Add("EavesStiffenerCleatCommodity", "", ePersistency.Constant, , , True, False)
            .Add("EavesStiffenerCleatModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("EavesStiffenerCleatOthers", "", ePersistency.Constant, , , True, False)

            ' Eaves Brace Cleat
            .Add("EavesBraceCleatMaterial", "", ePersistency.Constant, , , True, False)
            ' All six keys here have matching wrappers at the top of the class. Changing a key
            ' here without changing the wrapper's string points that wrapper at an unregistered
            ' key.
            .Add("EavesBraceCleatCoating", "", ePersistency.Constant, , , True, False)
            .Add("EavesBraceCleatName", "", ePersistency.Constant, , , True, False)
            .Add("EavesBraceCleatCommodity", "", ePersistency.Constant, , , True, False)
            .Add("EavesBraceCleatModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("EavesBraceCleatOthers", "", ePersistency.Constant, , , True, False)

            ' End Cleat
            .Add("EndCleatMaterial", "", ePersistency.Constant, , , True, False)
            ' All six End Cleat keys have matching wrappers at the top of the class, so the two
            ' lists must change together.
            .Add("EndCleatCoating", "", ePersistency.Constant, , , True, False)
            .Add("EndCleatName", "", ePersistency.Constant, , , True, False)
            .Add("EndCleatCommodity", "", ePersistency.Constant, , , True, False)
            .Add("EndCleatModelRoleName", "", ePersistency.Constant, , , True, False)
            .Add("EndCleatOthers", "", ePersistency.Constant, , , True, False)

            ' Bolts
            .Add("BoltsType", "SET", ePersistency.Constant, , , True, False)
            ' Unlike the part groups, bolts and welds get non-empty defaults, which the wrappers
            ' above return until overwritten.
            .Add("BoltsGrade", "8.8", ePersistency.Constant, , , True, False)
            .Add("BoltsAssembly", "Standard", ePersistency.Constant, , , True, False)
            .Add("BoltsCoating", "BZP", ePersistency.Constant, , , True, False)
            .Add("BoltsModelRoleName", "Bolt", ePersistency.Constant, , , True, False)
            ' Welding
            .Add("UpperWeldType", 9, ePersistency.Constant, , , True, False)
            ' Upper and lower weld entries register the same defaults in the same order, with
            ' types matching their wrappers: Integer codes and Double sizes.
            .Add("UpperWeldSurfaceShape", 0, ePersistency.Constant, , , True, False)
            .Add("UpperWeldPreparation", 0, ePersistency.Constant, , , True, False)
            .Add("UpperWeldSize", 6.0, ePersistency.Constant, , , True, False)

            .Add("LowerWeldType", 9, ePersistency.Constant, , , True, False)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.Constant, , , True, False)
            .Add("LowerWeldPreparation", 0, ePersistency.Constant, , , True, False)
            .Add("LowerWeldSize", 6.0, ePersistency.Constant, , , True, False)
            ' Only the lower weld has a distance entry; it starts at 0.1.
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.Constant, , , True, False)
            ' The remaining weld entries start at "Shop", 0.0, 0 and an empty string, matching the
            ' wrapper defaults noted above.
            .Add("WeldLocation", "Shop", ePersistency.Constant, , , True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.Constant, , , True, False)
            .Add("WeldContinuous", 0, ePersistency.Constant, , , True, False)
            .Add("WeldText", "", ePersistency.Constant, , , True, False)


            ' End 18.02.2026
        End With
    End Sub

#Region "ASTFiler and Query"
    ''' <summary>
    ''' Delegates entirely to the base reader; this override files no fields of its own.
    ''' </summary>
    Public Overrides Sub InField(pFiler As IFiler)
        MyBase.InField(pFiler)
    End Sub

    ''' <summary>
    ''' Delegates entirely to the base writer. Reading and writing stay symmetric because neither
    ''' override adds fields.
    ''' </summary>
    Public Overrides Sub OutField(pFiler As IFiler)
        MyBase.OutField(pFiler)
    End Sub

    ''' <summary>
    ''' The base query runs before the copy, so SideRailStrutTypeOld holds the strut type as it
    ''' stands once MyBase.Query returns, not the value from before it.
    ''' </summary>
    Public Overrides Sub Query(pAstUI As AstUI)
        MyBase.Query(pAstUI)
        SideRailStrutTypeOld = SideRailStrutType
    End Sub
#End Region

    ''' <summary>
    ''' Always sets the same feature name, "HSColdRolledJoints", and returns True, whatever the
    ''' joint's settings.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function


    ''' <summary>
    ''' Pages go onto Me.Dialogs before MyBase.GetUserPages runs. Their order is restraint system,
    ''' vertical rails, the optional eaves hanger page, then diagonal braces.
    ''' </summary>
    Public Overrides Sub GetUserPages(pagesRet As RulePageArray, pPropSheetData As PropertySheetData)
        Try
            ' One number becomes both ApplicationPrompt and the dialog's main title. The bitmap
            ' and page numbers are passed through unchanged.
            Me.ApplicationPrompt = 83803
            Me.Dialogs.MainTitle = Me.ApplicationPrompt
            Me.Dialogs.FirstPageBitmap = 20946


            Me.Dialogs.Add(New UltraSideRestraintSystemPage, 83815)
            Me.Dialogs.Add(New UltraSideVerticalRailsPage, 83961)
            ' With IsEavesBeam False the eaves hanger page is skipped, so the diagonal braces page
            ' follows the vertical rails page directly.
            If IsEavesBeam Then
                Me.Dialogs.Add(New UltraSideEavesHangerPage, 83959)
            End If
            Me.Dialogs.Add(New UltraSideDiagonalBracesPage, 83936)

            ' The base call comes last, after this class's titles and pages are already set on
            ' Dialogs.
            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            ' Any exception from setting titles, adding pages or the base call is shown as a
            ' warning box titled with ApplicationTitle and is not rethrown, so the method returns
            ' normally.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.ApplicationTitle)
        End Try
    End Sub
End Class
