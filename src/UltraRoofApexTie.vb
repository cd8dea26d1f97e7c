Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

''' <summary>
''' COM-visible joint rule that builds apex ties, struts, cleats, bolts, holes and welds between two
''' roof slopes given by SystemCS1 and SystemCS2. Parts are built once per row.
''' </summary>
<ComClass(UltraRoofApexTie.ClassId, UltraRoofApexTie.InterfaceId, UltraRoofApexTie.EventsId)>
Public Class UltraRoofApexTie
  Inherits RoofApexTieBase1

  ''' <summary>
  ''' These GUIDs identify the COM class and its interfaces, so changing them makes a different COM
  ''' class.
  ''' </summary>
  Public Const ClassId As String = "767af3b6-05b3-452f-a8a4-66963ae51d04"
  Public Const InterfaceId As String = "8dcf74b1-b709-4846-9b9b-c26a3d16329a"
  Public Const EventsId As String = "e556ee56-1adf-4b28-9de8-949620fc5132"

#Region "Data Members"

  Private m_ApexTieRole As Role
  Private m_TubularStrutRole As Role
  Private m_ApexStrutRole As Role
  Private m_ApexStrutCleatRole As Role
  Private m_BoltRole As Role

  ' The ApexStrut data type is cast to the EavesBrace data type which contains all the 
  ' information required for a single angle beam (bottom cleat or tie). The struts all
  ' have the same complementary beam attached to them. This beam is called the Apex Tie.
  Private m_ApexStrutData As New EavesBrace

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Constructor. 
  ''' Sets the data that this serves the industry.
  ''' </summary>
  Public Sub New()
    ' Version is never lowered. Anything below 11 is raised to 11, the same value SettingOut5 is
    ' registered with.
    If MyBase.Version < 11 Then
      MyBase.Version = 11
    End If

    ApplicationPrompt = 80312
    ManufacturerName = "LorbeViaUltra"
    DefaultsTableName = "UK2_DFT_SSLCRAccessories"
    TemplateTableName = "UK2_TPT_PRIRORARoofApexTie"

    ' Bind the name fields to a stored property
    SupplyProperties()

    ' Not Used 
    CladdingType = ""

  End Sub

#End Region

#Region "Interface Properties"

  ''' <summary>
  ''' Fifth setting-out distance. It is only set nonzero by the non-restraining branch for widths
  ''' over 10000, and a zero value is skipped when rows are built.
  ''' </summary>
  Public Property SettingOut5 As Double
    Get
      Return Me("SettingOut5").Value
    End Get
    Set(value As Double)
      Me("SettingOut5").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: CladdingFixing.
  ''' Cladding Fixing method.
  ''' </summary>
  Public Property CladdingFixing As String
    Get
      ' CreateObjects overwrites this value for existing non-angle items. Only "ScrewFix" is
      ' compared, and any other value takes the alternative gauge offsets.
      Return Me("CladdingFixing").Value
    End Get
    Set(value As String)
      Me("CladdingFixing").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexTieMaterial.
  ''' Material of beam connecting struts together.
  ''' </summary>
  Public Property ApexTieMaterial As String
    Get
      Return Me("ApexTieMaterial").Value
    End Get
    Set(value As String)
      Me("ApexTieMaterial").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexTieCoating.
  ''' Coating of beam connecting struts together.
  ''' </summary>
  Public Property ApexTieCoating As String
    Get
      Return Me("ApexTieCoating").Value
    End Get
    Set(value As String)
      Me("ApexTieCoating").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexTieName.
  ''' Name of beam connecting struts together.
  ''' </summary>
  Public Property ApexTieName As String
    Get
      Return Me("ApexTieName").Value
    End Get
    Set(value As String)
      Me("ApexTieName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexTieCommodity.
  ''' Commodity of beam connecting struts together.
  ''' </summary>
  Public Property ApexTieCommodity As String
    Get
      Return Me("ApexTieCommodity").Value
    End Get
    Set(value As String)
      Me("ApexTieCommodity").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexTieModelRoleName.
  ''' Apex Tie model role name.
  ''' </summary>
  Public Property ApexTieModelRoleName As String
    Get
      Return Me("ApexTieModelRoleName").Value
    End Get
    Set(value As String)
      Me("ApexTieModelRoleName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexTiePrefix.
  ''' Prefix of beam connecting struts together.
  ''' </summary>
  Public Property ApexTiePrefix As String
    Get
      Return Me("ApexTiePrefix").Value
    End Get
    Set(value As String)
      Me("ApexTiePrefix").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexTieOthers.
  ''' Others of beam connecting struts together.
  ''' </summary>
  Public Property ApexTieOthers As String
    Get
      Return Me("ApexTieOthers").Value
    End Get
    Set(value As String)
      Me("ApexTieOthers").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: TubularStrutMaterial.
  ''' If present: material of the tubular strut.
  ''' </summary>
  Public Property TubularStrutMaterial As String
    Get
      Return Me("TubularStrutMaterial").Value
    End Get
    Set(value As String)
      Me("TubularStrutMaterial").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: TubularStrutCoating.
  ''' If present: coating of the tubular strut.
  ''' </summary>
  Public Property TubularStrutCoating As String
    Get
      Return Me("TubularStrutCoating").Value
    End Get
    Set(value As String)
      Me("TubularStrutCoating").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: TubularStrutName.
  ''' If present: name of the tubular strut.
  ''' </summary>
  Public Property TubularStrutName As String
    Get
      Return Me("TubularStrutName").Value
    End Get
    Set(value As String)
      Me("TubularStrutName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: TubularStrutCommodity.
  ''' If present: commodity of the tubular strut.
  ''' </summary>
  Public Property TubularStrutCommodity As String
    Get
      Return Me("TubularStrutCommodity").Value
    End Get
    Set(value As String)
      Me("TubularStrutCommodity").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: TubularStrutModelRoleName.
  ''' Tubular Strut model role name.
  ''' </summary>
  Public Property TubularStrutModelRoleName As String
    Get
      Return Me("TubularStrutModelRoleName").Value
    End Get
    Set(value As String)
      Me("TubularStrutModelRoleName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: TubularStrutPrefix.
  ''' If present: prefix of the tubular strut.
  ''' </summary>
  Public Property TubularStrutPrefix As String
    Get
      Return Me("TubularStrutPrefix").Value
    End Get
    Set(value As String)
      Me("TubularStrutPrefix").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: TubularStrutOthers.
  ''' If present: others of the tubular strut.
  ''' </summary>
  Public Property TubularStrutOthers As String
    Get
      Return Me("TubularStrutOthers").Value
    End Get
    Set(value As String)
      Me("TubularStrutOthers").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutMaterial
  ''' Material of the tie connected to the cleat.
  ''' </summary>
  Public Property ApexStrutMaterial As String
    Get
      Return Me("ApexStrutMaterial").Value
    End Get
    Set(value As String)
      Me("ApexStrutMaterial").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCoating
  ''' Coating of the tie connected to the cleat.
  ''' </summary>
  Public Property ApexStrutCoating As String
    Get
      Return Me("ApexStrutCoating").Value
    End Get
    Set(value As String)
      Me("ApexStrutCoating").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutName
  ''' Name of the tie connected to the cleat.
  ''' </summary>
  Public Property ApexStrutName As String
    Get
      Return Me("ApexStrutName").Value
    End Get
    Set(value As String)
      Me("ApexStrutName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCommodity
  ''' Commodity of the tie connected to the cleat.
  ''' </summary>
  Public Property ApexStrutCommodity As String
    Get
      Return Me("ApexStrutCommodity").Value
    End Get
    Set(value As String)
      Me("ApexStrutCommodity").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutModelRoleName.
  ''' Apex Strut model role name.
  ''' </summary>
  Public Property ApexStrutModelRoleName As String
    Get
      Return Me("ApexStrutModelRoleName").Value
    End Get
    Set(value As String)
      Me("ApexStrutModelRoleName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutPrefix
  ''' Prefix of the tie connected to the cleat.
  ''' </summary>
  Public Property ApexStrutPrefix As String
    Get
      Return Me("ApexStrutPrefix").Value
    End Get
    Set(value As String)
      Me("ApexStrutPrefix").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutOthers
  ''' Others of the tie connected to the cleat.
  ''' </summary>
  Public Property ApexStrutOthers As String
    Get
      Return Me("ApexStrutOthers").Value
    End Get
    Set(value As String)
      Me("ApexStrutOthers").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCleatMaterial.
  ''' Material of the cleat connecting the ApexTie and the ApexStrut.
  ''' </summary>
  Public Property ApexStrutCleatMaterial As String
    Get
      Return Me("ApexStrutCleatMaterial").Value
    End Get
    Set(value As String)
      Me("ApexStrutCleatMaterial").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCleatCoating.
  ''' Coating of the cleat connecting the ApexTie and the ApexStrut.
  ''' </summary>
  Public Property ApexStrutCleatCoating As String
    Get
      Return Me("ApexStrutCleatCoating").Value
    End Get
    Set(value As String)
      Me("ApexStrutCleatCoating").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCleatName.
  ''' Name of the cleat connecting the ApexTie and the ApexStrut.
  ''' </summary>
  Public Property ApexStrutCleatName As String
    Get
      Return Me("ApexStrutCleatName").Value
    End Get
    Set(value As String)
      Me("ApexStrutCleatName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCleatCommodity.
  ''' Commodity of the cleat connecting the ApexTie and the ApexStrut.
  ''' </summary>
  Public Property ApexStrutCleatCommodity As String
    Get
      Return Me("ApexStrutCleatCommodity").Value
    End Get
    Set(value As String)
      Me("ApexStrutCleatCommodity").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCleatModelRoleName.
  ''' Apex Strut Cleat model role name.
  ''' </summary>
  Public Property ApexStrutCleatModelRoleName As String
    Get
      Return Me("ApexStrutCleatModelRoleName").Value
    End Get
    Set(value As String)
      Me("ApexStrutCleatModelRoleName").Value = value
    End Set
  End Property

  ''' <summary>
  ''' Property: ApexStrutCleatOthers.
  ''' Others of the cleat connecting the ApexTie and the ApexStrut.
  ''' </summary>
  Public Property ApexStrutCleatOthers As String
    Get
      Return Me("ApexStrutCleatOthers").Value
    End Get
    Set(value As String)
      Me("ApexStrutCleatOthers").Value = value
    End Set
  End Property

#End Region

#Region "User Methods"

  ''' <summary>
  ''' Base properties are registered first. The names added here are the keys the property accessors
  ''' read, so renaming one means changing both places.
  ''' </summary>
  Protected Overrides Sub SupplyProperties()
    MyBase.SupplyProperties()

    With JointProperties
      ' SettingOut5 is the only property registered with 11; the others use 1.
      .Add("SettingOut5", 0.0, ePersistency.PersistYes, 11)

      .Add("CladdingFixing", "", ePersistency.PersistYes, 1, , True, True)

      ' Strut data
      .Add("ApexTieMaterial", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexTieCoating", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexTieName", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexTieCommodity", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexTieModelRoleName", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexTiePrefix", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexTieOthers", "", ePersistency.PersistYes, 1, , True)
      ' Tubular strut
      .Add("TubularStrutMaterial", "", ePersistency.PersistYes, 1, , True)
      .Add("TubularStrutCoating", "", ePersistency.PersistYes, 1, , True)
      .Add("TubularStrutName", "", ePersistency.PersistYes, 1, , True)
      .Add("TubularStrutCommodity", "", ePersistency.PersistYes, 1, , True)
      .Add("TubularStrutModelRoleName", "", ePersistency.PersistYes, 1, , True)
      .Add("TubularStrutPrefix", "", ePersistency.PersistYes, 1, , True)
      .Add("TubularStrutOthers", "", ePersistency.PersistYes, 1, , True)
      ' Apex strut
      .Add("ApexStrutMaterial", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutCoating", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutName", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutCommodity", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutModelRoleName", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutPrefix", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutOthers", "", ePersistency.PersistYes, 1, , True)
      ' Apex strut cleat
      .Add("ApexStrutCleatMaterial", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutCleatCoating", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutCleatName", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutCleatCommodity", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutCleatModelRoleName", "", ePersistency.PersistYes, 1, , True)
      .Add("ApexStrutCleatOthers", "", ePersistency.PersistYes, 1, , True)
    End With

    ' ReDim takes the upper bound, so (2) holds three names.
    ReDim m_RestrainedNames(2)
    m_RestrainedNames(0) = "ULT ThreadedRod 12"
    m_RestrainedNames(1) = "ULT TubularStrut 1F"
    m_RestrainedNames(2) = "ULT PurlinTie"
    
  End Sub

  Public Overrides Sub Query(pAstUI As AstUI)
    Try
      MyBase.Query(pAstUI)

    Catch ex As COMException
      Dim msg As String = ex.Message

      ' An input error is handled like a cancel, with no message shown.
      If ex.ErrorCode = ASErrorCodes.InputAbortCode _
              OrElse ex.ErrorCode = ASErrorCodes.InputErrorCode _
              OrElse ex.ErrorCode = ASErrorCodes.SelectionCancelCode Then

        ' Input cancelled by user
        Throw New CancelRuleException

      Else
        ' Every failure ends as CancelRuleException. This handler titles its message with the
        ' prompt string, while the others use ApplicationTitle.
        MsgBox(msg, MsgBoxStyle.Exclamation, GeneralHelpers.DatabaseUtilities.GetUPSString(ApplicationPrompt))
        Throw New CancelRuleException

      End If

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
      Throw New CancelRuleException

    End Try

  End Sub

  Public Overrides Sub GetUserPages(pagesRet As RulePageArray, pPropSheetData As PropertySheetData)
    Try
      ' Set again so the dialog title uses this rule's prompt id.
      ApplicationPrompt = 80312
      Dialogs.MainTitle = ApplicationPrompt
      Dialogs.FirstPageBitmap = 21001

      Dialogs.Add(New UltraRoofApexTieRestraintSystemPage, 83951)

      MyBase.GetUserPages(pagesRet, pPropSheetData)

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Always returns True with a fixed feature name.
  ''' </summary>
  Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
    FeatureName = "HSColdRolledJoints"
    Return True
  End Function

  Public Overrides Sub CreateObjects()
    Try
      ' Set the cladding type in opposite to all other roof joints as Restrained is actually
      ' Restraining
      MyBase.CreateObjects()
      ' MyBase.CreateObjects must run first because it supplies CladdingType. The base
      ' "Restrained"/"NonRestrained" values are renamed to the spellings compared in
      ' ArrangeStandardRoofApexSystem and in the database search. Without this renaming,
      ' "Restrained" would fall into the non-restraining spacing branch. Any other value passes
      ' through unchanged.
      If CladdingType = "Restrained" Then
        CladdingType = "Restraining"

      ElseIf CladdingType = "NonRestrained" Then
        CladdingType = "NonRestraining"

      End If

      ' Perform the create when there are no existing items
      Dim doCreate As Boolean = False

      ' The data sets for set out, the purlin, antisag bridging, roof slope and rake 
      ' distances have been set up
      ' Initialise the array for performing the purlin tie bays and graphic rendering
      If NumberOfExistingItems > 0 Then
        ' With existing items, positions come from those items rather than from setting out, and
        ' purlin bolts and holes are handled differently in the build methods.
        doCreate = False

      Else
        doCreate = True
      End If

      ' Start ResultObjects
      ResultObjects = ThisJoint.CreateObjectsArray

      m_TubularStrutRole = ConstructionHelpers.ConstructRole(TubularStrutModelRoleName & "#3", eClassType.ClassBeam)
      RoofAntiSagBase1.EnableBeamAttributes(m_TubularStrutRole)
      ' One bolt role is shared by every bolt in all rows.
      m_BoltRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#5", eClassType.ClassBolt)
      RoofAntiSagBase1.EnableBoltAttributes(m_BoltRole)

      ' Check if the apex tie is in line with the base of the truss
      Select Case ApexSystemType
        ' Standard spacing is only recomputed when no items exist. On update, the stored
        ' SettingOut values are kept.
        Case "Standard"
          If doCreate Then ArrangeStandardRoofApexSystem()

        Case "UserDefined"
          ' SettingOut3 takes the remainder, so the first three distances add up to RoofWidth.
          ' Example: width 9000, 3000 and 2500 give 3500. If the first two exceed the width, the
          ' result is negative and is dropped when rows are built. This also runs on update.
          SettingOut3 = RoofWidth - SettingOut1 - SettingOut2

      End Select

      ' Initialise the setting out array
      ReDim m_SettingOut(4)
      Dim allSettingOut As Double() = New Double(4) {}
      Dim counter2 As Integer = 0
      ' SettingOut1 to SettingOut5 are copied in order, and only positive values are kept in
      ' m_SettingOut, so zero and negative distances are dropped. The number of rows is one less
      ' than the number of kept distances, so the last distance is never a row; it is the
      ' remainder to the far edge. Example: RoofWidth 9000 split in thirds keeps 3000, 3000, 3000,
      ' which gives 2 rows at 3000 and 6000. If every distance is zero, the row count is -1 and
      ' the row loops do not run. When items already exist, the distances are ignored and there is
      ' one row per existing item.
      If doCreate Then
        allSettingOut(0) = SettingOut1
        allSettingOut(1) = SettingOut2
        allSettingOut(2) = SettingOut3
        allSettingOut(3) = SettingOut4
        allSettingOut(4) = SettingOut5

        ' Insert all the global setting out distances (tie ends/relation to the during purlin bay spacing) 
        ' into the internal setting out array
        For counter As Integer = 0 To 4
          If allSettingOut(counter) > 0 Then
            m_SettingOut(counter2) = allSettingOut(counter)
            counter2 += 1

          End If
        Next

        ' A tie bay is the distance between two struts
        m_NumberOfRows = counter2 - 1

      Else
        ' Only to get the existing reference points
        m_NumberOfRows = NumberOfExistingItems

      End If

      ' Only this database lookup switches to NonRestraining when RoofWidth is over 10000.
      ' CladdingType itself is not changed, so the spacing rules still see the original value.
      Dim CladTp As String = CladdingType
      If RoofWidth > 10000.0 Then CladTp = "NonRestraining"
      ' Get the information for the two types of tie bars. These are sometimes different
      Dim stdsTable As OdbcTable = New OdbcTable
      stdsTable.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
      stdsTable.AddSearchCriteria(1, PurlinData.StandardKEY)
      stdsTable.AddSearchCriteria(2, "Roof_Apex_Tie")
      stdsTable.AddSearchCriteria(3, CladTp)
      ' Slope bands 1, 2 and 3 cover slopes up to 3, 20 and 30. Above 30 no fourth criterion is
      ' added, so the search matches on standard, "Roof_Apex_Tie" and cladding only.
      If RoofSlope1 <= 3.0 Then
        stdsTable.AddSearchCriteria(4, 1)

      ElseIf RoofSlope1 <= 20.0 Then
        stdsTable.AddSearchCriteria(4, 2)

      ElseIf RoofSlope1 <= 30.0 Then
        stdsTable.AddSearchCriteria(4, 3)

      End If
      stdsTable.Search()
      ' Initialise a string variable for the purlin strut KEY and section type
      Dim theKey As String = New String("")
      ' Column 5 gives the key for GetEavesBraceData, and column 9 gives the strut type that
      ' chooses the build path per row. A strut type other than APEX_TS, APEX_PT, APEX_TRC or
      ' APEX_AS creates no parts, but the joint is still saved.
      theKey = stdsTable.GetAt(5)

      Dim strutType As String = stdsTable.GetAt(9)

      RestraintType = strutType

      ' Assign the Purlin Strut KEY for the retrieval of the strut and tie dimensions.
      m_ApexStrutData = New EavesBrace
      ' The purlin dimensions and KEY must be set on a fresh EavesBrace before GetEavesBraceData
      ' runs. That call fills in the cleat, tie, bolt and offset sizes used by both build methods.
      m_ApexStrutData.EavesBeamHeight = PurlinData.Height
      m_ApexStrutData.EavesBeamThickness = PurlinData.Thickness
      m_ApexStrutData.EavesBeamGaugeLines = PurlinData.GaugeLines
      m_ApexStrutData.EavesBeamGaugeLine1 = PurlinData.GaugeLine1
      m_ApexStrutData.EavesBeamGaugeLine2 = PurlinData.GaugeLine2
      m_ApexStrutData.KEY = theKey

      ' The purlin section type is not specified; it is picked up from the ableCS coordine system
      ' which is the purlin X direction. 
      RoofAntiSagBase1.GetEavesBraceData(m_ApexStrutData, "NA")

      ' Initialise the setting out before determining the apex restrained tie cleat points
      Dim setOut As Double = 0.0
      Dim vector As Vector3d = New Vector3d
      Dim lePoint1 As Point3d = New Point3d
      Dim lePoint2 As Point3d = New Point3d
      Dim thePlane As plane = New plane

      ' This list is rebuilt on every call and indexed by row, and both build methods read
      ' Item(m_RowCount). It therefore needs at least m_NumberOfRows entries.
      ExistingReferencePoints = New Point3dArray

      If doCreate Then
        For counter As Integer = 0 To m_NumberOfRows - 1
          Dim apexStrutPoint As Point3d = New Point3d

          ' Determine the start and end point of the purlin strut and the angle of the cleat. 
          ' Note that this approach eliminates the scenario whereby the purlin length is not known

          ' Calculate the Purlin_Strut point at the unsupported side of the purlin
          setOut = setOut + m_SettingOut(counter)
          ' Get the left hand side setting out
          vector.setFrom(SystemCS1.XAxis)
          ' The point lies on SystemCS1.X at the running total of setting-out distances. The
          ' vector is then normalised again, because it still holds the setOut length before the
          ' TieOffset step. Example: setOut 3500 and TieOffset 20 give 3480, or 3520 when
          ' mirrored.
          vector.Normalize()
          vector.Multiply(setOut)
          apexStrutPoint.setFrom(SystemCS1.Origin)
          apexStrutPoint.Add(vector)
          ' Add the points to the tie refence point. Project to the purlin

          vector.Normalize()
          vector.Multiply(m_ApexStrutData.TieOffset * -1.0)
          If MirrorApexTie Then vector.Multiply(-1.0)

          apexStrutPoint.Add(vector)
          ExistingReferencePoints.Add(apexStrutPoint)

        Next counter

      Else
        ' Check if the apex restrained tie cleat point collides with the apex strut flange cleat
        ' points
        thePlane.CreateFromPointAndNormal(SystemCS1.Origin, SystemCS1.YAxis)
        Dim tiestrut As StraightBeam
        For Each tiestrut In ExistingItems
          lePoint2 = New Point3d

          ' The reference axis taken from an existing item must match the section of its strut
          ' type.
          If strutType = "APEX_AS" Then
            tiestrut.getRefAxisWCS(eProfRefAxis.SECTION_REFAXIS_RADIUS_BOTTOM, lePoint1, vector)

          Else
            tiestrut.getRefAxisWCS(eProfRefAxis.SECTION_REFAXIS_BOTTOM_OF_PIPE, lePoint1, vector)

          End If

          lePoint2.setFrom(lePoint1)
          lePoint2.orthoProject(thePlane)
          ' Add the points to the joint part from for one tie bar. Use the offset of the secondary type
          ' to set the position of the cleats relative to the purlins.
          vector.setFrom(SystemCS1.XAxis)
          vector.Normalize()
          ' Add the points to the tie as the reference points of the cleat points
   

          If strutType = "APEX_AS" Then
            ' Angle struts step back along X by BottomCleatThickness - 1.5. When mirrored, they
            ' then move a further 2 × (SetoutDistance + BottomCleatThickness) the other way.
            ' Example: thickness 6 gives a step of 4.5.
            vector.Multiply((m_ApexStrutData.BottomCleatThickness - 1.5) * -1.0)
            lePoint2.Add(vector)
            If MirrorApexTie Then
              vector.Normalize()
              vector.Multiply(-1.0)
              vector.Multiply((m_ApexStrutData.SetoutDistance + m_ApexStrutData.BottomCleatThickness) * 2.0)
              lePoint2.Add(vector)

            End If

          Else

            ' lePoint1 is reused to hold the point in SystemCS1 local coordinates. A positive
            ' local z gives HookBolts, and anything else gives ScrewFix. This value is stored in
            ' CladdingFixing, which CreateApexRestraint then uses to pick the gauge line.
            lePoint1.setFrom(lePoint2)
            lePoint1.TransformBy(SystemCS1.Matrix3d.Inverse)
            If lePoint1.z > 0.0 Then
              CladdingFixing = "HookBolts"
            Else
              CladdingFixing = "ScrewFix"
            End If
          End If

          ExistingReferencePoints.Add(lePoint2)
        Next

      End If

      ' Create the individual apex struts 
      For m_RowCount = 0 To m_NumberOfRows - 1
        ' m_RowCount is a field because the build methods read it for the reference point index
        ' and the role name suffix.
        Select Case strutType
          Case "APEX_TS"
            CreateApexRestraint(strutType)

          Case "APEX_PT"
            CreateApexRestraint(strutType)

          Case "APEX_TRC"
            CreateApexRestraint(strutType)

          Case "APEX_AS"
            CreateApexAngleStrut()

        End Select
      Next m_RowCount

      ' Set the data in ThisJoint
      ThisJoint.CreatedObjects = ResultObjects

      ' The joint is added to the object vector
      ThisJoint.SaveData(Me)

      Dialogs.UpdateDisplays()

    Catch ex As COMException

      If ex.Message <> "" Then
        ' cancellation errors have been trapped already
        MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)

      End If

      Throw New CancelRuleException

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
      Throw New CancelRuleException

    End Try

  End Sub

  ''' <summary>
  ''' Create the AngleStruts at the apex.
  ''' </summary>
  Private Sub CreateApexAngleStrut()
    ' Builds one angle cleat per slope, bolts or holes to the purlins, an angle strut between the
    ' cleats, slotted holes, four bolts and a weld for row m_RowCount.
    Dim startMidPoint As Point3d = New Point3d
    Dim endMidPoint As Point3d = New Point3d
    ' The strut end points at the inner and outer cleat positions respectively
    Dim cleat1EndPoint As Point3d = New Point3d
    Dim cleat2EndPoint As Point3d = New Point3d
    Dim vector As Vector3d = New Vector3d
    Dim lePoint3 As Point3d = New Point3d
    Dim thePlane As plane = New plane

    Dim mirrorMultiplier As Integer = 1

    If MirrorApexTie Then mirrorMultiplier = -1

    ' Calculate the bolt hole that is to fix the cleat to the purlin 
    startMidPoint.setFrom(SystemCS1.Origin)

    ' Calculate the axis which is located in the plane of the cleat that is perpendicular to the Z axis of 
    ' the cleat
    vector.setFrom(SystemCS1.XAxis)
    ' A plane through this row's reference point, with normal along the purlin X, sets the origin
    ' at the row's position along the purlin.
    thePlane.CreateFromPointAndNormal(ExistingReferencePoints.Item(m_RowCount), vector)
    startMidPoint.orthoProject(thePlane)

    vector.setFrom(SystemCS1.ZAxis)
    vector.Normalize()

    ' Add the points to the joint in the same way as the Z and Y axis both always point in the opposite
    ' direction
    ' Use the offset of the cleat type to set the position of the cleats relative to the 
    ' purlins.
    vector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2.0) - (PurlinData.Height / 2.0))
    ' The cleat centre moves GaugeLine1 + GaugeLine2/2 - Height/2 along Z, which is midway between
    ' the two gauge lines. Example: Height 200, GaugeLine1 50, GaugeLine2 100 gives 0.
    startMidPoint.Add(vector)

    ' Get the lower end of the cleat with a plane that cuts through the midpoint by with a normal
    ' in the Z direction.
    cleat1EndPoint.setFrom(startMidPoint)
    vector.setFrom(SystemCS1.ZAxis)
    vector.Normalize()
    vector.Multiply(m_ApexStrutData.BottomCleatLength / 2.0)
    startMidPoint.Add(vector)
    endMidPoint.setFrom(startMidPoint)
    vector.Multiply(-2.0)
    endMidPoint.Add(vector)

    ' Define the cleat cs
    Dim cleatCS As CS3d = New CS3d
    cleatCS.setFrom(SystemCS1)
    cleatCS.RotateCSAroundY(Math.PI / 2.0)
    cleatCS.RotateCSAroundX(-Math.PI / 2.0)

    ' Draw the cleat on the outside face of the web of the standard 
    m_ApexStrutCleatRole = ConstructionHelpers.ConstructRole(ApexStrutCleatModelRoleName & "#4" & CStr(m_RowCount), eClassType.ClassBeam)
    RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutCleatRole)
    Dim strutCleat1 As StraightBeam
    ' Mirroring swaps the begin and end points while the cleat CS stays the same.
    If MirrorApexTie Then
      strutCleat1 = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, endMidPoint, startMidPoint, cleatCS)
    Else
      strutCleat1 = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, startMidPoint, endMidPoint, cleatCS)
    End If
    strutCleat1.refAxis = eProfRefAxis.SECTION_REFAXIS_AUTO

    strutCleat1.Material = ApexStrutCleatMaterial
    strutCleat1.Coating = ApexStrutCleatCoating
    strutCleat1.Denotation = ApexStrutCleatName
    strutCleat1.Note = ApexStrutCleatOthers
    ' ItemNumber is only set when a commodity is given.
    If ApexStrutCleatCommodity <> "" Then strutCleat1.ItemNumber = ApexStrutCleatCommodity
    ResultObjects.Add(strutCleat1)

    ' Apply the holes and bolt to the purlin to secure the cleat. A child bolt set ensures
    ' that the bolt is only generated once
    If NumberOfExistingItems > 0 Then
      ' Holes for the bolts
      cleatCS.setFrom(SystemCS1)
      ' Existing items get only holes, placed at SetoutDistance + BottomCleatThickness along X.
      ' New items get bolts through the cleat and purlin, placed at TieOffset along X.
      lePoint3.setFrom(startMidPoint)

      ' Calculate the axis which is located in the plane of the cleat that is perpendicular to the Z axis of 
      ' the cleat
      vector.setFrom(cleatCS.ZAxis)
      vector.Normalize()
      vector.Multiply(m_ApexStrutData.BottomCleatLength / -2.0)
      lePoint3.Add(vector)

      vector.setFrom(cleatCS.XAxis)
      vector.Normalize()
      vector.Multiply((m_ApexStrutData.SetoutDistance + m_ApexStrutData.BottomCleatThickness) * mirrorMultiplier)
      lePoint3.Add(vector)

      cleatCS.Origin = lePoint3
      cleatCS.RotateCSAroundX(Math.PI / 2.0)

      ' Holes are WebBoltsDiameter + 2, matching the 2.0 hole tolerance given to the bolts.
      ' Example: 12 gives 14.
      Dim strutCleatHole1 As Hole = strutCleat1.CreateHolePattern(ThisJoint.CreateRole("Hole#1"), eHoleType.HTYPE_CHAMBER, ePatternArranger.PATTERN_RECTANGLE, m_ApexStrutData.WebBoltsDiameter + 2.0, eBeamEnd.BEGIN_END, cleatCS)

      ' The pattern has one column and EavesBeamGaugeLines rows, spaced GaugeLine2 apart; CInt
      ' rounds the count.
      strutCleatHole1.SetRectangularArrangerInfo(0.0, PurlinData.GaugeLine2, 1, CInt(m_ApexStrutData.EavesBeamGaugeLines))

      ResultObjects.Add(strutCleatHole1)

    Else
      ' Bolts: if an existing item is found (NumberOfExistingItems > 0) cleat will already have the bolt attached to it
      cleatCS.setFrom(SystemCS1)
      lePoint3.setFrom(startMidPoint)

      ' Calculate the axis which is located in the plane of the cleat that is perpendicular to the Z axis of 
      ' the cleat
      vector.setFrom(cleatCS.ZAxis)
      vector.Normalize()
      vector.Multiply(m_ApexStrutData.BottomCleatLength / -2.0)
      lePoint3.Add(vector)

      vector.setFrom(cleatCS.XAxis)
      vector.Normalize()
      vector.Multiply(m_ApexStrutData.TieOffset * mirrorMultiplier)
      lePoint3.Add(vector)

      cleatCS.Origin = lePoint3
      cleatCS.RotateCSAroundX(Math.PI / 2.0)

      Dim bolt1 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, 0.0, PurlinData.GaugeLine2,
                                                         1.0, m_ApexStrutData.EavesBeamGaugeLines, m_ApexStrutData.WebBoltsDiameter, _
                                                         cleatCS)
      bolt1.AssemblyLocation = eAssembleLocation.onWeb
      bolt1.BoltSet = BoltAssembly
      bolt1.SetHoleTolerance(2.0, True)
      Dim purlinObjects As AstObjectsArr = ThisJoint.CreateObjectsArray()
      purlinObjects.Add(strutCleat1)
      purlinObjects.Add(Purlin1)
      bolt1.Connect(purlinObjects, eAssembleLocation.onWeb)
      ResultObjects.Add(bolt1)
    End If

    ' Calculate the bolt hole that is to fix the cleat to the purlin on the other version of the truss
    endMidPoint.setFrom(SystemCS2.Origin)

    ' Calculate the axis which is located in the plane of the cleat that is perpendicular to the Z axis of 
    ' the cleat
    vector.setFrom(SystemCS2.XAxis)
    thePlane.CreateFromPointAndNormal(ExistingReferencePoints.Item(m_RowCount), vector)
    endMidPoint.orthoProject(thePlane)

    vector.setFrom(SystemCS2.ZAxis)
    vector.Normalize()

    ' Add the points to the joint in the same way as the Z and Y axis both always point in the opposite
    ' direction
    ' Use the offset of the cleat type to set the position of the cleats relative to the 
    ' purlins.
    vector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2.0) - (PurlinData.Height / 2.0))
    endMidPoint.Add(vector)

    ' Get the lower end of the cleat with a plane that cuts through the midpoint by with a normal
    ' in the Z direction.
    cleat2EndPoint.setFrom(endMidPoint)
    ' Here the end is moved first and startMidPoint is copied from it, which still gives the same
    ' L/2 either side of the centre as on the first slope.
    vector.setFrom(SystemCS2.ZAxis)
    vector.Normalize()
    vector.Multiply(m_ApexStrutData.BottomCleatLength / 2.0)
    endMidPoint.Add(vector)
    vector.Multiply(-2.0)
    startMidPoint.setFrom(endMidPoint)
    endMidPoint.Add(vector)

    ' Rotate the new section around the Z axis
    cleatCS.setFrom(SystemCS2)
    ' The extra half turn about Z makes the second cleat face the opposite way to the first.
    cleatCS.RotateCSAroundZ(Math.PI)
    cleatCS.RotateCSAroundY(Math.PI / 2.0)
    cleatCS.RotateCSAroundX(Math.PI / 2.0)
    m_ApexStrutCleatRole = ConstructionHelpers.ConstructRole(ApexStrutCleatModelRoleName & "#14" & CStr(m_RowCount), eClassType.ClassBeam)
    RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutCleatRole)
    Dim strutCleat2 As StraightBeam
    If MirrorApexTie Then
      strutCleat2 = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, startMidPoint, endMidPoint, cleatCS)
    Else
      strutCleat2 = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, endMidPoint, startMidPoint, cleatCS)
    End If
    strutCleat2.refAxis = eProfRefAxis.SECTION_REFAXIS_AUTO

    strutCleat2.Material = ApexStrutCleatMaterial
    strutCleat2.Coating = ApexStrutCleatCoating
    strutCleat2.Denotation = ApexStrutCleatName
    strutCleat2.Note = ApexStrutCleatOthers
    If ApexStrutCleatCommodity <> "" Then strutCleat2.ItemNumber = ApexStrutCleatCommodity
    ResultObjects.Add(strutCleat2)

    ' Apply the holes and bolt to the purlin to secure the cleat. A child bolt set ensures
    ' that the bolt is only generated once
    If NumberOfExistingItems > 0 Then
      ' Holes for the bolts
      cleatCS.setFrom(SystemCS2)
      lePoint3.setFrom(startMidPoint)

      ' Calculate the axis which is located in the plane of the cleat that is perpendicular to the Z axis of 
      ' the cleat
      vector.setFrom(cleatCS.ZAxis)
      vector.Normalize()
      vector.Multiply(m_ApexStrutData.BottomCleatLength / -2.0)
      lePoint3.Add(vector)

      vector.setFrom(cleatCS.XAxis)
      vector.Normalize()
      ' The X offset on the second slope has the opposite sign to the first slope.
      vector.Multiply((m_ApexStrutData.SetoutDistance + m_ApexStrutData.BottomCleatThickness) * -1.0 * mirrorMultiplier)
      lePoint3.Add(vector)

      cleatCS.Origin = lePoint3
      cleatCS.RotateCSAroundX(Math.PI / 2.0)

      Dim strutCleatHole2 As Hole = strutCleat2.CreateHolePattern(ThisJoint.CreateRole("Hole#1"), eHoleType.HTYPE_CHAMBER, ePatternArranger.PATTERN_RECTANGLE, m_ApexStrutData.WebBoltsDiameter + 2.0, eBeamEnd.BEGIN_END, cleatCS)

      strutCleatHole2.SetRectangularArrangerInfo(0.0, PurlinData.GaugeLine2, 1, CInt(m_ApexStrutData.EavesBeamGaugeLines))

      ResultObjects.Add(strutCleatHole2)

    Else
      ' Bolts: if an existing item is found (NumberOfExistingItems > 0) cleat will already have the bolt attached to it
      cleatCS.setFrom(SystemCS2)
      lePoint3.setFrom(startMidPoint)

      ' Calculate the axis which is located in the plane of the cleat that is perpendicular to the Z axis of 
      ' the cleat
      vector.setFrom(cleatCS.ZAxis)
      vector.Normalize()
      vector.Multiply(m_ApexStrutData.BottomCleatLength / -2.0)
      lePoint3.Add(vector)

      vector.setFrom(cleatCS.XAxis)
      vector.Normalize()
      vector.Multiply(m_ApexStrutData.TieOffset * -1.0 * mirrorMultiplier)
      lePoint3.Add(vector)

      cleatCS.Origin = lePoint3
      cleatCS.RotateCSAroundX(Math.PI / 2.0)

      Dim bolt2 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, 0.0, PurlinData.GaugeLine2, _
                                                         1.0, m_ApexStrutData.EavesBeamGaugeLines, m_ApexStrutData.WebBoltsDiameter, _
                                                         cleatCS)
      bolt2.AssemblyLocation = eAssembleLocation.onWeb
      bolt2.BoltSet = BoltAssembly
      bolt2.SetHoleTolerance(2.0, True)
      Dim purlinObjects As AstObjectsArr = ThisJoint.CreateObjectsArray()
      purlinObjects.Add(strutCleat2)
      purlinObjects.Add(Purlin2)
      bolt2.Connect(purlinObjects, eAssembleLocation.onWeb)
      ResultObjects.Add(bolt2)
    End If

    ' Assign the start point of the strut. The tie and purlin rotate from this point as they rotate
    ' around the purlin main axis
    ' with the same arm of distance
    vector.setFrom(SystemCS1.ZAxis)
    vector.Normalize()
    ' Each strut end moves toward the cleat end along its own slope's Z, stopping WebBendDistance
    ' short. Example: length 150 and WebBendDistance 20 give 55.
    vector.Multiply((m_ApexStrutData.BottomCleatLength / 2.0) - m_ApexStrutData.WebBendDistance)
    cleat1EndPoint.Add(vector)
    vector.setFrom(SystemCS2.ZAxis)
    vector.Normalize()
    vector.Multiply((m_ApexStrutData.BottomCleatLength / 2.0) - m_ApexStrutData.WebBendDistance)
    cleat2EndPoint.Add(vector)

    ' Calculate the length of the strut attached to the cleat: Use the big y for this which is x!
    Dim bigY As Double = strutCleat1.getProfType.getGeometricalData(eProfCommonData.PARAM_Big3y)

    ' Add the points to the joint part from for one tie bar
    vector.setFrom(SystemCS1.XAxis)
    vector.Normalize()
    vector.Multiply(bigY * mirrorMultiplier)
    cleat1EndPoint.Add(vector)
    cleat2EndPoint.Add(vector)

    ' Add the points to the tie as the reference points of the cleat points
    vector.setFrom(SystemCS1.YAxis)
    vector.Normalize()
    vector.Multiply(m_ApexStrutData.BottomPointOffset)
    cleat1EndPoint.Add(vector)
    vector.setFrom(SystemCS2.YAxis)
    vector.Normalize()
    vector.Multiply(m_ApexStrutData.BottomPointOffset)
    cleat2EndPoint.Add(vector)


    ' Get the reference points for the centre of the cleat that is in the outer position on the 
    ' corresponding side of the truss
    Dim cleat1BoltPoint As Point3d = New Point3d
    Dim cleat2BoltPoint As Point3d = New Point3d
    ' These points are kept before the end extension, so the slotted holes and bolts sit at the
    ' unextended cleat positions.
    cleat1BoltPoint.setFrom(cleat1EndPoint)
    cleat2BoltPoint.setFrom(cleat2EndPoint)

    ' Extend the outer most cleat further out
    Dim vector2 As Vector3d = New Vector3d
    ' Both strut ends are pushed outward along the strut by BottomEndDistance. Example: a span of
    ' 1000 with BottomEndDistance 30 gives a strut of 1060.
    vector = cleat2EndPoint.Subtract(cleat1EndPoint)
    vector.Normalize()

    ' The extra offset of the strut from the edge of the cleat to avoid the projection height
    ' Strut projects are already taken into consideration
    vector.Multiply(m_ApexStrutData.BottomEndDistance)
    cleat2EndPoint.Add(vector)

    'End Deduction
    vector.Multiply(-1.0)
    cleat1EndPoint.Add(vector)

    ' SystemCS1.Z is projected into the plane normal to the strut, so the TieOffset shift is
    ' square to the strut and does not change its length.
    vector2.setFrom(SystemCS1.ZAxis)
    thePlane.CreateFromPointAndNormal(SystemCS1.Origin, vector)
    vector2.Project(thePlane)
    ' Apply the tie bar length adjustment factor
    vector2.Normalize()
    vector2.Multiply(-m_ApexStrutData.TieOffset)
    cleat1EndPoint.Add(vector2)
    cleat2EndPoint.Add(vector2)

    ' Get the section Coordinate System for the placement of the tie and strut beams
    ' at the appropriate angle
    cleatCS.setFrom(SystemCS1)
    cleatCS.RotateCSAroundZ(Math.PI / 2.0)
    If MirrorApexTie Then cleatCS.RotateCSAroundX(-Math.PI / 2.0)

    ' Create the strut section points in the local coordinate system
    m_ApexStrutRole = ConstructionHelpers.ConstructRole(ApexStrutModelRoleName & "#2" & CStr(m_RowCount), eClassType.ClassBeam)
    RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutRole)
    Dim strut As StraightBeam = ThisJoint.CreateStraightBeam(m_ApexStrutData.TieClassName, m_ApexStrutData.TieSectionName, m_ApexStrutRole, cleat1EndPoint, cleat2EndPoint, cleatCS)
    strut.refAxis = eProfRefAxis.SECTION_REFAXIS_AUTO


    strut.Material = ApexStrutMaterial
    strut.Coating = ApexStrutCoating
    strut.Denotation = ApexStrutName
    strut.Note = ApexStrutOthers
    If ApexStrutCommodity <> "" Then strut.ItemNumber = ApexStrutCommodity
    ' The strut is the main part and carries the prefix and assembly.
    strut.IsMainPart = True
    strut.MainPartPrefix = ApexStrutPrefix
    strut.Assembly = LotOrPhase

    ResultObjects.Add(strut)

    ' Make holes at the cleats for fixing to the struts
    cleatCS.setFrom(SystemCS1)
    cleatCS.RotateCSAroundY(Math.PI / 2.0)
    cleatCS.Origin = cleat1BoltPoint
    Dim holeRole As Role = ThisJoint.CreateRole("Hole")
    Dim centreHole1 As Hole = strutCleat1.CreateHolePattern(holeRole, eHoleType.HTYPE_SLOTTED, ePatternArranger.PATTERN_CIRCLE, m_ApexStrutData.BottomBoltsDiameter + 2.0, eBeamEnd.BEGIN_PNT, cleatCS)
    centreHole1.SetCircularArrangerInfo(m_ApexStrutData.BottomHolesPitch, 1)
    ' Slot length is BottomHolesPitch × 2π/4.5 plus the hole diameter. Example: pitch 40 and bolt
    ' 12 give about 55.85 + 14 = 69.85.
    centreHole1.SetHoleSlotLength(m_ApexStrutData.BottomHolesPitch * Math.PI * 2.0 / 4.5 + m_ApexStrutData.BottomBoltsDiameter + 2.0)
    ResultObjects.Add(centreHole1)

    cleatCS.setFrom(strut.getSysCSMid)
    cleatCS.RotateCSAroundX(Math.PI / 2.0)
    If MirrorApexTie Then
      cleatCS.RotateCSAroundX(Math.PI / 2.0)
      cleatCS.RotateCSAroundY(Math.PI)
    Else
      cleatCS.RotateCSAroundX(Math.PI)

    End If
    lePoint3.setFrom(cleat1BoltPoint)
    cleatCS.Origin = lePoint3
    ' Add the bolts to the strut to secure the cleats to the strut
    Dim bolt3 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0.0, 1.0, _
                                                       1.0, m_ApexStrutData.BottomBoltsDiameter, cleatCS)
    bolt3.AssemblyLocation = eAssembleLocation.onWeb
    bolt3.BoltSet = BoltAssembly
    bolt3.SetHoleTolerance(2.0, True)
    Dim objects As AstObjectsArr = ThisJoint.CreateObjectsArray()
    objects.Add(strutCleat1)
    objects.Add(strut)
    bolt3.Connect(objects, eAssembleLocation.onWeb)
    ResultObjects.Add(bolt3)

    ' Second Bolt
    vector.setFrom(cleatCS.XAxis)
    vector.Normalize()
    ' The offset to the second bolt reverses with mirroring. The second slope uses the opposite
    ' sign to the first.
    If MirrorApexTie Then
      vector.Multiply(m_ApexStrutData.BottomHolesPitch)
    Else
      vector.Multiply(m_ApexStrutData.BottomHolesPitch * -1.0)
    End If
    lePoint3.Add(vector)
    cleatCS.Origin = lePoint3
    Dim bolt4 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0.0, 1.0, _
                                                       1.0, m_ApexStrutData.BottomBoltsDiameter, cleatCS)
    bolt4.AssemblyLocation = eAssembleLocation.onWeb
    bolt4.BoltSet = BoltAssembly
    bolt4.SetHoleTolerance(2.0, True)
    ' bolt4 connects only the strut, so the cleat thickness is added to its grip length by hand.
    bolt4.BindingLengthAddition = m_ApexStrutData.BottomCleatThickness
    objects = ThisJoint.CreateObjectsArray()
    objects.Add(strut)
    bolt4.Connect(objects, eAssembleLocation.onWeb)
    ResultObjects.Add(bolt4)

    cleatCS.setFrom(SystemCS2)
    cleatCS.RotateCSAroundY(Math.PI / 2.0)
    cleatCS.Origin = cleat2BoltPoint
    Dim centreHole2 As Hole = strutCleat2.CreateHolePattern(holeRole, eHoleType.HTYPE_SLOTTED, ePatternArranger.PATTERN_CIRCLE, m_ApexStrutData.BottomBoltsDiameter + 2.0, eBeamEnd.BEGIN_PNT, cleatCS)
    centreHole2.SetCircularArrangerInfo(m_ApexStrutData.BottomHolesPitch, 1)
    centreHole2.SetHoleSlotLength(m_ApexStrutData.BottomHolesPitch * Math.PI * 2.0 / 4.5 + m_ApexStrutData.BottomBoltsDiameter + 2.0)
    ResultObjects.Add(centreHole2)

    cleatCS.setFrom(strut.getSysCSMid)
    cleatCS.RotateCSAroundX(Math.PI / 2.0)
    If MirrorApexTie Then
      cleatCS.RotateCSAroundX(Math.PI / 2.0)
      cleatCS.RotateCSAroundY(Math.PI)
    Else
      cleatCS.RotateCSAroundX(Math.PI)

    End If
    lePoint3.setFrom(cleat2BoltPoint)
    cleatCS.Origin = lePoint3
    ' Add the bolts to the strut to secure the cleats to the strut
    Dim bolt5 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0.0, 1.0, _
                                                       1.0, m_ApexStrutData.BottomBoltsDiameter, cleatCS)
    bolt5.AssemblyLocation = eAssembleLocation.onWeb
    bolt5.BoltSet = BoltAssembly
    bolt5.SetHoleTolerance(2.0, True)
    objects = ThisJoint.CreateObjectsArray()
    objects.Add(strutCleat2)
    objects.Add(strut)

    bolt5.Connect(objects, eAssembleLocation.onWeb)
    ResultObjects.Add(bolt5)

    ' Second bolt
    ' Add the bolts to the strut to secure the cleats to the strut
    vector.setFrom(cleatCS.XAxis)
    vector.Normalize()
    If MirrorApexTie Then
      vector.Multiply(m_ApexStrutData.BottomHolesPitch * -1.0)
    Else
      vector.Multiply(m_ApexStrutData.BottomHolesPitch)
    End If
    lePoint3.Add(vector)
    cleatCS.Origin = lePoint3
    Dim bolt6 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0.0, 1.0, _
                                                       1.0, m_ApexStrutData.BottomBoltsDiameter, cleatCS)
    bolt6.AssemblyLocation = eAssembleLocation.onWeb
    bolt6.BoltSet = BoltAssembly
    bolt6.SetHoleTolerance(2.0, True)
    bolt6.BindingLengthAddition = m_ApexStrutData.BottomCleatThickness
    objects = ThisJoint.CreateObjectsArray()
    objects.Add(strut)
    bolt6.Connect(objects, eAssembleLocation.onWeb)
    ResultObjects.Add(bolt6)

    ' Weld the cleat to the strut. The cleat will have the same length as the
    ' distance between the bottom of the strut and the toe of the cleat less the radius
    Dim weldPoint As Point3d = New Point3d
    ' One weld joins both cleats and the strut, placed at the extended first strut end and using
    ' the last bolt CS.
    weldPoint.setFrom(cleat1EndPoint)
    Dim objectsArr As AstObjectsArr = ThisJoint.CreateObjectsArray()
    objectsArr.Add(strutCleat1)
    objectsArr.Add(strutCleat2)
    objectsArr.Add(strut)
    Dim weld1 As Weld = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, weldPoint, cleatCS)
    weld1.AssemblyLocation = eAssembleLocation.onOtherPart
    weld1.ChangeSeamType(eWeldSeam.UPPER_WELD_SEAM, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
    weld1.ChangeSeamType(eWeldSeam.LOWER_WELD_SEAM, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
    weld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
    weld1.Connect(objectsArr, eAssembleLocation.onOtherPart)
    ResultObjects.Add(weld1)

  End Sub

  ''' <summary>
  ''' Builds the apex tie for APEX_TS, APEX_PT or APEX_TRC at row m_RowCount. APEX_TRC adds
  ''' stiffener cleats and mitres, while the other types are trimmed or notched at the purlins.
  ''' </summary>
  Private Sub CreateApexRestraint(ByVal strutType As String)
    ' Get the required tie bar and strut dimensions
    Dim startMidPoint As Point3d = New Point3d
    Dim endMidPoint As Point3d = New Point3d
    ' The tie end points on the inner and outer cleat positions respectively
    Dim tieStartPoint As Point3d = New Point3d
    Dim tieEndPoint As Point3d = New Point3d
    Dim vector As Vector3d = New Vector3d
    Dim lePoint3 As Point3d = New Point3d
    Dim thePlane As plane = New plane

    ' Get the start point of the purlin strut at the peak of the roof truss. The setting out length already has
    ' the one bay spacing length added to it. 
    startMidPoint.setFrom(SystemCS1.Origin)
    vector.setFrom(SystemCS1.YAxis)
    vector.Normalize()
    vector.Multiply(PurlinData.Thickness * -1.0)
    startMidPoint.Add(vector)
    ' Obtain the point at the front and back of the strut that is perpendicular to the purlin
    vector.setFrom(SystemCS1.XAxis)
    thePlane.CreateFromPointAndNormal(ExistingReferencePoints.Item(m_RowCount), vector)
    startMidPoint.orthoProject(thePlane)
    ' Obtain the point on the connecting centerline which will have length equal 
    ' to the web length added to half the bearing spread
    ' Get the midpoints on the centreline of the planes. All beams will be drawn between
    ' these points
    vector.setFrom(SystemCS1.ZAxis)
    vector.Normalize()
    ' Only the exact value "ScrewFix" puts the tie on GaugeLine1. Every other value, including
    ' "HookBolts" and an empty string, uses GaugeLine1 + GaugeLine2. Example: Height 200,
    ' GaugeLine1 50, GaugeLine2 100 gives -50 for ScrewFix and +50 otherwise.
    If CladdingFixing = "ScrewFix" Then
      vector.Multiply(PurlinData.GaugeLine1 - (PurlinData.Height / 2.0))
    Else
      vector.Multiply(PurlinData.GaugeLine1 + PurlinData.GaugeLine2 - (PurlinData.Height / 2.0))
    End If
    startMidPoint.Add(vector)

    ' Get the start and end point of the purlin strut at the unsupported end of the truss. The setting out
    ' length already has the one bay spacing length added to it. 
    endMidPoint.setFrom(SystemCS2.Origin)
    vector.setFrom(SystemCS2.YAxis)
    vector.Normalize()
    vector.Multiply(PurlinData.Thickness * -1.0)
    endMidPoint.Add(vector)
    ' Obtain the point at the front and back of the strut that is perpendicular to the purlin
    vector.setFrom(SystemCS2.XAxis)
    thePlane.CreateFromPointAndNormal(ExistingReferencePoints.Item(m_RowCount), vector)
    endMidPoint.orthoProject(thePlane)
    ' Obtain the point on the connecting centerline which will have length equal 
    ' to the web length added to half the bearing spread
    vector.setFrom(SystemCS2.ZAxis)
    vector.Normalize()
    If CladdingFixing = "ScrewFix" Then
      vector.Multiply(PurlinData.GaugeLine1 - (PurlinData.Height / 2.0))
    Else
      vector.Multiply(PurlinData.GaugeLine1 + PurlinData.GaugeLine2 - (PurlinData.Height / 2.0))
    End If
    endMidPoint.Add(vector)

    ' Get the two strut points at the base of the purlin with a distance calculated perpendicular to the 
    ' plane along the major X axis
    tieStartPoint.setFrom(startMidPoint)
    vector.setFrom(SystemCS1.YAxis)
    vector.Normalize()
    ' startMidPoint was already moved -Thickness along Y, so adding BottomPointOffset + Thickness
    ' leaves a net BottomPointOffset. Example: thickness 2 and offset 60 give -2 + 62 = 60.
    vector.Multiply((m_ApexStrutData.BottomPointOffset + PurlinData.Thickness))
    tieStartPoint.Add(vector)

    ' Define the cleat cs
    Dim cleatCS As CS3d = New CS3d
    cleatCS.setFrom(SystemCS1)
    cleatCS.RotateCSAroundZ(Math.PI / 2.0)
    cleatCS.RotateCSAroundX(Math.PI / 2.0)

    ' If the truss is segregated, then set a minor axis cleat in the dual section
    ' Define the role for the cleat on the outside face of the web of the standard that is nearest to the apex of the truss
    m_ApexTieRole = ConstructionHelpers.ConstructRole(ApexTieModelRoleName & "#1" & CStr(m_RowCount), eClassType.ClassBeam)
    RoofAntiSagBase1.EnableBeamAttributes(m_ApexTieRole)
    Dim strutCleat1 As StraightBeam = Nothing
    ' For APEX_TRC, startMidPoint is moved back by BottomEndDistance before the stiffener cleat is
    ' drawn. The point keeps that shift, so the purlin hole positions found from startMidPoint
    ' further down move with it.
    If strutType = "APEX_TRC" Then
      vector.setFrom(SystemCS1.YAxis)
      vector.Normalize()
      vector.Multiply(-m_ApexStrutData.BottomEndDistance)
      startMidPoint.Add(vector)

      strutCleat1 = ThisJoint.CreateStraightBeam(m_ApexStrutData.StiffenerClassName, m_ApexStrutData.StiffenerSectionName, m_ApexTieRole, startMidPoint, tieStartPoint, cleatCS)

      strutCleat1.Material = ApexTieMaterial
      strutCleat1.Coating = ApexTieCoating
      strutCleat1.Denotation = ApexTieName
      strutCleat1.Note = ApexTieOthers
      If ApexTieCommodity <> "" Then strutCleat1.ItemNumber = ApexTieCommodity
      strutCleat1.IsMainPart = True
      strutCleat1.MainPartPrefix = ApexTiePrefix
      strutCleat1.Assembly = LotOrPhase

      ResultObjects.Add(strutCleat1)

    End If

    ' Get the two strut points at the base of the purlin with a distance calculated perpendicular to the 
    ' plane along the major X axis
    tieEndPoint.setFrom(endMidPoint)
    vector.setFrom(SystemCS2.YAxis)
    vector.Normalize()
    vector.Multiply((m_ApexStrutData.BottomPointOffset + PurlinData.Thickness))
    tieEndPoint.Add(vector)

    ' Define the role for the cleat on the outside face of the web of the standard that is nearest to the apex of the truss
    m_ApexStrutRole = ConstructionHelpers.ConstructRole(ApexStrutCleatModelRoleName & "#2" & CStr(m_RowCount), eClassType.ClassBeam)
    RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutRole)
    Dim strutCleat2 As StraightBeam = Nothing

    If strutType = "APEX_TRC" Then
      ' Make a PRC and create a shortening for it
      vector.setFrom(SystemCS2.YAxis)
      vector.Normalize()
      vector.Multiply(-m_ApexStrutData.BottomEndDistance)
      endMidPoint.Add(vector)

      strutCleat2 = ThisJoint.CreateStraightBeam(m_ApexStrutData.StiffenerClassName, m_ApexStrutData.StiffenerSectionName, m_ApexStrutRole, endMidPoint, tieEndPoint, cleatCS)

      strutCleat2.Material = ApexTieMaterial
      strutCleat2.Coating = ApexTieCoating
      strutCleat2.Denotation = ApexTieName
      strutCleat2.Note = ApexTieOthers
      If ApexTieCommodity <> "" Then strutCleat2.ItemNumber = ApexTieCommodity
      strutCleat2.IsMainPart = True
      strutCleat2.MainPartPrefix = ApexTiePrefix
      strutCleat2.Assembly = LotOrPhase

      ResultObjects.Add(strutCleat2)

    Else
      ' Without the TRC cleats, the tie runs directly between the two purlin-side points, and the
      ' Y-offset points are not used.
      tieStartPoint.setFrom(startMidPoint)
      tieEndPoint.setFrom(endMidPoint)

    End If

    ' Initialised for Purlin Ties
    m_ApexTieRole = ConstructionHelpers.ConstructRole(ApexTieModelRoleName & "#1" & CStr(m_RowCount), eClassType.ClassBeam)
    RoofAntiSagBase1.EnableBeamAttributes(m_ApexTieRole)
    Dim strut As StraightBeam
    ' Get the defined section of the apex angle strut
    If strutType = "APEX_TRC" Then
      strut = ThisJoint.CreateStraightBeam(m_ApexStrutData.StiffenerClassName, m_ApexStrutData.StiffenerSectionName, m_ApexTieRole, tieStartPoint, tieEndPoint, cleatCS)

    Else
      strut = ThisJoint.CreateStraightBeam(m_ApexStrutData.TieClassName, m_ApexStrutData.TieSectionName, m_ApexTieRole, tieStartPoint, tieEndPoint, cleatCS)

    End If
    ' Only purlin ties take the SW corner reference axis and a -TieOffset X offset.
    If strutType = "APEX_PT" Then
      ' Purlin ties - needed to bring the tie into the back flange in the middle distance.
      strut.SetBeamRefAxis(eProfRefAxis.SECTION_REFAXIS_SW_CORNER)
      strut.BeamOffsetX = -m_ApexStrutData.TieOffset

    End If

    strut.Material = ApexTieMaterial
    strut.Coating = ApexTieCoating
    strut.Denotation = ApexTieName
    strut.Note = ApexTieOthers
    If ApexTieCommodity <> "" Then strut.ItemNumber = ApexTieCommodity
    strut.IsMainPart = True
    strut.MainPartPrefix = ApexTiePrefix
    strut.Assembly = LotOrPhase
    ResultObjects.Add(strut)

    ' Now prolong the strut to incorporate a bend angle to connect it to the purlin 
    ' Determine the lines of bend offset distance
    Dim stp As plane = New plane

    ' For the case of a purlin tie restrained system the strut is put in place and the 
    ' bolt connections are made without an apex tie being required
    If strutType = "APEX_TRC" Then
      ' For the Apex restraining tie the ends of the tie are mitred to the angle of the cleats.
      ' Determine the mitre CS between the first cleat and the tie
      cleatCS = strutCleat1.GetMiterCS(strut, eBeamEnd.END_PNT)
      ' The cleat and the tie are shortened at the same mitre plane, so their ends meet along it.
      ' strutCleat1 and strutCleat2 are only built in the APEX_TRC branch.
      stp.CreateFromPointAndNormal(cleatCS.Origin, cleatCS.ZAxis)
      Dim cleat1Shorten As BeamShortening = strutCleat1.addBeamShortening(eBeamEnd.END_PNT, stp)
      ResultObjects.Add(cleat1Shorten)
      Dim begShorten As BeamShortening = strut.addBeamShortening(eBeamEnd.BEGIN_PNT, stp)
      ResultObjects.Add(begShorten)

      ' Determine the mitre CS between the second cleat and the tie
      cleatCS = strutCleat2.GetMiterCS(strut, eBeamEnd.END_PNT)
      stp.CreateFromPointAndNormal(cleatCS.Origin, cleatCS.ZAxis)
      Dim endShorten As BeamShortening = strut.addBeamShortening(eBeamEnd.END_PNT, stp)
      ResultObjects.Add(endShorten)
      Dim cleat2Shorten As BeamShortening = strutCleat2.addBeamShortening(eBeamEnd.END_PNT, stp)
      ResultObjects.Add(cleat2Shorten)

      ' Weld the cleats to the tie
      Dim lePoint4 As Point3d = New Point3d
      lePoint4.setFrom(tieStartPoint)

      Dim objectsArr As AstObjectsArr = ThisJoint.CreateObjectsArray()
      objectsArr.Add(strutCleat1)
      objectsArr.Add(strut)
      objectsArr.Add(strutCleat2)
      Dim weld1 As Weld = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, lePoint4, cleatCS)
      weld1.AssemblyLocation = eAssembleLocation.onOtherPart
      weld1.ChangeSeamType(eWeldSeam.UPPER_WELD_SEAM, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
      weld1.ChangeSeamType(eWeldSeam.LOWER_WELD_SEAM, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
      weld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
      weld1.Connect(objectsArr, eAssembleLocation.onOtherPart)
      ResultObjects.Add(weld1)

    Else
      ' For purlin ties do the trimming of the purlin flange directly
      vector.setFrom(tieEndPoint.Subtract(tieStartPoint))
      vector.Normalize()

      If strutType = "APEX_PT" Then
        vector.Multiply(PurlinData.Thickness - m_ApexStrutData.BottomEndDistance)
        ' The begin end is notched in SystemCS1 with -Thickness, and the end in SystemCS2 with
        ' +Thickness.
        UltraRoofAntiSag.CreatePurlinTieNotch(strut, eBeamEnd.BEGIN_PNT, SystemCS1, ResultObjects, -PurlinData.Thickness)
        UltraRoofAntiSag.CreatePurlinTieNotch(strut, eBeamEnd.END_PNT, SystemCS2, ResultObjects, PurlinData.Thickness)
      Else
        ' Eave haunched purlin ties
        vector.Multiply(PurlinData.Thickness + m_ApexStrutData.BottomEndDistance)

        lePoint3.setFrom(tieStartPoint)
        lePoint3.Add(vector)
        stp.CreateFromPointAndNormal(lePoint3, vector)
        Dim begShorten As BeamShortening = strut.addBeamShortening(eBeamEnd.BEGIN_PNT, stp)
        ResultObjects.Add(begShorten)

        vector.Multiply(-1.0)

        lePoint3.setFrom(tieEndPoint)
        lePoint3.Add(vector)
        stp.CreateFromPointAndNormal(lePoint3, vector)
        Dim endShorten As BeamShortening = strut.addBeamShortening(eBeamEnd.END_PNT, stp)
        ResultObjects.Add(endShorten)

      End If

    End If

    ' Draw the holes and bolts as it does not matter whether the purlin is existing or not
    If NumberOfExistingItems = 0 Then
      ' Get the bolt end point on the purlin
      cleatCS.setFrom(SystemCS1)
      ' Purlin holes are only added when no items existed before this call. Here and at the angle
      ' strut cleats, the hole origin ends up at GaugeLine1 + GaugeLine2/2 - Height/2 along Z,
      ' whichever fixing is used. The ScrewFix start offset is raised by GaugeLine2/2, and the
      ' other start offset is lowered by the same amount. Example: Height 200, GaugeLine1 50,
      ' GaugeLine2 100 gives -50 + 50 and 50 - 50, both 0.
      vector.setFrom(cleatCS.ZAxis)
      vector.Normalize()
      vector.Multiply(PurlinData.GaugeLine2 / 2.0)
      If CladdingFixing <> "ScrewFix" Then vector.Multiply(-1.0)
      lePoint3.setFrom(startMidPoint)
      lePoint3.Add(vector)

      cleatCS.Origin = lePoint3
      cleatCS.RotateCSAroundX(Math.PI / 2.0)
      ' Create the chamber holes for the bolts
      Dim holeRole As Role = ThisJoint.CreateRole("Hole#1")
      Dim purlin1Hole As Hole = Purlin1.CreateHolePattern(holeRole, eHoleType.HTYPE_CHAMBER, _
                                                            ePatternArranger.PATTERN_RECTANGLE, m_ApexStrutData.WebBoltsDiameter + _
                                                            2.0, eBeamEnd.BEGIN_END, cleatCS)

      ' Purlin holes here always use 2 rows spaced GaugeLine2 apart.
      purlin1Hole.SetRectangularArrangerInfo(0.0, PurlinData.GaugeLine2, 1, 2)

      ResultObjects.Add(purlin1Hole)

      ' Get the bolt end point on the purlin
      cleatCS.setFrom(SystemCS2)
      vector.setFrom(cleatCS.ZAxis)
      vector.Normalize()
      vector.Multiply(PurlinData.GaugeLine2 / 2.0)
      If CladdingFixing <> "ScrewFix" Then vector.Multiply(-1.0)
      lePoint3.setFrom(endMidPoint)
      lePoint3.Add(vector)

      cleatCS.Origin = lePoint3
      cleatCS.RotateCSAroundX(Math.PI / 2.0)

      ' Create the chamber holes for the bolts
      Dim purlin2Hole As Hole = Purlin2.CreateHolePattern(holeRole, eHoleType.HTYPE_CHAMBER, ePatternArranger.PATTERN_RECTANGLE, m_ApexStrutData.WebBoltsDiameter + 2.0, eBeamEnd.BEGIN_END, cleatCS)

      purlin2Hole.SetRectangularArrangerInfo(0.0, PurlinData.GaugeLine2, 1, 2)

      ResultObjects.Add(purlin2Hole)

    End If

  End Sub

  ''' <summary>
  ''' Arranges the one side of the tie. 
  ''' </summary>
  Private Sub ArrangeStandardRoofApexSystem()

    ' SettingOut5 is cleared first because only the wide non-restraining branch sets it. Some
    ' combinations match no branch and leave SettingOut1 to SettingOut4 unchanged. These are
    ' Restraining with slope above 65, Restraining with slope up to 3 and width above 10000, and
    ' TiledSteelDeck with width above 9000 or slope above 65. Each branch splits RoofWidth into 2
    ' to 5 equal bays, which gives one row fewer than bays. Example: non-restraining cladding at
    ' 12000 gives five bays of 2400 and rows at 2400, 4800, 7200 and 9600.
    SettingOut5 = 0.0
    If CladdingType = "Restraining" Then
      ' Standard setting out
      If RoofSlope1 <= 3.0 Then
        ' Set the bay sizes to suit the truss rake distance at the highest allowable roof slope
        If RoofWidth <= 4500.0 Then
          SettingOut1 = 0.0
          SettingOut2 = 0.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 6100.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 7600.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 10000.0 Then
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        End If

      ElseIf RoofSlope1 <= 20.0 Then
        If RoofWidth <= 6100.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 7600.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 10000.0 Then
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        Else
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        End If

      ElseIf RoofSlope1 <= 30.0 Then
        If RoofWidth <= 6100.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 7600.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 10000.0 Then
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        Else
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        End If

      ElseIf RoofSlope1 <= 45.0 Then
        If RoofWidth <= 6100.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 9000.0 Then
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        Else
          SettingOut1 = RoofWidth / 4.0
          SettingOut2 = RoofWidth / 4.0
          SettingOut3 = RoofWidth / 4.0
          SettingOut4 = RoofWidth / 4.0

        End If

      ElseIf RoofSlope1 <= 65.0 Then
        If RoofWidth <= 6100.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 9000.0 Then
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        Else
          SettingOut1 = RoofWidth / 4.0
          SettingOut2 = RoofWidth / 4.0
          SettingOut3 = RoofWidth / 4.0
          SettingOut4 = RoofWidth / 4.0

        End If

      End If

    ElseIf CladdingType = "TiledSteelDeck" Then
      If RoofSlope1 <= 25.0 Then
        If RoofWidth <= 6100.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 9000.0 Then
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        End If

      ElseIf RoofSlope1 <= 65.0 Then
        If RoofWidth <= 6100.0 Then
          SettingOut1 = RoofWidth / 2.0
          SettingOut2 = RoofWidth / 2.0
          SettingOut3 = 0.0
          SettingOut4 = 0.0

        ElseIf RoofWidth <= 9000.0 Then
          SettingOut1 = RoofWidth / 3.0
          SettingOut2 = RoofWidth / 3.0
          SettingOut3 = RoofWidth / 3.0
          SettingOut4 = 0.0

        End If

      End If

    Else
      ' NonRestraining cladding
      If RoofWidth <= 6100.0 Then
        SettingOut1 = RoofWidth / 2.0
        SettingOut2 = RoofWidth / 2.0
        SettingOut3 = 0.0
        SettingOut4 = 0.0

      ElseIf RoofWidth <= 7600.0 Then
        SettingOut1 = RoofWidth / 3.0
        SettingOut2 = RoofWidth / 3.0
        SettingOut3 = RoofWidth / 3.0
        SettingOut4 = 0.0

      ElseIf RoofWidth <= 10000.0 Then
        SettingOut1 = RoofWidth / 4.0
        SettingOut2 = RoofWidth / 4.0
        SettingOut3 = RoofWidth / 4.0
        SettingOut4 = RoofWidth / 4.0

      Else
        SettingOut1 = RoofWidth / 5.0
        SettingOut2 = RoofWidth / 5.0
        SettingOut3 = RoofWidth / 5.0
        SettingOut4 = RoofWidth / 5.0
        SettingOut5 = RoofWidth / 5.0

      End If

    End If

  End Sub

#End Region


End Class
