' Lays out the anti-sag members of one side-rail bay. It checks rail spacing and fixing options,
' splits the bay span into strut lines, and reads strut, diagonal-brace and cleat data from rule
' tables through OdbcTable searches. From the wall height between the bottom and top rails it
' decides which rail bays get diagonal braces. It then creates the struts, any eaves hangers and
' the braces. The steps run in a fixed order and share class fields: the setting-out and brace
' levels feed a first brace pass, whose angle failures can respace bays in RowSetOut before struts
' are placed, and the final brace pass uses that same spacing.
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.RoofAntiSagBase1
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Expects SideRails to hold NumberOfRails rails with index 0 at the bottom, and SystemCS,
    ''' RailData, BaySpan and the user's choices to be set already. Results go into the m_ fields
    ''' and the created members. Option fields such as SideRailStrutType,
    ''' SideRailCladdingFixingType, SideRailSupportHanger and SideRailFlushWeb are overwritten when
    ''' a choice cannot be kept.
    ''' </summary>
    Private Sub PRIRORACreateSideRailObjects()

        Dim Rail As StraightBeam
        Dim StrutSectionNameKey As String
        Dim IntCladdingNCase As Integer
        Dim StrutSecKey As String
        Dim IsBelowMinAngle As Boolean
        Dim IsAboveMaxAngle As Boolean
        Dim SRSStrutData As ColdRolledStrut
        Dim BraceBelowMinAngle As Boolean
        Dim BraceAboveMaxAngle As Boolean

        'let,s verify if supports can be fixed to the columns
        If RailData.Height > 200.0# OrElse BaySpan >= 7500.0# Then
            ' Eaves hangers are switched off for rails deeper than 200 or bays of 7500 and more.
            ' This test runs on the raw span, before it is truncated below.
            SideRailSupportHanger = 0
        End If

        ' Fix drops the fractional part, so a span of 6100.7 is treated as 6100 by every band test
        ' that follows.
        BaySpan = Fix(BaySpan)

        Dim TotalRailLength As Double = 0.0#
        ' BraceGroupCount and RailsPerBraceGroup feed only the even-split brace rule, which is
        ' used when no other design-rule placement applies.
        Dim BraceGroupCount As Integer = 0
        Dim RailsPerBraceGroup As Integer = 0
        Dim interI As Integer = 0
        ' Collects the comma-separated rail levels built by the design rule. It is later reloaded
        ' from DiagonalBraceRailLevels, so a value already present when the design rule is off is
        ' parsed the same way.
        Dim FormVDDiagonalBraceLevels As String = ""
        ' Stays 0 unless one of the design-rule bands below assigns it.
        Dim MaxBraceHeightPerDiagonal As Double = 0.0#

        Dim StartPoint As Point3d = New Point3d
        Dim EndPoint As Point3d = New Point3d
        Dim BottomRailHeight As Double = 0.0#
        Dim TopRailHeight As Double = 0.0R
        ' The bottom rail's cross-section centre and profile height give the lower end of the
        ' measured wall height. Half of that height is added later, so the measure runs from the
        ' rail's lower edge.
        StartPoint = CrossSectionCentre(SideRails(0), eBeamEnd.END_AT_END)
        BottomRailHeight = SideRails(0).getProfType().getGeometricalData(eProfCommonData.COMMON_PROF_HEIGHT)
        Dim dYs() As Double
        Dim objStrutDiagonalBraceAndCleat As OdbcTable
        Dim int_Results As Object
        Dim TestResult As Object
        Dim SymbolName As String
        Dim DBSymbolName As String
        Dim ExcludeSides As Boolean
        Dim BraceSecKey As String
        Dim Rail1 As StraightBeam
        Dim StartPoint1 As Point3d
        Dim StartPoint2 As Point3d
        Dim TempCS As CS3d
        Dim VecTor As Vector3d
        Dim TempStrutRot As ColdRolledStrut
        Dim BayStrutKey As String

        ' With an eaves hanger the top end is taken from the eaves beam reference axis, and
        ' TopRailHeight stays 0 so no half profile height is added above it.
        If IsEavesBeam AndAlso SideRailSupportHanger Then
            Dim Direct As Vector3d = New Vector3d
            Call EavesBeam.getRefAxisWCS(eProfRefAxis.AXIS_REF_DEFAULT, EndPoint, Direct)
            TopRailHeight = 0
        Else
            ' Without an eaves hanger, the upper end is the top rail's cross-section centre, and
            ' half its profile height is added so the measure reaches its upper edge.
            EndPoint = CrossSectionCentre(SideRails(NumberOfRails - 1), eBeamEnd.END_AT_END)

            TopRailHeight = SideRails(NumberOfRails - 1).getProfType().getGeometricalData(eProfCommonData.COMMON_PROF_HEIGHT)
        End If

        'to calculte the distance between the top rail to bottom rail
        StartPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        ' Both points are moved from world coordinates into the SystemCS frame, where the rails
        ' are stacked along y, so the y difference alone gives the height.
        EndPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        ' For example, a bottom centre at y 0, a top centre at y 9000 and both profiles 200 deep
        ' give 9000 + 100 + 100 = 9200. With an eaves hanger TopRailHeight is 0, so the result is
        ' the eaves axis height above the bottom centre plus 100.
        TotalRailLength = EndPoint.y - StartPoint.y + BottomRailHeight / 2.0# + TopRailHeight / 2.0#

        ' dYs gets NumberOfRails + 1 slots. Slot k holds the gap from rail k to rail k + 1, and
        ' slot NumberOfRails - 1 holds the gap from the top rail to the eaves beam when there is
        ' one.
        ReDim dYs(NumberOfRails)

        'to check ortherail length
        For interI = 0 To (NumberOfRails - 2) Step 1
            ' Each gap is taken between the start points of rail interI and rail interI + 1, both
            ' moved into SystemCS so that only the y offset counts.
            Rail = SideRails(interI)
            StartPoint = Rail.StartPoint
            Rail = SideRails(interI + 1)
            EndPoint = Rail.StartPoint

            StartPoint.TransformBy(SystemCS.Matrix3d.Inverse)
            EndPoint.TransformBy(SystemCS.Matrix3d.Inverse)

            dYs(interI) = System.Math.Abs(EndPoint.y - StartPoint.y)

            ' A gap over 2500 only raises a warning naming the two rails by 1-based number; the
            ' layout carries on with the gap as measured.
            If dYs(interI) > 2500.0# Then
                MsgBox(DatabaseUtilities.GetGUIString(83606) & " """ & (interI + 1) & """ and """ & (interI + 2) & """ " & DatabaseUtilities.GetGUIString(83607), vbExclamation, ApplicationTitle)
            End If
        Next interI

        ' After the loop, interI equals NumberOfRails - 1, so the eaves gap is stored in the slot
        ' after the last rail gap. That slot is where the top-down brace rule starts.
        If IsEavesBeam Then
            If NumberOfRails = 1 Then
                Rail = SideRails(0)
            End If
            ' With two or more rails, Rail still holds the top rail from the loop's last step.
            ' With one rail the loop never ran, so the bottom rail is taken explicitly above.
            StartPoint = Rail.StartPoint
            Rail = EavesBeam
            Dim Direction As Vector3d = New Vector3d
            Call Rail.getRefAxisWCS(eProfRefAxis.AXIS_REF_DEFAULT, EndPoint, Direction)
            StartPoint.TransformBy(SystemCS.Matrix3d.Inverse)
            EndPoint.TransformBy(SystemCS.Matrix3d.Inverse)
            dYs(interI) = System.Math.Abs(EndPoint.y - StartPoint.y)

            If dYs(interI) > 2500.0# Then
                MsgBox(DatabaseUtilities.GetGUIString(84601), vbExclamation, ApplicationTitle)
            End If
        End If

        Rail = SideRails(0)
        If SideRailCladdingFixingType = "ClipFix" Then
            ' Clip fixing needs the bottom rail to be at least 1.8 thick. A thinner rail
            ' downgrades the bay to screw fixing and shows a warning.
            If GetRailThickness(Rail, ManufacturerName) < 1.8R Then
                MsgBox(DatabaseUtilities.GetGUIString(83602), vbExclamation, ApplicationTitle)
                SideRailCladdingFixingType = "ScrewFix"
            End If
        End If

        'verify if the given rail type parameted count has a vlaue of vertical rail,if so make side rails intermediate support parameter to screw fix
        If SideRailStrutType = "VerticalRail" Then
            ' Vertical-rail struts are always laid out as screw-fixed, whatever fixing was chosen.
            SideRailCladdingFixingType = "ScrewFix"
        End If

        If SideRailCladdingFixingType = "ClipFix" Then
            ' Clip-fixed bays never get eaves hangers. This runs after the thickness check, so a
            ' bay downgraded to screw fixing keeps its hanger setting.
            SideRailSupportHanger = 0
        End If
        Dim IntRailSection As Integer = 0
        ' Has five slots although at most four spacings are set, so the compaction loop below
        ' always sees a trailing 0.
        Dim BaySettingOuts(4) As Double
        ' Only the Standard system recomputes the spacings. For any other system, SettingOut1 to
        ' SettingOut4 keep the values they already hold.
        If SideRailSystemType = "Standard" Then 'Standard system
            If SideRailCladdingFixingType = "ScrewFix" Then 'if side rail cladding screw fix
                ' Screw-fixed bays get two equal spacings (one strut line at mid-span) up to 6100,
                ' three up to 10000, and four above that. For example, 9000 gives 3000, 3000,
                ' 3000.
                If BaySpan <= 6100.0# Then
                    SettingOut1 = BaySpan / 2.0#
                    SettingOut2 = BaySpan / 2.0#
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf BaySpan <= 10000.0# Then
                    SettingOut1 = BaySpan / 3.0#
                    SettingOut2 = BaySpan / 3.0#
                    SettingOut3 = BaySpan / 3.0#
                    SettingOut4 = 0
                ElseIf BaySpan > 10000.0# Then
                    SettingOut1 = BaySpan / 4.0#
                    SettingOut2 = BaySpan / 4.0#
                    SettingOut3 = BaySpan / 4.0#
                    SettingOut4 = BaySpan / 4.0#

                Else
                    SettingOut1 = BaySpan / 2.0#
                    SettingOut2 = BaySpan / 2.0#
                    SettingOut3 = 0
                    SettingOut4 = 0

                    MsgBox(DatabaseUtilities.GetGUIString(83569), vbInformation, ApplicationTitle)
                End If
            Else
                ' Clip-fixed bays switch to more spacings sooner: three above 6100 and four above
                ' 7500. Spans over 10000 fall back to two halves with an information message.
                If BaySpan <= 6100.0# Then
                    SettingOut1 = BaySpan / 2.0#
                    SettingOut2 = BaySpan / 2.0#
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf BaySpan <= 7500.0# Then
                    SettingOut1 = BaySpan / 3.0#
                    SettingOut2 = BaySpan / 3.0#
                    SettingOut3 = BaySpan / 3.0#
                    SettingOut4 = 0
                ElseIf BaySpan <= 10000.0# Then
                    SettingOut1 = BaySpan / 4.0#
                    SettingOut2 = BaySpan / 4.0#
                    SettingOut3 = BaySpan / 4.0#
                    SettingOut4 = BaySpan / 4.0#

                Else
                    SettingOut1 = BaySpan / 2.0#
                    SettingOut2 = BaySpan / 2.0#
                    SettingOut3 = 0
                    SettingOut4 = 0
                    MsgBox(DatabaseUtilities.GetGUIString(83569), vbInformation, ApplicationTitle)
                End If
            End If
        End If
        BaySettingOuts(0) = SettingOut1          'bay setting-out array
        BaySettingOuts(1) = SettingOut2          'bay setting-out array
        BaySettingOuts(2) = SettingOut3          'bay setting-out array
        BaySettingOuts(3) = SettingOut4          'bay setting-out array
        'declare setting out array depends on how many locations have been choosen
        ReDim m_SettingOut(4)
        'initial count is zero
        NumberOfRows = 0

        Dim SettingOutIndex As Integer = 0
        ' Positive spacings are packed to the front of m_SettingOut and counted, and zero slots
        ' are skipped. A two-spacing bay ends with m_SettingOut holding span/2, span/2, 0, 0, 0.
        For interI = 0 To 4           'assign values for setout array
            If BaySettingOuts(interI) > 0# Then
                m_SettingOut(SettingOutIndex) = BaySettingOuts(interI)
                'increment setoutcount by 1
                SettingOutIndex += 1
                NumberOfRows += 1
            End If
        Next interI

        'decrease row count to fit down the settingout limit
        If (NumberOfRows) > 0 Then
            ' Strut lines sit between spacings, so their count is one less than the number of
            ' spacings. A 9000 screw-fixed bay has three spacings and two strut lines, at 3000 and
            ' 6000.
            NumberOfRows -= 1
        Else
            NumberOfRows = 0
        End If
        m_NumberOfRows = NumberOfRows

        ' IsCSection depends only on the first eight characters of the rail's standard key. It
        ' decides below whether vertical-rail struts are allowed.
        If Left(RailData.StandardKEY, 8) = "Ultra_BM" Then          'if the rail standardkey is BM then make booleanvariabkle iscsection true
            IsCSection = True
        Else
            IsCSection = False
        End If
        'to get the refenrece of the sliderail
        Dim SideRail As StraightBeam = SideRails(0)

        ' Rail1 is the second rail, or the only one. YPos is therefore the gap between the two
        ' lowest rails, and it is 0 for a single rail.
        If NumberOfRails = 1 Then
            Rail1 = SideRails(0)
        Else
            Rail1 = SideRails(1)
        End If

        Dim CurrentPoint As Point3d = New Point3d
        Dim OtherPoint As Point3d = New Point3d
        CurrentPoint = SideRail.StartPoint
        OtherPoint = Rail1.StartPoint

        CurrentPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        OtherPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim YPos As Double = Math.Abs(OtherPoint.y - CurrentPoint.y)

        ' IntRailSection bands the truncated span at 6100 and 7500. It is used only as the seventh
        ' search column for screw-fixed bays.
        If BaySpan <= 6100.0# Then         'to check bayspace rail section
            IntRailSection = 1
        ElseIf BaySpan <= 7500.0# Then
            IntRailSection = 2
        Else
            IntRailSection = 3
        End If
        Dim strutSection As String
        Dim IntScrewfixStandard As Integer
        Dim IntCladdingWCase As Integer
        'initialise strut table
        objStrutDiagonalBraceAndCleat = New OdbcTable
        'set table as current
        objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
        'let the standardkey the first coler
        objStrutDiagonalBraceAndCleat.AddSearchCriteria(1, RailData.StandardKEY)
        ' strutSection bands YPos at 1800, 2000 and 2500. A gap above 2500 leaves the text None,
        ' which is still passed as a search value.
        strutSection = "None"
        If YPos <= 1800.0# Then
            strutSection = "CEN_1.8"
        ElseIf YPos <= 2000.0# Then
            strutSection = "CEN_1.8_2.0"
        ElseIf YPos <= 2500.0# Then
            strutSection = "CEN_2.0_2.5"
        End If
        ' Vertical rails need a C section; otherwise the choice becomes HDS with a message. The
        ' fixing was already forced to screw fix above, so the ScrewFix branch below then builds
        ' the search.
        If SideRailStrutType = "VerticalRail" AndAlso Not IsCSection Then
            MsgBox(DatabaseUtilities.GetGUIString(83603), vbInformation, ApplicationTitle)
            SideRailStrutType = "HDS"
        End If
        ' The accessories table is filtered by column: 1 is the rail standard key, 2 the fixing or
        ' vertical-rail key, 3 the strut section band or strut type, 4 a cladding case or weight
        ' band, and 7 the span band.
        If SideRailStrutType = "VerticalRail" AndAlso IsCSection Then
            'table key define
            StrutSectionNameKey = "Side_VR"
            'Setting Wall Face
            If VerticalRailFixingFace = "Wide" Then
                ' A wide face searches with case 2 now and keeps case 1 for the alternate strut
                ' looked up later; a narrow face does the reverse.
                IntCladdingWCase = 2
                IntCladdingNCase = 1
            Else
                IntCladdingWCase = 1
                IntCladdingNCase = 2
            End If
            'add the search criteria and get the result
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(4, IntCladdingWCase)
        ElseIf SideRailCladdingFixingType = "ScrewFix" Then
            StrutSectionNameKey = "Side_ScrewFix"
            ' Cladding weight maps to 1, 2 or 3. An unlisted weight leaves IntScrewfixStandard at
            ' its default of 0, and that 0 is still sent as the column 4 criterion.
            If SideRailCladdingWt = "To0.12" Then
                IntScrewfixStandard = 1
            ElseIf SideRailCladdingWt = "0.12To0.2" Then
                IntScrewfixStandard = 2
            ElseIf SideRailCladdingWt = "0.2To0.5" Then
                IntScrewfixStandard = 3
            End If
            'add the search criteria and get the result
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(3, strutSection)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(4, IntScrewfixStandard)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(7, IntRailSection)
        ElseIf SideRailCladdingFixingType = "ClipFix" Then
            ' Clip fixing filters only on the standard key, the fixing key and the strut section
            ' band.
            StrutSectionNameKey = "Side_ClipFix"
            IntScrewfixStandard = 1
            'add the search criteria and get the result
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(3, strutSection)
        End If
        'set result from the database
        int_Results = objStrutDiagonalBraceAndCleat.Search()
        'check the result
        If IsNumeric(int_Results) Then
            ' A numeric -1 from Search means no row matched, and the rule is aborted with a
            ' CancelRuleException.
            If int_Results.ToString() = "-1" Then
                Throw New CancelRuleException("Support database not found or no design rule is available for the selected cold rolled members condition.")
            End If
        End If
        'initialise the strut name
        SymbolName = New String("")
        DBSymbolName = New String("")
        'to get the side strut name
        SymbolName = objStrutDiagonalBraceAndCleat.GetAt(5)
        DBSymbolName = objStrutDiagonalBraceAndCleat.GetAt(6)

        ' A column 9 value of NA only triggers this notice. The switch to HDS and the new search
        ' happen inside the loop.
        If (objStrutDiagonalBraceAndCleat.GetAt(9)).ToString() = "NA" Then
            MsgBox("Support database not found or no design rule is available for the selected cold rolled members condition. Macro changed the strut type to HDS.", vbInformation, ApplicationTitle)
        End If
        'to iterate until the requires is satisfied
        ExcludeSides = False
        ' Reconciles the table's strut type (column 9) with the user's SideRailStrutType. A
        ' Tubular row is kept unless SRS or HDS was chosen. An SRS row upgrades a Tubular choice
        ' and is kept unless HDS was chosen. An HDS row is always kept and forces an SRS or
        ' Tubular choice to HDS. An NA row forces HDS and searches again. Any other key is kept as
        ' it is.
        Do
            ' A repeat search filters only on the standard key, the fixing key and the chosen
            ' strut type in column 3. It drops the span, weight and gap bands used by the first
            ' search.
            If ExcludeSides Then
                'set table as current
                objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
                'let the standardkey the first coler
                objStrutDiagonalBraceAndCleat.AddSearchCriteria(1, RailData.StandardKEY)
                'add the search criteria and get the result
                If SideRailCladdingFixingType = "ScrewFix" Then
                    StrutSectionNameKey = "Side_ScrewFix"
                Else
                    StrutSectionNameKey = "Side_ClipFix"
                End If
                'add the search criteria
                objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
                'add the search criteria
                If SideRailStrutType = "Tubular" Then
                    'selection of strut type as tubular
                    StrutSecKey = "Side_Tubular"
                ElseIf SideRailStrutType = "SRS" Then
                    'selection of strut type as serpent
                    StrutSecKey = "Side_SRS"
                ElseIf SideRailStrutType = "HDS" Then
                    'selection of strut type as Hd
                    StrutSecKey = "Side_HDS"
                End If
                'add the searching criteria
                objStrutDiagonalBraceAndCleat.AddSearchCriteria(3, StrutSecKey)
                TestResult = objStrutDiagonalBraceAndCleat.Search()
                'check testresult has got any values
                If IsNumeric(TestResult) Then
                    If TestResult.ToString() = "-1" Then
                        'show the user meassage if there is no value been returning from the databse
                        Throw New CancelRuleException("Support database not found or no design rule is available for the selected cold rolled members condition")
                    End If
                End If
            End If
            'get the side strutname values
            SymbolName = objStrutDiagonalBraceAndCleat.GetAt(5)
            ' Every pass reads the current row afresh, so the row that ends the loop supplies the
            ' strut symbols, the strut key in column 9 and the brace key in column 10.
            DBSymbolName = objStrutDiagonalBraceAndCleat.GetAt(6)
            StrutSecKey = objStrutDiagonalBraceAndCleat.GetAt(9)
            BraceSecKey = objStrutDiagonalBraceAndCleat.GetAt(10)

            If StrutSecKey = "Side_Tubular" Then
                'a tubular strut is kept unless the user selected SRS or HDS
                If (Not SideRailStrutType = "SRS") AndAlso (Not SideRailStrutType = "HDS") Then
                    Exit Do
                Else
                    ExcludeSides = True
                End If
            ElseIf StrutSecKey = "Side_SRS" Then
                'check user wants to change the selection to SRS and selection of SRS
                If SideRailStrutType = "Tubular" Then
                    ' A Tubular choice is promoted to SRS without a message on the first run;
                    ' later runs tell the user.
                    SideRailStrutType = "SRS"
                    If Status.IsFirstRun = False Then
                        MsgBox(DatabaseUtilities.GetGUIString(83604), vbInformation, ApplicationTitle)
                    End If
                End If
                'search again only if the selection is HDS
                If Not SideRailStrutType = "HDS" Then
                    Exit Do
                Else
                    ExcludeSides = True
                End If
            Else
                'check user wants to change the selection to HDS selection of HDS
                If StrutSecKey = "Side_HDS" Then
                    ' An HDS row is accepted outright unless the user asked for Tubular or SRS. In
                    ' that case the choice is overwritten with HDS before the row is accepted.
                    If Not SideRailStrutType = "Tubular" AndAlso Not SideRailStrutType = "SRS" Then
                        Exit Do
                    End If
                    'initialise the strut type
                    SideRailStrutType = "HDS"
                    'to check it is firstrun has been perfoemed
                    If Not Status.IsFirstRun Then
                        MsgBox(DatabaseUtilities.GetGUIString(83604), vbInformation, ApplicationTitle)
                    End If
                    Exit Do
                    'if no value is been returned from the databse
                ElseIf StrutSecKey = "NA" Then
                    'gives the defualt strternun
                    SideRailStrutType = "HDS"
                    'carry on the lop
                    ExcludeSides = True
                Else
                    ' Any other strut key, such as the vertical-rail one, is accepted unchanged.
                    Exit Do
                End If
            End If
        Loop
        'initialise the strut section names
        m_StrutData = New ColdRolledStrut
        ' m_StrutData comes from the column 5 symbol and is the default strut for every bay.
        Call GetStrutData(SymbolName, m_StrutData)


        m_DBStrutData = New ColdRolledStrut
        ' m_DBStrutData comes from the column 6 symbol. It is used for the HDS struts placed in
        ' braced bays when SRS struts are paired with a non-SRS brace.
        Call GetStrutData(DBSymbolName, m_DBStrutData)

        ' Vertical rails need two more strut definitions. One is the alternate strut for the other
        ' cladding case, used on alternating lines when the fixing face is neither Wide nor
        ' Narrow. The other is the PCR strut, found by putting VerticalRailPCRSection in column 3.
        If StrutSectionNameKey = "Side_VR" Then
            'reset the serch criteria to find the symbol
            objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
            'let the standardkey the first coler
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(1, RailData.StandardKEY)
            'add the search criteria and get the result
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(4, IntCladdingNCase)
            int_Results = objStrutDiagonalBraceAndCleat.Search()
            'check the int result is numeric
            If IsNumeric(int_Results) Then
                If int_Results.ToString() = "-1" Then
                    'throw meassage to the user
                    Throw New CancelRuleException("Support database not found or no design rule is available for the selected cold rolled members")
                End If
            End If
            'get the side strutname values
            SymbolName = objStrutDiagonalBraceAndCleat.GetAt(5)
            Dim AlterCladdingSection As String = objStrutDiagonalBraceAndCleat.GetAt(9)
            'initailise the strut name
            m_AltStrutData = New ColdRolledStrut
            Call GetStrutData(SymbolName, m_AltStrutData)
            'reset the serch criteria to find the symbol
            objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
            'let the standardkey the first coler
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(1, RailData.StandardKEY)
            'add the search criteria and get the result
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(3, VerticalRailPCRSection)
            int_Results = objStrutDiagonalBraceAndCleat.Search()
            If IsNumeric(int_Results) Then
                If int_Results.ToString() = "-1" Then
                    'throw meassage to the user
                    Throw New CancelRuleException("Support database not found or no design rule is available for the selected cold rolled members")
                End If
            End If
            'get the side strutname values
            SymbolName = objStrutDiagonalBraceAndCleat.GetAt(5)
            m_PCRStrutData = New ColdRolledStrut
            Call GetStrutData(SymbolName, m_PCRStrutData)
        End If

        ' The eaves hanger strut is the tubular row for the current fixing key. It is fetched for
        ' any strut type except vertical rail while a hanger is still enabled, and it depends on
        ' StrutSectionNameKey from the searches above.
        If Not SideRailStrutType = "VerticalRail" AndAlso IsEavesBeam AndAlso SideRailSupportHanger Then
            'reset the serch criteria to find the symbol
            objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
            'let the standardkey the first coler
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(1, RailData.StandardKEY)
            'add the search criteria and get the result
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(3, "Side_Tubular")
            int_Results = objStrutDiagonalBraceAndCleat.Search()
            If IsNumeric(int_Results) Then
                If int_Results.ToString() = "-1" Then
                    'throw meassage to the user
                    Throw New CancelRuleException("Support database not found or no design rule is available for the selected cold rolled members")
                End If
            End If
            SymbolName = objStrutDiagonalBraceAndCleat.GetAt(5)
            Dim AlterCladdingSection As String = objStrutDiagonalBraceAndCleat.GetAt(9)
            m_EavesHangerStrut = New ColdRolledStrut
            Call GetStrutData(SymbolName, m_EavesHangerStrut)
        End If


        ' With tubular or SRS struts, a ColumnFixing brace top on either side is replaced by
        ' RailCleatStandard, and other fixings are left alone. IsHDSDTB records whether the HDS
        ' branch applies instead.
        If StrutSecKey = "Side_Tubular" OrElse StrutSecKey = "Side_SRS" Then          'if the selected strut type is tubular
            IsHDSDTB = False
            If SideDiagonalBraceTopFixingLeft = "ColumnFixing" Then          'default it is column fixing
                SideDiagonalBraceTopFixingLeft = "RailCleatStandard"          'makes it as a rail cleat
            End If
            If SideDiagonalBraceTopFixingRight = "ColumnFixing" Then          'default it is column fixing
                SideDiagonalBraceTopFixingRight = "RailCleatStandard"          'makes it as a rail cleat
            End If
        Else
            IsHDSDTB = True
            If SideDiagonalBraceTopFixingEqualBothSides Then          'if the diagonal brace fixing equalbothsides toin right side also
                ' For HDS struts with equal sides, the right-hand fixing, bolt position and
                ' setting-out values copy the left-hand ones.
                SideDiagonalBraceTopFixingRight = SideDiagonalBraceTopFixingLeft
                SideDiagonalBraceBoltPositionXRight = SideDiagonalBraceBoltPositionXLeft
                SideDiagonalBraceSettingOutXRight = SideDiagonalBraceSettingOutXLeft
                SideDiagonalBraceSettingOutYRight = SideDiagonalBraceSettingOutYLeft
            End If
        End If

        ' HDS struts switch the eaves hanger off after the hanger strut has already been looked
        ' up, so later hanger tests see it disabled.
        If StrutSecKey = "Side_HDS" Then SideRailSupportHanger = False


        'To find the other values including section name which depend on it like class and size, for HDS
        m_DiagonalBrace = New DiagonalBrace          'initialise the diagonal brace class

        ' The diagonal-brace table is read by a single row key built from the brace type and the
        ' rail standard key. Any brace key other than Tubular or SRS falls to the HDS row.
        objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_DiagBrace")          'search criteria

        If BraceSecKey = "Side_Tubular" Then          'if the selected type is tubular
            objStrutDiagonalBraceAndCleat.SetCurrentKey("DB_Side_TS_" & RailData.StandardKEY)          'set the current key of ith stadardkey
            ' Cleat length is fixed in code rather than read from the table: 38 for tubular and
            ' SRS braces and 44 for HDS.
            m_DiagonalBrace.Cleat.Lenght = 38.0#          'set 38 as the length of the align the brace with cleat
        ElseIf BraceSecKey = "Side_SRS" Then          'if the selected type is SRS
            objStrutDiagonalBraceAndCleat.SetCurrentKey("DB_Side_SRS_" & RailData.StandardKEY)          'set the current key of ith stadardkey
            m_DiagonalBrace.Cleat.Lenght = 38.0#          'set 38 as the length of the align the brace with cleat
        Else
            objStrutDiagonalBraceAndCleat.SetCurrentKey("DB_Side_HDS_" & RailData.StandardKEY)          'if the selected type is HDS
            m_DiagonalBrace.Cleat.Lenght = 44.0#          'set 44 as the length of the align the brace with cleat
        End If

        ' Columns 1 to 12 hold, in order: the brace section key, cleat section key, Z offset,
        ' start and end shortening, the two hole pitches, the two support offsets, bolt diameter,
        ' double-section key and cleat offset. The two section keys are resolved into names below.
        m_DiagonalBrace.SectionName = objStrutDiagonalBraceAndCleat.GetAt(1)
        m_DiagonalBrace.Cleat.SectionName = objStrutDiagonalBraceAndCleat.GetAt(2)
        m_DiagonalBrace.OffsetZ = objStrutDiagonalBraceAndCleat.GetAt(3)
        m_DiagonalBrace.ShortenAtStart = objStrutDiagonalBraceAndCleat.GetAt(4)
        m_DiagonalBrace.ShortenAtEnd = objStrutDiagonalBraceAndCleat.GetAt(5)
        m_DiagonalBrace.HolesPitchX = objStrutDiagonalBraceAndCleat.GetAt(6)
        m_DiagonalBrace.HolesPitchY = objStrutDiagonalBraceAndCleat.GetAt(7)
        m_DiagonalBrace.SupportOffsetX = objStrutDiagonalBraceAndCleat.GetAt(8)
        m_DiagonalBrace.SupportOffsetY = objStrutDiagonalBraceAndCleat.GetAt(9)
        m_DiagonalBrace.BoltsDiameter = objStrutDiagonalBraceAndCleat.GetAt(10)
        m_DiagonalBrace.DoubleSectionName = objStrutDiagonalBraceAndCleat.GetAt(11)
        m_DiagonalBrace.Cleat.Offset = objStrutDiagonalBraceAndCleat.GetAt(12)

        Dim objSectionTable As OdbcTable = New OdbcTable
        objSectionTable.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Sections")

        ' Each section key is used as the row key before the same property is overwritten with the
        ' section name from column 1 and the class from column 2. The lookup must therefore come
        ' before the assignment.
        objSectionTable.SetCurrentKey(m_DiagonalBrace.SectionName)
        m_DiagonalBrace.SectionName = objSectionTable.GetAt(1)
        m_DiagonalBrace.ClassName = objSectionTable.GetAt(2)

        objSectionTable.SetCurrentKey(m_DiagonalBrace.Cleat.SectionName)
        m_DiagonalBrace.Cleat.SectionName = objSectionTable.GetAt(1)
        m_DiagonalBrace.Cleat.ClassName = objSectionTable.GetAt(2)

        ' Only SRS braces get their double section resolved. For other types, DoubleSectionName
        ' keeps the raw table value.
        If BraceSecKey = "Side_SRS" Then          'if the selected type is SRS
            objSectionTable.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Sections")
            objSectionTable.SetCurrentKey(m_DiagonalBrace.DoubleSectionName)
            m_DiagonalBrace.DoubleSectionName = objSectionTable.GetAt(1)
            m_DiagonalBrace.DoubleClassName = objSectionTable.GetAt(2)
        End If


        Dim EaveDistance As Double = 0.0#
        ' m_RailCount and m_RowCount are class fields that every pass below reuses as loop
        ' counters.
        m_RailCount = 0
        m_RowCount = 0
        ' FirstGroupHeight is set only in the top-down case for eaves hangers.
        Dim FirstGroupHeight As Double = 0.0#
        Dim HasFirstGroupHeight As Boolean = False
        Dim StoredRailLength As Double = TotalRailLength
        ' With the design rule on, a maximum wall height per brace group is chosen from the
        ' fixing, cladding weight, span and rail height, and Resolve adds a brace in the bottom
        ' bay. With the rule off, DiagonalBraceRailLevels is used as it stands.
        If DiagonalBraceUseDesingRule Then
            Dim Resolve As Boolean = False
            Dim ResolveRowSetOutCount As Boolean = False
            ' Vertical rails get 12000 up to a 6100 span, 10000 up to 7500 and 8000 beyond, always
            ' with a bottom brace.
            If SideRailStrutType = "VerticalRail" Then
                If BaySpan <= 6100 Then
                    MaxBraceHeightPerDiagonal = 12000
                ElseIf BaySpan <= 7500 Then
                    MaxBraceHeightPerDiagonal = 10000
                Else
                    MaxBraceHeightPerDiagonal = 8000
                End If
                Resolve = True
            ElseIf SideRailCladdingWt = "To0.12" AndAlso SideRailCladdingFixingType = "ScrewFix" Then
                If BaySpan <= 6100 Then
                    If RailData.Height <= 200.0# Then
                        If StrutSecKey = "Side_Tubular" Then
                            MaxBraceHeightPerDiagonal = 8000
                        Else
                            MaxBraceHeightPerDiagonal = 20000
                        End If
                    ElseIf RailData.Height <= 225.0# Then
                        MaxBraceHeightPerDiagonal = 20000
                    Else
                        MaxBraceHeightPerDiagonal = 15000
                    End If
                ElseIf BaySpan <= 7500 Then
                    If RailData.Height <= 200.0# Then
                        If StrutSecKey = "Side_Tubular" Then
                            MaxBraceHeightPerDiagonal = 8000
                        Else
                            MaxBraceHeightPerDiagonal = 15000
                        End If
                    ElseIf RailData.Height <= 225.0# Then
                        MaxBraceHeightPerDiagonal = 15000
                    Else
                        MaxBraceHeightPerDiagonal = 10000
                    End If
                Else
                    If RailData.Height <= 225.0# Then
                        MaxBraceHeightPerDiagonal = 15000
                    Else
                        MaxBraceHeightPerDiagonal = 15000
                    End If
                End If

                ' A bottom brace is added when the wall is taller than 10000, or at any height
                ' when there is no active eaves hanger.
                If TotalRailLength <= 10000.0# Then
                    If Not IsEavesBeam OrElse Not SideRailSupportHanger Then
                        Resolve = True
                    End If
                Else
                    Resolve = True
                End If
            ElseIf SideRailCladdingWt = "0.12To0.2" AndAlso SideRailCladdingFixingType = "ScrewFix" Then
                ' Medium cladding follows the same bottom-brace rule as light cladding.
                If TotalRailLength <= 10000.0# Then
                    If Not IsEavesBeam OrElse Not SideRailSupportHanger Then
                        Resolve = True
                    End If
                Else
                    Resolve = True
                End If
                ' Medium cladding gives 10000, except 15000 for rails deeper than 225 on spans
                ' above 6100 up to 7500, and 15000 for all spans over 7500.
                If BaySpan <= 6100 Then
                    If RailData.Height <= 225.0# Then
                        MaxBraceHeightPerDiagonal = 10000
                    Else
                        MaxBraceHeightPerDiagonal = 10000
                    End If
                ElseIf BaySpan <= 7500 Then
                    If RailData.Height <= 225.0# Then
                        MaxBraceHeightPerDiagonal = 10000
                    Else
                        MaxBraceHeightPerDiagonal = 15000
                    End If
                Else
                    MaxBraceHeightPerDiagonal = 15000
                End If
            ElseIf SideRailCladdingFixingType = "ScrewFix" Then
                MaxBraceHeightPerDiagonal = 10000
                Resolve = True
            ElseIf SideRailCladdingFixingType = "ClipFix" Then
                Resolve = True
                ' Clip fixing always adds a bottom brace. The maximum falls from 8000 to 7000 to
                ' 6000 as the span passes 5000 and 7500.
                If BaySpan <= 5000 Then
                    MaxBraceHeightPerDiagonal = 8000
                ElseIf BaySpan <= 7500 Then
                    MaxBraceHeightPerDiagonal = 7000
                Else
                    MaxBraceHeightPerDiagonal = 6000
                End If
            End If

            ' Tubular or SRS screw-fixed bays with an eaves hanger are grouped from the top
            ' instead, with the first group reaching 10000 down from the eaves. This overrides any
            ' bottom brace set above.
            If StrutSecKey = "Side_Tubular" OrElse StrutSecKey = "Side_SRS" Then
                If SideRailCladdingFixingType = "ScrewFix" Then
                    If IsEavesBeam AndAlso SideRailSupportHanger Then
                        FirstGroupHeight = 10000
                        HasFirstGroupHeight = True
                        Resolve = False
                    End If
                End If
            End If


            ' Levels are computed only when the wall height reaches the maximum; otherwise only
            ' the optional bottom brace is kept.
            If TotalRailLength >= MaxBraceHeightPerDiagonal Then
                Dim db As String = ""
                Dim GS, ES As Integer
                GS = 0
                ES = NumberOfRails - 1
                Dim strs() As String = Nothing

                If Resolve Then
                    If ResolveRowSetOutCount Then
                        ' Count setout from end
                        Dim maxLength As Double = 0.0
                        Dim segmentLength As Double = 0.0
                        Dim idxStart As Integer
                        Dim idxEnd As Integer
                        For idxEnd = 0 To SideRails.Count - 3

                            maxLength += dYs(idxEnd)

                            If (maxLength > MaxBraceHeightPerDiagonal) Then
                                db = db & (idxEnd + 1).ToString & ","
                                maxLength = dYs(idxEnd)
                            ElseIf Math.Abs(maxLength - MaxBraceHeightPerDiagonal) < 0.1 Then ' Just fits, cut grp here
                                db = db & (idxEnd + 2).ToString & ","
                                maxLength = 0.0
                            End If

                            segmentLength += dYs(idxEnd)
                            If (segmentLength > TotalRailLength) Then
                                Exit For
                            End If
                        Next
                        If db.EndsWith(",") Then
                            db = db.Substring(0, db.Length - 1)
                        End If

                        ' Calculate offset to centre the group
                        If db IsNot Nothing AndAlso Not db = "" Then
                            strs = db.Split(",")
                        End If


                        If Not strs Is Nothing AndAlso strs.Length > 0 Then
                            If (IsNumeric(strs(0))) Then
                                GS = CInt(strs(0))
                            End If
                            If (IsNumeric(strs(strs.GetUpperBound(0)))) Then
                                ES = CInt(strs(strs.GetUpperBound(0)))
                            End If
                        End If
                        Dim TopGap As Integer = NumberOfRails - 1 - ES
                        If TopGap < 0 Then
                            TopGap = 0
                        End If
                        Dim BottomGap As Integer = GS - 1
                        If BottomGap < 0 Then
                            BottomGap = 0
                        End If
                        Dim Offset As Integer = CInt((BottomGap - TopGap) / 2.0#)

                        ' Re-build db string
                        db = ""
                        If Not strs Is Nothing Then

                            For idxStart = strs.GetLowerBound(0) To strs.GetUpperBound(0)
                                Dim val As Integer = CDbl(strs(idxStart)) - Offset
                                db = db & val.ToString() & ","
                            Next
                        End If
                        db = "1," & db
                        db = db & (NumberOfRails - 1).ToString()
                        DiagonalBraceRailLevels = db

                    Else

                        ' Walks the gaps upwards, summing the heights. When the sum passes the
                        ' maximum, the bay that crossed it gets a brace and only the excess is
                        ' carried on; level n means bay n - 1. For example, with gaps of 1800 and
                        ' a maximum of 8000, the sum passes 8000 at gap 4 (9000, level 5, 1000
                        ' carried) and again at gap 8 (8200, level 9).
                        Dim lengthCount As Double = 0.0
                        Dim tempYAxisPos As Double = 0.0
                        For tempEs As Integer = 0 To (SideRails.Count - 2)
                            lengthCount += dYs(tempEs)
                            If lengthCount > MaxBraceHeightPerDiagonal Then
                                db = db & (tempEs + 1).ToString() & ","
                                lengthCount -= MaxBraceHeightPerDiagonal
                            ElseIf System.Math.Abs(lengthCount - MaxBraceHeightPerDiagonal) < 0.1 Then          'just fits, cut grp here
                                ' A sum within 0.1 of the maximum counts as an exact fit, so the
                                ' next bay up is braced and the sum restarts from 0.
                                db = db + (tempEs + 2).ToString() & ","
                                lengthCount = 0.0
                            End If
                            tempYAxisPos += dYs(tempEs)
                            ' Summing stops once the walked height exceeds TotalRailLength.
                            If tempYAxisPos > TotalRailLength Then
                                Exit For
                            End If
                        Next

                        ' The fixed bottom level 1 goes first. The trailing comma left by the loop
                        ' becomes an empty entry that the parser below ignores.
                        db = "1," & db
                        DiagonalBraceRailLevels = db
                    End If
                ElseIf ResolveRowSetOutCount Then

                    Dim Lastlength As Double = dYs(SideRails.Count - 2)
                    Dim lengthCount As Double = dYs(SideRails.Count - 2)
                    For tempEs As Integer = (SideRails.Count - 3) To 0 Step -1
                        Lastlength += dYs(tempEs)
                        If Lastlength > MaxBraceHeightPerDiagonal Then
                            db = (tempEs + 1).ToString() & "," & db
                            Lastlength -= MaxBraceHeightPerDiagonal
                        ElseIf System.Math.Abs(Lastlength - MaxBraceHeightPerDiagonal) < 0.1 Then          'just fits, cut grp here
                            db = (tempEs - 1).ToString() & "," & db
                            Lastlength = 0.0

                        End If
                        lengthCount += dYs(tempEs)
                        If lengthCount > TotalRailLength Then
                            Exit For
                        End If
                    Next

                    db = db & "," & (NumberOfRails - 1).ToString()
                    DiagonalBraceRailLevels = db
                ElseIf HasFirstGroupHeight Then

                    ' Top-down variant for eaves hangers. It starts at the eaves gap, braces when
                    ' the sum passes FirstGroupHeight, then switches to the normal maximum. With
                    ' eight rails, an eaves gap of 1500, rail gaps of 2000 and a first group of
                    ' 10000, the sum reaches 11500 at gap 2, so level 3 is prepended and 1500 is
                    ' carried.
                    Dim TempDistance As Double = FirstGroupHeight
                    Dim Lastlength As Double = 0.0
                    Dim lengthCount As Double = 0.0
                    For tempEs As Integer = (SideRails.Count - 1) To 0 Step -1
                        Lastlength += dYs(tempEs)
                        If Lastlength > TempDistance Then
                            db = (tempEs + 1).ToString() & "," & db
                            Lastlength -= TempDistance
                            TempDistance = MaxBraceHeightPerDiagonal
                        ElseIf System.Math.Abs(Lastlength - TempDistance) < 0.1 Then          'just fits, cut grp here
                            db = (tempEs - 1).ToString() & "," & db
                            Lastlength = 0.0
                            TempDistance = MaxBraceHeightPerDiagonal

                        End If
                        lengthCount += dYs(tempEs)
                        If lengthCount > TotalRailLength Then
                            Exit For
                        End If

                    Next
                    DiagonalBraceRailLevels = db

                Else
                    ' Even split: the wall height divided by the maximum, rounded by CInt, gives
                    ' the group count, and the rail gap count divided by that gives the level
                    ' step. With 10 rails, a height of 16200 and a maximum of 8000 there are 2
                    ' groups, and the step is 4.5 rounded to even, which is 4, so the levels are 4
                    ' and 8.
                    BraceGroupCount = CInt(TotalRailLength / MaxBraceHeightPerDiagonal)
                    'if the brace count is not 0 assign the number of rails between braces
                    If BraceGroupCount > 0 Then RailsPerBraceGroup = (SideRails.Count - 1) / BraceGroupCount
                    For interI = 1 To BraceGroupCount Step 1
                        db = db & (RailsPerBraceGroup * interI).ToString() & ","
                    Next

                    'If db string ends with "," remove it
                    If db.EndsWith(",") Then
                        db = db.Substring(0, db.Length - 1)
                    End If
                    If ((Not db Is Nothing) AndAlso (Not db = "")) Then
                        strs = db.Split(",")
                    End If
                    If ((Not strs Is Nothing) AndAlso (strs.Length > 0)) Then
                        'Check db conatins the valid slidenames
                        If IsNumeric(strs(0)) Then
                            GS = CInt(strs(0))
                        End If
                        If IsNumeric(strs(strs.GetUpperBound(0))) Then
                            ES = CInt(strs(strs.GetUpperBound(0)))
                        End If
                    End If

                    'Caluculate the no of rails between the group to offset 
                    Dim TopGap As Integer = NumberOfRails - 1 - ES
                    ' The levels are then shifted to balance the unbraced rails below the first
                    ' level and above the last. In the example, BottomGap = 3 and TopGap = 10 - 1
                    ' - 8 = 1, so Offset = 1 and the levels become 3 and 7.
                    If TopGap < 0 Then
                        TopGap = 0
                    End If
                    Dim BottomGap As Integer = GS - 1
                    If BottomGap < 0 Then
                        BottomGap = 0
                    End If
                    'To club the no of rails between the bracket
                    Dim Offset As Integer = CInt((BottomGap - TopGap) / 2.0#)
                    db = ""
                    If (Not strs Is Nothing) Then
                        Dim val As Integer
                        For idxStart As Integer = strs.GetLowerBound(0) To strs.GetUpperBound(0)
                            val = CDbl(strs(idxStart)) - Offset
                            db = db & val.ToString() & ","
                        Next
                    End If
                End If

                ' FormVDDiagonalBraceLevels is still empty at this point, so the stored levels are
                ' exactly this list.
                FormVDDiagonalBraceLevels += db
                DiagonalBraceRailLevels = FormVDDiagonalBraceLevels

            Else
                ' Below the maximum, the list is either just the bottom brace level 1 or empty.
                DiagonalBraceRailLevels = ""
                If Resolve Then
                    DiagonalBraceRailLevels = "1," & DiagonalBraceRailLevels
                End If
                If ResolveRowSetOutCount Then
                    If DiagonalBraceRailLevels.EndsWith(",") Then
                        DiagonalBraceRailLevels = DiagonalBraceRailLevels & (NumberOfRails - 1).ToString()
                    Else
                        DiagonalBraceRailLevels = DiagonalBraceRailLevels & "," & (NumberOfRails - 1).ToString()
                    End If
                End If
            End If
        End If

        TotalRailLength = StoredRailLength
        Dim VerticalBraceWCS As Boolean = False
        Dim SideRailVR As Boolean = True
        ' VerticalBraceWCS marks a wide-face vertical-rail bay, which the first brace pass treats
        ' differently when it has three strut lines.
        If SideRailStrutType = "VerticalRail" AndAlso VerticalRailFixingFace = "Wide" Then
            VerticalBraceWCS = True
        End If

        Dim RowSetOut(,) As Double
        ' Every bay starts with the same spacings. RowSetOut holds up to 21 spacings per bay, and
        ' m_RowSetoutCount holds the bay's number of strut lines, which later steps may raise.
        ReDim m_RowSetoutCount(NumberOfRails)
        ReDim RowSetOut(NumberOfRails, 20)

        For m_RailCount = 0 To NumberOfRails - 1
            m_RowSetoutCount(m_RailCount) = NumberOfRows
            For m_RowCount = 0 To NumberOfRows
                ' Copies NumberOfRows + 1 spacings, including the one after the last strut line.
                RowSetOut(m_RailCount, m_RowCount) = m_SettingOut(m_RowCount)
            Next
        Next

        ' Column NumberOfRows flags a braced bay; the columns below it record whether each brace
        ' of the first pass was created, the columns after it those of the final pass, whose bays
        ' may have been respaced to up to 20 lines.
        ReDim m_IsDiagonalBrace(NumberOfRails - 1, NumberOfRows + 20)
        Dim SplitArray() As String = Nothing
        Dim ColumnIndex As String

        ' Whether they came from the design rule or were already set, the levels are parsed from
        ' the same comma-separated text.
        FormVDDiagonalBraceLevels = DiagonalBraceRailLevels

        SplitArray = FormVDDiagonalBraceLevels.Split(",")

        For m_RailCount = 0 To NumberOfRails - 2
            ' Every bay starts unbraced in the flag column NumberOfRows.
            m_IsDiagonalBrace(m_RailCount, NumberOfRows) = False

            For Each ColumnIndex In SplitArray
                If IsNumeric(ColumnIndex) = True Then
                    ' A level matches bay m_RailCount when it equals m_RailCount + 1, so level 1
                    ' is the bay between the two lowest rails. Non-numeric entries, including the
                    ' empty one after a trailing comma, are skipped.
                    If CInt(ColumnIndex) = (m_RailCount + 1) Then
                        m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True
                        Exit For
                    End If
                End If
            Next ColumnIndex
        Next

        ' First brace pass over the original spacings. For each strut line of a braced bay, a
        ' brace is requested across the spacings on either side of the line, and the result goes
        ' into that line's column.
        EaveDistance = 0
        Dim MaxSettingOut As Boolean = False
        For m_RailCount = 0 To NumberOfRails - 2
            MaxSettingOut = False
            For m_RowCount = 0 To NumberOfRows - 1 Step 1
                ' EaveDistance accumulates the spacings, so it is the current strut line's
                ' distance from the start of the bay. It is reset for each bay.
                EaveDistance += m_SettingOut(m_RowCount)
                If m_IsDiagonalBrace(m_RailCount, NumberOfRows) Then
                    m_IsDiagonalBrace(m_RailCount, m_RowCount) = False
                    If NumberOfRows = 3 AndAlso VerticalBraceWCS Then
                        ' In a wide-face vertical-rail bay with three lines, the brace runs
                        ' between EaveDistance and BaySpan - EaveDistance.
                        m_IsDiagonalBrace(m_RailCount, m_RowCount) = CreatePRIRORASideDiagonalBrace(m_DiagonalBrace, EaveDistance, EaveDistance, BaySpan - EaveDistance, StrutSecKey, False, True, IsBelowMinAngle, IsAboveMaxAngle, False)
                        If IsBelowMinAngle OrElse IsAboveMaxAngle Then
                            ' Clearing SideRailVR turns off the three-line PCR pattern in the
                            ' placement loops below.
                            SideRailVR = False
                        End If
                    Else
                        ' Every other case passes the spacing before the line and the one after
                        ' it, and clears SideRailVR. Only wide-face three-line bays can therefore
                        ' keep the PCR pattern.
                        m_IsDiagonalBrace(m_RailCount, m_RowCount) = CreatePRIRORASideDiagonalBrace(m_DiagonalBrace, m_SettingOut(m_RowCount), EaveDistance, m_SettingOut(m_RowCount + 1), StrutSecKey, False, True, IsBelowMinAngle, IsAboveMaxAngle, False)
                        SideRailVR = False
                    End If

                    If m_IsDiagonalBrace(m_RailCount, m_RowCount) = False Then
                        ' Any failed brace in the bay sets MaxSettingOut. IsBelowMinAngle is then
                        ' read as the bay's last brace call left it.
                        MaxSettingOut = True
                    End If
                End If
            Next m_RowCount

            If m_IsDiagonalBrace(m_RailCount, NumberOfRows) Then
                If MaxSettingOut Then
                    ' A brace that failed below the minimum angle on a standard screw-fixed bay
                    ' gives the bay one more strut line and equal spacing. For example, 9000 with two lines
                    ' becomes three lines at 2250, 4500 and 6750.
                    If IsBelowMinAngle AndAlso SideRailSystemType = "Standard" AndAlso SideRailCladdingFixingType = "ScrewFix" AndAlso Not SideRailStrutType = "VerticalRail" Then
                        m_RowSetoutCount(m_RailCount) += 1
                        For m_RowCount = 0 To m_RowSetoutCount(m_RailCount)

                            ' Runs to the new count inclusive, writing count + 1 equal spacings so
                            ' that the bay still sums to BaySpan.
                            RowSetOut(m_RailCount, m_RowCount) = BaySpan / (m_RowSetoutCount(m_RailCount) + 1)

                        Next m_RowCount
                    End If
                End If
            End If

            EaveDistance = 0
        Next

        If StrutSecKey = "Side_HDS" OrElse BraceSecKey = "Side_HDS" Then
            If SideRailSystemType = "Standard" AndAlso SideRailCladdingFixingType = "ClipFix" Then
                If Not StrutSecKey = "Side_HDS" Then
                    For m_RailCount = 0 To NumberOfRails - 1
                        If m_IsDiagonalBrace(m_RailCount, NumberOfRows) Then
                            ' An HDS strut or brace with standard clip fixing respaces bays to
                            ' Ceiling(span / 2500) - 1 equal lines; a 7000 span gives 2 lines,
                            ' 2333.3 apart. HDS struts respace every bay; otherwise only braced
                            ' bays are respaced.
                            m_RowSetoutCount(m_RailCount) = Math.Ceiling(BaySpan / 2500) - 1
                            For m_RowCount = 0 To m_RowSetoutCount(m_RailCount)
                                RowSetOut(m_RailCount, m_RowCount) = BaySpan / (m_RowSetoutCount(m_RailCount) + 1)
                            Next m_RowCount
                        End If
                    Next
                Else
                    For m_RailCount = 0 To NumberOfRails - 1
                        m_RowSetoutCount(m_RailCount) = Math.Ceiling(BaySpan / 2500) - 1
                        For m_RowCount = 0 To m_RowSetoutCount(m_RailCount)
                            RowSetOut(m_RailCount, m_RowCount) = BaySpan / (m_RowSetoutCount(m_RailCount) + 1)
                        Next m_RowCount
                    Next
                End If
            End If
        End If

        ' IsSoleRailBottom starts False and IsSoleRailTop starts True, and the flange probes below
        ' may flip them.
        Dim IsSoleRailBottom As Boolean = False
        Dim IsSoleRailTop As Boolean = True

        Rail = SideRails(0)
        Rail1 = SideRails(NumberOfRails - 1)


        StartPoint1 = New Point3d
        StartPoint2 = New Point3d
        TempCS = New CS3d
        TempCS.setFrom(SystemCS)
        VecTor = New Vector3d

        StartPoint1.setFrom(SystemCS.Origin)
        VecTor.setFrom(SystemCS.XAxis)
        VecTor.Normalize()
        VecTor.Multiply(1000.0#)
        StartPoint1.Add(VecTor)

        VecTor.setFrom(SystemCS.YAxis)
        VecTor.Normalize()
        VecTor.Multiply(1000.0#)
        StartPoint1.Add(VecTor)

        VecTor.setFrom(SystemCS.ZAxis)
        VecTor.Normalize()
        VecTor.Multiply(RailData.GaugeLine1 + RailData.GaugeLine2 / 2.0#)
        StartPoint1.Add(VecTor)

        StartPoint2.setFrom(StartPoint1)

        ' Both rails are probed at a point 1000 along X and Y from the SystemCS origin and
        ' GaugeLine1 + GaugeLine2 / 2 along Z. StartPoint2 is a copy, so each check gets its own
        ' point. IsSoleRailBottom comes from the bottom rail and IsSoleRailTop from the top rail.
        If Not CheckRailFlange(TempCS, Rail, StartPoint2, (RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2.0#) - 3.0#), 3.0#) Then
            IsSoleRailBottom = True
        End If
        ' A True result from CheckRailFlange reads as "not sole" for both rails; each check only
        ' flips its flag away from the default.
        If CheckRailFlange(TempCS, Rail1, StartPoint1, (RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2.0#) - 3.0#), 3.0#) Then
            IsSoleRailTop = False
        End If

        m_IsBottomCSK = False
        m_IsTopCSK = False

        ' A sole bottom rail keeps a Bottom or Both flush-web choice and marks the bottom bay for
        ' SRS members. Otherwise the bottom part is removed from SideRailFlushWeb.
        If IsSoleRailBottom Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                m_IsBottomCSK = True
            End If
        Else
            If SideRailFlushWeb = "Both" Then
                SideRailFlushWeb = "Top"
            ElseIf SideRailFlushWeb = "Bottom" Then
                SideRailFlushWeb = "None"
            End If
        End If
        ' The top rail is handled the same way, except that an active eaves hanger always removes
        ' the top part.
        If IsSoleRailTop AndAlso (Not IsEavesBeam OrElse Not SideRailSupportHanger) Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                m_IsTopCSK = True
            End If
        Else
            If SideRailFlushWeb = "Both" Then
                SideRailFlushWeb = "Bottom"
            ElseIf SideRailFlushWeb = "Top" Then
                SideRailFlushWeb = "None"
            End If
        End If

        ' When either end bay is marked, the SRS strut and SRS diagonal brace are fetched so those
        ' bays can use them in place of the normal members.
        If m_IsBottomCSK OrElse m_IsTopCSK Then
            objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
            'let the standardkey the first coler
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(1, RailData.StandardKEY)
            'add the search criteria and get the result
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(2, StrutSectionNameKey)
            objStrutDiagonalBraceAndCleat.AddSearchCriteria(3, "Side_SRS")
            int_Results = objStrutDiagonalBraceAndCleat.Search()
            If IsNumeric(int_Results) Then
                If int_Results.ToString() = "-1" Then
                    'throw meassage to the user
                    Throw New CancelRuleException("Support database not found for the selected cold rolled members")
                End If
            End If
            SymbolName = objStrutDiagonalBraceAndCleat.GetAt(5)
            'initialise the strut section names
            SRSStrutData = New ColdRolledStrut
            Call GetStrutData(SymbolName, SRSStrutData)

            ' Filled from the SRS brace row using the same column order as m_DiagonalBrace, always
            ' with a 38 cleat and a resolved double section.
            m_dbForSRSTS = New DiagonalBrace
            'set the table to current
            objStrutDiagonalBraceAndCleat.SetCurrent("AstorRules.UK_SPT_CR_Accessories_DiagBrace")
            'get the setcurrentkey
            objStrutDiagonalBraceAndCleat.SetCurrentKey("DB_Side_SRS_" & RailData.StandardKEY)
            m_dbForSRSTS.Cleat.Lenght = 38.0#
            m_dbForSRSTS.SectionName = objStrutDiagonalBraceAndCleat.GetAt(1)
            m_dbForSRSTS.Cleat.SectionName = objStrutDiagonalBraceAndCleat.GetAt(2)
            m_dbForSRSTS.OffsetZ = objStrutDiagonalBraceAndCleat.GetAt(3)
            m_dbForSRSTS.ShortenAtStart = objStrutDiagonalBraceAndCleat.GetAt(4)
            m_dbForSRSTS.ShortenAtEnd = objStrutDiagonalBraceAndCleat.GetAt(5)
            m_dbForSRSTS.HolesPitchX = objStrutDiagonalBraceAndCleat.GetAt(6)
            m_dbForSRSTS.HolesPitchY = objStrutDiagonalBraceAndCleat.GetAt(7)
            m_dbForSRSTS.SupportOffsetX = objStrutDiagonalBraceAndCleat.GetAt(8)
            m_dbForSRSTS.SupportOffsetY = objStrutDiagonalBraceAndCleat.GetAt(9)
            m_dbForSRSTS.BoltsDiameter = objStrutDiagonalBraceAndCleat.GetAt(10)
            m_dbForSRSTS.DoubleSectionName = objStrutDiagonalBraceAndCleat.GetAt(11)
            m_dbForSRSTS.Cleat.Offset = objStrutDiagonalBraceAndCleat.GetAt(12)

            objSectionTable.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Sections")

            objSectionTable.SetCurrentKey(m_dbForSRSTS.SectionName)
            m_dbForSRSTS.SectionName = objSectionTable.GetAt(1)
            m_dbForSRSTS.ClassName = objSectionTable.GetAt(2)

            objSectionTable.SetCurrentKey(m_dbForSRSTS.Cleat.SectionName)
            m_dbForSRSTS.Cleat.SectionName = objSectionTable.GetAt(1)
            m_dbForSRSTS.Cleat.ClassName = objSectionTable.GetAt(2)

            objSectionTable.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Sections")
            objSectionTable.SetCurrentKey(m_dbForSRSTS.DoubleSectionName)
            m_dbForSRSTS.DoubleSectionName = objSectionTable.GetAt(1)
            m_dbForSRSTS.DoubleClassName = objSectionTable.GetAt(2)

        End If

        Dim IsMoreThan3050 As Boolean = False
        ' BayStrutKey is reset from StrutSecKey for each bay, and nothing in the bay loop changes
        ' it.
        BayStrutKey = StrutSecKey

        TempStrutRot = New ColdRolledStrut
        TempStrutRot = m_StrutData
        ' OrientationSign is 1 for the first strut line of each bay and -1 after it; only SRS struts take
        ' it.
        Dim OrientationSign As Integer = 1
        ' Struts are placed only in bays 0 to NumberOfRails - 2, between neighbouring rails.
        For m_RailCount = 0 To NumberOfRails - 2
            EaveDistance = 0
            TempStrutRot = m_StrutData
            BayStrutKey = StrutSecKey
            OrientationSign = 1
            ' Places one strut per line, at the running distance EaveDistance along the bay, over
            ' the possibly respaced RowSetOut.
            For m_RowCount = 0 To m_RowSetoutCount(m_RailCount) - 1
                EaveDistance += RowSetOut(m_RailCount, m_RowCount)
                If BayStrutKey = "Side_Tubular" Then
                    ' Tubular bays at a marked bottom or top end get SRS struts from SRSStrutData
                    ' instead.
                    If m_RailCount = 0 AndAlso m_IsBottomCSK Then
                        CreateUltraSideSRSStrut(EaveDistance, SRSStrutData, OrientationSign, False)
                    ElseIf m_RailCount = (NumberOfRails - 2) AndAlso m_IsTopCSK Then
                        CreateUltraSideSRSStrut(EaveDistance, SRSStrutData, OrientationSign, False)
                    Else
                        CreateUltraSideTubularStrut(EaveDistance, TempStrutRot, False, True)
                    End If
                ElseIf BayStrutKey = "Side_SRS" Then
                    ' SRS bays that carry a brace use HDS struts from m_DBStrutData unless the
                    ' brace is SRS too. Unbraced bays keep SRS struts.
                    If m_IsDiagonalBrace(m_RailCount, m_NumberOfRows) Then
                        If BraceSecKey = "Side_SRS" Then
                            CreateUltraSideSRSStrut(EaveDistance, TempStrutRot, OrientationSign, False)
                        Else
                            CreateUltraSideHDSStrut(EaveDistance, m_DBStrutData)
                        End If
                    Else
                        CreateUltraSideSRSStrut(EaveDistance, TempStrutRot, OrientationSign, False)
                    End If
                ElseIf BayStrutKey = "Side_HDS" Then
                    CreateUltraSideHDSStrut(EaveDistance, TempStrutRot)
                ElseIf BayStrutKey = "Side_VR" Then
                    ' Any vertical-rail spacing over 3050 sets a flag for a single warning after
                    ' all bays are placed.
                    If RowSetOut(m_RailCount, m_RowCount) > 3050.0# Then
                        IsMoreThan3050 = True
                    End If
                    If VerticalRailFixingFace = "Wide" Then          'if the vertical rail fixing face is bigger(wincase)
                        ' With three strut lines and SideRailVR still set, the middle line
                        ' (m_RowCount 1) is a vertical rail and the outer two use the PCR section.
                        If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                            If ((m_RowCount + 1) Mod 2) = 0 Then
                                CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, True, False)
                            Else
                                CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, False)
                            End If
                        Else
                            CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, True, False)
                        End If

                    ElseIf VerticalRailFixingFace = "Narrow" Then          'if the vertical rail fixing face is narrow(ncase)
                        If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                            If ((m_RowCount + 1) Mod 2) = 0 Then
                                CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, False)
                            Else
                                CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, False)
                            End If
                        Else
                            CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, False)
                        End If
                    Else
                        ' Mixed fixing face: lines alternate between the alternate strut (third
                        ' argument True) and the main strut (third argument False). SwapFirstType
                        ' puts the alternate strut on even-indexed lines; otherwise it goes on
                        ' odd-indexed lines.
                        If SwapFirstType Then
                            If (m_RowCount Mod 2) = 0 Then
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, False)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, False)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, False)

                                End If
                            Else
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, False)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, False)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, False)
                                End If

                            End If
                        Else
                            If (m_RowCount Mod 2) = 0 Then
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, False)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, False)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, False)
                                End If
                            Else
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, False)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, False)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, False)

                                End If
                            End If
                        End If
                    End If
                End If
                OrientationSign = -1
            Next m_RowCount
        Next


        ' Raised once, however many spacings exceeded 3050.
        If IsMoreThan3050 Then
            MsgBox(DatabaseUtilities.GetGUIString(83605), vbExclamation, ApplicationTitle)
        End If

        ' Eaves hangers follow the top bay's strut count and positions, or bay 0 for a single
        ' rail.
        Dim EavesBraceRailNumber As Integer = 0
        If NumberOfRails > 1 Then
            EavesBraceRailNumber = NumberOfRails - 2
        End If


        ' Hangers reuse that bay's spacing, so any respacing of it also moves the hangers and
        ' their stiffeners.
        If IsEavesBeam AndAlso SideRailSupportHanger Then
            ' Loads EavesBraceData for the Standard_1 entry before any hanger or stiffener is
            ' created.
            Call GetEavesBraceData(EavesBraceData, "Standard_1")

            EaveDistance = 0
            For m_RowCount = 0 To m_RowSetoutCount(EavesBraceRailNumber) - 1
                EaveDistance += RowSetOut(EavesBraceRailNumber, m_RowCount)
                ' BayStrutKey still holds StrutSecKey from the last bay. Tubular hangers
                ' pass True as the last argument, unlike SRS and HDS, and every hanger gets an
                ' eaves stiffener.
                If BayStrutKey = "Side_Tubular" Then
                    CreateUltraSideTubularStrut(EaveDistance, m_EavesHangerStrut, True, True)
                    CreateEavesStiffeners(EaveDistance)            'creates the eaves brace stiffner
                ElseIf BayStrutKey = "Side_SRS" Then
                    CreateUltraSideTubularStrut(EaveDistance, m_EavesHangerStrut, True, False)            'if the side rail cladding is screw fix and side rail smrs is true and side rails hide smrs also true then the eaves hanger will be ingle tubular
                    CreateEavesStiffeners(EaveDistance)            'creates the eaves stiffner if the eaves hangers are created
                ElseIf BayStrutKey = "Side_HDS" Then
                    CreateUltraSideTubularStrut(EaveDistance, m_EavesHangerStrut, True, False)
                    CreateEavesStiffeners(EaveDistance)            'creates the eaves brace stiffner if the eaves hangers are created
                ElseIf BayStrutKey = "Side_VR" Then
                    ' Vertical-rail hangers repeat the bay loop's face logic, passing True as the
                    ' last argument where the bay loop passes False.
                    If VerticalRailFixingFace = "Wide" Then          'creates the sidrail wcase w'spliceplate
                        If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                            If ((m_RowCount + 1) Mod 2) = 0 Then
                                CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, True, True)
                            Else
                                CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, True)
                            End If
                        Else
                            CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, True, True)
                        End If
                    ElseIf VerticalRailFixingFace = "Narrow" Then          'creates the sidrail narrow case with joint
                        If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                            If ((m_RowCount + 1) Mod 2) = 0 Then
                                CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, True)
                            Else
                                CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, True)
                            End If
                        Else
                            CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, True)
                        End If
                    Else          'takes both 'w' and 'n' case
                        If SwapFirstType Then
                            If (m_RowCount Mod 2) = 0 Then
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, True)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, True)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, True)
                                End If
                            Else
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, True)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, True)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, True)
                                End If
                            End If
                        Else
                            If (m_RowCount Mod 2) = 0 Then
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, True)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, True)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, TempStrutRot, False, True)
                                End If
                            Else
                                If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                                    If ((m_RowCount + 1) Mod 2) = 0 Then
                                        CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, True)
                                    Else
                                        CreateUltraSideVerticalRailPCR(EaveDistance, m_PCRStrutData, True)
                                    End If
                                Else
                                    CreateUltraSideVerticalRail(EaveDistance, m_AltStrutData, True, True)
                                End If
                            End If
                        End If
                    End If
                End If

            Next m_RowCount
        End If

        ' Final brace pass over RowSetOut after any respacing. Its results go into the columns
        ' after NumberOfRows, so the first-pass results stay readable.
        EaveDistance = 0
        For m_RailCount = 0 To NumberOfRails - 2
            MaxSettingOut = False
            For m_RowCount = 0 To m_RowSetoutCount(m_RailCount) - 1
                EaveDistance += RowSetOut(m_RailCount, m_RowCount)
                If m_IsDiagonalBrace(m_RailCount, NumberOfRows) Then
                    m_IsDiagonalBrace(m_RailCount, NumberOfRows + 1 + m_RowCount) = False
                    ' A three-line vertical-rail bay still marked by SideRailVR gets only one
                    ' brace, on the middle line (index 1), spanning EaveDistance to BaySpan -
                    ' EaveDistance; the outer lines get none.
                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso SideRailVR Then
                        If m_RowCount = 1 Then
                            m_IsDiagonalBrace(m_RailCount, NumberOfRows + 1 + m_RowCount) = CreatePRIRORASideDiagonalBrace(m_DiagonalBrace, EaveDistance, EaveDistance, BaySpan - EaveDistance, BraceSecKey, False, False, BraceBelowMinAngle, BraceAboveMaxAngle, True)


                            ' In this case only the middle line's result can set MaxSettingOut.
                            If m_IsDiagonalBrace(m_RailCount, NumberOfRows + 1 + m_RowCount) = False Then
                                MaxSettingOut = True
                            End If
                        End If
                    Else
                        ' Marked end bays use the SRS brace data with the Side_SRS type; other
                        ' bays use m_DiagonalBrace with BraceSecKey.
                        If m_RailCount = 0 AndAlso m_IsBottomCSK Then
                            m_IsDiagonalBrace(m_RailCount, NumberOfRows + 1 + m_RowCount) = CreatePRIRORASideDiagonalBrace(m_dbForSRSTS, RowSetOut(m_RailCount, m_RowCount), EaveDistance, RowSetOut(m_RailCount, m_RowCount + 1), "Side_SRS", False, False, BraceBelowMinAngle, BraceAboveMaxAngle, False)
                        ElseIf m_RailCount = NumberOfRails - 2 AndAlso m_IsTopCSK Then
                            m_IsDiagonalBrace(m_RailCount, NumberOfRows + 1 + m_RowCount) = CreatePRIRORASideDiagonalBrace(m_dbForSRSTS, RowSetOut(m_RailCount, m_RowCount), EaveDistance, RowSetOut(m_RailCount, m_RowCount + 1), "Side_SRS", False, False, BraceBelowMinAngle, BraceAboveMaxAngle, False)
                        Else
                            m_IsDiagonalBrace(m_RailCount, NumberOfRows + 1 + m_RowCount) = CreatePRIRORASideDiagonalBrace(m_DiagonalBrace, RowSetOut(m_RailCount, m_RowCount), EaveDistance, RowSetOut(m_RailCount, m_RowCount + 1), BraceSecKey, False, False, BraceBelowMinAngle, BraceAboveMaxAngle, False)
                        End If

                        If m_IsDiagonalBrace(m_RailCount, NumberOfRows + 1 + m_RowCount) = False Then
                            MaxSettingOut = True
                        End If
                    End If
                End If

            Next m_RowCount

            If m_IsDiagonalBrace(m_RailCount, NumberOfRows) Then
                If MaxSettingOut Then
                    ' Shows one message per braced bay that has any failed brace, formatted with
                    ' the 1-based bay number and the minimum and maximum brace angles.
                    MsgBox(String.Format(DatabaseUtilities.GetGUIString(83593) & " " & DatabaseUtilities.GetGUIString(83599) & " " & DatabaseUtilities.GetGUIString(83596), m_RailCount + 1, MinAngleOfDiagonalBrace, MaxAngleOfDiagonalBrace), vbInformation, ApplicationTitle)
                End If
            End If
            EaveDistance = 0
        Next


    End Sub


End Class
