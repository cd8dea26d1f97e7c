' Defines a COM-visible roof anti-sag layout class for one manufacturer, built on
' RoofAntiSagBase1. The constructor sets the layout's flags, version floor, table names and eaves
' brace cleat sections, and calls SupplyProperties partway through. Almost every property reads
' and writes a named entry through Item(key).Value, so the values live in the base class's item
' store rather than in fields here. Several flags are stored as 1 or 0 and read back as true when
' the absolute value equals 1. The private fields hold per-row cleats, bolts and setting-outs, in
' arrays whose sizes come from MAX_NUM_ROWS.
Imports AstSTEELAUTOMATIONLib
Imports System.Runtime.InteropServices
Imports DSCODBCCOMLib
Imports ASBaseLibrary
Imports ASBaseLibrary.JoistGirderConnection.FramedJoistToSteel.FramedJoistConnection
Imports System.Reflection.Metadata
Imports ASBaseLibrary.SRSSetOutProperties
Imports ASBaseLibrary.InitialisingReportDataEventArgs

<ComClass("96cf4505-424c-4295-8412-5e84c88dc443", "3bc1d806-9ce9-411c-896c-fa7049fa27a2", "9083a5e4-bafe-464b-9057-e9fe9d9e5a60")> Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1
    ''' <summary>
    ''' Sets the size of every per-row array below. With 4, the cleat arrays run 0 to 3,
    ''' m_IsSRSOffset runs 0 to 7 (two entries per row), and the setting-out arrays run 0 to 4,
    ''' because a VB array bound is an inclusive upper index.
    ''' </summary>
    Friend Const MAX_NUM_ROWS As Integer = 4

    ''' <summary>
    ''' ClassId, InterfaceId and EventsId must stay identical to the GUIDs in the ComClass
    ''' attribute above. COM clients bind to these values, so changing one side alone breaks
    ''' registration or binding.
    ''' </summary>
    Public Const ClassId As String = "96cf4505-424c-4295-8412-5e84c88dc443"
    Public Const InterfaceId As String = "3bc1d806-9ce9-411c-896c-fa7049fa27a2"
    Public Const EventsId As String = "9083a5e4-bafe-464b-9057-e9fe9d9e5a60"

    ''' <summary>
    ''' Role handles for the threaded rod, tubular strut, diagonal brace cleat and TS bolts. Each is
    ''' Nothing until something assigns it, so any code that reads one must assign it first.
    ''' </summary>
    Private m_ThreadedRodRole As Role
    Private m_TubularStrutRole As Role
    Private m_DiagonalBraceCleatRole As Role
    Private m_TSBoltsRole As Role
    ''' <summary>
    ''' This private field is separate from the MainStrutType property, which reads the
    ''' "MainStrutType" item. Nothing shown here copies one into the other, so writing one leaves
    ''' the other unchanged.
    ''' </summary>
    Private m_MainStrutType As String

    Private m_FirstStrutType As String

    ''' <summary>
    ''' Starts at 0, the Integer default, until something sets it.
    ''' </summary>
    Private m_NumberOfFirstRows As Integer

    ''' <summary>
    ''' One StraightBeam slot per row, MAX_NUM_ROWS in all. Each slot stays Nothing until a beam is
    ''' stored there.
    ''' </summary>
    Private m_FirstRowCleats(MAX_NUM_ROWS - 1) As StraightBeam
    Private m_LastRowCleats(MAX_NUM_ROWS - 1) As StraightBeam
    ''' <summary>
    ''' Two-dimensional arrays with bounds (0 to 1, 0 to MAX_NUM_ROWS - 1), which gives two entries
    ''' for each row, eight slots in all. Elements are Nothing until filled.
    ''' </summary>
    Private m_SRSBottomCleats(1, MAX_NUM_ROWS - 1) As StraightBeam
    Private m_SRSTopCleats(1, MAX_NUM_ROWS - 1) As StraightBeam
    ''' <summary>
    ''' Same shape as the SRS cleat arrays, two entries for each of MAX_NUM_ROWS rows, holding Bolt
    ''' objects instead of beams.
    ''' </summary>
    Private m_TSEndBolts(1, MAX_NUM_ROWS - 1) As Bolt

    ''' <summary>
    ''' Holds twice as many flags as rows, eight when MAX_NUM_ROWS is 4, and all start False.
    ''' </summary>
    Private m_IsSRSOffset(MAX_NUM_ROWS * 2 - 1) As Boolean
    ''' <summary>
    ''' The explicit False matches the Boolean default. It is spelled out so the starting state is
    ''' visible.
    ''' </summary>
    Private m_IsFirstRowDifferent As Boolean = False
    ''' <summary>
    ''' Each of these three arrays has MAX_NUM_ROWS + 1 slots, five when MAX_NUM_ROWS is 4, and all
    ''' start at 0.0.
    ''' </summary>
    Private m_FirstSettingOuts(MAX_NUM_ROWS) As Double
    Private m_SettingOutLower(MAX_NUM_ROWS) As Double
    Private m_SettingOutUpper(MAX_NUM_ROWS) As Double

    ''' <summary>
    ''' Has five slots, the same count as the EavesBraceSettingOut1 to EavesBraceSettingOut5
    ''' properties. Those properties read the item store, not this array.
    ''' </summary>
    Private m_EavesBraceSettingOuts(MAX_NUM_ROWS) As Double

    ''' <summary>
    ''' Runs the base constructor first, then applies this layout's settings in a fixed order.
    ''' Anything assigned after SupplyProperties is assigned last, so it replaces any value
    ''' SupplyProperties gives the same member.
    ''' </summary>
    Sub New()
        MyBase.New()

        LowerHotRolledEavesIsValid = True
        UserDefinedControlInBase = False

        'the default for SR-SLC-003-s1
        IsEbCleatsRowsApplyToRoof = False


        'the new minimum version of this layout in MARCOPOLO
        If Version < 8 Then
            Version = 8
        End If

        ApplicationPrompt = 83813
        ManufacturerName = "LorbeViaUltra"

        ' Both table names are set before SupplyProperties runs.
        DefaultsTableName = "UK2_DFT_SSLCRAccessories"
        TemplateTableName = "UK2_TPT_PRIRORARoofAntiSag"

        SupplyProperties()

        ' Both stiffener selections are switched on after SupplyProperties, so they hold whatever
        ' that call set earlier.
        IsLowerEavesStiffenerSelectionRequired = True
        IsUpperEavesStiffenerSelectionRequired = True

        'To avoid debug error during the validation
        IsCantileverRoofConditionTobeChange = False

        ' ReDim without Preserve drops any earlier contents and leaves two slots, 0 and 1. Both
        ' are filled right after, so neither slot is left as Nothing.
        ReDim m_EavesBraceCleats(1)   'these represent the Eaves Brace Cleats
        m_EavesBraceCleats(0) = "ULT EBAC200"
        m_EavesBraceCleats(1) = "ULT EBAC255"

    End Sub
    ''' <summary>
    ''' Like every accessor below, this reads and writes the item store by key. The key string must
    ''' match the stored entry exactly, or the lookup goes to another entry or fails. Item.Value is
    ''' converted to the declared type when it is returned.
    ''' </summary>
    Property SettingOut5 As Double
        Get
            Return Item("SettingOut5").Value
        End Get
        Set(ByVal value As Double)
            Item("SettingOut5").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the "MainStrutType" item, not the m_MainStrutType field.
    ''' </summary>
    Property MainStrutType As String
        Get
            Return Item("MainStrutType").Value
        End Get
        Set(ByVal value As String)
            Item("MainStrutType").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the flag as True only when the absolute stored value is exactly 1. Both 1 and -1 (VB's
    ''' numeric True) give True, while 0, 2 or 0.5 give False. The setter only ever writes 1 or 0,
    ''' so a round trip through this property keeps the value within that pair.
    ''' </summary>
    Property HaveTwoOptionsForRows As Boolean
        Get
            If Math.Abs(Item("HaveTwoOptionsForRows").Value) = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Item("HaveTwoOptionsForRows").Value = 1
            Else
                Item("HaveTwoOptionsForRows").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same 1/0 pattern as HaveTwoOptionsForRows. A stored -1 also reads as True, and a
    ''' stored 2 reads as False.
    ''' </summary>
    Property DecreaseNoOfStandardRows As Boolean
        Get
            If Math.Abs(Item("DecreaseNoOfStandardRows").Value) = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Item("DecreaseNoOfStandardRows").Value = 1
            Else
                Item("DecreaseNoOfStandardRows").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds a free-form string from the item store, and no checks are made here.
    ''' </summary>
    Property SagbarTypeAdjacentToSRS As String
        Get
            Return Item("SagbarTypeAdjacentToSRS").Value
        End Get
        Set(ByVal value As String)
            Item("SagbarTypeAdjacentToSRS").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The property name and the item key differ: CladdingType reads and writes "RoofCladdingType".
    ''' Any search for the key must use that name.
    ''' </summary>
    Property CladdingType As String
        Get
            Return Item("RoofCladdingType").Value
        End Get
        Set(ByVal value As String)
            Item("RoofCladdingType").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the "CladdingFixing" string straight through in both directions.
    ''' </summary>
    Property CladdingFixing As String
        Get
            Return Item("CladdingFixing").Value
        End Get
        Set(ByVal value As String)
            Item("CladdingFixing").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes a string straight through. Values are not checked against any list here.
    ''' </summary>
    Property EavesBraceSystemType As String
        Get
            Return Item("EavesBraceSystemType").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceSystemType").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The five eaves brace setting-outs are five separate items, each read and written by its own
    ''' key. They are not held in an array, so adding a sixth needs a new key and a new property.
    ''' </summary>
    Property EavesBraceSettingOut1 As Double
        Get
            Return Item("EavesBraceSettingOut1").Value
        End Get
        Set(ByVal value As Double)
            Item("EavesBraceSettingOut1").Value = value
        End Set
    End Property
    Property EavesBraceSettingOut2 As Double
        Get
            Return Item("EavesBraceSettingOut2").Value
        End Get
        Set(ByVal value As Double)
            Item("EavesBraceSettingOut2").Value = value
        End Set
    End Property
    Property EavesBraceSettingOut3 As Double
        Get
            Return Item("EavesBraceSettingOut3").Value
        End Get
        Set(ByVal value As Double)
            Item("EavesBraceSettingOut3").Value = value
        End Set
    End Property
    Property EavesBraceSettingOut4 As Double
        Get
            Return Item("EavesBraceSettingOut4").Value
        End Get
        Set(ByVal value As Double)
            Item("EavesBraceSettingOut4").Value = value
        End Set
    End Property

    Property EavesBraceSettingOut5 As Double
        Get
            Return Item("EavesBraceSettingOut5").Value
        End Get
        Set(ByVal value As Double)
            Item("EavesBraceSettingOut5").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the 1/0 flag pattern. Setting True stores 1, and a stored -1 still reads back as True.
    ''' </summary>
    Property EavesBraceCSKBolt As Boolean
        Get
            If Math.Abs(Item("EavesBraceCSKBolt").Value) = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Item("EavesBraceCSKBolt").Value = 1
            Else
                Item("EavesBraceCSKBolt").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the 1/0 flags, this converts Item.Value straight to Boolean and stores the Boolean as
    ''' given. A stored 2 therefore reads as True here, where it would read False under the Math.Abs
    ''' check. The key is spelled "EavesBraceSiffener" and must stay as it is.
    ''' </summary>
    Property EavesBraceSiffener As Boolean
        Get
            Return Item("EavesBraceSiffener").Value
        End Get
        Set(ByVal value As Boolean)
            Item("EavesBraceSiffener").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the eaves brace type string through without checking it.
    ''' </summary>
    Property EavesBraceType As String
        Get
            Return Item("EavesBraceType").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the gap as a plain Double with no range check, so negative or zero values pass through
    ''' as given.
    ''' </summary>
    Property UnderPurlinCleatGap As Double
        Get
            Return Item("UnderPurlinCleatGap").Value
        End Get
        Set(ByVal value As Double)
            Item("UnderPurlinCleatGap").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Passes the top type string through without checking it.
    ''' </summary>
    Property EavesBraceTopType As String
        Get
            Return Item("EavesBraceTopType").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceTopType").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Uses a direct Boolean conversion like EavesBraceSiffener, not the 1/0 pattern. Any nonzero
    ''' stored number reads as True.
    ''' </summary>
    Property ShopAssemblyForUnderPurlinCleat As Boolean
        Get
            Return Item("ShopAssemblyForUnderPurlinCleat").Value
        End Get
        Set(ByVal value As Boolean)
            Item("ShopAssemblyForUnderPurlinCleat").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as one string, not a list. Any splitting or parsing of the levels is left to the code
    ''' that reads it.
    ''' </summary>
    Property DiagonalBracePurlinLevels As String
        Get
            Return Item("DiagonalBracePurlinLevels").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBracePurlinLevels").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Uses the 1/0 flag pattern. The key is spelled "DiagonalBraceUseDesingRule", and the property
    ''' name repeats that spelling so it matches the stored item.
    ''' </summary>
    Property DiagonalBraceUseDesingRule As Boolean
        Get
            If Math.Abs(Item("DiagonalBraceUseDesingRule").Value) = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Item("DiagonalBraceUseDesingRule").Value = 1
            Else
                Item("DiagonalBraceUseDesingRule").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes the connection string through without checking it.
    ''' </summary>
    Property DiagonalBraceConnection As String
        Get
            Return Item("DiagonalBraceConnection").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceConnection").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The X and Y set-outs are separate Double items, and these accessors do not check their
    ''' ranges.
    ''' </summary>
    Property DiagonalBraceSetOutX As Double
        Get
            Return Item("DiagonalBraceSetOutX").Value
        End Get
        Set(ByVal value As Double)
            Item("DiagonalBraceSetOutX").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the value through without checking it, the same as DiagonalBraceSetOutX.
    ''' </summary>
    Property DiagonalBraceSetOutY As Double
        Get
            Return Item("DiagonalBraceSetOutY").Value
        End Get
        Set(ByVal value As Double)
            Item("DiagonalBraceSetOutY").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The minimum and maximum angles are separate items. Nothing in these accessors ensures the
    ''' minimum is not greater than the maximum.
    ''' </summary>
    Property MinAngleOfDiagonalBrace As Double
        Get
            Return Item("MinAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal value As Double)
            Item("MinAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Has no bound check and is not tied to MinAngleOfDiagonalBrace.
    ''' </summary>
    Property MaxAngleOfDiagonalBrace As Double
        Get
            Return Item("MaxAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal value As Double)
            Item("MaxAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the lot or phase string through without checking it.
    ''' </summary>
    Property LotOrPhase As String
        Get
            Return Item("LotOrPhase").Value
        End Get
        Set(ByVal value As String)
            Item("LotOrPhase").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Starts the purlin tie group of seven string items: Material, Coating, Name, Commodity,
    ''' ModelRoleName, Prefix and Others. The SRS, threaded rod, tubular strut, eaves brace and both
    ''' diagonal brace groups use the same seven suffixes.
    ''' </summary>
    Property PurlinTieMaterial As String
        Get
            Return Item("PurlinTieMaterial").Value
        End Get
        Set(ByVal value As String)
            Item("PurlinTieMaterial").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the coating string straight through.
    ''' </summary>
    Property PurlinTieCoating As String
        Get
            Return Item("PurlinTieCoating").Value
        End Get
        Set(ByVal value As String)
            Item("PurlinTieCoating").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the name string straight through.
    ''' </summary>
    Property PurlinTieName As String
        Get
            Return Item("PurlinTieName").Value
        End Get
        Set(ByVal value As String)
            Item("PurlinTieName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the commodity string straight through.
    ''' </summary>
    Property PurlinTieCommodity As String
        Get
            Return Item("PurlinTieCommodity").Value
        End Get
        Set(ByVal value As String)
            Item("PurlinTieCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the model role name string straight through.
    ''' </summary>
    Property PurlinTieModelRoleName As String
        Get
            Return Item("PurlinTieModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Item("PurlinTieModelRoleName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the prefix string straight through.
    ''' </summary>
    Property PurlinTiePrefix As String
        Get
            Return Item("PurlinTiePrefix").Value
        End Get
        Set(ByVal value As String)
            Item("PurlinTiePrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the others string straight through.
    ''' </summary>
    Property PurlinTieOthers As String
        Get
            Return Item("PurlinTieOthers").Value
        End Get
        Set(ByVal value As String)
            Item("PurlinTieOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Starts the SRS group, which has the same seven suffixes as the purlin tie group, each under
    ''' an "SRS" key.
    ''' </summary>
    Property SRSMaterial As String
        Get
            Return Item("SRSMaterial").Value
        End Get
        Set(ByVal value As String)
            Item("SRSMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the SRS coating string straight through.
    ''' </summary>
    Property SRSCoating As String
        Get
            Return Item("SRSCoating").Value
        End Get
        Set(ByVal value As String)
            Item("SRSCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the SRS name string straight through.
    ''' </summary>
    Property SRSName As String
        Get
            Return Item("SRSName").Value
        End Get
        Set(ByVal value As String)
            Item("SRSName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the SRS commodity string straight through.
    ''' </summary>
    Property SRSCommodity As String
        Get
            Return Item("SRSCommodity").Value
        End Get
        Set(ByVal value As String)
            Item("SRSCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the SRS model role name straight through.
    ''' </summary>
    Property SRSModelRoleName As String
        Get
            Return Item("SRSModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Item("SRSModelRoleName").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Passes the SRS prefix straight through.
    ''' </summary>
    Property SRSPrefix As String
        Get
            Return Item("SRSPrefix").Value
        End Get
        Set(ByVal value As String)
            Item("SRSPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the SRS others string straight through.
    ''' </summary>
    Property SRSOthers As String
        Get
            Return Item("SRSOthers").Value
        End Get
        Set(ByVal value As String)
            Item("SRSOthers").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Starts the threaded rod group, which has the same seven suffixes under "ThreadedRod" keys.
    ''' </summary>
    Property ThreadedRodMaterial As String
        Get
            Return Item("ThreadedRodMaterial").Value
        End Get
        Set(ByVal value As String)
            Item("ThreadedRodMaterial").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the threaded rod coating straight through.
    ''' </summary>
    Property ThreadedRodCoating As String
        Get
            Return Item("ThreadedRodCoating").Value
        End Get
        Set(ByVal value As String)
            Item("ThreadedRodCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the threaded rod name straight through.
    ''' </summary>
    Property ThreadedRodName As String
        Get
            Return Item("ThreadedRodName").Value
        End Get
        Set(ByVal value As String)
            Item("ThreadedRodName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the threaded rod commodity straight through.
    ''' </summary>
    Property ThreadedRodCommodity As String
        Get
            Return Item("ThreadedRodCommodity").Value
        End Get
        Set(ByVal value As String)
            Item("ThreadedRodCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the threaded rod model role name straight through.
    ''' </summary>
    Property ThreadedRodModelRoleName As String
        Get
            Return Item("ThreadedRodModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Item("ThreadedRodModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the threaded rod prefix straight through.
    ''' </summary>
    Property ThreadedRodPrefix As String
        Get
            Return Item("ThreadedRodPrefix").Value
        End Get
        Set(ByVal value As String)
            Item("ThreadedRodPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the threaded rod others string straight through.
    ''' </summary>
    Property ThreadedRodOthers As String
        Get
            Return Item("ThreadedRodOthers").Value
        End Get
        Set(ByVal value As String)
            Item("ThreadedRodOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Starts the tubular strut group, which has the same seven suffixes under "TubularStrut" keys.
    ''' </summary>
    Property TubularStrutMaterial As String
        Get
            Return Item("TubularStrutMaterial").Value
        End Get
        Set(ByVal value As String)
            Item("TubularStrutMaterial").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the tubular strut coating straight through.
    ''' </summary>
    Property TubularStrutCoating As String
        Get
            Return Item("TubularStrutCoating").Value
        End Get
        Set(ByVal value As String)
            Item("TubularStrutCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the tubular strut name straight through.
    ''' </summary>
    Property TubularStrutName As String
        Get
            Return Item("TubularStrutName").Value
        End Get
        Set(ByVal value As String)
            Item("TubularStrutName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the tubular strut commodity straight through.
    ''' </summary>
    Property TubularStrutCommodity As String
        Get
            Return Item("TubularStrutCommodity").Value
        End Get
        Set(ByVal value As String)
            Item("TubularStrutCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the tubular strut model role name straight through.
    ''' </summary>
    Property TubularStrutModelRoleName As String
        Get
            Return Item("TubularStrutModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Item("TubularStrutModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the tubular strut prefix straight through.
    ''' </summary>
    Property TubularStrutPrefix As String
        Get
            Return Item("TubularStrutPrefix").Value
        End Get
        Set(ByVal value As String)
            Item("TubularStrutPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the tubular strut others string straight through.
    ''' </summary>
    Property TubularStrutOthers As String
        Get
            Return Item("TubularStrutOthers").Value
        End Get
        Set(ByVal value As String)
            Item("TubularStrutOthers").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Starts the eaves brace group, which has the same seven suffixes under "EavesBrace" keys.
    ''' </summary>
    Property EavesBraceMaterial As String
        Get
            Return Item("EavesBraceMaterial").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceMaterial").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the eaves brace coating straight through.
    ''' </summary>
    Property EavesBraceCoating As String
        Get
            Return Item("EavesBraceCoating").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the eaves brace name straight through.
    ''' </summary>
    Property EavesBraceName As String
        Get
            Return Item("EavesBraceName").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the eaves brace commodity straight through.
    ''' </summary>
    Property EavesBraceCommodity As String
        Get
            Return Item("EavesBraceCommodity").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the eaves brace model role name straight through.
    ''' </summary>
    Property EavesBraceModelRoleName As String
        Get
            Return Item("EavesBraceModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the eaves brace prefix straight through.
    ''' </summary>
    Property EavesBracePrefix As String
        Get
            Return Item("EavesBracePrefix").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBracePrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the eaves brace others string straight through.
    ''' </summary>
    Property EavesBraceOthers As String
        Get
            Return Item("EavesBraceOthers").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property names drop the parentheses, but the item keys keep them, as in
    ''' "DiagonalBraceMaterial(DB)". Renaming a property is safe, but the key strings must stay
    ''' exactly as they are.
    ''' </summary>
    Property DiagonalBraceMaterialDB As String
        Get
            Return Item("DiagonalBraceMaterial(DB)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceMaterial(DB)").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the "(DB)" coating key.
    ''' </summary>
    Property DiagonalBraceCoatingDB As String
        Get
            Return Item("DiagonalBraceCoating(DB)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceCoating(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB)" name key.
    ''' </summary>
    Property DiagonalBraceNameDB As String
        Get
            Return Item("DiagonalBraceName(DB)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceName(DB)").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the "(DB)" commodity key.
    ''' </summary>
    Property DiagonalBraceCommodityDB As String
        Get
            Return Item("DiagonalBraceCommodity(DB)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceCommodity(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB)" model role name key.
    ''' </summary>
    Property DiagonalBraceModelRoleNameDB As String
        Get
            Return Item("DiagonalBraceModelRoleName(DB)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceModelRoleName(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB)" prefix key.
    ''' </summary>
    Property DiagonalBracePrefixDB As String
        Get
            Return Item("DiagonalBracePrefix(DB)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBracePrefix(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB)" others key.
    ''' </summary>
    Property DiagonalBraceOthersDB As String
        Get
            Return Item("DiagonalBraceOthers(DB)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceOthers(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Has a second set of the same seven diagonal brace items, keyed with the "(DB2E)" suffix.
    ''' These are stored apart from the "(DB)" set, so changing one set leaves the other unchanged.
    ''' </summary>
    Property DiagonalBraceMaterialDB2E As String
        Get
            Return Item("DiagonalBraceMaterial(DB2E)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceMaterial(DB2E)").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the "(DB2E)" coating key.
    ''' </summary>
    Property DiagonalBraceCoatingDB2E As String
        Get
            Return Item("DiagonalBraceCoating(DB2E)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceCoating(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB2E)" name key.
    ''' </summary>
    Property DiagonalBraceNameDB2E As String
        Get
            Return Item("DiagonalBraceName(DB2E)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceName(DB2E)").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the "(DB2E)" commodity key.
    ''' </summary>
    Property DiagonalBraceCommodityDB2E As String
        Get
            Return Item("DiagonalBraceCommodity(DB2E)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceCommodity(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB2E)" model role name key.
    ''' </summary>
    Property DiagonalBraceModelRoleNameDB2E As String
        Get
            Return Item("DiagonalBraceModelRoleName(DB2E)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceModelRoleName(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB2E)" prefix key.
    ''' </summary>
    Property DiagonalBracePrefixDB2E As String
        Get
            Return Item("DiagonalBracePrefix(DB2E)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBracePrefix(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the "(DB2E)" others key.
    ''' </summary>
    Property DiagonalBraceOthersDB2E As String
        Get
            Return Item("DiagonalBraceOthers(DB2E)").Value
        End Get
        Set(ByVal value As String)
            Item("DiagonalBraceOthers(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property name repeats "EndCleat", but the key is "SRSEndCleatMaterial". This group has
    ''' six items with no Prefix: Material, Coating, Name, Commodity, ModelRoleName and Others.
    ''' </summary>
    Property SRSEndCleatEndCleatMaterial As String
        Get
            Return Item("SRSEndCleatMaterial").Value
        End Get
        Set(ByVal value As String)
            Item("SRSEndCleatMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the SRS end cleat coating straight through.
    ''' </summary>
    Property SRSEndCleatCoating As String
        Get
            Return Item("SRSEndCleatCoating").Value
        End Get
        Set(ByVal value As String)
            Item("SRSEndCleatCoating").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Passes the SRS end cleat name straight through.
    ''' </summary>
    Property SRSEndCleatName As String
        Get
            Return Item("SRSEndCleatName").Value
        End Get
        Set(ByVal value As String)
            Item("SRSEndCleatName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the SRS end cleat commodity straight through.
    ''' </summary>
    Property SRSEndCleatCommodity As String
        Get
            Return Item("SRSEndCleatCommodity").Value
        End Get
        Set(ByVal value As String)
            Item("SRSEndCleatCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the SRS end cleat model role name straight through.
    ''' </summary>
    Property SRSEndCleatModelRoleName As String
        Get
            Return Item("SRSEndCleatModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Item("SRSEndCleatModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the SRS end cleat others string straight through.
    ''' </summary>
    Property SRSEndCleatOthers As String
        Get
            Return Item("SRSEndCleatOthers").Value
        End Get
        Set(ByVal value As String)
            Item("SRSEndCleatOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The eaves brace end cleat group has four items: Material, Coating, Name and Commodity. It
    ''' has no ModelRoleName, Prefix or Others accessors.
    ''' </summary>
    Property EavesBraceEndCleatMaterial As String
        Get
            Return Item("EavesBraceEndCleatMaterial").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceEndCleatMaterial").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the eaves brace end cleat coating straight through.
    ''' </summary>
    Property EavesBraceEndCleatCoating As String
        Get
            Return Item("EavesBraceEndCleatCoating").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceEndCleatCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the eaves brace end cleat name straight through.
    ''' </summary>
    Property EavesBraceEndCleatName As String
        Get
            Return Item("EavesBraceEndCleatName").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceEndCleatName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the eaves brace end cleat commodity straight through. It is the last accessor in the
    ''' class.
    ''' </summary>
    Property EavesBraceEndCleatCommodity As String
        Get
            Return Item("EavesBraceEndCleatCommodity").Value
        End Get
        Set(ByVal value As String)
            Item("EavesBraceEndCleatCommodity").Value = value
        End Set
    End Property

End Class
