Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

<ComClass("f1dcdd39-8e15-427d-9051-0693cd289b51", "f9e6f0db-03c4-4945-8e77-9e886b0a3446", "95b09792-9a38-44e3-bee0-d3331ed1201d")>
Partial Public Class UltraVRatColumn

    Inherits VCRAtColumnBase1
    ''' <summary>
    ''' ClassId, InterfaceId and EventsId must stay equal to the three GUIDs in the ComClass
    ''' attribute. COM clients find the class by these
    ''' values, so changing one alone splits the registration from the code.
    ''' </summary>
    Public Const ClassId As String = "f1dcdd39-8e15-427d-9051-0693cd289b51"
    ''' <summary>
    ''' InterfaceId pairs with the second GUID in the ComClass attribute and EventsId with the
    ''' third. Each constant must match its own position in the attribute, not just appear somewhere
    ''' in it.
    ''' </summary>
    Public Const InterfaceId As String = "f9e6f0db-03c4-4945-8e77-9e886b0a3446"
    Public Const EventsId As String = "95b09792-9a38-44e3-bee0-d3331ed1201d"

    ''' <summary>
    ''' The Role fields have no initializer, so each starts as Nothing. Any code that reads one
    ''' before it is assigned must test for Nothing first.
    ''' </summary>
    Private m_PCRRole As Role
    Private m_PCSRole As Role
    Private m_VRRole As Role
    Private m_FinPlateRole As Role
    Private m_BoltsRole As Role
    Private m_LeftStrutEndCleatRole As Role
    Private m_RightStrutEndCleatRole As Role
    Private m_WeldsRole As Role
    Private m_FinPlateWeldsRole As Role
    ''' <summary>
    ''' Both strut data fields have the ColdRolledStrut type but are separate references. Assigning
    ''' one leaves the other as it was, and both start as Nothing.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_EavesHangerData As ColdRolledStrut
    ''' <summary>
    ''' This starts as Nothing, not as an empty collection. Counting or looping over it needs an
    ''' assignment first.
    ''' </summary>
    Private m_SideRails As AstObjectsArr
    Private m_EavesBeam As StraightBeam
    ''' <summary>
    ''' Declared with empty parentheses and no size, so the array is Nothing rather than zero
    ''' length. Reading Length or running For Each on it before a ReDim or an assignment throws.
    ''' </summary>
    Private m_StrutFixingBoltsLeft() As Bolt
    ''' <summary>
    ''' Kept apart from the left-hand array, so the two sides can hold different numbers of bolts.
    ''' </summary>
    Private m_StrutFixingBoltsRight() As Bolt

    ''' <summary>
    ''' Visual Basic calls the base class constructor implicitly before this body runs, so Version
    ''' may already hold a value set there. The check below reads that value.
    ''' </summary>
    Public Sub New()
        ' Only raises Version to 3. A higher value already set is kept and never lowered.
        If Version < 3 Then
            ' Example: a Version of 1 becomes 3, while a Version of 4 stays 4.
            Version = 3
        End If
        ' The manufacturer name goes into the inherited field directly, not through a property. It
        ' is in place before SupplyProperties runs.
        m_ManufacturerName = "LorbeViaUltra"
        ' These table names choose which defaults and template rows this joint draws from. They
        ' must match existing table names letter for letter.
        DefaultsTableName = "UK2_DFT_SSLCRAccessories"
        TemplateTableName = "UK2_TPT_SSLCRVerticalRailatColumn"
        ' Like the table names, ApplicationPrompt is assigned before SupplyProperties, so that
        ' call sees it already set.
        ApplicationPrompt = 83997
        ' Called after the manufacturer and table names are assigned, so it runs with them already
        ' set. Moving it above them would change that.
        SupplyProperties()
    End Sub

#Region "Parameters"
    ''' <summary>
    ''' Each property keeps no field of its own; it reads and writes the parameter table entry named
    ''' by its key. The key string ties the property to stored data and tables, not the property
    ''' name. Renaming a property keeps the link, but changing a key points it at a different entry.
    ''' </summary>
    Public Property EnableRailEndGap As Boolean
        Get
            ' Stored as 1 or 0. Only exactly 1 reads as True, and any other stored value, such as
            ' 2 or -1, reads as False.
            If Item("EnableRailEndGap").Value = 1 Then
                ' Assigning to the property name inside its own Get sets the return value; it does
                ' not call the setter. Reading therefore never rewrites the stored entry. Example:
                ' a stored 1 returns True, and a stored 0 or 2 returns False.
                EnableRailEndGap = True
            Else
                EnableRailEndGap = False
            End If
        End Get
        Set(value As Boolean)
            ' Writes only 1 or 0, so a value written here always reads back unchanged.
            If value = True Then
                ' Example: setting True stores 1 and a later read returns True; setting False
                ' stores 0 and reads back False.
                Item("EnableRailEndGap").Value = 1
            Else
                Item("EnableRailEndGap").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same 1/0 storage and reading rule as EnableRailEndGap.
    ''' </summary>
    Public Property IsCSection As Boolean
        Get
            ' Uses the same return-by-name pattern as EnableRailEndGap, so reading leaves the
            ' stored entry untouched.
            If Item("IsCSection").Value = 1 Then
                IsCSection = True
            Else
                IsCSection = False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                Item("IsCSection").Value = 1
            Else
                Item("IsCSection").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' String entries pass straight through in both directions. The text is stored and returned as
    ''' given, with no trimming or validation in this property.
    ''' </summary>
    Public Property LotOrPhase As String
        Get
            Return Item("LotOrPhase").Value
        End Get
        Set(value As String)
            Item("LotOrPhase").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The key is spelled out in full as "VerticalRailatColumn…", unlike the shortened property
    ''' name. The other VRatColumn properties below follow the same pattern, so search by key, not
    ''' by property name.
    ''' </summary>
    Public Property VRatColumnFixingFace As String
        Get
            ' Getter and setter both use the long key, so the pair stays consistent. Edits must
            ' change both strings together or the property will read one entry and write another.
            Return Item("VerticalRailatColumnFixingFace").Value
        End Get
        Set(value As String)
            Item("VerticalRailatColumnFixingFace").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Here the property name and its key match exactly, unlike the VRatColumn properties around
    ''' it.
    ''' </summary>
    Public Property VerticalRailPCRSection As String
        Get
            Return Item("VerticalRailPCRSection").Value
        End Get
        Set(value As String)
            Item("VerticalRailPCRSection").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the 1/0 flags, the Boolean passes straight through both ways. On reading, Visual
    ''' Basic's conversion makes any nonzero number True, where the 1/0 flags accept only 1.
    ''' </summary>
    Public Property FactoryAssembledVRCleats As Boolean
        Get
            Return Item("FactoryAssembledVRCleats").Value
        End Get
        Set(value As Boolean)
            ' Writes the Boolean itself, not 1 or 0. In Visual Basic, converting True to a number
            ' gives -1, so a test for exactly 1 on this entry would not see True.
            Item("FactoryAssembledVRCleats").Value = value
        End Set
    End Property
    Public Property VRatColumnFixingMethod As String
        Get
            Return Item("VerticalRailatColumnFixingMethod").Value
        End Get
        Set(value As String)
            Item("VerticalRailatColumnFixingMethod").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Same 1/0 storage and reading rule as EnableRailEndGap.
    ''' </summary>
    Public Property VRatColumnChangeHanding As Boolean
        Get
            ' Example: after VRatColumnChangeHanding = True, the entry holds 1 and this test
            ' yields True.
            If Item("VerticalRailatColumnChangeHanding").Value = 1 Then
                VRatColumnChangeHanding = True
            Else
                VRatColumnChangeHanding = False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                Item("VerticalRailatColumnChangeHanding").Value = 1
            Else
                Item("VerticalRailatColumnChangeHanding").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' The numeric properties return the table value through Visual Basic's implicit conversion. A
    ''' stored value that cannot convert to Double throws at the read rather than at the write.
    ''' </summary>
    Public Property VRatColumnOffset As Double
        Get
            ' Example: a stored 25 reads back as 25.0. The setter adds no range check of its own,
            ' so zero and negative offsets are passed on as given.
            Return Item("VerticalRailatColumnOffset").Value
        End Get
        Set(value As Double)
            Item("VerticalRailatColumnOffset").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Plate thickness, width and end distance are separate entries. This class keeps no rule tying
    ''' them together; for example, it does not reject a width smaller than twice the end distance.
    ''' </summary>
    Public Property VRatColumnPlateThickness As Double
        Get
            Return Item("VerticalRailatColumnPlateThickness").Value
        End Get
        Set(value As Double)
            Item("VerticalRailatColumnPlateThickness").Value = value
        End Set
    End Property
    Public Property VRatColumnPlateWidth As Double
        Get
            Return Item("VerticalRailatColumnPlateWidth").Value
        End Get
        Set(value As Double)
            Item("VerticalRailatColumnPlateWidth").Value = value
        End Set
    End Property

    Public Property VRatColumnPlateEndDistance As Double
        Get
            Return Item("VerticalRailatColumnPlateEndDistance").Value
        End Get
        Set(value As Double)
            Item("VerticalRailatColumnPlateEndDistance").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The gap and the end distance are distinct keys with similar names. Keep them apart when
    ''' editing entries, since writing one never changes the other.
    ''' </summary>
    Public Property VRatColumnGap As Double
        Get
            Return Item("VerticalRailatColumnGap").Value
        End Get
        Set(value As Double)
            Item("VerticalRailatColumnGap").Value = value
        End Set
    End Property
    Public Property VRatColumnEndDistance As Double
        Get
            Return Item("VerticalRailatColumnEndDistance").Value
        End Get
        Set(value As Double)
            Item("VerticalRailatColumnEndDistance").Value = value
        End Set
    End Property
    ''' <summary>
    ''' FinPlateWeldSize is a separate entry from UpperWeldSize and LowerWeldSize, so the fin plate
    ''' weld and the other welds can be sized independently.
    ''' </summary>
    Public Property FinPlateWeldSize As Double
        Get
            Return Item("FinPlateWeldSize").Value
        End Get
        Set(value As Double)
            Item("FinPlateWeldSize").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The fin plate weld settings use their own keys, apart from the Upper/Lower weld entries
    ''' further down. Changing one set leaves the other unchanged.
    ''' </summary>
    Public Property FinPlateLowerWeldDistanceFromUpper As Double
        Get
            Return Item("FinPlateLowerWeldDistanceFromUpper").Value
        End Get
        Set(value As Double)
            Item("FinPlateLowerWeldDistanceFromUpper").Value = value
        End Set
    End Property
    Public Property FinPlateWeldSingleLength As Double
        Get
            Return Item("FinPlateWeldSingleLength").Value
        End Get
        Set(value As Double)
            Item("FinPlateWeldSingleLength").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Integer properties take the table value through implicit narrowing. If the entry holds a
    ''' fractional number, Visual Basic rounds half to even, so 2.5 reads as 2 and 3.5 as 4.
    ''' </summary>
    Public Property FinPlateWeldContinuous As Integer
        Get
            Return Item("FinPlateWeldContinuous").Value
        End Get
        Set(value As Integer)
            Item("FinPlateWeldContinuous").Value = value
        End Set
    End Property
    ''' <summary>
    ''' This text entry is kept apart from WeldText below, so the two weld labels can be edited
    ''' independently.
    ''' </summary>
    Public Property FinPlateWeldText As String
        Get
            Return Item("FinPlateWeldText").Value
        End Get
        Set(value As String)
            Item("FinPlateWeldText").Value = value
        End Set
    End Property

    Public Property FinPlateMaterial As String
        Get
            Return Item("FinPlateMaterial").Value
        End Get
        Set(value As String)
            Item("FinPlateMaterial").Value = value
        End Set
    End Property
    Public Property FinPlateCoating As String
        Get
            Return Item("FinPlateCoating").Value
        End Get
        Set(value As String)
            Item("FinPlateCoating").Value = value
        End Set
    End Property
    ''' <summary>
    ''' FinPlateName and FinPlateRoleName are two entries. Changing the name leaves the model role
    ''' name as it was.
    ''' </summary>
    Public Property FinPlateName As String
        Get
            Return Item("FinPlateName").Value
        End Get
        Set(value As String)
            Item("FinPlateName").Value = value
        End Set
    End Property
    Public Property FinPlateCommodity As String
        Get
            Return Item("FinPlateCommodity").Value
        End Get
        Set(value As String)
            Item("FinPlateCommodity").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The key is "FinPlateModelRoleName", not "FinPlateRoleName". The other parts use
    ''' ModelRoleName in both the property and the key.
    ''' </summary>
    Public Property FinPlateRoleName As String
        Get
            Return Item("FinPlateModelRoleName").Value
        End Get
        Set(value As String)
            Item("FinPlateModelRoleName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The Others entries are plain strings with no structure enforced here. Their content passes
    ''' through exactly as stored.
    ''' </summary>
    Public Property FinPlateOthers As String
        Get
            Return Item("FinPlateOthers").Value
        End Get
        Set(value As String)
            Item("FinPlateOthers").Value = value
        End Set
    End Property


    ''' <summary>
    ''' The bolt settings are independent string entries. This class does not check that a type,
    ''' grade, assembly and coating form a valid combination.
    ''' </summary>
    Public Property BoltsType As String
        Get
            Return Item("BoltsType").Value
        End Get
        Set(value As String)
            Item("BoltsType").Value = value
        End Set
    End Property
    Public Property BoltsGrade As String
        Get
            Return Item("BoltsGrade").Value
        End Get
        Set(value As String)
            Item("BoltsGrade").Value = value
        End Set
    End Property
    Public Property BoltsAssembly As String
        Get
            Return Item("BoltsAssembly").Value
        End Get
        Set(value As String)
            Item("BoltsAssembly").Value = value
        End Set
    End Property
    Public Property BoltsCoating As String
        Get
            Return Item("BoltsCoating").Value
        End Get
        Set(value As String)
            Item("BoltsCoating").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Here the property name matches its key, unlike FinPlateRoleName, whose key adds "Model".
    ''' </summary>
    Public Property BoltsModelRoleName As String
        Get
            Return Item("BoltsModelRoleName").Value
        End Get
        Set(value As String)
            Item("BoltsModelRoleName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The Upper and Lower weld groups each hold type, surface shape, preparation and size under
    ''' their own keys. Setting an upper value does not change the matching lower one.
    ''' </summary>
    Public Property UpperWeldType As Integer
        Get
            Return Item("UpperWeldType").Value
        End Get
        Set(value As Integer)
            Item("UpperWeldType").Value = value
        End Set
    End Property
    Public Property UpperWeldSurfaceShape As Integer
        Get
            Return Item("UpperWeldSurfaceShape").Value
        End Get
        Set(value As Integer)
            Item("UpperWeldSurfaceShape").Value = value
        End Set
    End Property
    Public Property UpperWeldPreparation As Integer
        Get
            Return Item("UpperWeldPreparation").Value
        End Get
        Set(value As Integer)
            Item("UpperWeldPreparation").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Weld sizes are Doubles, while the type, surface shape and preparation entries next to them
    ''' are read as Integers.
    ''' </summary>
    Public Property UpperWeldSize As Double
        Get
            Return Item("UpperWeldSize").Value
        End Get
        Set(value As Double)
            Item("UpperWeldSize").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Same four-field layout as the Upper group, with "Lower" in place of "Upper" in each key, for
    ''' example "UpperWeldType" and "LowerWeldType".
    ''' </summary>
    Public Property LowerWeldType As Integer
        Get
            Return Item("LowerWeldType").Value
        End Get
        Set(value As Integer)
            Item("LowerWeldType").Value = value
        End Set
    End Property
    Public Property LowerWeldSurfaceShape As Integer
        Get
            Return Item("LowerWeldSurfaceShape").Value
        End Get
        Set(value As Integer)
            Item("LowerWeldSurfaceShape").Value = value
        End Set
    End Property
    Public Property LowerWeldPreparation As Integer
        Get
            Return Item("LowerWeldPreparation").Value
        End Get
        Set(value As Integer)
            Item("LowerWeldPreparation").Value = value
        End Set
    End Property
    Public Property LowerWeldSize As Double
        Get
            Return Item("LowerWeldSize").Value
        End Get
        Set(value As Double)
            Item("LowerWeldSize").Value = value
        End Set
    End Property
    ''' <summary>
    ''' This is a separate entry from FinPlateLowerWeldDistanceFromUpper, so the two spacings can
    ''' differ.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper As Double
        Get
            Return Item("LowerWeldDistanceFromUpper").Value
        End Get
        Set(value As Double)
            Item("LowerWeldDistanceFromUpper").Value = value
        End Set
    End Property
    ''' <summary>
    ''' WeldLocation is stored as a string, while the weld type fields are Integers, so it accepts
    ''' any text with no numeric conversion.
    ''' </summary>
    Public Property WeldLocation As String
        Get
            Return Item("WeldLocation").Value
        End Get
        Set(value As String)
            Item("WeldLocation").Value = value
        End Set
    End Property
    ''' <summary>
    ''' WeldSingleLength and WeldContinuous mirror FinPlateWeldSingleLength and
    ''' FinPlateWeldContinuous but use their own keys.
    ''' </summary>
    Public Property WeldSingleLength As Double
        Get
            Return Item("WeldSingleLength").Value
        End Get
        Set(value As Double)
            Item("WeldSingleLength").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Read as an Integer through the same implicit narrowing as FinPlateWeldContinuous, so
    ''' fractional stored values round half to even.
    ''' </summary>
    Public Property WeldContinuous As Integer
        Get
            Return Item("WeldContinuous").Value
        End Get
        Set(value As Integer)
            Item("WeldContinuous").Value = value
        End Set
    End Property
    Public Property WeldText As String
        Get
            Return Item("WeldText").Value
        End Get
        Set(value As String)
            Item("WeldText").Value = value
        End Set
    End Property
    ''' <summary>
    ''' PCR, PCS, VerticalRail and EndCleat each carry material, coating, name, commodity, model
    ''' role name and others. PCR, PCS and VerticalRail also carry a prefix; the end cleat and fin
    ''' plate do not.
    ''' </summary>
    Public Property PCRMaterial As String
        Get
            ' Each part group builds its key as the group name followed by the field name. For
            ' example, "PCR" and "Material" give "PCRMaterial", and "PCS" and "Coating" give
            ' "PCSCoating".
            Return Item("PCRMaterial").Value
        End Get
        Set(value As String)
            Item("PCRMaterial").Value = value
        End Set
    End Property
    Public Property PCRCoating As String
        Get
            Return Item("PCRCoating").Value
        End Get
        Set(value As String)
            Item("PCRCoating").Value = value
        End Set
    End Property
    Public Property PCRName As String
        Get
            Return Item("PCRName").Value
        End Get
        Set(value As String)
            Item("PCRName").Value = value
        End Set
    End Property
    Public Property PCRCommodity As String
        Get
            Return Item("PCRCommodity").Value
        End Get
        Set(value As String)
            Item("PCRCommodity").Value = value
        End Set
    End Property
    Public Property PCRModelRoleName As String
        Get
            Return Item("PCRModelRoleName").Value
        End Get
        Set(value As String)
            Item("PCRModelRoleName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' PCRPrefix and PCSPrefix are separate keys, so the two groups can carry different prefixes.
    ''' </summary>
    Public Property PCRPrefix As String
        Get
            Return Item("PCRPrefix").Value
        End Get
        Set(value As String)
            Item("PCRPrefix").Value = value
        End Set
    End Property
    Public Property PCROthers As String
        Get
            Return Item("PCROthers").Value
        End Get
        Set(value As String)
            Item("PCROthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The PCS block repeats the PCR block field for field. A field added to one group is not added
    ''' to the other automatically.
    ''' </summary>
    Public Property PCSMaterial As String
        Get
            Return Item("PCSMaterial").Value
        End Get
        Set(value As String)
            Item("PCSMaterial").Value = value
        End Set
    End Property
    Public Property PCSCoating As String
        Get
            Return Item("PCSCoating").Value
        End Get
        Set(value As String)
            Item("PCSCoating").Value = value
        End Set
    End Property
    Public Property PCSName As String
        Get
            Return Item("PCSName").Value
        End Get
        Set(value As String)
            Item("PCSName").Value = value
        End Set
    End Property
    Public Property PCSCommodity As String
        Get
            Return Item("PCSCommodity").Value
        End Get
        Set(value As String)
            Item("PCSCommodity").Value = value
        End Set
    End Property
    Public Property PCSModelRoleName As String
        Get
            Return Item("PCSModelRoleName").Value
        End Get
        Set(value As String)
            Item("PCSModelRoleName").Value = value
        End Set
    End Property
    Public Property PCSPrefix As String
        Get
            Return Item("PCSPrefix").Value
        End Get
        Set(value As String)
            Item("PCSPrefix").Value = value
        End Set
    End Property
    Public Property PCSOthers As String
        Get
            Return Item("PCSOthers").Value
        End Get
        Set(value As String)
            Item("PCSOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' This block holds the rail's part attributes. VerticalRailPCRSection, higher up, is a
    ''' separate key outside the block.
    ''' </summary>
    Public Property VerticalRailMaterial As String
        Get
            Return Item("VerticalRailMaterial").Value
        End Get
        Set(value As String)
            Item("VerticalRailMaterial").Value = value
        End Set
    End Property
    Public Property VerticalRailCoating As String
        Get
            Return Item("VerticalRailCoating").Value
        End Get
        Set(value As String)
            Item("VerticalRailCoating").Value = value
        End Set
    End Property
    Public Property VerticalRailName As String
        Get
            Return Item("VerticalRailName").Value
        End Get
        Set(value As String)
            Item("VerticalRailName").Value = value
        End Set
    End Property
    Public Property VerticalRailCommodity As String
        Get
            Return Item("VerticalRailCommodity").Value
        End Get
        Set(value As String)
            Item("VerticalRailCommodity").Value = value
        End Set
    End Property
    Public Property VerticalRailModelRoleName As String
        Get
            Return Item("VerticalRailModelRoleName").Value
        End Get
        Set(value As String)
            Item("VerticalRailModelRoleName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' VerticalRail is the last group with a prefix entry. The EndCleat block below has none.
    ''' </summary>
    Public Property VerticalRailPrefix As String
        Get
            Return Item("VerticalRailPrefix").Value
        End Get
        Set(value As String)
            Item("VerticalRailPrefix").Value = value
        End Set
    End Property
    Public Property VerticalRailOthers As String
        Get
            Return Item("VerticalRailOthers").Value
        End Get
        Set(value As String)
            Item("VerticalRailOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The EndCleat block has no prefix entry, so giving end cleats a prefix needs a new key entry
    ''' as well as a new property.
    ''' </summary>
    Public Property EndCleatMaterial As String

        Get
            Return Item("EndCleatMaterial").Value
        End Get
        Set(value As String)
            Item("EndCleatMaterial").Value = value
        End Set
    End Property
    Public Property EndCleatCoating As String
        Get
            Return Item("EndCleatCoating").Value
        End Get
        Set(value As String)
            Item("EndCleatCoating").Value = value
        End Set
    End Property
    Public Property EndCleatName As String
        Get
            Return Item("EndCleatName").Value
        End Get
        Set(value As String)
            Item("EndCleatName").Value = value
        End Set
    End Property
    Public Property EndCleatCommodity As String
        Get
            Return Item("EndCleatCommodity").Value
        End Get
        Set(value As String)
            Item("EndCleatCommodity").Value = value
        End Set
    End Property
    ''' <summary>
    ''' There is a single set of EndCleat keys. The left and right end cleat role fields at the top
    ''' of the class have no matching Left or Right keys here.
    ''' </summary>
    Public Property EndCleatModelRoleName As String
        Get
            Return Item("EndCleatModelRoleName").Value
        End Get
        Set(value As String)
            Item("EndCleatModelRoleName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other Others entries, this string passes through unchanged, and the property name
    ''' matches its key.
    ''' </summary>
    Public Property EndCleatOthers As String
        Get
            Return Item("EndCleatOthers").Value
        End Get
        Set(value As String)
            Item("EndCleatOthers").Value = value
        End Set
    End Property
#End Region
End Class
