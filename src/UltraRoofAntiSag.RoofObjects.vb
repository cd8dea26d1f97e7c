Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports ASBaseLibrary.omUtilities
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1


    ''' <summary>
    ''' Builds the whole roof restraint layout in one pass. It first settles the diagonal brace bay
    ''' list, then turns cleats and the design tables into gap arrays, packs those arrays, reads
    ''' strut and brace data from the accessory tables, and only then creates objects. The order
    ''' matters: the bay brace flags are filled before any strut is made because each bay reads its
    ''' neighbours' flags, and diagonal braces follow the struts. The bay and row counters are the
    ''' fields m_PurlinCount and m_RowCount, used directly as loop variables, so each Create call
    ''' reads the current bay and row from them instead of from parameters.
    ''' </summary>
    Private Sub CreateUltraRoofObjects()

        ' Not a row counter here: it is used only as the purlin step in the even-spacing branch of
        ' the level calculation.
        Dim v_RowCount As Int32

        ' Rounding stops values within floating noise of a band limit (3, 20, 30, 6100 and so on)
        ' from landing in the wrong band of the tables below.
        RoofSlope = Math.Round(RoofSlope, 8)
        RoofBaySpan = Math.Round(RoofBaySpan, 4)


        ' A cantilever is never treated as restraining cladding, so the restraining tables below
        ' do not apply to it.
        If IsCantilever AndAlso CladdingType = "Restraining" Then
            CladdingType = "NonRestraining"

        End If

        ' Reset each run. Only the restraining, low-slope bands set this back to True.
        Me.HaveTwoOptionsForRows = False

        Dim v_Distance As Double
        Dim v_Count, v_Count1 As Int32
        ' Left empty until the even-spacing and centring branches finish, then reused to split the
        ' final level list into bay flags and to rebuild the list at the end.
        Dim v_DiagonalBraceLevels As String = ""
        ' Running position along the bay. Each placement loop adds the next gap to it, so it holds
        ' the cumulative setting-out of the current row.
        Dim v_MidY As Double = 0


        Dim v_point1 As New Point3d
        Dim v_point2 As New Point3d
        ' Named as heights, but both are filled from the profile's prfData_B1 value, and half of
        ' each is added to the run length below.
        Dim v_BeamHeight1, v_BeamHeight2 As Double

        ' The eaves beam, when present, is the lower end of the braced run. Otherwise the first
        ' purlin is used.
        If Me.IsEavesBeam = True Then
            ' The centre comes back in model coordinates. Both end points are moved into system
            ' coordinates together once both ends are known.
            v_point1 = GeometryHelpers.CrossSectionCentre(Me.EavesBeam)

            v_BeamHeight1 = CType(Me.EavesBeam, IStraightBeam).getProfType.getGeometricalData(eProfCommonData.prfData_B1)

        Else
            v_point1 = GeometryHelpers.CrossSectionCentre(Me.Purlins.Item(0))

            v_BeamHeight1 = Me.Purlins.Item(0).getProfType.getGeometricalData(eProfCommonData.prfData_B1)

        End If


        ' The ridge eaves beam, when present, is the upper end. Otherwise the last purlin is used.
        If Me.IsRidgeEavesBeam = True Then
            v_point2 = GeometryHelpers.CrossSectionCentre(Me.RidgeEavesBeam)
            v_BeamHeight2 = CType(Me.RidgeEavesBeam, IStraightBeam).getProfType.getGeometricalData(eProfCommonData.prfData_B1)

        Else
            ' Index NumberOfPurlins-1 is the last purlin, so Purlins must hold at least
            ' NumberOfPurlins items.
            v_point2 = GeometryHelpers.CrossSectionCentre(Me.Purlins.Item(Me.NumberOfPurlins - 1))
            v_BeamHeight2 = Me.Purlins.Item(Me.NumberOfPurlins - 1).getProfType.getGeometricalData(eProfCommonData.prfData_B1)

        End If

        ' Work in system coordinates so that y is measured along the roof system's own axis rather
        ' than world axes.
        v_point1.TransformBy(Me.SystemCS.Matrix3d.Inverse)
        v_point2.TransformBy(Me.SystemCS.Matrix3d.Inverse)

        ' Length of the braced run in the system's own axes: centre-to-centre along y plus half of
        ' prfData_B1 at each end. Example: centres 9000 apart with B1 of 200 and 150 give 9000 +
        ' 100 + 75 = 9175.
        v_Distance = Math.Abs(v_point2.y - v_point1.y) + v_BeamHeight1 / 2 + v_BeamHeight2 / 2


        ' Entry k holds the gap between purlin k and k+1. Only the first NumberOfPurlins-1 entries
        ' are filled.
        Dim v_PurlinDistance(Me.NumberOfPurlins) As Double

        ' With fewer than two purlins this loop does not run, and every gap stays 0.
        For v_Count = 0 To Me.NumberOfPurlins - 2

            ' Gaps are measured between start points as |y2 - y1| in system coordinates. For
            ' example, start points at y 1200 and 2700 give a gap of 1500.
            v_point1 = CType(Me.Purlins.Item(v_Count), StraightBeam).StartPoint
            v_point2 = CType(Me.Purlins.Item(v_Count + 1), StraightBeam).StartPoint


            v_point1.TransformBy(Me.SystemCS.Matrix3d.Inverse)
            v_point2.TransformBy(Me.SystemCS.Matrix3d.Inverse)

            v_PurlinDistance(v_Count) = Math.Abs(v_point2.y - v_point1.y)
        Next


        ' Set only while the design rule is on. It is the running length along the slope that may
        ' pass before another bay must be braced.
        Dim v_DiagonalBraceAllowance As Double

        ' When the design rule is off, DiagonalBracePurlinLevels is left exactly as supplied.
        If Me.DiagonalBraceUseDesingRule = True Then

            ' Tiled cladding without a steel deck is tested first, so it takes 6000 or 3600
            ' whatever the roof condition is.
            If Me.CladdingType = "TiledNoSteelDeck" Then

                If Me.RoofSlope <= 30 Then
                    v_DiagonalBraceAllowance = 6000

                Else
                    v_DiagonalBraceAllowance = 3600

                End If

            ElseIf Me.RoofCondition = "DuoPitch" Then

                ' Duo-pitch bands by slope. Up to 3 and up to 20 also split on bay span at 7600
                ' and 6100. Above 20 and up to 30 gives 15000, and above 30 and up to 45 gives
                ' 10000. Above 45 and up to 65 depends on cladding and span. For example, slope 10
                ' on a 7000 bay gives 15000.
                If Me.RoofSlope <= 3 Then
                    If Me.RoofBaySpan <= 7600 Then
                        v_DiagonalBraceAllowance = 20000

                    Else
                        v_DiagonalBraceAllowance = 15000

                    End If

                ElseIf Me.RoofSlope <= 20 Then
                    If Me.RoofBaySpan <= 6100 Then
                        v_DiagonalBraceAllowance = 20000

                    Else
                        v_DiagonalBraceAllowance = 15000

                    End If

                ElseIf Me.RoofSlope <= 30 Then
                    v_DiagonalBraceAllowance = 15000

                ElseIf Me.RoofSlope <= 45 Then
                    v_DiagonalBraceAllowance = 10000

                ElseIf Me.RoofSlope <= 65 Then
                    ' In the 45 to 65 band only restraining cladding keeps 10000. Other cladding
                    ' drops to 8000, 7000 or 6000 at the 6100 and 9000 span limits.
                    If CladdingType = "Restraining" Then
                        v_DiagonalBraceAllowance = 10000

                    Else
                        If Me.RoofBaySpan <= 6100 Then
                            v_DiagonalBraceAllowance = 8000

                        ElseIf Me.RoofBaySpan <= 9000 Then
                            v_DiagonalBraceAllowance = 7000

                        Else
                            v_DiagonalBraceAllowance = 6000

                        End If

                    End If

                End If

            Else
                ' Any condition other than duo pitch, with non-tiled cladding, uses 15000 at every
                ' slope.
                v_DiagonalBraceAllowance = 15000

            End If

            ' When True, bay 1 at the eaves end is put on the brace list.
            Dim v_IsConditionMetForDuoPitch As Boolean

            v_IsConditionMetForDuoPitch = False

            ' Without an eaves beam the eaves bay is braced. With one, it is braced for slopes
            ' over 30 unless the bottom eaves is hot-rolled (tiled without deck excepted), for
            ' tiled steel deck on a duo pitch, or for tiled cladding without deck whose eaves is
            ' not hot-rolled. For example, slope 35 with a hot-rolled eaves and restraining
            ' cladding stays False.
            If Me.IsEavesBeam = False Then
                v_IsConditionMetForDuoPitch = True

            Else
                If Me.RoofSlope > 30 AndAlso (Me.IsBottomEavesHotRolled = False OrElse CladdingType = "TiledNoSteelDeck") Then
                    v_IsConditionMetForDuoPitch = True

                ElseIf CladdingType = "TiledSteelDeck" AndAlso Me.RoofCondition = "DuoPitch" Then
                    v_IsConditionMetForDuoPitch = True

                ElseIf CladdingType = "TiledNoSteelDeck" AndAlso Me.IsBottomEavesHotRolled = False Then
                    v_IsConditionMetForDuoPitch = True

                End If

            End If

            Dim v_IsMonoPitched As Boolean
            v_IsMonoPitched = False

            ' When True, the ridge-end bay NumberOfPurlins-1 is put on the brace list. A mono
            ' pitch of slope 3 or less does not qualify.
            If Me.RoofCondition = "MonoPitch" AndAlso Me.RoofSlope > 3 Then
                v_IsMonoPitched = True

            End If

            ' Intermediate brace levels are worked out only when the run is at least as long as
            ' the allowed brace spacing.
            If v_Distance >= v_DiagonalBraceAllowance Then

                Dim v_String As String = ""
                ' Defaults used when the walk finds no level. A first level of 0 clamps to no bays
                ' below, and a last level of NumberOfPurlins-1 leaves none above, so the shift
                ' comes out as 0.
                Dim v_FirstLevel As Int32 = 0

                Dim v_LastLevel As Int32 = Me.NumberOfPurlins - 1

                Dim v_DiagonalBracePurlinLevelsArray As String() = Nothing

                ' Both ends are braced, so the intermediate levels are centred between them before
                ' bay 1 and the ridge bay are added.
                If v_IsConditionMetForDuoPitch = True AndAlso v_IsMonoPitched = True Then

                    Dim v_CurrentDistance As Double

                    ' The running length starts with the first gap, so the first test covers two
                    ' gaps.
                    v_CurrentDistance = v_PurlinDistance(0)

                    ' Walk up from the eaves, adding one purlin gap at a time. When the running
                    ' length reaches the allowance, that bay (1-based) becomes a brace level and
                    ' the count restarts from the gap just added. Example: 1500 gaps with a 6000
                    ' allowance give levels 3,6,9. The loop stops at index Count-4, so the top
                    ' gaps are never tested and the ridge level is added separately.
                    For v_Count = 0 To (Me.Purlins.Count - 4)

                        v_CurrentDistance += v_PurlinDistance(v_Count + 1)

                        If v_CurrentDistance >= v_DiagonalBraceAllowance Then
                            v_String &= (v_Count + 1).ToString & ","
                            ' Restarting from the gap just added means that gap counts toward both
                            ' the finished stretch and the next one.
                            v_CurrentDistance = v_PurlinDistance(v_Count + 1)
                        End If
                    Next

                    ' The trailing comma is trimmed so that Split gives no empty last entry and
                    ' the last element really is the highest level.
                    If v_String.EndsWith(",") Then
                        v_String = v_String.Substring(0, v_String.Length - 1)
                    End If

                    If v_String IsNot Nothing AndAlso v_String <> "" Then
                        v_DiagonalBracePurlinLevelsArray = v_String.Split(",")
                    End If

                    If v_DiagonalBracePurlinLevelsArray IsNot Nothing AndAlso v_DiagonalBracePurlinLevelsArray.Length > 0 Then
                        ' The walk appends in ascending order, so the first and last entries are
                        ' the lowest and highest levels.
                        If IsNumeric(v_DiagonalBracePurlinLevelsArray(0)) Then
                            v_FirstLevel = CInt(v_DiagonalBracePurlinLevelsArray(0))
                        End If
                        If IsNumeric(v_DiagonalBracePurlinLevelsArray(v_DiagonalBracePurlinLevelsArray.GetUpperBound(0))) Then
                            v_LastLevel = CInt(v_DiagonalBracePurlinLevelsArray(v_DiagonalBracePurlinLevelsArray.GetUpperBound(0)))
                        End If
                    End If

                    Dim v_BaysAboveLastLevel As Int32
                    Dim v_BaysBelowFirstLevel As Int32
                    Dim v_ShiftedLevel As Int32
                    Dim v_ReductionAmount As Int32

                    ' Bays left between the last level and the ridge bay NumberOfPurlins-1.
                    v_BaysAboveLastLevel = Me.NumberOfPurlins - 1 - v_LastLevel
                    If v_BaysAboveLastLevel < 0 Then
                        v_BaysAboveLastLevel = 0
                    End If

                    ' Bays left below the first level.
                    v_BaysBelowFirstLevel = (v_FirstLevel - 1)
                    If v_BaysBelowFirstLevel < 0 Then
                        v_BaysBelowFirstLevel = 0
                    End If

                    ' Shift every level by half the difference so the spare bays are shared
                    ' between the eaves end and the ridge end. The Int32 assignment rounds half to
                    ' even, so -0.5 becomes 0 and 2.5 becomes 2. Example: levels 6,12 on 13
                    ' purlins leave 0 bays above the last level and 5 below the first, so the
                    ' reduction is 2 and the levels become 4,10.
                    v_ReductionAmount = v_BaysBelowFirstLevel - v_BaysAboveLastLevel
                    v_ReductionAmount = v_ReductionAmount / 2

                    v_String = ""
                    If v_DiagonalBracePurlinLevelsArray IsNot Nothing Then
                        For v_Count = v_DiagonalBracePurlinLevelsArray.GetLowerBound(0) To v_DiagonalBracePurlinLevelsArray.GetUpperBound(0)
                            ' The level text is converted to a number for the subtraction. The
                            ' reduction is at most half the bays below the first level, so the
                            ' first shifted level stays at 1 or more.
                            v_ShiftedLevel = CInt(v_DiagonalBracePurlinLevelsArray(v_Count) - v_ReductionAmount)
                            v_String &= v_ShiftedLevel.ToString & ","
                        Next
                    End If

                    ' Combined case: the eaves bay 1 and the ridge bay are braced, with the
                    ' centred levels in between.
                    v_String = "1," & v_String
                    ' A shifted level equal to 1 or to the ridge bay then appears twice. The flag
                    ' loop later sets the same bay flag again, so the duplicate has no further
                    ' effect.
                    v_String &= (Me.NumberOfPurlins - 1).ToString

                    Me.DiagonalBracePurlinLevels = v_String

                ElseIf v_IsConditionMetForDuoPitch = True Then

                    Dim v_CurrentDistance As Double

                    v_CurrentDistance = v_PurlinDistance(0)

                    ' Same forward walk as the combined branch, but the levels are neither trimmed
                    ' nor centred and no ridge level is added. With enough purlins, 1500 gaps and
                    ' a 6000 allowance give "1,3,6,9,".
                    For v_Count = 0 To (Me.Purlins.Count - 4)

                        v_CurrentDistance += v_PurlinDistance(v_Count + 1)

                        If v_CurrentDistance >= v_DiagonalBraceAllowance Then
                            v_String &= (v_Count + 1).ToString & ","
                            v_CurrentDistance = v_PurlinDistance(v_Count + 1)
                        End If
                    Next

                    ' The trailing comma from the loop is left in place. It is harmless because
                    ' the parser skips empty entries.
                    v_String = "1," & v_String
                    Me.DiagonalBracePurlinLevels = v_String

                ElseIf v_IsMonoPitched = True Then

                    Dim v_CurrentDistance As Double

                    ' The walk down starts from the top gap. Example: ten purlins 1500 apart with
                    ' a 6000 allowance give "3,6,", then "3,6,,9" after the ridge level is
                    ' appended. The empty entry is skipped when the flags are parsed.
                    v_CurrentDistance = v_PurlinDistance(Me.Purlins.Count - 2)

                    ' Walk down from the ridge. Levels are prepended so the string stays in
                    ' ascending order.
                    For v_Count = Me.Purlins.Count - 3 To 1 Step -1

                        v_CurrentDistance += v_PurlinDistance(v_Count - 1)

                        If v_CurrentDistance >= v_DiagonalBraceAllowance Then
                            v_String = (v_Count + 1).ToString & "," & v_String
                            v_CurrentDistance = v_PurlinDistance(v_Count - 1)

                        End If

                    Next

                    ' If no level was found, this gives a leading comma, which the parser also
                    ' ignores.
                    v_String = v_String & "," & (Me.NumberOfPurlins - 1).ToString

                    Me.DiagonalBracePurlinLevels = v_String

                Else
                    ' Even spacing instead of accumulated spacing. CInt rounds half to even, and
                    ' so does the Int32 assignment below. Example: 25000 / 10000 = 2.5 gives 2
                    ' levels, and 13 purlins give (13-1)/2 = 6, so the levels are 6,12 before
                    ' centring. This branch never adds level 1 or the ridge level.
                    v_Count1 = CInt(v_Distance / v_DiagonalBraceAllowance)

                    If v_Count1 > 0 Then
                        ' Inside this block the run is at least the allowance, so v_Count1 is at
                        ' least 1 and the divisor is not zero. The Int32 assignment rounds half to
                        ' even: 12 bays over 2 levels give a step of 6, and 13 bays give 6.5,
                        ' which becomes 6.
                        v_RowCount = (Me.Purlins.Count - 1) / v_Count1
                    End If

                    ' Levels are whole multiples of the step, for example 6,12 for a step of 6 and
                    ' two levels.
                    For v_Count = 1 To v_Count1
                        v_String &= (v_RowCount * v_Count).ToString & ","
                    Next

                    If v_String.EndsWith(",") Then
                        v_String = v_String.Substring(0, v_String.Length - 1)
                    End If

                    If v_String IsNot Nothing AndAlso v_String <> "" Then
                        v_DiagonalBracePurlinLevelsArray = v_String.Split(",")
                    End If

                    If v_DiagonalBracePurlinLevelsArray IsNot Nothing AndAlso v_DiagonalBracePurlinLevelsArray.Length > 0 Then
                        If IsNumeric(v_DiagonalBracePurlinLevelsArray(0)) Then
                            v_FirstLevel = CInt(v_DiagonalBracePurlinLevelsArray(0))
                        End If
                        If IsNumeric(v_DiagonalBracePurlinLevelsArray(v_DiagonalBracePurlinLevelsArray.GetUpperBound(0))) Then
                            v_LastLevel = CInt(v_DiagonalBracePurlinLevelsArray(v_DiagonalBracePurlinLevelsArray.GetUpperBound(0)))
                        End If
                    End If

                    Dim v_BaysAboveLastLevel As Int32
                    Dim v_BaysBelowFirstLevel As Int32
                    Dim v_ShiftedLevel As Int32
                    Dim v_ReductionAmount As Int32

                    v_BaysAboveLastLevel = Me.NumberOfPurlins - 1 - v_LastLevel
                    If v_BaysAboveLastLevel < 0 Then
                        v_BaysAboveLastLevel = 0
                    End If

                    v_BaysBelowFirstLevel = (v_FirstLevel - 1)
                    If v_BaysBelowFirstLevel < 0 Then
                        v_BaysBelowFirstLevel = 0
                    End If

                    v_ReductionAmount = v_BaysBelowFirstLevel - v_BaysAboveLastLevel
                    v_ReductionAmount = v_ReductionAmount / 2

                    ' Same centring as the combined branch. The result keeps its trailing comma
                    ' and is stored by the assignment that follows the branches.
                    v_String = ""
                    If v_DiagonalBracePurlinLevelsArray IsNot Nothing Then
                        For v_Count = v_DiagonalBracePurlinLevelsArray.GetLowerBound(0) To v_DiagonalBracePurlinLevelsArray.GetUpperBound(0)
                            v_ShiftedLevel = CInt(v_DiagonalBracePurlinLevelsArray(v_Count) - v_ReductionAmount)
                            v_String &= v_ShiftedLevel.ToString & ","
                        Next
                    End If

                End If

                ' v_DiagonalBraceLevels is still empty here, so this stores whichever branch string
                ' was built last.
                v_DiagonalBraceLevels &= v_String
                Me.DiagonalBracePurlinLevels = v_DiagonalBraceLevels

            Else
                ' Short run: no intermediate levels, only the eaves bay and/or the ridge bay,
                ' depending on the two conditions.
                Me.DiagonalBracePurlinLevels = ""

                ' Each of the two flags adds only its own end bay, so a run with neither flag
                ' leaves the list empty.
                If v_IsConditionMetForDuoPitch = True Then
                    Me.DiagonalBracePurlinLevels = "1," & Me.DiagonalBracePurlinLevels
                End If

                If v_IsMonoPitched = True Then
                    ' Keeps the separator correct whether or not "1," was just added.
                    If Me.DiagonalBracePurlinLevels.EndsWith(",") Then
                        Me.DiagonalBracePurlinLevels &= (Me.NumberOfPurlins - 1).ToString
                    Else
                        Me.DiagonalBracePurlinLevels &= "," & (Me.NumberOfPurlins - 1).ToString
                    End If

                End If

            End If

        End If


        ' Five-slot scratch array, reused below for cleat gaps and for packing the row, eaves,
        ' lower, upper and first-row gaps in turn.
        Dim v_ImpSettingOut(4) As Double
        Dim v_TotalImpValues As Double = 0

        Dim v_NumberOfCleats As Int32 = Me.NumberOfUpperEbCleats

        ' At most four cleats are read because slot 4 is reserved for the remainder gap.
        If v_NumberOfCleats > 4 Then
            v_NumberOfCleats = 4
        End If


        ' Reads only as many cleats as are counted, up to four. m_SettingOutUpper slots for absent
        ' cleats keep their earlier values and enter the remainder sum below.
        For v_Count = 0 To v_NumberOfCleats - 1

            ' GetCleatDistToSysCS gives a cumulative distance, so subtracting the running total
            ' turns it into a gap. Example: cleats at 2000 and 5000 give gaps 2000 and 3000.
            m_SettingOutUpper(v_Count) = GetCleatDistToSysCS(Me.UpperEavesBraceCleats.Item(v_Count)) - v_TotalImpValues
            v_TotalImpValues += m_SettingOutUpper(v_Count)

            v_ImpSettingOut(v_Count) = m_SettingOutUpper(v_Count)
        Next

        If v_NumberOfCleats > 0 Then
            ' The fifth slot takes whatever is left of the bay after the four cleat gaps. Slots
            ' beyond the cleat count still hold their earlier values.
            m_SettingOutUpper(4) = Me.RoofBaySpan - m_SettingOutUpper(0) - m_SettingOutUpper(1) - m_SettingOutUpper(2) - m_SettingOutUpper(3)
        End If

        ' The running total restarts so that the lower cleats are measured from the system origin,
        ' like the upper ones.
        v_TotalImpValues = 0
        v_NumberOfCleats = Me.NumberOfLowerEbCleats

        If v_NumberOfCleats > 4 Then
            v_NumberOfCleats = 4
        End If


        For v_Count = 0 To v_NumberOfCleats - 1

            m_SettingOutLower(v_Count) = GetCleatDistToSysCS(Me.LowerEavesBraceCleats.Item(v_Count)) - v_TotalImpValues
            v_TotalImpValues += m_SettingOutLower(v_Count)

            ' This shares v_ImpSettingOut with the upper loop. Where both cleat sets exist, the
            ' lower gaps are the ones copied into EavesBraceSettingOut1-4 below. Slot 4 is never
            ' written by either loop, so EavesBraceSettingOut5 is recomputed in the UserDefined
            ' case.
            v_ImpSettingOut(v_Count) = m_SettingOutLower(v_Count)
        Next

        ' Same remainder rule as the upper set. For example, a 9000 span with lower gaps 2000 and
        ' 3000 leaves 4000 in slot 4 when slots 2 and 3 are 0.
        If v_NumberOfCleats > 0 Then
            m_SettingOutLower(4) = Me.RoofBaySpan - m_SettingOutLower(0) - m_SettingOutLower(1) - m_SettingOutLower(2) - m_SettingOutLower(3)
        End If

        ' Any cleat forces a UserDefined eaves brace system. The UserDefined case below then
        ' derives the fifth gap from the bay span.
        If Me.NumberOfLowerEbCleats > 0 OrElse Me.NumberOfUpperEbCleats > 0 Then
            Me.EavesBraceSystemType = "UserDefined"
            Me.EavesBraceSettingOut1 = v_ImpSettingOut(0)
            Me.EavesBraceSettingOut2 = v_ImpSettingOut(1)
            Me.EavesBraceSettingOut3 = v_ImpSettingOut(2)
            Me.EavesBraceSettingOut4 = v_ImpSettingOut(3)
            Me.EavesBraceSettingOut5 = v_ImpSettingOut(4)
        End If

        Dim v_CS As New CS3d

        v_TotalImpValues = 0
        ' The cumulative gaps are rebuilt from m_SettingOutLower for this check. Because the check
        ' runs before any object is created, a cancel here leaves nothing half built.
        For v_Count = 0 To Me.NumberOfLowerEbCleats - 1
            v_TotalImpValues += Me.m_SettingOutLower(v_Count)
            If v_Count < Me.NumberOfLowerEbCleats Then
                v_CS = CType(Me.LowerEavesBraceCleats.Item(v_Count), StraightBeam).getSysCSMid
                v_point2.setFrom(v_CS.Origin)
                v_point2.TransformBy(Me.SystemCS.Matrix3d.Inverse)

                ' Each cleat midpoint, in system x, must lie before its cumulative setting-out
                ' distance. Otherwise the user is warned and CancelRuleException stops the whole
                ' run.
                If Math.Round(v_point2.x, 0) < v_TotalImpValues Then

                Else
                    MsgBox(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83588), MsgBoxStyle.Exclamation, Me.ApplicationTitle)
                    Throw New CancelRuleException()
                End If
            End If
        Next


        v_TotalImpValues = 0
        ' Same check for the upper cleats, using their own message and the running total of
        ' m_SettingOutUpper.
        For v_Count = 0 To Me.NumberOfUpperEbCleats - 1
            v_TotalImpValues += Me.m_SettingOutUpper(v_Count)
            If v_Count < Me.NumberOfUpperEbCleats Then
                v_CS = CType(Me.UpperEavesBraceCleats.Item(v_Count), StraightBeam).getSysCSMid
                v_point2.setFrom(v_CS.Origin)
                v_point2.TransformBy(Me.SystemCS.Matrix3d.Inverse)

                If Math.Round(v_point2.x, 0) < v_TotalImpValues Then

                Else
                    MsgBox(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83589), MsgBoxStyle.Exclamation, Me.ApplicationTitle)
                    Throw New CancelRuleException()
                End If
            End If
        Next

        ' Standard patterns are equal gaps. Unused slots are zeroed so the compaction below drops
        ' them.
        Select Case Me.EavesBraceSystemType
            Case "MidSpan"
                Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                Me.EavesBraceSettingOut3 = 0
                Me.EavesBraceSettingOut4 = 0

                Exit Select

            Case "ThirdSpan"
                Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                Me.EavesBraceSettingOut4 = 0

                Exit Select

            Case "QuarterSpan"
                Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 4
                Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 4
                Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 4
                Me.EavesBraceSettingOut4 = Me.RoofBaySpan / 4

                Exit Select

            Case "UserDefined"
                ' The fifth gap absorbs what the first four leave. For example, a 9000 span with
                ' 2000, 3000, 0, 0 gives 4000.
                Me.EavesBraceSettingOut5 = Me.RoofBaySpan - Me.EavesBraceSettingOut1 - Me.EavesBraceSettingOut2 - Me.EavesBraceSettingOut3 - Me.EavesBraceSettingOut4

                Exit Select

            Case Else

                Exit Select

        End Select

        ' For UserDefined roofs, the last gap is whatever remains of the bay after the first four.
        Select Case Me.RoofSystemType
            Case "UserDefined"

                ' Example: an 8000 span with 2000, 2000, 2000, 0 gives SettingOut5 = 2000, which
                ' the packing below turns into a third row.
                Me.SettingOut5 = Me.RoofBaySpan - Me.SettingOut1 - Me.SettingOut2 - Me.SettingOut3 - Me.SettingOut4

        End Select

        ' Snapshot the user's setting-outs before the design tables overwrite them. They are
        ' restored below when the roof or eaves system is not Standard, or when the roof is a
        ' cantilever.
        Dim v_EavesBraceSettingOut1, v_EavesBraceSettingOut2, v_EavesBraceSettingOut3, v_EavesBraceSettingOut4, v_EavesBraceSettingOut5 As Double
        Dim v_SettingOut1, v_SettingOut2, v_SettingOut3, v_SettingOut4, v_SettingOut5 As Double

        v_EavesBraceSettingOut1 = Me.EavesBraceSettingOut1
        v_EavesBraceSettingOut2 = Me.EavesBraceSettingOut2
        v_EavesBraceSettingOut3 = Me.EavesBraceSettingOut3
        v_EavesBraceSettingOut4 = Me.EavesBraceSettingOut4
        v_EavesBraceSettingOut5 = Me.EavesBraceSettingOut5

        v_SettingOut1 = Me.SettingOut1
        v_SettingOut2 = Me.SettingOut2
        v_SettingOut3 = Me.SettingOut3
        v_SettingOut4 = Me.SettingOut4
        v_SettingOut5 = Me.SettingOut5

        Dim v_SrsType As String = ""

        ' Table of restraint layout by cladding, slope band and bay span. Each branch sets the
        ' purlin row gaps, the eaves brace gaps and the strut types. A first row that differs is
        ' stored separately in m_FirstSettingOuts.
        If Me.CladdingType = "Restraining" Then
            If Me.RoofSlope <= 3 Then
                ' Span bands at 4500, 6100, 7600 and 10000, each setting the eaves and row gaps to
                ' halves or thirds. A 7000 span falls in the 7600 band and gets eaves thirds of
                ' about 2333.33 and row halves of 3500.
                If Me.RoofBaySpan <= 4500 Then
                    If Me.IsEavesBeam = True Then
                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut3 = 0
                        Me.EavesBraceSettingOut4 = 0

                        ' All four row gaps are zero, so at most one gap (SettingOut5) can survive
                        ' packing, and a single gap gives zero rows. Unless the user values are
                        ' restored below, the NoAntiSag path then places struts only in braced
                        ' bays.
                        Me.SettingOut1 = 0
                        Me.SettingOut2 = 0
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_SRS"

                    Else
                        ' Without an eaves beam, bay 0 gets its own SRS rows. The main loop then
                        ' starts at bay 1.
                        Me.m_IsFirstRowDifferent = True

                        ' Two half-span first gaps pack to one first-row SRS at mid-span of bay 0.
                        Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 2
                        Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 2
                        Me.m_FirstSettingOuts(2) = 0
                        Me.m_FirstSettingOuts(3) = 0
                        Me.SettingOut1 = 0
                        Me.SettingOut2 = 0
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_SRS"

                    End If


                ElseIf Me.RoofBaySpan <= 6100 Then
                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut3 = 0
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    Else
                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        ' m_FirstStrutType matters only when m_IsFirstRowDifferent is True, and
                        ' this branch leaves that flag as it was.
                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"


                    End If

                ElseIf Me.RoofBaySpan <= 7600 Then
                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        Me.m_IsFirstRowDifferent = True

                        Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(2) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(3) = 0
                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    End If

                ElseIf Me.RoofBaySpan <= 10000 Then
                    If Me.IsEavesBeam = True Then
                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    Else
                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    End If

                Else
                    ' Spans beyond the table only raise an information message; the mid-span
                    ' layout is still used.
                    MsgBox(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.Information, Me.ApplicationTitle)

                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut3 = 0
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    Else
                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    End If

                End If

            ElseIf Me.RoofSlope <= 20 Then

                ' Slopes above 3 and up to 20 offer DecreaseNoOfStandardRows, which lowers the
                ' number of main rows in each span band.
                If Me.RoofBaySpan <= 6100 Then
                    If Me.IsEavesBeam = True Then
                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut3 = 0
                        Me.EavesBraceSettingOut4 = 0

                        ' DecreaseNoOfStandardRows zeroes all row gaps. That leaves no main rows,
                        ' which the NoAntiSag path below handles.
                        If Me.DecreaseNoOfStandardRows = True Then
                            Me.SettingOut1 = 0
                            Me.SettingOut2 = 0
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        Else
                            Me.SettingOut1 = Me.RoofBaySpan / 2
                            Me.SettingOut2 = Me.RoofBaySpan / 2
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        End If

                        ' Set in every span band up to 10000 for slopes above 3 and up to 20 on
                        ' restraining cladding. Over 10000 it stays False.
                        Me.HaveTwoOptionsForRows = True

                        Me.m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        If Me.DecreaseNoOfStandardRows = True Then
                            Me.m_IsFirstRowDifferent = True

                            Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 2
                            Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 2
                            Me.m_FirstSettingOuts(2) = 0
                            Me.m_FirstSettingOuts(3) = 0

                            Me.SettingOut1 = 0
                            Me.SettingOut2 = 0
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        Else
                            Me.SettingOut1 = Me.RoofBaySpan / 2
                            Me.SettingOut2 = Me.RoofBaySpan / 2
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        End If

                        Me.HaveTwoOptionsForRows = True

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"
                    End If

                ElseIf Me.RoofBaySpan <= 7600 Then
                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut4 = 0

                        If Me.DecreaseNoOfStandardRows = True Then
                            Me.SettingOut1 = 0
                            Me.SettingOut2 = 0
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        Else
                            Me.SettingOut1 = Me.RoofBaySpan / 2
                            Me.SettingOut2 = Me.RoofBaySpan / 2
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        End If

                        Me.HaveTwoOptionsForRows = True

                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    Else
                        Me.m_IsFirstRowDifferent = True

                        Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(2) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(3) = 0

                        If Me.DecreaseNoOfStandardRows = True Then
                            Me.SettingOut1 = 0
                            Me.SettingOut2 = 0
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        Else
                            Me.SettingOut1 = Me.RoofBaySpan / 2
                            Me.SettingOut2 = Me.RoofBaySpan / 2
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        End If

                        Me.HaveTwoOptionsForRows = True

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    End If

                ElseIf Me.RoofBaySpan <= 10000 Then
                    If Me.IsEavesBeam = True Then
                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut4 = 0

                        ' In the 10000 band the option lowers the rows from thirds to halves
                        ' instead of removing them. For example, a 9000 span gives 4500, 4500
                        ' rather than 3000, 3000, 3000.
                        If Me.DecreaseNoOfStandardRows = True Then
                            Me.SettingOut1 = Me.RoofBaySpan / 2
                            Me.SettingOut2 = Me.RoofBaySpan / 2
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        Else
                            Me.SettingOut1 = Me.RoofBaySpan / 3
                            Me.SettingOut2 = Me.RoofBaySpan / 3
                            Me.SettingOut3 = Me.RoofBaySpan / 3
                            Me.SettingOut4 = 0

                        End If

                        Me.HaveTwoOptionsForRows = True

                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    Else

                        If Me.DecreaseNoOfStandardRows = True Then
                            Me.m_IsFirstRowDifferent = True

                            Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 3
                            Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 3
                            Me.m_FirstSettingOuts(2) = Me.RoofBaySpan / 3
                            Me.m_FirstSettingOuts(3) = 0

                            Me.SettingOut1 = Me.RoofBaySpan / 2
                            Me.SettingOut2 = Me.RoofBaySpan / 2
                            Me.SettingOut3 = 0
                            Me.SettingOut4 = 0

                        Else
                            Me.SettingOut1 = Me.RoofBaySpan / 3
                            Me.SettingOut2 = Me.RoofBaySpan / 3
                            Me.SettingOut3 = Me.RoofBaySpan / 3
                            Me.SettingOut4 = 0

                        End If

                        Me.HaveTwoOptionsForRows = True

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                        Me.HaveTwoOptionsForRows = True
                    End If

                Else

                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        ' Spans over 10000 at these slopes use SRS for the main rows instead of
                        ' purlin ties.
                        Me.m_MainStrutType = "ROOF_SRS"
                    Else
                        Me.m_IsFirstRowDifferent = True

                        Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 4
                        Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 4
                        Me.m_FirstSettingOuts(2) = Me.RoofBaySpan / 4
                        Me.m_FirstSettingOuts(3) = Me.RoofBaySpan / 4

                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_SRS"

                    End If

                End If
            ElseIf Me.RoofSlope <= 30 Then

                ' Slopes above 20 and up to 30 follow the low-slope bands without the row option.
                ' Over 10000 the eaves gaps go to quarters, while the rows stay at thirds.
                If Me.RoofBaySpan <= 6100 Then

                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                        Me.EavesBraceSettingOut3 = 0
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    End If

                ElseIf Me.RoofBaySpan <= 7600 Then
                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        Me.m_IsFirstRowDifferent = True

                        Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(2) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(3) = 0
                        Me.SettingOut1 = Me.RoofBaySpan / 2
                        Me.SettingOut2 = Me.RoofBaySpan / 2
                        Me.SettingOut3 = 0
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    End If

                ElseIf Me.RoofBaySpan <= 10000 Then
                    If Me.IsEavesBeam = True Then
                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                        Me.EavesBraceSettingOut4 = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        Me.m_IsFirstRowDifferent = True

                        Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(2) = Me.RoofBaySpan / 3
                        Me.m_FirstSettingOuts(3) = 0

                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_PURLINTIE"

                    End If

                Else

                    If Me.IsEavesBeam = True Then

                        Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 4
                        Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 4
                        Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 4
                        Me.EavesBraceSettingOut4 = Me.RoofBaySpan / 4

                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        Me.m_MainStrutType = "ROOF_SRS"
                    Else
                        Me.m_IsFirstRowDifferent = True

                        Me.m_FirstSettingOuts(0) = Me.RoofBaySpan / 4
                        Me.m_FirstSettingOuts(1) = Me.RoofBaySpan / 4
                        Me.m_FirstSettingOuts(2) = Me.RoofBaySpan / 4
                        Me.m_FirstSettingOuts(3) = Me.RoofBaySpan / 4

                        Me.SettingOut1 = Me.RoofBaySpan / 3
                        Me.SettingOut2 = Me.RoofBaySpan / 3
                        Me.SettingOut3 = Me.RoofBaySpan / 3
                        Me.SettingOut4 = 0

                        Me.m_FirstStrutType = "ROOF_SRS"
                        Me.m_MainStrutType = "ROOF_SRS"

                    End If

                End If

            ElseIf Me.RoofSlope <= 45 Then
                ' From slope 30 to 45 the layout does not depend on an eaves beam.
                ' m_IsFirstRowDifferent is not set here, so bay 0 follows the main rows unless the
                ' flag was already True.
                If Me.RoofBaySpan <= 6100 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut3 = 0
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 2
                    Me.SettingOut2 = Me.RoofBaySpan / 2
                    Me.SettingOut3 = 0
                    Me.SettingOut4 = 0

                    Me.m_FirstStrutType = "ROOF_SRS"
                    Me.m_MainStrutType = "ROOF_SRS"

                ElseIf Me.RoofBaySpan <= 9000 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 3
                    Me.SettingOut2 = Me.RoofBaySpan / 3
                    Me.SettingOut3 = Me.RoofBaySpan / 3
                    Me.SettingOut4 = 0

                    Me.m_FirstStrutType = "ROOF_SRS"
                    Me.m_MainStrutType = "ROOF_SRS"

                Else

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 4
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 4
                    Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 4
                    Me.EavesBraceSettingOut4 = Me.RoofBaySpan / 4

                    Me.SettingOut1 = Me.RoofBaySpan / 4
                    Me.SettingOut2 = Me.RoofBaySpan / 4
                    Me.SettingOut3 = Me.RoofBaySpan / 4
                    Me.SettingOut4 = Me.RoofBaySpan / 4

                    Me.m_FirstStrutType = "ROOF_SRS"
                    Me.m_MainStrutType = "ROOF_SRS"

                End If

            ElseIf Me.RoofSlope <= 65 Then

                ' Same bands as the 30 to 45 range. Above 65 no band matches, and the gaps and
                ' strut types keep the values they already had.
                If Me.RoofBaySpan <= 6100 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut3 = 0
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 2
                    Me.SettingOut2 = Me.RoofBaySpan / 2
                    Me.SettingOut3 = 0
                    Me.SettingOut4 = 0

                    Me.m_FirstStrutType = "ROOF_SRS"
                    Me.m_MainStrutType = "ROOF_SRS"

                ElseIf Me.RoofBaySpan <= 9000 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 3
                    Me.SettingOut2 = Me.RoofBaySpan / 3
                    Me.SettingOut3 = Me.RoofBaySpan / 3
                    Me.SettingOut4 = 0

                    Me.m_FirstStrutType = "ROOF_SRS"
                    Me.m_MainStrutType = "ROOF_SRS"

                Else

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 4
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 4
                    Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 4
                    Me.EavesBraceSettingOut4 = Me.RoofBaySpan / 4

                    Me.SettingOut1 = Me.RoofBaySpan / 4
                    Me.SettingOut2 = Me.RoofBaySpan / 4
                    Me.SettingOut3 = Me.RoofBaySpan / 4
                    Me.SettingOut4 = Me.RoofBaySpan / 4

                    Me.m_FirstStrutType = "ROOF_SRS"
                    Me.m_MainStrutType = "ROOF_SRS"

                End If

            End If

        ElseIf Me.CladdingType = "TiledSteelDeck" Then

            ' Tiled steel deck has two slope bands split at 25. Up to 25 uses purlin ties and
            ' above uses SRS, with span limits at 6100 and 9000.
            If Me.RoofSlope <= 25 Then

                If Me.RoofBaySpan <= 6100 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut3 = 0
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 2
                    Me.SettingOut2 = Me.RoofBaySpan / 2
                    Me.SettingOut3 = 0
                    Me.SettingOut4 = 0

                    Me.m_MainStrutType = "ROOF_PURLINTIE"

                ElseIf Me.RoofBaySpan <= 9000 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 3
                    Me.SettingOut2 = Me.RoofBaySpan / 3
                    Me.SettingOut3 = Me.RoofBaySpan / 3
                    Me.SettingOut4 = 0

                    Me.m_MainStrutType = "ROOF_PURLINTIE"

                Else

                    ' Spans above 9000 stop the run unless the roof is a cantilever. In that case
                    ' the user's UserDefined values are kept.
                    If Me.IsCantilever = False Then
                        MsgBox(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83608) & " " & Me.RoofBaySpan, MsgBoxStyle.ApplicationModal, Me.ApplicationTitle)
                        Throw New CancelRuleException()
                    End If

                    ' For a cantilever, marking both systems UserDefined makes the restore blocks
                    ' below bring back the snapshot gaps, because each of them tests for a
                    ' non-Standard type.
                    Me.m_MainStrutType = "ROOF_SRS"
                    Me.RoofSystemType = "UserDefined"
                    Me.EavesBraceSystemType = "UserDefined"

                End If

            ElseIf Me.RoofSlope <= 65 Then

                If Me.RoofBaySpan <= 6100 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                    Me.EavesBraceSettingOut3 = 0
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 2
                    Me.SettingOut2 = Me.RoofBaySpan / 2
                    Me.SettingOut3 = 0
                    Me.SettingOut4 = 0

                    Me.m_MainStrutType = "ROOF_SRS"

                ElseIf Me.RoofBaySpan <= 9000 Then

                    Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                    Me.EavesBraceSettingOut4 = 0

                    Me.SettingOut1 = Me.RoofBaySpan / 3
                    Me.SettingOut2 = Me.RoofBaySpan / 3
                    Me.SettingOut3 = Me.RoofBaySpan / 3
                    Me.SettingOut4 = 0

                    Me.m_MainStrutType = "ROOF_SRS"

                Else

                    If Me.IsCantilever = False Then
                        MsgBox(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83608) & " " & Me.RoofBaySpan, MsgBoxStyle.ApplicationModal, Me.ApplicationTitle)
                        Throw New CancelRuleException()
                    End If

                    Me.m_MainStrutType = "ROOF_SRS"
                    Me.RoofSystemType = "UserDefined"
                    Me.EavesBraceSystemType = "UserDefined"

                End If

            End If

        Else

            ' Reached by every cladding other than Restraining and TiledSteelDeck, including a
            ' cantilever switched to NonRestraining at the top. This is the only table branch that
            ' writes the fifth gaps, so a span over 10000 gets five equal gaps and four rows. For
            ' example, 12500 gives gaps of 2500.
            If Me.RoofBaySpan <= 6100 Then

                Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 2
                Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 2
                Me.EavesBraceSettingOut3 = 0
                Me.EavesBraceSettingOut4 = 0

                Me.SettingOut1 = Me.RoofBaySpan / 2
                Me.SettingOut2 = Me.RoofBaySpan / 2
                Me.SettingOut3 = 0
                Me.SettingOut4 = 0

            ElseIf Me.RoofBaySpan <= 7600 Then

                Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 3
                Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 3
                Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 3
                Me.EavesBraceSettingOut4 = 0

                Me.SettingOut1 = Me.RoofBaySpan / 3
                Me.SettingOut2 = Me.RoofBaySpan / 3
                Me.SettingOut3 = Me.RoofBaySpan / 3
                Me.SettingOut4 = 0

            ElseIf Me.RoofBaySpan <= 10000 Then

                Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 4
                Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 4
                Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 4
                Me.EavesBraceSettingOut4 = Me.RoofBaySpan / 4

                Me.SettingOut1 = Me.RoofBaySpan / 4
                Me.SettingOut2 = Me.RoofBaySpan / 4
                Me.SettingOut3 = Me.RoofBaySpan / 4
                Me.SettingOut4 = Me.RoofBaySpan / 4

            Else

                Me.EavesBraceSettingOut1 = Me.RoofBaySpan / 5
                Me.EavesBraceSettingOut2 = Me.RoofBaySpan / 5
                Me.EavesBraceSettingOut3 = Me.RoofBaySpan / 5
                Me.EavesBraceSettingOut4 = Me.RoofBaySpan / 5
                Me.EavesBraceSettingOut5 = Me.RoofBaySpan / 5

                Me.SettingOut1 = Me.RoofBaySpan / 5
                Me.SettingOut2 = Me.RoofBaySpan / 5
                Me.SettingOut3 = Me.RoofBaySpan / 5
                Me.SettingOut4 = Me.RoofBaySpan / 5
                Me.SettingOut5 = Me.RoofBaySpan / 5

            End If

            ' For all other cladding, the strut type depends only on slope. Heavy-duty SRS is used
            ' above 45.
            If Me.RoofSlope <= 45 Then
                Me.m_MainStrutType = "ROOF_SRS"

            Else
                Me.m_MainStrutType = "ROOF_HDSRS"

            End If

        End If

        ' A non-Standard roof system or a cantilever keeps the user's purlin row spacing, so any
        ' table-driven first-row override is dropped as well.
        If Me.RoofSystemType <> "Standard" OrElse Me.IsCantilever = True Then
            Me.SettingOut1 = v_SettingOut1
            Me.SettingOut2 = v_SettingOut2
            Me.SettingOut3 = v_SettingOut3
            Me.SettingOut4 = v_SettingOut4
            Me.SettingOut5 = v_SettingOut5
            ' A restored user layout has no separate first row, so bay 0 is handled by the main
            ' loops.
            Me.m_IsFirstRowDifferent = False

        End If


        ' Lower cleats or a non-Standard eaves brace system restore the user's eaves brace spacing
        ' over the table values.
        If Me.NumberOfLowerEbCleats > 0 OrElse Me.EavesBraceSystemType <> "Standard" Then
            Me.EavesBraceSettingOut1 = v_EavesBraceSettingOut1
            Me.EavesBraceSettingOut2 = v_EavesBraceSettingOut2
            Me.EavesBraceSettingOut3 = v_EavesBraceSettingOut3
            Me.EavesBraceSettingOut4 = v_EavesBraceSettingOut4
            Me.EavesBraceSettingOut5 = v_EavesBraceSettingOut5

        End If


        ' With no upper cleats, the ridge-side spacing follows the eaves brace spacing when there
        ' is an eaves beam. Otherwise it follows the purlin row spacing.
        If Me.NumberOfUpperEbCleats <= 0 AndAlso Me.IsEavesBeam = True Then
            Me.m_SettingOutUpper(0) = Me.EavesBraceSettingOut1
            Me.m_SettingOutUpper(1) = Me.EavesBraceSettingOut2
            Me.m_SettingOutUpper(2) = Me.EavesBraceSettingOut3
            Me.m_SettingOutUpper(3) = Me.EavesBraceSettingOut4
            Me.m_SettingOutUpper(4) = Me.EavesBraceSettingOut5

        ElseIf Me.NumberOfUpperEbCleats <= 0 Then
            Me.m_SettingOutUpper(0) = Me.SettingOut1
            Me.m_SettingOutUpper(1) = Me.SettingOut2
            Me.m_SettingOutUpper(2) = Me.SettingOut3
            Me.m_SettingOutUpper(3) = Me.SettingOut4
            Me.m_SettingOutUpper(4) = Me.SettingOut5

        End If


        ' A cantilever places its eaves braces on the same lines as the purlin rows.
        If Me.IsCantilever = True Then
            Me.EavesBraceSettingOut1 = Me.SettingOut1
            Me.EavesBraceSettingOut2 = Me.SettingOut2
            Me.EavesBraceSettingOut3 = Me.SettingOut3
            Me.EavesBraceSettingOut4 = Me.SettingOut4
            Me.EavesBraceSettingOut5 = Me.SettingOut5
        End If


        v_ImpSettingOut(0) = Me.SettingOut1
        v_ImpSettingOut(1) = Me.SettingOut2
        v_ImpSettingOut(2) = Me.SettingOut3
        v_ImpSettingOut(3) = Me.SettingOut4
        v_ImpSettingOut(4) = Me.SettingOut5

        ' A fresh zeroed array means the slots after the packed gaps read as 0. That matters
        ' because the diagonal brace pass reads m_SettingOut(m_RowCount + 1).
        Me.m_SettingOut = New Double(4) {}

        Me.NumberOfRows = 0
        v_Count1 = 0

        ' Spacings are gaps along the bay, and a zero means "no row here". Non-zero values are
        ' packed to the front. The row count is one less than the count of gaps because the last
        ' gap runs to the far end. Example: 3000,3000,3000 on a 9000 span gives 2 rows, at 3000
        ' and 6000.
        For v_Count = 0 To 4

            If v_ImpSettingOut(v_Count) > 0 Then
                Me.m_SettingOut(v_Count1) = v_ImpSettingOut(v_Count)
                v_Count1 += 1
                Me.NumberOfRows += 1
            End If

        Next v_Count

        If Me.NumberOfRows > 0 Then
            Me.NumberOfRows -= 1
        Else
            Me.NumberOfRows = 0
        End If

        ' The field copy keeps the row count seen by the other routines in step with the property.
        m_NumberOfRows = Me.NumberOfRows

        ' The eaves gaps are packed the same way. The count less one is the number of eaves
        ' braces, so two half-span gaps give one brace at mid-span.
        v_ImpSettingOut(0) = Me.EavesBraceSettingOut1
        v_ImpSettingOut(1) = Me.EavesBraceSettingOut2
        v_ImpSettingOut(2) = Me.EavesBraceSettingOut3
        v_ImpSettingOut(3) = Me.EavesBraceSettingOut4
        v_ImpSettingOut(4) = Me.EavesBraceSettingOut5

        Dim v_EavesBraceSettingOutsCount As Int32 = 0
        v_Count1 = 0

        For v_Count = 0 To 4

            If v_ImpSettingOut(v_Count) > 0 Then
                Me.m_EavesBraceSettingOuts(v_Count1) = v_ImpSettingOut(v_Count)

                v_Count1 += 1
                v_EavesBraceSettingOutsCount += 1

            End If

        Next v_Count

        If v_EavesBraceSettingOutsCount > 0 Then
            v_EavesBraceSettingOutsCount -= 1
        Else
            v_EavesBraceSettingOutsCount = 0

        End If


        ' Copy out, zero, then pack back, so that zeros in the middle leave no holes. For example,
        ' 2000, 0, 3000, 0, 4000 becomes 2000, 3000, 4000, 0, 0.
        v_ImpSettingOut(0) = Me.m_SettingOutLower(0)
        v_ImpSettingOut(1) = Me.m_SettingOutLower(1)
        v_ImpSettingOut(2) = Me.m_SettingOutLower(2)
        v_ImpSettingOut(3) = Me.m_SettingOutLower(3)
        v_ImpSettingOut(4) = Me.m_SettingOutLower(4)

        Me.m_SettingOutLower(0) = 0
        Me.m_SettingOutLower(1) = 0
        Me.m_SettingOutLower(2) = 0
        Me.m_SettingOutLower(3) = 0
        Me.m_SettingOutLower(4) = 0

        Dim v_SettingOutLowerCounter As Int32 = 0
        v_Count1 = 0
        For v_Count = 0 To 4
            If v_ImpSettingOut(v_Count) > 0 Then
                Me.m_SettingOutLower(v_Count1) = v_ImpSettingOut(v_Count)

                v_Count1 += 1
                v_SettingOutLowerCounter += 1
            End If
        Next v_Count

        If v_SettingOutLowerCounter > 0 Then
            v_SettingOutLowerCounter -= 1
        Else
            v_SettingOutLowerCounter = 0
        End If

        ' Same packing for the upper gaps. The resulting count less one sets how many ridge-side
        ' pieces the last section places.
        v_ImpSettingOut(0) = Me.m_SettingOutUpper(0)
        v_ImpSettingOut(1) = Me.m_SettingOutUpper(1)
        v_ImpSettingOut(2) = Me.m_SettingOutUpper(2)
        v_ImpSettingOut(3) = Me.m_SettingOutUpper(3)
        v_ImpSettingOut(4) = Me.m_SettingOutUpper(4)

        Me.m_SettingOutUpper(0) = 0
        Me.m_SettingOutUpper(1) = 0
        Me.m_SettingOutUpper(2) = 0
        Me.m_SettingOutUpper(3) = 0
        Me.m_SettingOutUpper(4) = 0

        Dim v_SettingOutUpperCounter As Int32 = 0
        v_Count1 = 0
        For v_Count = 0 To 4
            If v_ImpSettingOut(v_Count) > 0 Then
                Me.m_SettingOutUpper(v_Count1) = v_ImpSettingOut(v_Count)

                v_Count1 += 1
                v_SettingOutUpperCounter += 1
            End If
        Next v_Count

        If v_SettingOutUpperCounter > 0 Then
            v_SettingOutUpperCounter -= 1
        Else
            v_SettingOutUpperCounter = 0
        End If

        ' m_FirstSettingOuts needs five slots because all five are read and packed here.
        v_ImpSettingOut(0) = Me.m_FirstSettingOuts(0)
        v_ImpSettingOut(1) = Me.m_FirstSettingOuts(1)
        v_ImpSettingOut(2) = Me.m_FirstSettingOuts(2)
        v_ImpSettingOut(3) = Me.m_FirstSettingOuts(3)
        v_ImpSettingOut(4) = Me.m_FirstSettingOuts(4)

        Me.m_FirstSettingOuts(0) = 0
        Me.m_FirstSettingOuts(1) = 0
        Me.m_FirstSettingOuts(2) = 0
        Me.m_FirstSettingOuts(3) = 0
        Me.m_FirstSettingOuts(4) = 0

        ' As with the main rows, the first-row count is one less than the packed gaps. Thirds give
        ' two first-row SRS at span/3 and 2·span/3.
        Me.m_NumberOfFirstRows = 0
        v_Count1 = 0
        For v_Count = 0 To 4
            If v_ImpSettingOut(v_Count) > 0 Then
                Me.m_FirstSettingOuts(v_Count1) = v_ImpSettingOut(v_Count)

                v_Count1 += 1
                Me.m_NumberOfFirstRows += 1

            End If
        Next v_Count

        If Me.m_NumberOfFirstRows > 0 Then
            Me.m_NumberOfFirstRows -= 1
        Else
            Me.m_NumberOfFirstRows = 0
        End If

        ' Any value other than "Tubularstrut" selects threaded rod for the struts beside braced
        ' bays.
        Dim v_AdjacentStrutType As String
        If Me.SagbarTypeAdjacentToSRS = "Tubularstrut" Then
            v_AdjacentStrutType = "ROOF_TUBULAR"
        Else
            v_AdjacentStrutType = "ROOF_THREADED"

        End If

        Dim v_Table As OdbcTable
        v_Table = New OdbcTable

        Dim v_Name1 As String
        Dim v_Name2 As String
        Dim v_Name3 As String
        Dim v_Name4 As String

        ' A row is matched by purlin standard key and strut type. Column 5 is the main strut and
        ' column 6 is the strut used in braced bays.
        v_Table.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")

        v_Table.AddSearchCriteria(1, Me.PurlinData.StandardKEY)
        v_Table.AddSearchCriteria(2, Me.m_MainStrutType)

        v_Table.Search()

        v_Name1 = "000000000000"
        v_Name2 = "000000000000"
        v_Name3 = "000000000000"

        v_Name1 = v_Table.GetAt(5)
        v_Name2 = v_Table.GetAt(6)
        v_Name3 = v_Table.GetAt(12)

        Me.m_StrutData = New ColdRolledStrut
        ' The name from column 5 fills m_StrutData, used in unbraced bays. Column 6 fills
        ' m_DBStrutData, used in braced bays and in the first row.
        RoofAntiSagBase1.GetStrutData(v_Name1, Me.m_StrutData)

        Me.m_DBStrutData = New ColdRolledStrut
        RoofAntiSagBase1.GetStrutData(v_Name2, Me.m_DBStrutData)

        ' Second lookup for the strut placed next to a braced bay, chosen by
        ' SagbarTypeAdjacentToSRS.
        v_Table.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")

        v_Table.AddSearchCriteria(1, Me.PurlinData.StandardKEY)
        v_Table.AddSearchCriteria(2, v_AdjacentStrutType)

        v_Table.Search()

        v_Name4 = v_Table.GetAt(5)

        Me.m_AdjDbStrutData = New ColdRolledStrut
        RoofAntiSagBase1.GetStrutData(v_Name4, Me.m_AdjDbStrutData)

        v_Table.SetCurrent("AstorRules.UK_SPT_CR_Accessories_DiagBrace")
        ' Heavy-duty SRS, or tiled cladding with no steel deck above slope 30, takes the heavy
        ' diagonal brace row. Everything else takes the standard row.
        If Me.m_MainStrutType = "ROOF_HDSRS" OrElse (Me.CladdingType = "TiledNoSteelDeck" AndAlso Me.RoofSlope > 30) Then
            ' The key is a fixed prefix followed by the purlin standard key, so each purlin
            ' standard has its own heavy and standard brace row.
            v_Table.SetCurrentKey("DB_Roof_Hea_" & Me.PurlinData.StandardKEY)
        Else
            v_Table.SetCurrentKey("DB_Roof_Std_" & Me.PurlinData.StandardKEY)
        End If

        Me.m_DiagonalBrace = New ASBaseLibrary.DiagonalBrace

        ' Columns 1, 2 and 11 hold section keys at this point. They are resolved into real section
        ' and class names from the sections table below.
        Me.m_DiagonalBrace.SectionName = v_Table.GetAt(1)

        Me.m_DiagonalBrace.Cleat.SectionName = v_Table.GetAt(2)

        Me.m_DiagonalBrace.OffsetZ = v_Table.GetAt(3)

        Me.m_DiagonalBrace.ShortenAtStart = v_Table.GetAt(4)
        Me.m_DiagonalBrace.ShortenAtEnd = v_Table.GetAt(5)
        Me.m_DiagonalBrace.HolesPitchX = v_Table.GetAt(6)
        Me.m_DiagonalBrace.HolesPitchY = v_Table.GetAt(7)
        Me.m_DiagonalBrace.SupportOffsetX = v_Table.GetAt(8)
        Me.m_DiagonalBrace.SupportOffsetY = v_Table.GetAt(9)
        Me.m_DiagonalBrace.BoltsDiameter = v_Table.GetAt(10)
        Me.m_DiagonalBrace.DoubleSectionName = v_Table.GetAt(11)
        Me.m_DiagonalBrace.Cleat.Offset = v_Table.GetAt(12)
        ' The cleat length is fixed at 44 and is not read from the table.
        Me.m_DiagonalBrace.Cleat.Lenght = 44

        Dim v_TableSections As OdbcTable

        v_TableSections = New OdbcTable

        v_TableSections.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Sections")

        ' The field read from the brace table is a key into the sections table. It must be used as
        ' the key before it is overwritten with the resolved section name.
        v_TableSections.SetCurrentKey(Me.m_DiagonalBrace.SectionName)
        Me.m_DiagonalBrace.SectionName = v_TableSections.GetAt(1)
        Me.m_DiagonalBrace.ClassName = v_TableSections.GetAt(2)

        v_TableSections.SetCurrentKey(Me.m_DiagonalBrace.Cleat.SectionName)
        Me.m_DiagonalBrace.Cleat.SectionName = v_TableSections.GetAt(1)
        Me.m_DiagonalBrace.Cleat.ClassName = v_TableSections.GetAt(2)

        v_TableSections.SetCurrentKey(Me.m_DiagonalBrace.DoubleSectionName)
        Me.m_DiagonalBrace.DoubleSectionName = v_TableSections.GetAt(1)
        Me.m_DiagonalBrace.DoubleClassName = v_TableSections.GetAt(2)

        Dim v_StrutType As String
        v_StrutType = Me.m_MainStrutType

        ' No main rows at all: one notional mid-span row is used. Under NoAntiSag, struts go only
        ' into braced bays.
        If Me.NumberOfRows = 0 Then
            Me.NumberOfRows = 1
            v_StrutType = "NoAntiSag"

            ' Two half-span gaps make the single notional row sit at mid-span.
            Me.m_SettingOut(0) = Me.RoofBaySpan / 2
            Me.m_SettingOut(1) = Me.RoofBaySpan / 2
            Me.m_SettingOut(2) = 0
            Me.m_SettingOut(3) = 0
            Me.m_SettingOut(4) = 0

        End If

        ' These fields are the counters the Create methods read, so they are reset before the flag
        ' and placement loops use them.
        Me.m_PurlinCount = 0
        Me.m_RowCount = 0
        v_MidY = 0

        ' Column NumberOfRows holds the "this bay is braced" flag for each bay. Columns 0 to
        ' NumberOfRows-1 record whether a brace was actually placed in that row. This must come
        ' after NumberOfRows is final, including the NoAntiSag adjustment above.
        ReDim m_IsDiagonalBrace(Me.NumberOfPurlins - 1, Me.NumberOfRows + 1)

        Dim v_PurlinLevelsArray As String() = Nothing
        v_DiagonalBraceLevels = Me.DiagonalBracePurlinLevels
        ' Entries may be empty or repeated. Only numeric entries that match a bay number set a
        ' flag.
        v_PurlinLevelsArray = v_DiagonalBraceLevels.Split(",")

        ' Using the field as the loop variable leaves m_PurlinCount at NumberOfPurlins-1 after the
        ' loop when the loop runs.
        For Me.m_PurlinCount = 0 To Me.NumberOfPurlins - 2

            m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows) = False

            For Each v_String As String In v_PurlinLevelsArray
                ' Bay m_PurlinCount is the gap between purlin m_PurlinCount and the next one, and
                ' the level list is 1-based. Empty entries from leading or trailing commas fail
                ' IsNumeric and are ignored, so the level strings built above never need trimming.
                If IsNumeric(v_String) AndAlso CInt(v_String) = (m_PurlinCount + 1) Then
                    m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows) = True
                    Exit For
                End If
            Next
        Next


        Dim v_CheckConditionForNextPurlin As Boolean = False
        Dim v_CheckConditionForPreviousPurlin As Boolean = False
        Dim v_CheckConditionForCurrentPurlin As Boolean = False
        Dim v_FirstBay As Int32 = 0

        ' The first-row pass covers only bay 0, with its own gaps and strut data.
        ' v_FirstBay makes the main loops skip bay 0.
        If Me.m_IsFirstRowDifferent = True Then

            v_FirstBay = 1

            Me.m_PurlinCount = 0
            v_MidY = 0
            ' Each first-row SRS is placed at the running sum of the first-row gaps, and all
            ' placements go into bay 0.
            For Me.m_RowCount = 0 To Me.m_NumberOfFirstRows - 1

                v_MidY = v_MidY + Me.m_FirstSettingOuts(Me.m_RowCount)

                If Me.m_FirstStrutType = "ROOF_SRS" Then
                    CreateUltraSRS(v_MidY, Me.m_DBStrutData, False, False, False)
                End If

            Next Me.m_RowCount
        End If

        ' The main pass starts at bay 1 when bay 0 was already handled by the first-row pass.
        For Me.m_PurlinCount = v_FirstBay To Me.NumberOfPurlins - 2
            v_MidY = 0
            v_CheckConditionForCurrentPurlin = m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows)
            v_CheckConditionForPreviousPurlin = False
            v_CheckConditionForNextPurlin = False

            ' The last bay, NumberOfPurlins-2, has no next bay, so its next-bay flag stays False.
            If Me.m_PurlinCount < Me.NumberOfPurlins - 2 Then
                v_CheckConditionForNextPurlin = m_IsDiagonalBrace(Me.m_PurlinCount + 1, Me.NumberOfRows)
            End If

            If Me.m_PurlinCount > 0 Then
                ' When bay 0 had its own first-row layout, bay 1 does not look back at bay 0's
                ' brace flag.
                If Me.m_PurlinCount <> 1 OrElse Me.m_IsFirstRowDifferent = False Then
                    v_CheckConditionForPreviousPurlin = m_IsDiagonalBrace(Me.m_PurlinCount - 1, Me.NumberOfRows)
                End If
            End If

            ' Rows are placed at the running sum of the main gaps, for example 3000 and 6000 for
            ' gaps of 3000 each.
            For Me.m_RowCount = 0 To Me.NumberOfRows - 1
                v_MidY = v_MidY + Me.m_SettingOut(Me.m_RowCount)

                ' Purlin-tie layout: a braced bay gets an SRS, and a bay next to a braced bay gets
                ' a rod strut. When there is an under-purlin eaves brace, bay 0 also gets a rod
                ' strut. All other bays get a plain purlin tie.
                If v_StrutType = "ROOF_PURLINTIE" Then
                    If v_CheckConditionForCurrentPurlin = True Then
                        CreateUltraSRS(v_MidY, Me.m_DBStrutData, v_CheckConditionForCurrentPurlin, v_CheckConditionForPreviousPurlin, v_CheckConditionForNextPurlin)
                    Else

                        ' Next to a braced bay, bay 1 gets the rod strut only when m_IsSRSOffset
                        ' is False for this row.
                        If (v_CheckConditionForNextPurlin = True OrElse v_CheckConditionForPreviousPurlin = True) AndAlso (m_IsSRSOffset(m_RowCount) = False OrElse Me.m_PurlinCount <> 1) Then
                            CreateUltraRodStrut(v_MidY, Me.m_AdjDbStrutData, v_AdjacentStrutType, False)

                        ElseIf Me.m_PurlinCount = 0 AndAlso IsEavesBeam = True AndAlso EavesBraceType = "UnderPurlin" Then
                            CreateUltraRodStrut(v_MidY, Me.m_AdjDbStrutData, v_AdjacentStrutType, False)
                        Else
                            CreateUltraPurlinTie(v_MidY, Me.m_StrutData)
                        End If
                    End If

                ElseIf v_StrutType = "ROOF_SRS" Then

                    ' Steep tiled roofs without a steel deck use the heavy strut in braced bays.
                    If Me.CladdingType = "TiledNoSteelDeck" AndAlso Me.RoofSlope > 30 Then

                        If v_CheckConditionForCurrentPurlin = True Then
                            CreateUltraRoofHDSStrut(v_MidY, Me.m_DBStrutData)
                        Else
                            CreateUltraSRS(v_MidY, Me.m_StrutData, False, False, False)
                        End If

                    Else
                        CreateUltraSRS(v_MidY, Me.m_StrutData, False, False, False)
                    End If

                ElseIf v_StrutType = "ROOF_HDSRS" Then

                    ' Heavy-duty SRS uses the main strut data in every bay, braced or not.
                    CreateUltraRoofHDSStrut(v_MidY, Me.m_StrutData)
                ElseIf v_StrutType = "NoAntiSag" Then
                    ' Only braced bays get an SRS here. Unbraced bays receive nothing in the rows.
                    If v_CheckConditionForCurrentPurlin Then
                        CreateUltraSRS(v_MidY, Me.m_DBStrutData, v_CheckConditionForCurrentPurlin, v_CheckConditionForPreviousPurlin, v_CheckConditionForNextPurlin)
                    End If
                End If

            Next Me.m_RowCount
        Next Me.m_PurlinCount

        ' Publishes the chosen strut type to the property once all struts are placed.
        Me.MainStrutType = Me.m_MainStrutType

        v_MidY = 0

        Dim v_IsDiagonalBraceApplied As Boolean = False

        Dim v_IsRowAvailable As Boolean = False

        ' These are the setting outs and create diagonal braces for first row
        If Me.m_IsFirstRowDifferent = True Then

            Me.m_PurlinCount = 0
            ' Stays False when there are no first rows, so no message is shown for an empty bay 0.
            v_IsRowAvailable = False

            For Me.m_RowCount = 0 To Me.m_NumberOfFirstRows - 1
                v_IsRowAvailable = True

                v_MidY = v_MidY + Me.m_FirstSettingOuts(Me.m_RowCount)

                If m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows) Then
                    ' The third argument is the gap after this row. Because rows are one fewer
                    ' than the packed gaps, index m_RowCount+1 is always filled. The returned
                    ' value records whether a brace was actually placed.
                    m_IsDiagonalBrace(Me.m_PurlinCount, Me.m_RowCount) = Me.CreateUltraDiagonalBrace(Me.m_FirstSettingOuts(Me.m_RowCount), v_MidY, Me.m_FirstSettingOuts(Me.m_RowCount + 1))

                    ' Any one row that takes a brace marks the bay as done for the message check
                    ' below.
                    If m_IsDiagonalBrace(Me.m_PurlinCount, Me.m_RowCount) Then
                        v_IsDiagonalBraceApplied = True
                    End If
                End If

            Next Me.m_RowCount

            ' The bay was flagged but no row could take a brace. The message is formatted with the
            ' 1-based bay number and the minimum and maximum brace angles.
            If m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows) AndAlso v_IsDiagonalBraceApplied = False Then
                If v_IsRowAvailable = True Then
                    MsgBox(String.Format(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83597) & " " & ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83599) & " " & ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83596), Me.m_PurlinCount + 1, Me.MinAngleOfDiagonalBrace, Me.MaxAngleOfDiagonalBrace), MsgBoxStyle.Information, Me.ApplicationTitle)
                End If
            End If
            v_MidY = 0
        End If

        ' v_MidY restarts at 0 for each bay, either from the first-row pass or from the reset at
        ' the end of the previous bay.
        For Me.m_PurlinCount = v_FirstBay To Me.NumberOfPurlins - 2

            v_IsDiagonalBraceApplied = False
            v_IsRowAvailable = False

            ' For a flagged bay each row attempts a brace. The row's own flag records the result,
            ' and the bay flag in column NumberOfRows stays as it was.
            For Me.m_RowCount = 0 To Me.NumberOfRows - 1
                v_IsRowAvailable = True

                v_MidY = v_MidY + Me.m_SettingOut(Me.m_RowCount)

                If m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows) Then
                    ' Same rule as the first-row pass, using the main row gaps.
                    m_IsDiagonalBrace(Me.m_PurlinCount, Me.m_RowCount) = Me.CreateUltraDiagonalBrace(Me.m_SettingOut(Me.m_RowCount), v_MidY, Me.m_SettingOut(Me.m_RowCount + 1))


                    If m_IsDiagonalBrace(Me.m_PurlinCount, Me.m_RowCount) Then
                        v_IsDiagonalBraceApplied = True
                    End If
                End If

            Next Me.m_RowCount

            ' The message is shown only when the bay was flagged, it had rows to try, and none of
            ' them took a brace.
            If m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows) AndAlso v_IsDiagonalBraceApplied = False Then
                If v_IsRowAvailable = True Then
                    MsgBox(String.Format(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83597) & " " & ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83599) & " " & ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83596), Me.m_PurlinCount + 1, Me.MinAngleOfDiagonalBrace, Me.MaxAngleOfDiagonalBrace), MsgBoxStyle.Information, Me.ApplicationTitle)
                End If
            End If
            ' Row positions restart from zero for every bay.
            v_MidY = 0
        Next Me.m_PurlinCount

        v_MidY = 0

        ' The flag is reused below as the argument for the eaves braces, so the result of the last
        ' diagonal brace bay must not carry over.
        v_IsDiagonalBraceApplied = False


        Dim v_EavesBraceKey As String

        ' The brace key starts as the brace type and gets a suffix only for the Standard type.
        v_EavesBraceKey = Me.EavesBraceType
        ' Cold-rolled eaves beam: the brace key gets _2 for heavy-duty SRS and _1 otherwise. A
        ' non-Standard type uses DroppedEavesTie and passes True as the fourth argument.
        If Me.IsEavesBeam = True AndAlso Me.IsBottomEavesHotRolled = False Then

            If Me.EavesBraceType = "Standard" Then
                If Me.m_MainStrutType = "ROOF_HDSRS" Then
                    v_EavesBraceKey &= "_2"
                Else
                    v_EavesBraceKey &= "_1"
                End If
            Else
                v_EavesBraceKey = "DroppedEavesTie"
                ' The fourth argument of CreateUltraEavesBrace is True only for a non-Standard
                ' brace on a cold-rolled eaves beam.
                v_IsDiagonalBraceApplied = True
            End If

            GetEavesBraceData(m_EavesBrace, v_EavesBraceKey)

            ' The loop count is the packed eaves gap count less one. Gaps of 3000, 3000, 3000 give
            ' two braces, at 3000 and 6000.
            For Me.m_RowCount = 0 To v_EavesBraceSettingOutsCount - 1

                v_MidY = v_MidY + Me.m_EavesBraceSettingOuts(Me.m_RowCount)

                CreateUltraEavesBrace(v_MidY, m_EavesBrace, False, v_IsDiagonalBraceApplied, False)

            Next Me.m_RowCount
        End If


        v_MidY = 0

        ' The two eaves blocks never both run, because one needs IsBottomEavesHotRolled False and
        ' the other True.
        v_EavesBraceKey = Me.EavesBraceType
        ' Hot-rolled bottom eaves: the same key rule applies, with True passed as the fifth
        ' argument instead.
        If Me.IsBottomEavesHotRolled = True Then
            If Me.EavesBraceType = "Standard" Then
                If Me.m_MainStrutType = "ROOF_HDSRS" Then
                    v_EavesBraceKey &= "_2"
                Else
                    v_EavesBraceKey &= "_1"
                End If
            Else
                v_EavesBraceKey = "DroppedEavesTie"

            End If

            GetEavesBraceData(m_EavesBrace, v_EavesBraceKey)

            For Me.m_RowCount = 0 To v_EavesBraceSettingOutsCount - 1

                v_MidY = v_MidY + Me.m_EavesBraceSettingOuts(Me.m_RowCount)

                CreateUltraEavesBrace(v_MidY, m_EavesBrace, False, False, True)

            Next Me.m_RowCount
        End If

        v_MidY = 0

        v_EavesBraceKey = Me.EavesBraceTopType
        If Me.IsRidgeEavesBeam = True Then

            ' A standard or cold-rolled ridge gets eaves braces at the upper gaps. A hot-rolled
            ' ridge of any other type gets threaded rod struts instead.
            If Me.EavesBraceTopType = "Standard" OrElse Not Me.IsRidgeHotRolled Then
                If Me.m_MainStrutType = "ROOF_HDSRS" Then
                    v_EavesBraceKey &= "_2"
                Else
                    v_EavesBraceKey &= "_1"
                End If

                GetEavesBraceData(m_RidgeEaves, v_EavesBraceKey)

                ' Ridge-side braces are placed at the running sums of the packed upper gaps, which
                ' come from the upper cleats or from the eaves or row gaps.
                For Me.m_RowCount = 0 To v_SettingOutUpperCounter - 1

                    v_MidY = v_MidY + Me.m_SettingOutUpper(Me.m_RowCount)

                    ' The fifth argument passes IsRidgeHotRolled, so a Standard brace on a
                    ' hot-rolled ridge is also flagged as hot-rolled.
                    CreateUltraEavesBrace(v_MidY, m_RidgeEaves, True, False, Me.IsRidgeHotRolled)

                Next Me.m_RowCount
            Else

                ' The hot-rolled ridge always uses threaded rod, whatever SagbarTypeAdjacentToSRS
                ' chose earlier.
                v_AdjacentStrutType = "ROOF_THREADED"

                v_Table.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")

                v_Table.AddSearchCriteria(1, Me.PurlinData.StandardKEY)
                v_Table.AddSearchCriteria(2, v_AdjacentStrutType)

                v_Table.Search()

                Dim v_Name As String

                v_Name = v_Table.GetAt(5)

                ' Replaces the adjacent strut data chosen earlier with the threaded-rod data.
                Me.m_AdjDbStrutData = New ColdRolledStrut
                RoofAntiSagBase1.GetStrutData(v_Name, Me.m_AdjDbStrutData)

                For Me.m_RowCount = 0 To v_SettingOutUpperCounter - 1

                    v_MidY = v_MidY + Me.m_SettingOutUpper(Me.m_RowCount)

                    ' m_PurlinCount still holds the value left by the last bay loop,
                    ' NumberOfPurlins-1 when that loop ran. CreateUltraRodStrut therefore starts
                    ' each rod on the last purlin and ends it on the ridge beam, and m_RowCount
                    ' gives each rod its own role name.
                    CreateUltraRodStrut(v_MidY, Me.m_AdjDbStrutData, v_AdjacentStrutType, True)

                Next Me.m_RowCount

            End If

        End If


        ' Rebuild the level list from the bay flags. The result is ascending, 1-based and
        ' comma-terminated, and it holds only bays 1 to NumberOfPurlins-1.
        v_DiagonalBraceLevels = ""
        For Me.m_PurlinCount = 0 To Me.NumberOfPurlins - 2
            If m_IsDiagonalBrace(Me.m_PurlinCount, Me.NumberOfRows) Then
                v_DiagonalBraceLevels &= (Me.m_PurlinCount + 1).ToString() & ","
            End If
        Next

        ' The list written back comes from the bay flags, which hold every bay flagged for
        ' bracing, whether or not a brace was actually placed in it.
        Me.DiagonalBracePurlinLevels = v_DiagonalBraceLevels

    End Sub

End Class
