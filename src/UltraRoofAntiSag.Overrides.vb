' Defines a roof anti-sag joint on top of RoofAntiSagBase1. It registers the joint's named
' properties with their defaults, and exposes some of them as typed string properties that read
' and write the same named entries. It also builds the property-sheet pages according to the
' cantilever and eaves flags. Its CreateObjects override builds the threaded rod, tubular strut
' and bolt roles, sizes the per-purlin object arrays, runs CreateUltraRoofObjects, then stores the
' results and saves the joint. The property accessors and SupplyProperties share the same key
' strings, so a key renamed in one place must be renamed in the other.
Option Strict Off
Option Explicit On
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib


Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

    ''' <summary>
    ''' Gets and sets the "EavesBraceEndCleatModelRoleName" entry added in SupplyProperties by
    ''' looking it up by name through the default indexer. The getter converts the stored value with
    ''' CStr, and the key must match the Add call character for character.
    ''' </summary>
    Public Property EavesBraceEndCleatModelRoleName() As String
        Get
            Return CStr(Me("EavesBraceEndCleatModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceEndCleatModelRoleName").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Follows the same pattern as the property above, keyed on "EavesBraceEndCleatOthers".
    ''' </summary>
    Public Property EavesBraceEndCleatOthers() As String
        Get
            Return CStr(Me("EavesBraceEndCleatOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceEndCleatOthers").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The DiagonalBraceEndCleat accessors from here down map one-to-one onto the last group
    ''' registered in SupplyProperties. Each reads its own key, so a typo in one of them affects
    ''' only that property.
    ''' </summary>
    Public Property DiagonalBraceEndCleatMaterial() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceEndCleatMaterial").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceEndCleatCoating() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceEndCleatCoating").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceEndCleatName() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatName").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceEndCleatName").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceEndCleatCommodity() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceEndCleatCommodity").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The key carries no "(DB)" or "(DB2E)" suffix, so this property reads the end-cleat entry and
    ''' not a diagonal-brace member entry.
    ''' </summary>
    Public Property DiagonalBraceEndCleatModelRoleName() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceEndCleatModelRoleName").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceEndCleatOthers() As String
        Get
            Return CStr(Me("DiagonalBraceEndCleatOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceEndCleatOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The base registers its properties first, and the entries below are added after it. Each Add
    ''' call passes a name, a default value, a persistency kind, a numeric code, Nothing and two
    ''' flags. The literal passed as the default sets the kind of value stored: 0.0# is a Double, 0
    ''' an Integer, "" a String, and True or False a Boolean.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()

        With JointProperties
            ' SettingOut5 uses code 7 with both flags False, like EavesBraceSettingOut5.
            ' CreateObjects overwrites SettingOut5 with 0 on every run, so its stored value never
            ' survives into object creation.
            Call .Add("SettingOut5", 0.0#, ePersistency.Persistent, 7, Nothing, False, False)
            Call .Add("MainStrutType", "", ePersistency.Persistent, 1, Nothing, False, False)
            Call .Add("HaveTwoOptionsForRows", 0, ePersistency.Persistent, 1, Nothing, False, False)
            ' DecreaseNoOfStandardRows is the first entry in this method whose two trailing flags
            ' are True; the three entries above it pass False, False.
            Call .Add("DecreaseNoOfStandardRows", 0, ePersistency.Persistent, 1, Nothing, True, True)

            Call .Add("SagbarTypeAdjacentToSRS", "", ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("RoofCladdingType", "", ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("CladdingFixing", "", ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("EavesBraceSystemType", "", ePersistency.Persistent, 1, Nothing, True, True)
            ' EavesBraceSettingOut1 is the only setting-out here with a non-zero default (1000.0).
            ' The other eaves-brace setting-outs and SettingOut5 start at 0.0.
            Call .Add("EavesBraceSettingOut1", 1000.0#, ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("EavesBraceSettingOut2", 0.0#, ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("EavesBraceSettingOut3", 0.0#, ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("EavesBraceSettingOut4", 0.0#, ePersistency.Persistent, 1, Nothing, False, False)
            Call .Add("EavesBraceSettingOut5", 0.0#, ePersistency.Persistent, 7, Nothing, False, False)
            Call .Add("EavesBraceCSKBolt", 0, ePersistency.Persistent, 1, Nothing, True, True)
            ' Boolean entries use different codes: EavesBraceSiffener passes 6 with default False,
            ' while ShopAssemblyForUnderPurlinCleat below passes 8 with default True.
            Call .Add("EavesBraceSiffener", False, ePersistency.Persistent, 6, Nothing, True, True)
            Call .Add("EavesBraceType", "", ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("UnderPurlinCleatGap", 0.0#, ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("EavesBraceTopType", "", ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("ShopAssemblyForUnderPurlinCleat", True, ePersistency.Persistent, 8, Nothing, True, True)
            Call .Add("DiagonalBracePurlinLevels", "", ePersistency.Persistent, 1, Nothing, True, True)
            ' The key is spelled "DiagonalBraceUseDesingRule", and any lookup must use that exact
            ' spelling.
            Call .Add("DiagonalBraceUseDesingRule", 0, ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("DiagonalBraceConnection", "", ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("DiagonalBraceSetOutX", 0.0#, ePersistency.Persistent, 1, Nothing, True, True)
            Call .Add("DiagonalBraceSetOutY", 0.0#, ePersistency.Persistent, 1, Nothing, True, True)
            ' From here on, every entry uses PermanentPersistent with flags True, False. The
            ' entries above use Persistent, mostly with True, True.
            Call .Add("MinAngleOfDiagonalBrace", 0.0#, ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("MaxAngleOfDiagonalBrace", 0.0#, ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("LotOrPhase", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            ' Each member group (purlin tie, SRS, threaded rod, tubular strut, eaves brace and
            ' both diagonal brace variants) registers the same seven suffixes: Material, Coating,
            ' Name, Commodity, ModelRoleName, Prefix and Others. CreateObjects reads
            ' ThreadedRodModelRoleName and TubularStrutModelRoleName to name its roles.
            Call .Add("PurlinTieMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("PurlinTieCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("PurlinTieName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("PurlinTieCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("PurlinTieModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("PurlinTiePrefix", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("PurlinTieOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            Call .Add("SRSMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSPrefix", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            Call .Add("ThreadedRodMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("ThreadedRodCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("ThreadedRodName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("ThreadedRodCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("ThreadedRodModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("ThreadedRodPrefix", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("ThreadedRodOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            Call .Add("TubularStrutMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("TubularStrutCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("TubularStrutName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("TubularStrutCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("TubularStrutModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("TubularStrutPrefix", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("TubularStrutOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            Call .Add("EavesBraceMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBracePrefix", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            ' The parenthesised "(DB)" is part of the key string, so a lookup must include it.
            ' "(DB2E)" below forms a second, separate set with the same field names.
            Call .Add("DiagonalBraceMaterial(DB)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceCoating(DB)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceName(DB)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceCommodity(DB)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceModelRoleName(DB)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBracePrefix(DB)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceOthers(DB)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            Call .Add("DiagonalBraceMaterial(DB2E)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceCoating(DB2E)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceName(DB2E)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceCommodity(DB2E)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceModelRoleName(DB2E)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBracePrefix(DB2E)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceOthers(DB2E)", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            ' The three end-cleat groups register six entries each, with no Prefix entry, unlike
            ' the member groups above.
            Call .Add("SRSEndCleatMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSEndCleatCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSEndCleatName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSEndCleatCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSEndCleatModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("SRSEndCleatOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            Call .Add("EavesBraceEndCleatMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceEndCleatCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceEndCleatName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceEndCleatCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceEndCleatModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("EavesBraceEndCleatOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)

            Call .Add("DiagonalBraceEndCleatMaterial", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceEndCleatCoating", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceEndCleatName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceEndCleatCommodity", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceEndCleatModelRoleName", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
            Call .Add("DiagonalBraceEndCleatOthers", "", ePersistency.PermanentPersistent, 1, Nothing, True, False)
        End With
    End Sub
    ''' <summary>
    ''' Always succeeds, returning the fixed feature name through the ByRef argument.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"

        Return True
    End Function
    ''' <summary>
    ''' Adds nothing of its own; the whole query is handled by the base class.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        MyBase.Query(pAstUI)
    End Sub
    ''' <summary>
    ''' Sets the dialog title and first-page bitmap, adds this joint's pages to Dialogs, then calls
    ''' the base so that it runs with these pages already added. Any exception is shown in a message
    ''' box and swallowed, so the sheet can still open with only the pages added before the failure.
    ''' </summary>
    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try

            ApplicationPrompt = 83813
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 20950
            ' Example: with IsCantilever True, the pages are the cantilever page and then the
            ' diagonal braces page. With IsCantilever False and IsEavesBeam True, they are the
            ' restraint system, eaves brace and diagonal braces pages. With neither eaves flag
            ' set, the eaves brace page is left out.
            If IsCantilever Then
                Dialogs.Add(New UltraRoofCantileverPurlinRestraintSystemPage, 83910)
            Else
                Dialogs.Add(New UltraRoofRestraintSystemPage, 83815)
                If IsEavesBeam OrElse IsRidgeEavesBeam Then
                    Dialogs.Add(New UltraRoofEavesBracePage, 83814)
                End If
            End If
            ' The diagonal braces page is added in every branch, after the branch-specific pages.
            Dialogs.Add(New UltraRoofDiagonalBracesPage, 83936)
            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' The base creation runs first, followed by this joint's steps. Once CreateUltraRoofObjects
    ''' finishes, the results are stored, the joint is saved and the dialogs are refreshed, in that
    ''' order. Every failure ends in a CancelRuleException, so the caller sees one cancellation type
    ''' whatever went wrong.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        Try
            MyBase.CreateObjects()

            SettingOut5 = 0

            ' Role names are the stored model role name plus a fixed suffix; for example, a
            ' ThreadedRodModelRoleName of "X" gives "X#3". Each role has its attributes enabled
            ' straight after it is built.
            m_ThreadedRodRole = ConstructionHelpers.ConstructRole(ThreadedRodModelRoleName & "#3", eClassType.BEAM, False)
            Call RoofAntiSagBase1.EnableBeamAttributes(m_ThreadedRodRole)

            m_TubularStrutRole = ConstructionHelpers.ConstructRole(TubularStrutModelRoleName & "#4", eClassType.BEAM, False)
            Call RoofAntiSagBase1.EnableBeamAttributes(m_TubularStrutRole)

            ' The bolt role takes BoltRoleName with "#1" and is enabled through the bolt variant
            ' rather than the beam variant.
            m_TSBoltsRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#1", eClassType.MinorBolt, False)
            Call RoofAntiSagBase1.EnableBoltAttributes(m_TSBoltsRole)

            ' ReDim bounds are inclusive, so (NumberOfPurlins, 3) allocates NumberOfPurlins + 1 by
            ' 4 slots; with NumberOfPurlins = 5, that is 6 by 4. ReDim without Preserve discards
            ' the previous contents, so every run starts from empty arrays.
            ReDim m_SRSBottomCleats(NumberOfPurlins, 3)
            ReDim m_SRSTopCleats(NumberOfPurlins, 3)
            ReDim m_TSEndBolts(NumberOfPurlins, 3)
            ' This array is indexed the other way round, with the purlin index second and
            ' Purlins.Count - 1 as its upper bound. With 3 purlins it holds 4 by 3 slots, and with
            ' none the second dimension has length zero.
            ReDim m_StrutFixingBolts(3, Purlins.Count - 1)

            ' Runs only after the roles and arrays above are in place.
            CreateUltraRoofObjects()

            ' Assigned before SaveData, so the save covers the objects just created.
            ThisJoint.CreatedObjects = ResultObjects

            ThisJoint.SaveData(Me)

            Dialogs.UpdateDisplays()
        Catch COMExcpt As System.Runtime.InteropServices.COMException
            ' Only COM errors with code 999999 show their message; all other COM errors cancel the
            ' rule without a prompt.
            If COMExcpt.ErrorCode = 999999 Then
                MsgBox(COMExcpt.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ApplicationTitle)
            End If
            Throw New CancelRuleException
        Catch ex As System.Exception
            ' Any other error shows its message before being turned into a cancellation.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ApplicationTitle)
            Throw New CancelRuleException
        End Try
    End Sub

End Class
