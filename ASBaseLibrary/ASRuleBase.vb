Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib

' How a joint property is filed: Constant ones are never filed (code or defaults table each time).
Public Enum ePersistency
    Constant = 0
    Persistent = 1
    PersistYes = 1
    PermanentPersistent = 2
End Enum

' Passed by some joints in the sinceVersion slot of JointProperties.Add; the values stay below
' every joint's Version, so such keys always load.
Public Enum ePropertyKind
    [Enum] = 3
    [Boolean] = 4
End Enum

Partial Public Class JointProperty
    Public Name As String
    Public Value As Object
    Public Persistency As ePersistency
    Public SinceVersion As Integer
    Public FromDefaults As Boolean
    Public FromTemplate As Boolean
End Class

Partial Public Class JointPropertyCollection
    Friend ReadOnly Items As New Dictionary(Of String, JointProperty)

    ' fromDefaults / fromTemplate: the value is taken from the defaults table (Name, Joint, Value)
    ' / the template table (Name, Value) when the rule first runs. A key added again replaces its
    ' first registration.
    Public Sub Add(name As String, value As Object, Optional persistency As ePersistency = ePersistency.Constant,
                   Optional sinceVersion As Integer = 0, Optional metaData As Object = Nothing,
                   Optional fromDefaults As Boolean = True, Optional fromTemplate As Boolean = True)
        Items(name) = New JointProperty With {.Name = name, .Value = value, .Persistency = persistency,
            .SinceVersion = sinceVersion, .FromDefaults = fromDefaults, .FromTemplate = fromTemplate}
    End Sub

    ' The bolt and weld settings of the roof joints' parts (defaults table).
    Friend Sub AddBoltAndWeldKeys()
        Add("BoltsGrade", "8.8", ePersistency.PermanentPersistent, 1)
        Add("BoltsType", "SET", ePersistency.PermanentPersistent, 1)
        Add("BoltsAssembly", "Standard", ePersistency.PermanentPersistent, 1)
        Add("BoltsModelRoleName", "Bolt", ePersistency.PermanentPersistent, 1)
        For Each w In {"UpperWeldType", "LowerWeldType", "UpperWeldShape", "LowerWeldShape", "UpperWeldPreparation", "LowerWeldPreparation", "WeldContinuous"}
            Add(w, 0, ePersistency.PermanentPersistent, 1)
        Next
        Add("UpperWeldSize", 6.0#, ePersistency.PermanentPersistent, 1)
        Add("LowerWeldSize", 6.0#, ePersistency.PermanentPersistent, 1)
        Add("LowerWeldUpperDist", 0.1#, ePersistency.PermanentPersistent, 1)
        Add("WeldSingleLength", 0.0#, ePersistency.PermanentPersistent, 1)
        Add("WeldText", "", ePersistency.PermanentPersistent, 1)
    End Sub
End Class

Partial Public Class RuleStatus
    ' True from the rule's creation through its first CreateObjects; False for a joint loaded from file.
    Public Property IsFirstRun As Boolean = True
End Class

' The rule's property pages (ASPropertyPageBase), handed to the host by GetUserPages.
Partial Public Class RuleDialogs
    Public Property MainTitle As Integer
    Public Property FirstPageBitmap As Integer
    Friend ReadOnly Pages As New List(Of KeyValuePair(Of Control, Integer))

    ' A page leaves the list when the host disposes it with its closed sheet.
    Public Sub Add(page As Control, titleId As Integer)
        Dim entry As New KeyValuePair(Of Control, Integer)(page, titleId)
        Pages.Add(entry)
        AddHandler page.Disposed, Sub() Pages.Remove(entry)
    End Sub

    Public Sub UpdateDisplays()
        For Each p In Pages
            CObj(p.Key).UpdateDisplay()
        Next
    End Sub
End Class

Partial Public Class CancelRuleException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

Partial Public Class ASErrorCodes
    Public Const InputAbortCode As Integer = &H80040301
    Public Const InputErrorCode As Integer = &H80040302
    Public Const SelectionCancelCode As Integer = &H80040303
End Class

Partial Public Class ASRuleBase
    Protected Const BasicPropertyType As ePersistency = ePersistency.PersistYes
    Protected m_ManufacturerName As String = ""
    Protected m_ResultObjects As AstObjectsArr
    Private m_Joint As Joint
    Private m_TablesRead, m_Ran As Boolean

    Public ReadOnly Property JointProperties As New JointPropertyCollection
    Public ReadOnly Property Dialogs As New RuleDialogs
    Public ReadOnly Property Status As New RuleStatus
    Public Property Version As Integer = 1
    Public Property DefaultsTableName As String = ""
    Public Property TemplateTableName As String = ""
    Public Property ApplicationPrompt As Integer

    Default Public ReadOnly Property Item(key As String) As JointProperty
        Get
            Dim p As JointProperty = Nothing
            If Not JointProperties.Items.TryGetValue(key, p) Then Throw New KeyNotFoundException("Unknown joint property " & key)
            Return p
        End Get
    End Property

    Public Property ManufacturerName As String
        Get
            Return m_ManufacturerName
        End Get
        Set(value As String)
            m_ManufacturerName = value
        End Set
    End Property

    Public ReadOnly Property ApplicationTitle As String
        Get
            Return GeneralHelpers.DatabaseUtilities.GetGUIString(ApplicationPrompt)
        End Get
    End Property

    ' Set by the host; also the joint ConstructionHelpers and CreateASObjects work on.
    Public Property Joint As Joint
        Get
            Return m_Joint
        End Get
        Set(value As Joint)
            m_Joint = value
            ConstructionHelpers.CurrentJoint = value
        End Set
    End Property

    Public ReadOnly Property ThisJoint As Joint
        Get
            Return m_Joint
        End Get
    End Property

    Public Property ResultObjects As AstObjectsArr
        Get
            Return m_ResultObjects
        End Get
        Set(value As AstObjectsArr)
            m_ResultObjects = value
        End Set
    End Property

    Protected Overridable Sub SupplyProperties()
    End Sub

    Public Overridable Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = ""
        Return False
    End Function

    Public Overridable Sub Query(pAstUI As AstUI)
        ConstructionHelpers.CurrentJoint = m_Joint
        ReadTables()
    End Sub

    Public Overridable Sub CreateObjects()
        ConstructionHelpers.CurrentJoint = m_Joint
        If m_Ran Then Status.IsFirstRun = False
        m_Ran = True
        ReadTables()
        m_ResultObjects = m_Joint.CreateObjectsArray()
    End Sub

    Public Overridable Sub GetUserPages(pagesRet As RulePageArray, pPropSheetData As PropertySheetData)
        pPropSheetData.Title = GeneralHelpers.DatabaseUtilities.GetGUIString(Dialogs.MainTitle)
        pPropSheetData.FirstPageBitmap = Dialogs.FirstPageBitmap
        For Each p In Dialogs.Pages
            CObj(p.Key).CurrentRule = Me
            pagesRet.Add(GeneralHelpers.DatabaseUtilities.GetGUIString(p.Value), p.Key)
        Next
    End Sub

    Public Overridable Sub OutField(pFiler As IFiler)
        pFiler.WriteItem(Version, "Version")
        For Each p In JointProperties.Items.Values
            If p.Persistency <> ePersistency.Constant Then pFiler.WriteItem(p.Value, p.Name)
        Next
    End Sub

    ' Keys added after the stored version keep their defaults.
    Public Overridable Sub InField(pFiler As IFiler)
        ReadTables()
        Dim stored = pFiler.ReadItem("Version")
        If stored Is Nothing Then Return
        If Not m_Ran Then Status.IsFirstRun = False
        For Each p In JointProperties.Items.Values
            If p.Persistency <> ePersistency.Constant AndAlso p.SinceVersion <= CInt(stored) Then
                Dim v = pFiler.ReadItem(p.Name)
                If v IsNot Nothing Then p.Value = v
            End If
        Next
    End Sub

    ' Once per rule, at its first Query, InField or CreateObjects (before set or stored values): the
    ' defaults table rows of this joint, then the template rows, over the coded defaults.
    Private Sub ReadTables()
        If m_TablesRead Then Return
        m_TablesRead = True
        For Each p In JointProperties.Items.Values
            If p.FromDefaults AndAlso DefaultsTableName <> "" Then ReadValue(p, GeneralHelpers.FindRow(DefaultsTableName, p.Name, Me.GetType().Name), 2)
            If p.FromTemplate AndAlso TemplateTableName <> "" Then ReadValue(p, GeneralHelpers.FindRow(TemplateTableName, p.Name), 1)
        Next
    End Sub

    ' p's value from column col of the row t stands on; none when t is Nothing.
    Private Shared Sub ReadValue(p As JointProperty, t As OdbcTable, col As Integer)
        If t Is Nothing Then Return
        Dim s = CStr(t.GetAt(col))
        If TypeOf p.Value Is String OrElse p.Value Is Nothing Then
            p.Value = s
        ElseIf TypeOf p.Value Is Boolean Then
            p.Value = s = "1" OrElse String.Equals(s, "True", StringComparison.OrdinalIgnoreCase)
        Else
            p.Value = Convert.ChangeType(Val(s), p.Value.GetType())
        End If
    End Sub
End Class
