Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.GeneralHelpers
Imports AstSTEELAUTOMATIONLib
Partial Public Class UltraVRatColumn
	Inherits VCRAtColumnBase1
	''Property wide variables for Ultra VRatColumn 
	Protected Overrides Sub SupplyProperties()
		MyBase.SupplyProperties()
		With JointProperties
			.Add("EnableRailEndGap", 1, BasicPropertyType, , , False, False)
			.Add("VerticalRailatColumnFixingFace", "", BasicPropertyType)
			.Add("VerticalRailPCRSection", "", BasicPropertyType)
			.Add("FactoryAssembledVRCleats", False, BasicPropertyType)
			.Add("VerticalRailatColumnFixingMethod", "", BasicPropertyType)
			.Add("VerticalRailatColumnChangeHanding", 0, BasicPropertyType)
			.Add("VerticalRailatColumnOffset", 0.0, BasicPropertyType)
			.Add("IsCSection", 0, BasicPropertyType, , , False, False)
			.Add("LotOrPhase", "", BasicPropertyType, , , , False)
			.Add("VerticalRailatColumnPlateThickness", 0.0, BasicPropertyType)
			.Add("VerticalRailatColumnPlateWidth", 0.0, BasicPropertyType)
			.Add("VerticalRailatColumnPlateEndDistance", 0.0, BasicPropertyType)
			.Add("VerticalRailatColumnGap", 0.0, BasicPropertyType)
			.Add("VerticalRailatColumnEndDistance", 0.0, BasicPropertyType)
			''Fin Plate details
			'Strut weld parameters
			.Add("FinPlateWeldSize", 0.0, BasicPropertyType)
			.Add("FinPlateLowerWeldDistanceFromUpper", 0.0, BasicPropertyType)
			.Add("FinPlateWeldSingleLength", 0.0, BasicPropertyType)
			.Add("FinPlateWeldContinuous", 0, BasicPropertyType)
			.Add("FinPlateWeldText", "", BasicPropertyType)
			'Cold Rolled Unit Properties
			'Strut Materials
			.Add("FinPlateMaterial", "ColdRolled", , ,, , False)
			'Strut Finishes
			.Add("FinPlateCoating", "Galvanised", , ,, , False)
			'Strut Section
			.Add("FinPlateName", "", , ,, , False)
			'Strut Prefix
			.Add("FinPlateCommodity", "", , ,, , False)
			'Model Role Name used to create all materials on this joint
			.Add("FinPlateModelRoleName", "Cold_Rolled_Tie", BasicPropertyType, , , , False)
			'Strut Others name format
			.Add("FinPlateOthers", "", , ,, , False)
			'Create Tie bolts details for building shims and Closures
			.Add("BoltsType", "SET", , ,, , False) 'Type ie Ordinary, Huck etc
			.Add("BoltsGrade", "8.8", , ,, , False) 'Grade
			.Add("BoltsAssembly", "Standard", , ,, , False) 'Assembly ie Bolt_HDG or Bolt
			.Add("BoltsCoating", "BZP", , ,, , False) 'Coating ie HDG or BZP
			.Add("BoltsModelRoleName", "Bolt", , ,, , False) 'BOM use (Bolt or Bolt_HDG)
			'Upper weld parameters
			.Add("UpperWeldType", CInt(MemberWeldType.ftFilletWeld), , , , , False)
			.Add("UpperWeldSurfaceShape", CInt(MemberWeldSurfaceShape.ssUndefined), , , , , False)
			.Add("UpperWeldPreparation", CInt(MemberWeldPreparation.psUndefined), , , , , False)
			.Add("UpperWeldSize", 6.0, , , , , False)
			'Lower weld parameters
			.Add("LowerWeldType", CInt(MemberWeldType.ftFilletWeld), , , , , False)
			.Add("LowerWeldSurfaceShape", CInt(MemberWeldSurfaceShape.ssUndefined), , , , , False)
			.Add("LowerWeldPreparation", CInt(MemberWeldPreparation.psUndefined), , , , , False)
			.Add("LowerWeldSize", 6.0, , , , , False)
			.Add("LowerWeldDistanceFromUpper", 0.1, , , , , False)
			'Strut weld parameters
			.Add("WeldLocation", "Shop", , , , , False)
			.Add("WeldSingleLength", 0.0, , , , , False)
			.Add("WeldContinuous", 0, , , , , False)
			.Add("WeldText", "", , , , , False)
			'Pur time clips and dowels
			'PCR
			.Add("PCRMaterial", "", , ,, , False)
			.Add("PCRCoating", "", , ,, , False)
			.Add("PCRName", "", , ,, , False)
			.Add("PCRCommodity", "", , ,, , False)
			.Add("PCRModelRoleName", "", , ,, , False)
			.Add("PCRPrefix", "", , ,, , False)'Prefix or pur/pcr
			.Add("PCROthers", "", , ,, , False)'Others for the PCR
			'PCS
			.Add("PCSMaterial", "", , ,, , False)
			.Add("PCSCoating", "", , ,, , False)
			.Add("PCSName", "", , ,, , False)
			.Add("PCSCommodity", "", , ,, , False)
			.Add("PCSModelRoleName", "", , ,, , False)
			.Add("PCSPrefix", "", , ,, , False)'Prefix or pur/pcr
			.Add("PCSOthers", "", , ,, , False)'Others for the PCS
			'Vertical Rail
			.Add("VerticalRailMaterial", "", , ,, , False)
			.Add("VerticalRailCoating", "", , ,, , False)
			.Add("VerticalRailName", "", , ,, , False)
			.Add("VerticalRailCommodity", "", , ,, , False)
			.Add("VerticalRailModelRoleName", "", , ,, , False)
			.Add("VerticalRailPrefix", "", , ,, , False)'Prefix or pur/pcr
			.Add("VerticalRailOthers", "", , ,, , False)'Others for the rail
			'End Cleat
			.Add("EndCleatMaterial", "", , ,, , False)
			.Add("EndCleatCoating", "", , ,, , False)
			.Add("EndCleatName", "", , ,, , False)
			.Add("EndCleatCommodity", "", , ,, , False)
			.Add("EndCleatModelRoleName", "", , ,, , False)
			.Add("EndCleatOthers", "", , ,, , False)
		End With
	End Sub
	Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
		FeatureName = "HSColdRolledJoints"
		Return True
	End Function
	Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
		' A failure here is shown and not rethrown, so the sheet can open with only the pages
		' added before it.
		Try
			ApplicationPrompt = 83997
			Dialogs.MainTitle = ApplicationPrompt
			Dialogs.FirstPageBitmap = 21054
			Dialogs.Add(New UltraVRatColumnVerticalRailsPage(), 83961)
			Dialogs.Add(New UltraVRatColumnFixingMethodPage(), 83971)
			Dialogs.Add(New UltraVRatColumnFixingparametersPage(), 83972)
			MyBase.GetUserPages(pagesRet, pPropSheetData)
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
		End Try
	End Sub
	Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
		MyBase.Query(pAstUI)
	End Sub
	Public Overrides Sub CreateObjects()
		Try
			MyBase.CreateObjects()
			' True takes the right side rails and eaves beam, False the left.
			If Me.VRatColumnChangeHanding Then
				ReDim m_StrutFixingBolts(m_RightSideRails.Count)
				m_SideRails = m_RightSideRails
				m_EavesBeam = m_RightEavesBeam
			Else
				ReDim m_StrutFixingBolts(m_LeftSideRails.Count)
				m_SideRails = m_LeftSideRails
				m_EavesBeam = m_LeftEavesBeam
			End If
			'Screw holes on each horizontal face
			ReDim m_StrutFixingBoltsLeft(Math.Max(m_LeftSideRails.Count, m_RightSideRails.Count))
			ReDim m_StrutFixingBoltsRight(Math.Max(m_LeftSideRails.Count, m_RightSideRails.Count))
			'Check for restrictions on rail selections for cold rolled even
			'though this check will be done through attributes
			If Left(m_RailData.StandardKEY, 8) = "Ultra_BM" Then
				IsCSection = True
			Else
				IsCSection = False
				Dim pStrutRail As StraightBeam = m_SideRails(0)
				Throw New CancelRuleException( _
				DatabaseUtilities.GetGUIString(83039) & " " & _
				pStrutRail.getProfType().getSectionName() & " " & DatabaseUtilities.GetGUIString(83040))
			End If
			Me.CreateAllRoles()
			CreateUltraVRCObjects()
			' On first run the bolts found on both sides are added to the joint's input objects so
			' that a change to them updates the joint.
			If Status.IsFirstRun Then
				If m_StrutFixingBolts Is Nothing = False Then
					Dim newInputobjectarray As AstObjectsArr = ThisJoint.CreateObjectsArray()
					'Get all the existing input objects
					newInputobjectarray = ThisJoint.InputObjects
					'Add the bolts to the input entities to allow for CASE/RULE script update
					'Check if any holes are required
					Dim i As Integer
					'Left side
					For i = m_StrutFixingBoltsLeft.GetLowerBound(0) To m_StrutFixingBoltsLeft.GetUpperBound(0)
						If m_StrutFixingBoltsLeft(i) Is Nothing = False Then
							newInputobjectarray.Add(m_StrutFixingBoltsLeft(i))
						End If
					Next i
					'Right side
					For i = m_StrutFixingBoltsRight.GetLowerBound(0) To m_StrutFixingBoltsRight.GetUpperBound(0)
						If m_StrutFixingBoltsRight(i) Is Nothing = False Then
							newInputobjectarray.Add(m_StrutFixingBoltsRight(i))
						End If
					Next i
					'Update input objects to enable the holes to be created
					ThisJoint.InputObjects = newInputobjectarray
				End If
			End If
			' Created objects are set before any save so that the saved joint holds this run's
			' results.
			ThisJoint.CreatedObjects = m_ResultObjects
			' On first run the data is saved before the driven construction is updated. The save
			' below runs on every run, including after that update.
			If Status.IsFirstRun Then
				ThisJoint.SaveData(Me)
				ThisJoint.UpdateDrivenConstruction()
			End If
			ThisJoint.SaveData(Me)
			Dialogs.UpdateDisplays()
		Catch COMex As System.Runtime.InteropServices.COMException
			MsgBox(COMex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
			Throw
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
			Throw New CancelRuleException
		End Try
	End Sub
	'''Creates all roles required for performing location selection
	Private Sub CreateAllRoles()
		'Bolts role created even if only connection shear plates/tabs are used
		m_BoltsRole = ConstructRole(BoltsModelRoleName & "#1", eClassType.STTubeObject)
		RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)
		m_BoltsRole.Attribute(eAttributeCodes.STRoof_Bolt_Part_of_Fin_Plate_Fixing) = 1
		'Strut and rail welds
		m_WeldsRole = ConstructRole("Weld#10", eClassType.STWeldedJoint)
		m_WeldsRole.Attribute(eAttributeCodes.STWeld_Is_Shop_Weld) = 1
		m_WeldsRole.Attribute(eAttributeCodes.STWeld_Is_Site_weld) = 1
		m_WeldsRole.Attribute(eAttributeCodes.STWeld_Continuous) = 1
		m_WeldsRole.Attribute(eAttributeCodes.STWeld_From_Annotations) = 1
	End Sub
	'''Creates all role Ultra VRatColumn parts & objects
	'''VRatColumnChangeHanding
	'''VRatColumnFixingFace
	'''VRatColumnFixingMethod
	'''VRatColumnOffset
	Private Sub CreateUltraVRCObjects()
		Dim RailThickness As Integer
		RailThickness = SideAntiSagBase2.GetRailThickness(m_LeftSideRails(0), m_ManufacturerName)
		Dim numOfHorizontalRails As Integer
		Dim SideRails As AstObjectsArr
		If Me.VRatColumnChangeHanding Then
			numOfHorizontalRails = NumberOfRightRails
			SideRails = m_RightSideRails
		Else
			numOfHorizontalRails = NumberOfLeftRails
			SideRails = m_LeftSideRails
		End If
		'Selecting the right bolt for either fin or shims for the flange fixing
		If VRatColumnFixingMethod = "RailCleat" Then
			For m_RailCount = 0 To numOfHorizontalRails - 1
				'Fixing bolt used for PCR and PCS fixing; a side with fewer rails has none past its last
				If m_RailCount < NumberOfLeftRails Then m_StrutFixingBoltsLeft(m_RailCount) = GetNearestBolt(m_LeftSideRails(m_RailCount), 33)
				If m_RailCount < NumberOfRightRails Then m_StrutFixingBoltsRight(m_RailCount) = GetNearestBolt(m_RightSideRails(m_RailCount), 33, , , , , True)
				If m_StrutFixingBoltsLeft(m_RailCount) Is Nothing AndAlso m_StrutFixingBoltsRight(m_RailCount) Is Nothing Then
					' m_RailCount + 1 reports the rail 1-based, so index 2 is shown as rail "3".
					MsgBox(DatabaseUtilities.GetGUIString(83609) & " """ & CStr(m_RailCount + 1) & _
																	""". " & DatabaseUtilities.GetGUIString(83610), MsgBoxStyle.Information, ApplicationTitle)
					VRatColumnFixingMethod = "FinPlate"
					Exit For
				End If
			Next
			If VRatColumnChangeHanding Then
				m_StrutFixingBolts = m_StrutFixingBoltsRight
			Else
				m_StrutFixingBolts = m_StrutFixingBoltsLeft
			End If
		End If
		''Depending on the vertical fixing, bolts or fin plates have to be selected through the database
		Dim odbcTbl As DSCODBCCOMLib.OdbcTable
		odbcTbl = New DSCODBCCOMLib.OdbcTable
		'Select strut data 
		Dim sSearchString As String
		odbcTbl.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
		Dim sSearchCriteria4 As Integer 'Rail fixing face
		Dim sSearchCriteria3 As String 'Name/section if at column fixing face
		'Code index
		'1 = Vertical
		'2 = Fixing ref
		'3 = Fixing section
		'4 = Fixing face
		sSearchCriteria4 = 0
		sSearchCriteria3 = "None"
		If VRatColumnFixingMethod = "RailCleat" Then
			If VRatColumnFixingFace = "Narrow" Then
				sSearchString = "Side_VR"
				sSearchCriteria4 = 1
			Else
				sSearchString = "Side_VR"
				sSearchCriteria3 = VerticalRailPCRSection
				sSearchCriteria4 = 3
			End If
		Else
			If VRatColumnFixingFace = "Narrow" Then
				sSearchString = "Side_VR"
				sSearchCriteria4 = 1
			Else
				sSearchString = "Side_VR"
				sSearchCriteria4 = 2
			End If
		End If
		' Column 3 is "None" except for rail cleats on the wide face, where it holds the PCR
		' section. The fixing face in column 4 is only searched when column 3 is "None".
		odbcTbl.AddSearchCriteria(1, m_RailData.StandardKEY)
		odbcTbl.AddSearchCriteria(2, sSearchString)
		odbcTbl.AddSearchCriteria(3, sSearchCriteria3)
		If sSearchCriteria3 = "None" Then
			odbcTbl.AddSearchCriteria(4, sSearchCriteria4)
		End If
		Dim RowIdx As Object = odbcTbl.Search
		' The search returns -1 when no row matches, and the rule is cancelled before any column
		' is read.
		If IsNumeric(RowIdx) AndAlso RowIdx.ToString = "-1" Then Throw New CancelRuleException("Support database not found for the selected cold rolled members")
		Dim strutMember As String = ""
		' Column 5 gives the strut member for the strut data and column 9 the vertical rail type.
		' A type other than Side_VR or Side_VR_PCR builds no rails.
		strutMember = CStr(odbcTbl.GetAt(5))
		Dim verticalRailType As String
		verticalRailType = CStr(odbcTbl.GetAt(9))
		m_StrutData = New ColdRolledStrut
		Call RoofAntiSagBase1.GetStrutData(strutMember, m_StrutData)
		' The rail end gap is switched off on every run, whatever value the property held.
		EnableRailEndGap = False
		' One vertical rail is built per gap between neighbouring horizontal rails, so 4 rails
		' give 3 verticals; with fewer than 2 rails the loop does not run.
		For m_RailCount = 0 To numOfHorizontalRails - 2
			If verticalRailType = "Side_VR" Then 'Side_VR
				If VRatColumnFixingFace = "Wide" Then
					Call CreateUltraVerticalRail(VRatColumnOffset, m_StrutData, True)
				Else
					If VRatColumnChangeHanding Then
						' On the narrow face the offset moves 33 towards the handing side, so an
						' offset of 10 becomes 43 on the right hand and -23 on the left.
						Call CreateUltraVerticalRail(VRatColumnOffset + 33.0, m_StrutData, False)
					Else
						Call CreateUltraVerticalRail(VRatColumnOffset - 33.0, m_StrutData, False)
					End If
				End If
			ElseIf verticalRailType = "Side_VR_PCR" Then 'Side_VR_PCR
				Call CreateUltraVerticalRailPCR(VRatColumnOffset, m_StrutData)
			End If
		Next
		' The eaves beam adds one more vertical rail above the last gap, built with the extra True
		' argument.
		If IsEavesBeam Then
			If verticalRailType = "Side_VR" Then 'Side_VR
				If VRatColumnFixingFace = "Wide" Then
					Call CreateUltraVerticalRail(VRatColumnOffset, m_StrutData, True, True)
				Else
					If VRatColumnChangeHanding Then
						Call CreateUltraVerticalRail(VRatColumnOffset + 33.0, m_StrutData, False, True)
					Else
						Call CreateUltraVerticalRail(VRatColumnOffset - 33.0, m_StrutData, False, True)
					End If
				End If
			ElseIf verticalRailType = "Side_VR_PCR" Then 'Side_VR_PCR
				Call CreateUltraVerticalRailPCR(VRatColumnOffset, m_StrutData, True)
			End If
		End If
	End Sub
End Class
