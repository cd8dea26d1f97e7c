' Declares a COM-visible component that derives from SideAntiSagBase2 and holds the settings and
' working state for a side-rail anti-sag assembly. Each public property wraps one named entry
' reached through the object's default indexer: strings, doubles and some flags are converted with
' CStr, CDbl or CBool, and the remaining flags are stored as the integers 0 and 1. The constructor
' raises Version to at least 6, sets the manufacturer name, the defaults and template table names
' and the prompt code, and calls SupplyProperties as its last step. The private fields hold roles,
' strut data and part arrays; the constructor and properties never read or write them.
Imports ASBaseLibrary
Imports AxInterop.ASTCONTROLSLib
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports CompDbLib
Imports DSCINTEROPLib
Imports DSCGEOMCOMLib
Imports ASBaseLibrary.ASToolUtilities
Imports System.Math
Imports System.ArithmeticException
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Forms

<ComClass("8864f792-0c8e-4631-bcda-40961c4036e1", "90355ed1-3b57-4424-864e-3a44eae55992", "a10179d7-db21-4a6d-8734-951add458079")> _
Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    ' Declared Public to expose to make clients GUID Access
    Public Const ClassId As String = "8864f792-0c8e-4631-bcda-40961c4036e1"
    ''' <summary>
    ''' The three GUID constants must match the three ComClass attribute arguments in the same order
    ''' (class, interface, events), so changing one constant without the attribute, or the other way
    ''' round, gives the class two identities.
    ''' </summary>
    Public Const InterfaceId As String = "90355ed1-3b57-4424-864e-3a44eae55992"
    Public Const EventsId As String = "a10179d7-db21-4a6d-8734-951add458079"
#End Region ' COM GUIDs
#Region " Object Declaration"
    ''' <summary>
    ''' This is a Friend constant, so any code in the same assembly can read it. It is separate from
    ''' the fixed sizes of the cleat and bolt arrays below, which use an upper bound of 10.
    ''' </summary>
    Friend Const MAX_NUM_ROWS As Integer = 4
    ''' <summary>
    ''' Each Role field starts as Nothing. A role must be assigned before any member dereferences
    ''' it, or that access raises NullReferenceException.
    ''' </summary>
    Private m_BoltsRole As AstSTEELAUTOMATIONLib.Role
    Private m_DiagonalBraceRole As AstSTEELAUTOMATIONLib.Role
    Private m_EavesStiffenerCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_EavesBraceCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_WeldsRole As AstSTEELAUTOMATIONLib.Role
    Private m_StrutEndCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_DBEndCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_TSBoltsRole As AstSTEELAUTOMATIONLib.Role

    ''' <summary>
    ''' This second group of Role fields follows the same rule as the first: each one is Nothing
    ''' until it is assigned.
    ''' </summary>
    Private m_CSKBoltRole As AstSTEELAUTOMATIONLib.Role
    Private m_TSRole As AstSTEELAUTOMATIONLib.Role
    Private m_SRSRole As AstSTEELAUTOMATIONLib.Role
    Private m_VRRole As AstSTEELAUTOMATIONLib.Role
    Private m_PCSRole As AstSTEELAUTOMATIONLib.Role
    Private m_PCRRole As AstSTEELAUTOMATIONLib.Role
    Private m_PackingPlateRole As AstSTEELAUTOMATIONLib.Role

    ''' <summary>
    ''' These five strut data fields are independent references of the same type. Assigning one of
    ''' them does not change the others unless they are made to point at the same object.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_DBStrutData As ColdRolledStrut
    Private m_AltStrutData As ColdRolledStrut
    Private m_PCRStrutData As ColdRolledStrut
    Private m_EavesHangerStrut As ColdRolledStrut
    ''' <summary>
    ''' This diagonal brace reference is separate from m_dbForSRSTS further down, so the two can
    ''' hold different DiagonalBrace objects at the same time.
    ''' </summary>
    Private m_DiagonalBrace As DiagonalBrace
    ''' <summary>
    ''' The automation library's object array starts as Nothing and must be created before items are
    ''' added or read.
    ''' </summary>
    Private m_EavesBraceCleats As AstSTEELAUTOMATIONLib.AstObjectsArr
    ''' <summary>
    ''' This two-dimensional array has no bounds, so it stays Nothing until it is sized with ReDim.
    ''' Reading m_BottomCleats(0, 0) before that raises NullReferenceException, not
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private m_BottomCleats(,) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_TopCleats(,) As AstSTEELAUTOMATIONLib.StraightBeam
    ''' <summary>
    ''' Like the cleat grids above, this bolt grid has no bounds until ReDim gives it some. A ReDim
    ''' Preserve on a two-dimensional array can change only the last dimension.
    ''' </summary>
    Private m_TSEndBolts(,) As AstSTEELAUTOMATIONLib.Bolt
    ''' <summary>
    ''' In Visual Basic the bound 10 is the highest index, so this array has eleven slots, 0 through
    ''' 10. Every slot starts as Nothing, and index 11 raises IndexOutOfRangeException.
    ''' </summary>
    Private m_EavesHangerUnderCleats(10) As AstSTEELAUTOMATIONLib.StraightBeam
    ''' <summary>
    ''' This array also has eleven slots, 0 through 10, all starting as Nothing.
    ''' </summary>
    Private m_CSKStrutTopCleats(10) As AstSTEELAUTOMATIONLib.StraightBeam
    ''' <summary>
    ''' This bolt array has eleven slots, 0 through 10, and they are not linked to the cleat arrays
    ''' above except by any shared index that callers use.
    ''' </summary>
    Private m_EavesHangerBolt(10) As AstSTEELAUTOMATIONLib.Bolt

    ''' <summary>
    ''' The array has no bounds, so m_RowSetoutCount is Nothing until ReDim; calling .Length on it
    ''' before then raises NullReferenceException.
    ''' </summary>
    Private m_RowSetoutCount() As Integer

    ''' <summary>
    ''' These two flags default to False until they are assigned.
    ''' </summary>
    Private m_IsBottomCSK As Boolean
    Private m_IsTopCSK As Boolean
    ''' <summary>
    ''' This is a second DiagonalBrace reference, kept apart from m_DiagonalBrace. It is Nothing
    ''' until set.
    ''' </summary>
    Private m_dbForSRSTS As DiagonalBrace
#End Region 'Object Declaration

    ''' <summary>
    ''' The constructor sets the object's identity and lookup names and then calls SupplyProperties
    ''' as the last step, so every assignment above that call has already happened when it runs.
    ''' </summary>
    Public Sub New()

        ' Version can only go up here, never down: a value of 4 becomes 6, while a value of 6 or 7
        ' is left as it is.
        If Me.Version < 6 Then
            Me.Version = 6
        End If

        ' The manufacturer name and the two table names are fixed string literals, assigned on
        ' every construction whatever Version was before.
        Me.ManufacturerName = "StructuralSectionsUltra"
        Me.DefaultsTableName = "UK2_DFT_SSLCRAccessories"
        Me.TemplateTableName = "UK2_TPT_PRIRORASideAntiSag"
        'Identification Code for SLoadMain from Templates CodeFor field
        Me.ApplicationPrompt = 83803
        ' Set a reference to our object's Properties : Add Properties
        ' Add your Properties (Name, Value and optional collection of PropertyMetaData StructureID & Type)
        ' AddProperty method will enable your Property Page to reflect your Properties within the UI

        SupplyProperties()
    End Sub

#Region " Properties"
    ''' <summary>
    ''' The entry is converted with CBool, so whatever was stored by the setter or loaded from
    ''' elsewhere must be convertible. A numeric 0 gives False and any other number gives True; the
    ''' strings "True" and "False" work, but other text raises InvalidCastException.
    ''' </summary>
    Public Property IsHDSDTB() As Boolean
        Get
            Return CBool(Me("IsHDSDTB").Value)
        End Get
        Set(ByVal value As Boolean)
            Me("IsHDSDTB").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This flag follows the same CBool rule as IsHDSDTB. The setter stores the Boolean itself, not
    ''' 0 or 1.
    ''' </summary>
    Public Property IsPCRdrawn() As Boolean
        Get
            Return CBool(Me("IsPCRdrawn").Value)
        End Get
        Set(ByVal value As Boolean)
            Me("IsPCRdrawn").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the stored value with CStr, so a number stored under this key comes back
    ''' as its string form, for example 3 comes back as "3".
    ''' </summary>
    Public Property SideRailStrutType() As String
        Get
            Return CStr(Me("SideRailStrutType").Value)
        End Get
        Set(ByVal value As String)
            Me("SideRailStrutType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This property uses its own key, separate from SideRailStrutType, and nothing in the setter
    ''' copies one value into the other.
    ''' </summary>
    Public Property SideRailStrutTypeOld() As String
        Get
            Return CStr(Me("SideRailStrutTypeOld").Value)
        End Get
        Set(ByVal value As String)
            Me("SideRailStrutTypeOld").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is a string wrapper over a named entry; the getter and setter must keep using the same
    ''' key text or the two will read and write different entries.
    ''' </summary>
    Public Property SideRailCladdingFixingType() As String
        Get
            Return CStr(Me("SideRailCladdingFixingType").Value)
        End Get
        Set(ByVal value As String)
            Me("SideRailCladdingFixingType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The value is kept as a String, so any numeric use of this setting must convert it first.
    ''' </summary>
    Public Property SideRailCladdingWt() As String
        Get
            Return CStr(Me("SideRailCladdingWt").Value)
        End Get
        Set(ByVal value As String)
            Me("SideRailCladdingWt").Value = value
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
    ''' This is a plain string pass-through with the same CStr rule as the other string properties.
    ''' </summary>
    Public Property VerticalRailFixingFace() As String
        Get
            Return CStr(Me("VerticalRailFixingFace").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailFixingFace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The setter writes the string unchanged and the getter reads it back with CStr.
    ''' </summary>
    Public Property VerticalRailPCRSection() As String
        Get
            Return CStr(Me("VerticalRailPCRSection").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailPCRSection").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the CBool flags, this getter tests the stored value against 0: only a value equal to
    ''' 0 gives False, so 1, 2 or -1 all give True. The setter always normalises to 1 or 0.
    ''' </summary>
    Public Property SwapFirstType() As Boolean
        Get
            ' The comparison with 0 relies on the entry holding something numeric or convertible;
            ' the setter below only ever writes 0 or 1.
            If Me("SwapFirstType").Value = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            ' The flag is written as the integer 1 or 0 rather than as a Boolean, so other readers
            ' of this entry see a number. A round trip of True gives 1 and reads back as True.
            If value Then
                Me("SwapFirstType").Value = 1
            Else
                Me("SwapFirstType").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' This flag uses the same 0/1 storage pattern as SwapFirstType: False is stored as 0 and True
    ''' as 1.
    ''' </summary>
    Public Property FactoryAssembledVRCleats() As Boolean
        Get
            If Me("FactoryAssembledVRCleats").Value = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("FactoryAssembledVRCleats").Value = 1
            Else
                Me("FactoryAssembledVRCleats").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' This flag also follows the 0/1 pattern. A stored 0 reads as False and any other value reads
    ''' as True.
    ''' </summary>
    Public Property SideRailSupportHanger() As Boolean
        Get
            If Me("SideRailSupportHanger").Value = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me("SideRailSupportHanger").Value = 1
            Else
                Me("SideRailSupportHanger").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The 0/1 pattern applies here too. The setter writes 1 for True and 0 for False.
    ''' </summary>
    Public Property EavesBraceCleat() As Boolean
        Get
            If Me("EavesBraceCleat").Value = 0 Then
                Return False
            Else
                Return True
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
    ''' This flag uses the same 0/1 storage. It is independent of the m_IsBottomCSK and m_IsTopCSK
    ''' fields, which no property here updates.
    ''' </summary>
    Public Property CounterSunkBolts() As Boolean
        Get
            If Me("CounterSunkBolts").Value = 0 Then
                Return False
            Else
                Return True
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
    ''' This flag follows the 0/1 pattern: reading after setting True returns True because the value
    ''' stored is 1.
    ''' </summary>
    Public Property EavesBraceCleatChangeHand() As Boolean
        Get
            If Me("EavesBraceCleatChangeHand").Value = 0 Then
                Return False
            Else
                Return True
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
    ''' The property name and the key both carry the spelling DiagonalBraceUseDesingRule, and
    ''' callers must use it exactly as written. Storage follows the 0/1 pattern.
    ''' </summary>
    Public Property DiagonalBraceUseDesingRule() As Boolean
        Get
            If Me("DiagonalBraceUseDesingRule").Value = 0 Then
                Return False
            Else
                Return True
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
    ''' The value is kept as a String even though the name suggests a collection of levels; any
    ''' splitting or parsing is left to the caller.
    ''' </summary>
    Public Property DiagonalBraceRailLevels() As String
        Get
            Return CStr(Me("DiagonalBraceRailLevels").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceRailLevels").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the string setting for the left side. It has a matching property for the right side,
    ''' SideDiagonalBraceTopFixingRight, stored under a separate key.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingLeft() As String
        Get
            Return CStr(Me("SideDiagonalBraceTopFixingLeft").Value)
        End Get
        Set(ByVal value As String)
            Me("SideDiagonalBraceTopFixingLeft").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The getter uses CDbl, so a stored value that is not numeric raises InvalidCastException,
    ''' while a numeric string such as "25" converts to 25.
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
    ''' The left setting-out X is a Double with the same CDbl conversion rule as the bolt position.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutXLeft() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceSettingOutXLeft").Value)
        End Get
        Set(ByVal value As Double)
            Me("SideDiagonalBraceSettingOutXLeft").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The left setting-out Y is read and written the same way as the X value, under its own key.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutYLeft() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceSettingOutYLeft").Value)
        End Get
        Set(ByVal value As Double)
            Me("SideDiagonalBraceSettingOutYLeft").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is stored as a Boolean through CBool, not as 0 or 1. Setting it does not copy the
    ''' left values into the right ones or the other way round.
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
    ''' This is the right-hand counterpart of SideDiagonalBraceTopFixingLeft, stored under a
    ''' separate key.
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
    ''' This is the right-hand bolt position, with the same CDbl conversion as the left one.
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
    ''' The right setting-out X uses the same CDbl rule as the left setting-out X.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutXRight() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceSettingOutXRight").Value)
        End Get
        Set(ByVal value As Double)
            Me("SideDiagonalBraceSettingOutXRight").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The right setting-out Y uses the same CDbl rule as the left setting-out Y.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutYRight() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceSettingOutYRight").Value)
        End Get
        Set(ByVal value As Double)
            Me("SideDiagonalBraceSettingOutYRight").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The minimum angle and the maximum angle below are stored separately, and neither setter
    ''' checks that the minimum stays at or below the maximum.
    ''' </summary>
    Public Property MinAngleOfDiagonalBrace() As Double
        Get
            Return CDbl(Me("MinAngleOfDiagonalBrace").Value)
        End Get
        Set(ByVal value As Double)
            Me("MinAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the value as given, so a maximum smaller than the minimum is accepted
    ''' without any error.
    ''' </summary>
    Public Property MaxAngleOfDiagonalBrace() As Double
        Get
            Return CDbl(Me("MaxAngleOfDiagonalBrace").Value)
        End Get
        Set(ByVal value As Double)
            Me("MaxAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain string entry, returned with CStr.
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
    ''' This flag uses CBool storage like IsHDSDTB, so the setter writes the Boolean rather than 0
    ''' or 1.
    ''' </summary>
    Public Property IsCSection() As Boolean
        Get
            Return CBool(Me("IsCSection").Value)
        End Get
        Set(ByVal value As Boolean)
            Me("IsCSection").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The SRS group has seven string properties (Material, Coating, Name, Commodity,
    ''' ModelRoleName, Prefix and Others), each under a key equal to its property name.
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

    Public Property SRSModelRoleName() As String
        Get
            Return CStr(Me("SRSModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSModelRoleName").Value = value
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

    Public Property SRSOthers() As String
        Get
            Return CStr(Me("SRSOthers").Value)
        End Get
        Set(ByVal value As String)
            Me("SRSOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The tubular strut group repeats the seven-property pattern; each key matches its property
    ''' name exactly.
    ''' </summary>
    Public Property TubularStrutMaterial() As String
        Get
            Return CStr(Me("TubularStrutMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("TubularStrutMaterial").Value = value
        End Set
    End Property

    Public Property TubularStrutCoating() As String
        Get
            Return CStr(Me("TubularStrutCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("TubularStrutCoating").Value = value
        End Set
    End Property

    Public Property TubularStrutName() As String
        Get
            Return CStr(Me("TubularStrutName").Value)
        End Get
        Set(ByVal value As String)
            Me("TubularStrutName").Value = value
        End Set
    End Property

    Public Property TubularStrutCommodity() As String
        Get
            Return CStr(Me("TubularStrutCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("TubularStrutCommodity").Value = value
        End Set
    End Property

    Public Property TubularStrutModelRoleName() As String
        Get
            Return CStr(Me("TubularStrutModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("TubularStrutModelRoleName").Value = value
        End Set
    End Property

    Public Property TubularStrutPrefix() As String
        Get
            Return CStr(Me("TubularStrutPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("TubularStrutPrefix").Value = value
        End Set
    End Property

    Public Property TubularStrutOthers() As String
        Get
            Return CStr(Me("TubularStrutOthers").Value)
        End Get
        Set(ByVal value As String)
            Me("TubularStrutOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The PCR group repeats the same seven string properties under keys equal to the property
    ''' names.
    ''' </summary>
    Public Property PCRMaterial() As String
        Get
            Return CStr(Me("PCRMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("PCRMaterial").Value = value
        End Set
    End Property

    Public Property PCRCoating() As String
        Get
            Return CStr(Me("PCRCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("PCRCoating").Value = value
        End Set
    End Property

    Public Property PCRName() As String
        Get
            Return CStr(Me("PCRName").Value)
        End Get
        Set(ByVal value As String)
            Me("PCRName").Value = value
        End Set
    End Property

    Public Property PCRCommodity() As String
        Get
            Return CStr(Me("PCRCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("PCRCommodity").Value = value
        End Set
    End Property

    Public Property PCRModelRoleName() As String
        Get
            Return CStr(Me("PCRModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("PCRModelRoleName").Value = value
        End Set
    End Property

    Public Property PCRPrefix() As String
        Get
            Return CStr(Me("PCRPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("PCRPrefix").Value = value
        End Set
    End Property

    Public Property PCROthers() As String
        Get
            Return CStr(Me("PCROthers").Value)
        End Get
        Set(ByVal value As String)
            Me("PCROthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The PCS group follows the same seven-property pattern with matching keys.
    ''' </summary>
    Public Property PCSMaterial() As String
        Get
            Return CStr(Me("PCSMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("PCSMaterial").Value = value
        End Set
    End Property

    Public Property PCSCoating() As String
        Get
            Return CStr(Me("PCSCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("PCSCoating").Value = value
        End Set
    End Property

    Public Property PCSName() As String
        Get
            Return CStr(Me("PCSName").Value)
        End Get
        Set(ByVal value As String)
            Me("PCSName").Value = value
        End Set
    End Property

    Public Property PCSCommodity() As String
        Get
            Return CStr(Me("PCSCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("PCSCommodity").Value = value
        End Set
    End Property

    Public Property PCSModelRoleName() As String
        Get
            Return CStr(Me("PCSModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("PCSModelRoleName").Value = value
        End Set
    End Property

    Public Property PCSPrefix() As String
        Get
            Return CStr(Me("PCSPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("PCSPrefix").Value = value
        End Set
    End Property

    Public Property PCSOthers() As String
        Get
            Return CStr(Me("PCSOthers").Value)
        End Get
        Set(ByVal value As String)
            Me("PCSOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The vertical rail group follows the same seven-property pattern. It is separate from
    ''' VerticalRailFixingFace and VerticalRailPCRSection above.
    ''' </summary>
    Public Property VerticalRailMaterial() As String
        Get
            Return CStr(Me("VerticalRailMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailMaterial").Value = value
        End Set
    End Property

    Public Property VerticalRailCoating() As String
        Get
            Return CStr(Me("VerticalRailCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailCoating").Value = value
        End Set
    End Property

    Public Property VerticalRailName() As String
        Get
            Return CStr(Me("VerticalRailName").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailName").Value = value
        End Set
    End Property

    Public Property VerticalRailCommodity() As String
        Get
            Return CStr(Me("VerticalRailCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailCommodity").Value = value
        End Set
    End Property

    Public Property VerticalRailModelRoleName() As String
        Get
            Return CStr(Me("VerticalRailModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailModelRoleName").Value = value
        End Set
    End Property

    Public Property VerticalRailPrefix() As String
        Get
            Return CStr(Me("VerticalRailPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailPrefix").Value = value
        End Set
    End Property

    Public Property VerticalRailOthers() As String
        Get
            Return CStr(Me("VerticalRailOthers").Value)
        End Get
        Set(ByVal value As String)
            Me("VerticalRailOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The heavy duty strut group repeats the seven string properties under keys equal to their
    ''' names.
    ''' </summary>
    Public Property HeavyDutyStrutMaterial() As String
        Get
            Return CStr(Me("HeavyDutyStrutMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("HeavyDutyStrutMaterial").Value = value
        End Set
    End Property

    Public Property HeavyDutyStrutCoating() As String
        Get
            Return CStr(Me("HeavyDutyStrutCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("HeavyDutyStrutCoating").Value = value
        End Set
    End Property

    Public Property HeavyDutyStrutName() As String
        Get
            Return CStr(Me("HeavyDutyStrutName").Value)
        End Get
        Set(ByVal value As String)
            Me("HeavyDutyStrutName").Value = value
        End Set
    End Property

    Public Property HeavyDutyStrutCommodity() As String
        Get
            Return CStr(Me("HeavyDutyStrutCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("HeavyDutyStrutCommodity").Value = value
        End Set
    End Property

    Public Property HeavyDutyStrutModelRoleName() As String
        Get
            Return CStr(Me("HeavyDutyStrutModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("HeavyDutyStrutModelRoleName").Value = value
        End Set
    End Property

    Public Property HeavyDutyStrutPrefix() As String
        Get
            Return CStr(Me("HeavyDutyStrutPrefix").Value)
        End Get
        Set(ByVal value As String)
            Me("HeavyDutyStrutPrefix").Value = value
        End Set
    End Property

    Public Property HeavyDutyStrutOthers() As String
        Get
            Return CStr(Me("HeavyDutyStrutOthers").Value)
        End Get
        Set(ByVal value As String)
            Me("HeavyDutyStrutOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other groups, the diagonal brace keys add the suffix "(DB)", so the key
    ''' "DiagonalBraceMaterial(DB)" differs from the property name. Code that reads the entry
    ''' directly by name must include the suffix.
    ''' </summary>
    Public Property DiagonalBraceMaterial() As String
        Get
            ' The getter and the setter must use the same suffixed key, or a value written could
            ' not be read back.
            Return CStr(Me("DiagonalBraceMaterial(DB)").Value)
        End Get
        Set(ByVal value As String)
            ' The value is written under "DiagonalBraceMaterial(DB)", not under
            ' "DiagonalBraceMaterial", so the two names refer to different entries.
            Me("DiagonalBraceMaterial(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCoating() As String
        Get
            Return CStr(Me("DiagonalBraceCoating(DB)").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceCoating(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceName() As String
        Get
            Return CStr(Me("DiagonalBraceName(DB)").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceName(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCommodity() As String
        Get
            Return CStr(Me("DiagonalBraceCommodity(DB)").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceCommodity(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceModelRoleName() As String
        Get
            Return CStr(Me("DiagonalBraceModelRoleName(DB)").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceModelRoleName(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBracePrefix() As String
        Get
            Return CStr(Me("DiagonalBracePrefix(DB)").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBracePrefix(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceOthers() As String
        Get
            Return CStr(Me("DiagonalBraceOthers(DB)").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceOthers(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The end cleat group has six string properties (Material, Coating, Name, Commodity,
    ''' ModelRoleName and Others), and its keys match the property names without any suffix.
    ''' </summary>
    Public Property DiagonalBraceEndCleatMaterial() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceEndCleatMaterial").Value = value
        End Set
    End Property

    Public Property DiagonalBraceEndCleatCoating() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceEndCleatCoating").Value = value
        End Set
    End Property

    Public Property DiagonalBraceEndCleatName() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatName").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceEndCleatName").Value = value
        End Set
    End Property

    Public Property DiagonalBraceEndCleatCommodity() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceEndCleatCommodity").Value = value
        End Set
    End Property

    Public Property DiagonalBraceEndCleatModelRoleName() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceEndCleatModelRoleName").Value = value
        End Set
    End Property

    Public Property DiagonalBraceEndCleatOthers() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatOthers").Value)
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceEndCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The eaves stiffener cleat group has five string properties (Material, Coating, Name,
    ''' Commodity and ModelRoleName), each under a key equal to its name.
    ''' </summary>
    Public Property EavesStiffenerCleatMaterial() As String
        Get
            Return CStr(Me("EavesStiffenerCleatMaterial").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesStiffenerCleatMaterial").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatCoating() As String
        Get
            Return CStr(Me("EavesStiffenerCleatCoating").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesStiffenerCleatCoating").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatName() As String
        Get
            Return CStr(Me("EavesStiffenerCleatName").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesStiffenerCleatName").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatCommodity() As String
        Get
            Return CStr(Me("EavesStiffenerCleatCommodity").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesStiffenerCleatCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The model role name is read with CStr like the other string properties in this group.
    ''' </summary>
    Public Property EavesStiffenerCleatModelRoleName() As String
        Get
            Return CStr(Me("EavesStiffenerCleatModelRoleName").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesStiffenerCleatModelRoleName").Value = value
        End Set
    End Property
#End Region 'Properties

End Class
