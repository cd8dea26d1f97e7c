' Builds one eaves or ridge brace assembly at a given setting-out distance: a tie member from the
' eaves (or ridge) beam up to the end purlin, with its bottom and top cleats, an optional
' stiffener cleat, an optional dropped-strut cleat, and the bolts, holes and weld that join them.
' The single method first checks the row setting-outs to decide whether a strut lies at this
' position. It then builds a local coordinate system on the beam, places the bottom connection,
' and intersects a line along the system Y axis with the purlin to find the top point. Every
' created object goes into ResultObjects, under roles named from m_PurlinCount and m_RowCount, and
' a row cleat from m_FirstRowCleats or m_LastRowCleats is bolted in when one lies near the brace.
Imports System.Math
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "Eaves Brace Creation"

    ''' <summary>
    ''' Creates the brace at distance SettingOut along the system X axis. IsRidge switches to the
    ''' top row: RidgeEavesBeam, the last purlin, the upper cleat list and mirrored directions.
    ''' IsDropped adds a strut cleat under the first purlin. IsHotRolled snaps the origin onto the
    ''' beam web and forces the fresh-bottom-cleat path. The method throws CancelRuleException when
    ''' the purlin line misses the purlin, or when a cold-formed beam has an existing cleat but no
    ''' web bolt.
    ''' </summary>
    Private Sub CreateUltraEavesBrace(ByVal SettingOut As Double, ByRef eBrace As EavesBrace, _
                                 Optional ByVal IsRidge As Boolean = False, Optional ByVal IsDropped As Boolean = False, _
                                 Optional ByVal IsHotRolled As Boolean = False)

        ' Cleared later unless the brace is a dropped, non-ridge one; only then is the strut cleat
        ' (bC) and its bolt group built.
        Dim CreateCleats As Boolean = True
        ' Set only for a dropped brace whose strut type is neither ROOF_SRS nor ROOF_HDSRS and is
        ' not diagonal. When set, the strut cleat gets a single column of bolts plus one separate
        ' hole.
        Dim IsThereSRS As Boolean = False
        ' When set, the extra hole in the purlin is skipped. A dropped brace always sets it, a
        ' ridge brace never does, and a plain eaves brace sets it only when its position matches a
        ' setting-out.
        Dim IsThereSRSOverPurlin As Boolean = False
        Dim i As Integer
        ' Running sum of the first three setting-outs. Only one branch below runs per call, so it
        ' never carries over between branches.
        Dim CleatGap As Double = 0

        'Set isThereSRS boolean
        If Not IsRidge Then
            'if it is a dropped strut....
            If IsDropped Then
                IsThereSRSOverPurlin = True
                If m_IsFirstRowDifferent Then
                    'For SRS
                    If m_FirstStrutType <> "ROOF_SRS" AndAlso m_FirstStrutType <> "ROOF_HDSRS" AndAlso Not m_IsDiagonalBrace(0, m_NumberOfRows) Then
                        ' Worked case: setting-outs 600, 600, 600 give running sums 600, 1200,
                        ' 1800. With TieOffset 20 the tolerance is 40, so SettingOut 1210 matches
                        ' the second sum (|1200 - 1210| = 10) and the loop stops.
                        For i = 0 To 2
                            CleatGap += m_FirstSettingOuts(i)
                            If Abs(CleatGap - SettingOut) < eBrace.TieOffset * 2 Then
                                IsThereSRS = True
                                Exit For
                            End If
                        Next
                    End If
                Else
                    'For SRS
                    If m_MainStrutType <> "ROOF_SRS" AndAlso m_MainStrutType <> "ROOF_HDSRS" AndAlso Not m_IsDiagonalBrace(0, m_NumberOfRows) Then
                        ' Same matching as above, but against the main-row setting-outs
                        ' m_SettingOut when the first row is not different.
                        For i = 0 To 2
                            CleatGap += m_SettingOut(i)
                            If Abs(CleatGap - SettingOut) < eBrace.TieOffset * 2 Then
                                IsThereSRS = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                ' For a non-dropped eaves brace, a match means a strut lands on the purlin at this
                ' position, so the purlin needs no separate hole later.
                If m_IsFirstRowDifferent Then
                    For i = 0 To 2
                        CleatGap += m_FirstSettingOuts(i)
                        If Abs(CleatGap - SettingOut) < eBrace.TieOffset * 2 Then
                            IsThereSRSOverPurlin = True
                            Exit For
                        End If
                    Next
                Else
                    For i = 0 To 2
                        CleatGap += m_SettingOut(i)
                        If Abs(CleatGap - SettingOut) < eBrace.TieOffset * 2 Then
                            IsThereSRSOverPurlin = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Dropped-strut cleats exist only below the eaves row. A ridge brace or a non-dropped
        ' brace never builds them, whatever the SRS flags say.
        If IsRidge OrElse Not IsDropped Then
            CreateCleats = False
        End If

        Dim PurlinCleat As StraightBeam = Nothing
        'Link the purlin to be browsed acording the top or bottom row
        Dim OriginalEavesBeam As StraightBeam
        ' Picks the beam the brace bears on and any existing cleat already placed for this row
        ' index. PurlinCleat stays Nothing when the matching cleat list is empty.
        If IsRidge Then
            OriginalEavesBeam = RidgeEavesBeam
            If NumberOfUpperEbCleats > 0 Then
                PurlinCleat = UpperEavesBraceCleats(m_RowCount)
            End If
        Else
            OriginalEavesBeam = EavesBeam
            If NumberOfLowerEbCleats > 0 Then
                PurlinCleat = LowerEavesBraceCleats(m_RowCount)
            End If
        End If

        Dim HasBsCleat As Boolean = False
        Dim IsCleatReversed As Boolean = False
        'find alignment
        Dim CSBSStart As New CS3d
        ' Holds the eaves beam start orientation only for the parallel test below. After that it
        ' is reused as a scratch system for bolts and beams.
        CSBSStart.setFrom(OriginalEavesBeam.getSysCSStart)

        If Not PurlinCleat Is Nothing Then
            HasBsCleat = True
            ' An existing cleat whose X axis is not parallel to the beam's counts as reversed. It
            ' is then reused as the bottom cleat instead of as the end cleat.
            If Not PurlinCleat.getSysCSStart.XAxis.IsParallelWith(CSBSStart.XAxis) Then
                IsCleatReversed = True
            End If
        End If

        Dim CSBS As New CS3d
        ' CSBS is the system CS moved SettingOut along X. It defines the brace station and later
        ' serves as the frame for matching row cleats by their local x.
        CSBS.setFrom(SystemCS)

        Dim tmpVctr As New Vector3d, tmpPnt As New Point3d

        'Translate the coordinate system along x by offset value
        tmpVctr.Create(SettingOut, 0, 0)
        CSBS.TranslateCS(tmpVctr)

        'Make the  X-axis of the CS perpendicular to eaves beam
        Dim tmpPlane As New Plane
        ' CSbs_m starts with the eaves beam's orientation and then gets its origin and its X and Y
        ' axes taken from the station. Each axis is projected onto the plane normal to the beam's
        ' Z axis, so the frame follows the beam's slope.
        Dim CSbs_m As New CS3d
        CSbs_m.setFrom(OriginalEavesBeam.getSysCSStart)
        tmpPnt.setFrom(CSBS.Origin)
        CSbs_m.Origin = tmpPnt
        tmpVctr.setFrom(CSBS.XAxis)

        tmpPlane.CreateFromPointAndNormal(CSBS.Origin, CSbs_m.ZAxis)

        tmpVctr.Project(tmpPlane)
        tmpVctr.Normalize()
        CSbs_m.XAxis = tmpVctr

        'Make the Y-axis of the CS perpendicular to eaves beam
        tmpVctr.setFrom(CSBS.YAxis)
        tmpVctr.Project(tmpPlane)
        tmpVctr.Normalize()
        CSbs_m.YAxis = tmpVctr

        'Make the Z-axis of the CS perpendicular to eaves beam
        CSbs_m.ZAxis = CSbs_m.XAxis.CrossProduct(CSbs_m.YAxis)

        ' Takes the beam's bottom-right reference line and cuts it with the station plane (normal
        ' to CSBS X). This gives the point on the beam at the brace position, which becomes the
        ' origin.
        OriginalEavesBeam.getRefAxisWCS(eProfRefAxis.BOTTOM_RIGHT, tmpPnt, tmpVctr)

        tmpPlane.CreateFromPointAndNormal(CSBS.Origin, CSBS.XAxis)
        tmpPnt.orthoProject(tmpPlane)
        CSbs_m.Origin = tmpPnt

        ' For a hot-rolled beam, a ray starts far out on local Y at half the profile height H and
        ' is cast back along -Y into the beam. The hit point becomes the origin, so the connection
        ' sits on the web face rather than on the reference line.
        If IsHotRolled Then
            'Set the coordinate system to the appropriate web section
            If IsRidge Then
                ' A ridge brace faces the other way, so the frame is turned half a turn about Z.
                ' The non-hot-rolled ridge case below does the same.
                CSbs_m.RotateCSAroundZ(Math.PI)
            End If
            tmpPnt.Create(0, 9999, OriginalEavesBeam.getProfType.getGeometricalData(eProfCommonData.H) / 2)
            tmpPnt.TransformBy(CSbs_m.Matrix3d)

            tmpVctr.setFrom(CSbs_m.YAxis)
            tmpVctr.Multiply(-1)

            Dim TmpAx As New Axis(tmpVctr, tmpPnt)
            TmpAx.IntersectWithBeam(OriginalEavesBeam, tmpPnt, eBodyContext.kNormal, True, False)
            CSbs_m.Origin = tmpPnt
            ' Hot-rolled beams always take the existing-cleat path with IsCleatReversed cleared, so
            ' a fresh bottom cleat is always built for them.
            HasBsCleat = True
            IsCleatReversed = False
        ElseIf IsRidge Then
            CSbs_m.RotateCSAroundZ(Math.PI)
        End If

        'Create a cleat for Eaves Brace 
        Dim ptSBS As New Point3d, ptSBE As New Point3d
        ' Role used only by a stiffener cleat. The bottom cleat gets a separate role below, and
        ' the counters in the name keep each purlin/row pair distinct.
        m_EavesBraceCleatRole = ConstructRole(EavesBraceEndCleatModelRoleName & "#66" & m_PurlinCount & m_RowCount, eClassType.Beam, False)
        EnableBeamAttributes(m_EavesBraceCleatRole)
        Dim eBraceEndCleatBeam As StraightBeam = Nothing

        Dim wAstObjArr As AstObjectsArr = ThisJoint.CreateObjectsArray
        Dim bltWeb As Bolt
        ' Offset from the beam web to the brace. Its default comes from eBrace, and the stiffener,
        ' no-stiffener and reversed-cleat branches below overwrite it; it then sets both the
        ' bottom cleat offset and the brace bottom point.
        Dim WebThickness As Double = eBrace.EavesBeamThickness
        Dim StiffBoltRole As Role = m_EavesStiffBoltsRole

        ' Existing-cleat path: the purlin cleat becomes the end cleat unless it is reversed, and
        ' the web bolt already on it is looked up and reused.
        If HasBsCleat Then
            If Not IsCleatReversed Then
                eBraceEndCleatBeam = PurlinCleat
            End If

            'Add the bolt, on the web
            bltWeb = GetCleatWebBolt(PurlinCleat, OriginalEavesBeam)
            ' With no web bolt found, only a hot-rolled beam can proceed. It gets a new two-bolt
            ' group at FlangeHolePitch, turned into the web and connected to the beam alone; any
            ' other beam shows message 83600 and cancels the rule.
            If bltWeb Is Nothing Then
                If IsHotRolled Then
                    'create bolt coordinate system
                    CSBSStart.setFrom(CSbs_m)
                    CSBSStart.RotateCSAroundX(Math.PI / 2)

                    bltWeb = ThisJoint.CreateBoltInfinitMid(StiffBoltRole, BoltGrade, BoltType, 0, eBrace.FlangeHolePitch, 1, 2, eBrace.WebBoltsDiameter, CSBSStart)
                    bltWeb.AssemblyLocation = eAssembleLocation.None_Assembly_Location
                    bltWeb.BoltSet = BoltAssembly
                    bltWeb.SetHoleTolerance(2, True)

                    'attach bolts to BS and bs
                    wAstObjArr.Add(OriginalEavesBeam)
                    bltWeb.Connect(wAstObjArr, eAssembleLocation.None_Assembly_Location)
                    ' A fresh array is taken so that the eaves beam added for this bolt is not
                    ' carried into later connections.
                    wAstObjArr = ThisJoint.CreateObjectsArray

                    ResultObjects.Add(bltWeb)
                Else
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, ApplicationTitle)
                    Throw New CancelRuleException
                End If
            End If
        Else

            Dim webBoltType As String = Me.BoltType

            ' Countersunk option: the beam goes into the connection array first. A stiffener cleat
            ' is added when EavesBraceSiffener is set; the web bolts below are then of type CSK
            ' and get their own role.
            If EavesBraceCSKBolt Then

                wAstObjArr = ThisJoint.CreateObjectsArray
                wAstObjArr.Add(OriginalEavesBeam)

                'Create an Eaves Brace End Cleat
                If EavesBraceSiffener Then
                    'calculate cleat start point coordinates
                    ptSBS.setFrom(CSbs_m.Origin)
                    ' The stiffener runs along the station X axis, centred StiffenerBottomGap up Z
                    ' and WebBendDistance along Y. Its ends sit StiffenerLength/2 either side, so
                    ' a length of 200 gives ends at ±100.
                    ptSBE.setFrom(CSbs_m.Origin)

                    tmpVctr.setFrom(CSbs_m.ZAxis)
                    tmpVctr.Normalize()
                    tmpVctr.Multiply(eBrace.StiffenerBottomGap)
                    ptSBS.Add(tmpVctr)
                    ptSBE.Add(tmpVctr)

                    tmpVctr.setFrom(CSbs_m.YAxis)
                    tmpVctr.Normalize()
                    tmpVctr.Multiply(eBrace.WebBendDistance)
                    ptSBS.Add(tmpVctr)
                    ptSBE.Add(tmpVctr)

                    tmpVctr.setFrom(CSBS.XAxis)
                    tmpVctr.Normalize()
                    tmpVctr.Multiply(eBrace.StiffenerLength / 2)
                    ptSBS.Add(tmpVctr)
                    tmpVctr.Multiply(-1)
                    ptSBE.Add(tmpVctr)

                    ' The endpoints are swapped for a ridge brace so that the profile faces the
                    ' opposite way, matching the half-turned frame.
                    If IsRidge Then
                        eBraceEndCleatBeam = ThisJoint.CreateStraightBeam(eBrace.StiffenerClassName, eBrace.StiffenerSectionName, m_EavesBraceCleatRole, ptSBE, ptSBS, CSbs_m)
                    Else
                        eBraceEndCleatBeam = ThisJoint.CreateStraightBeam(eBrace.StiffenerClassName, eBrace.StiffenerSectionName, m_EavesBraceCleatRole, ptSBS, ptSBE, CSbs_m)
                    End If

                    'Set the Ref Axis
                    eBraceEndCleatBeam.refAxis = eProfRefAxis.BOTTOM_RIGHT

                    eBraceEndCleatBeam.Material = EavesBraceEndCleatMaterial
                    eBraceEndCleatBeam.Coating = EavesBraceEndCleatCoating
                    eBraceEndCleatBeam.Denotation = EavesBraceEndCleatName
                    eBraceEndCleatBeam.Note = EavesBraceEndCleatOthers
                    If EavesBraceEndCleatCommodity <> "" Then
                        eBraceEndCleatBeam.ItemNumber = EavesBraceEndCleatCommodity
                    End If
                    ResultObjects.Add(eBraceEndCleatBeam)

                    wAstObjArr.Add(eBraceEndCleatBeam)

                    'CSK bolt
                    WebThickness = eBraceEndCleatBeam.getProfType.getGeometricalData(eProfCommonData.TWb)
                    'Make sure there will be enough washer space
                    WebThickness += eBrace.WebBendDistance

                    'Create a horizontal bolt coordinate system
                    CSBSStart.setFrom(CSbs_m)
                    tmpVctr.Create(0, eBrace.EavesBeamGaugeLine3, 0)
                    CSBSStart.TranslateCS(tmpVctr)

                    Dim bltFlange As Bolt = ThisJoint.CreateBoltInfinitMid(m_EavesBoltsRole, Me.BoltGrade, Me.BoltType, 0, 0, 1, 1, eBrace.FlangeBoltsDiameter, CSBSStart)
                    bltFlange.AssemblyLocation = eAssembleLocation.None_Assembly_Location
                    bltFlange.BoltSet = Me.BoltAssembly
                    bltFlange.SetHoleTolerance(2, True)
                    bltFlange.Connect(wAstObjArr, eAssembleLocation.None_Assembly_Location)
                    ResultObjects.Add(bltFlange)

                Else
                    ' Without a stiffener a fixed offset of 5 is used in place of the cleat web
                    ' thickness.
                    WebThickness = 5
                End If

                webBoltType = "CSK"

                'Coordinate system for the web bolt
                StiffBoltRole = ConstructRole(BoltRoleName & "#115", eClassType.MinorBolt, False)
                EnableBoltAttributes(StiffBoltRole)

            Else
                'Create an array
                wAstObjArr = ThisJoint.CreateObjectsArray

                'Add web to the cleat array
                wAstObjArr.Add(OriginalEavesBeam)
            End If
            'Create a horizontal bolt coordinate system
            CSBSStart.setFrom(CSbs_m)
            ' The web bolt group sits at GaugeLine1 + GaugeLine2/2 up the web; for example 40 +
            ' 60/2 = 70. It is then turned about X so that the bolts pass through the web.
            tmpVctr.Create(0, 0, eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
            CSBSStart.TranslateCS(tmpVctr)
            CSBSStart.RotateCSAroundX(Math.PI / 2)

            ' Two bolts at pitch GaugeLine2. The bolt is not connected here: the connection
            ' happens only after the bottom cleat exists, in the non-reversed branch below.
            bltWeb = ThisJoint.CreateBoltInfinitMid(StiffBoltRole, BoltGrade, webBoltType, 0, eBrace.EavesBeamGaugeLine2, 1, 2, eBrace.WebBoltsDiameter, CSBSStart)
            bltWeb.AssemblyLocation = eAssembleLocation.None_Assembly_Location
            bltWeb.BoltSet = BoltAssembly
            bltWeb.SetHoleTolerance(2, True)
            ResultObjects.Add(bltWeb)
        End If

        'Create Bottom Cleat
        m_EavesBraceCleatRole = ConstructRole(EavesBraceEndCleatModelRoleName & "#76" & m_PurlinCount & m_RowCount, eClassType.Beam, False)
        EnableBeamAttributes(m_EavesBraceCleatRole)
        'Set Bottom Cleat Beam
        Dim BottomCleat As StraightBeam
        ' A reversed existing cleat serves as the bottom cleat. The brace offset then becomes a
        ' fixed 6, or WebBendDistance + 6 when countersunk bolts are used.
        If IsCleatReversed Then
            BottomCleat = PurlinCleat
            If EavesBraceCSKBolt Then
                WebThickness = eBrace.WebBendDistance + 6
            Else
                WebThickness = 6
            End If
        Else

            CSBSStart.setFrom(CSbs_m)

            ' For hot-rolled beams the origin already lies on the web, so the gauge-line lift is
            ' skipped.
            If Not IsHotRolled Then
                tmpVctr.Create(0, 0, eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
                CSBSStart.TranslateCS(tmpVctr)
            End If

            ' The two turns about X add up to three quarters of a turn. The next step then pushes
            ' the origin WebThickness along the turned Z, off the web face.
            CSBSStart.RotateCSAroundX(Math.PI / 2)

            CSBSStart.RotateCSAroundX(Math.PI)

            'Set the Y-offset to match the web of the beam
            tmpVctr.setFrom(CSBSStart.ZAxis)
            tmpVctr.Normalize()
            tmpVctr.Multiply(WebThickness)
            tmpPnt.setFrom(CSBSStart.Origin)
            tmpPnt.Add(tmpVctr)
            CSBSStart.Origin = tmpPnt

            'calculate cleat start point coordinates
            ptSBS.setFrom(CSBSStart.Origin)
            ptSBE.setFrom(CSBSStart.Origin)

            tmpVctr.setFrom(CSbs_m.ZAxis)
            tmpVctr.Normalize()
            ' The bottom cleat is BottomCleatLength long and centred on the bolt line along CSbs_m
            ' Z. It is pushed along X by SetoutDistance + BottomCleatThickness: forward for a
            ' ridge brace, backward otherwise, with the endpoints swapped to match.
            tmpVctr.Multiply(eBrace.BottomCleatLength / 2)
            ptSBS.Add(tmpVctr)
            tmpVctr.Multiply(-1)
            ptSBE.Add(tmpVctr)

            tmpVctr.setFrom(CSbs_m.XAxis)
            tmpVctr.Normalize()
            If IsRidge Then
                tmpVctr.Multiply(1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                ptSBS.Add(tmpVctr)
                ptSBE.Add(tmpVctr)
                BottomCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, ptSBE, ptSBS, CSBSStart)
            Else
                tmpVctr.Multiply(-1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                ptSBS.Add(tmpVctr)
                ptSBE.Add(tmpVctr)
                BottomCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, ptSBS, ptSBE, CSBSStart)
            End If


            'Set the Ref Axis
            BottomCleat.refAxis = eProfRefAxis.BOTTOM_RIGHT
            BottomCleat.Material = EavesBraceEndCleatMaterial
            BottomCleat.Coating = EavesBraceEndCleatCoating
            BottomCleat.Denotation = EavesBraceEndCleatName
            BottomCleat.Note = EavesBraceEndCleatOthers
            If EavesBraceEndCleatCommodity <> "" Then
                BottomCleat.ItemNumber = EavesBraceEndCleatCommodity
            End If
            ResultObjects.Add(BottomCleat)
            wAstObjArr.Add(BottomCleat)

            ' The web bolt now joins the beam, any stiffener and the new bottom cleat, all
            ' collected in wAstObjArr.
            bltWeb.Connect(wAstObjArr, eAssembleLocation.None_Assembly_Location)

            ' Replaces the beam hole with a sunken one. For a bolt diameter of 12 this gives a
            ' head diameter of 24 and a sunk depth of (12 - 2)/2 = 5.
            If EavesBraceCSKBolt AndAlso Not IsRidgeHotRolled Then
                Dim HoleDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                HoleDef.HoleType = eHoleType.SunkenHole
                HoleDef.HoleTolerance = 2
                HoleDef.HoleHeadDiameter = eBrace.WebBoltsDiameter * 2
                HoleDef.HoleSunkDepth = (eBrace.WebBoltsDiameter - 2) / 2
                HoleDef.HoleAlpha_e = 90
                bltWeb.ChangeHole(OriginalEavesBeam, HoleDef)
            End If

        End If

        'Create Eaves Brace Bolts cs
        CSBSStart.setFrom(CSbs_m)
        ' Brace bottom point: at the web gauge midpoint, then BottomPointOffset + WebThickness out
        ' along local Y, so it follows whichever thickness the branches above chose.
        tmpVctr.Create(0, 0, eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
        CSBSStart.TranslateCS(tmpVctr)
        tmpVctr.Create(0, eBrace.BottomPointOffset + WebThickness, 0)
        CSBSStart.TranslateCS(tmpVctr)

        'Create the middle point of the bottom facebolt
        ptSBS.setFrom(CSBSStart.Origin)
        tmpVctr.setFrom(CSbs_m.XAxis)
        tmpVctr.Normalize()
        ' The brace is set back SetoutDistance + TopCleatThickness along -X, or along +X for a
        ' ridge brace, so that it sits beside the cleats.
        tmpVctr.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)
        If IsRidge Then
            tmpVctr.Multiply(-1)
        End If
        ptSBS.Add(tmpVctr)

        'Create a line from eaves beam bottom edge to SRS tcf
        Dim cleatLine As New Axis
        ' The purlin line runs along the system Y axis from far outside the purlin. Its start and
        ' direction flip for dropped and ridge braces, and its height is GaugeLine1 or GaugeLine1
        ' + GaugeLine2 depending on CladdingFixing.
        cleatLine.Direction.setFrom(Me.SystemCS.YAxis)

        If IsDropped Then
            tmpPnt.Create(SettingOut, 999999, PurlinData.GaugeLine1)
            cleatLine.Direction.Multiply(-1)
        ElseIf IsRidge Then
            cleatLine.Direction.Multiply(-1)
            ' For a ridge brace HookBolts takes the upper gauge line, while for an eaves brace
            ' HookBolts takes the lower one; the two rows are mirrored.
            If CladdingFixing = "HookBolts" Then
                tmpPnt.Create(SettingOut, 999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2)
            Else
                tmpPnt.Create(SettingOut, 999999, PurlinData.GaugeLine1)
            End If
        Else
            If CladdingFixing = "HookBolts" Then
                tmpPnt.Create(SettingOut, -999999, PurlinData.GaugeLine1)
            Else
                tmpPnt.Create(SettingOut, -999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2)
            End If

        End If

        tmpPnt.TransformBy(Me.SystemCS.Matrix3d)
        cleatLine.Origin.setFrom(tmpPnt)

        Dim purlinFound As Boolean = False

        Dim pntCleat As New Point3d
        Dim pntOrigin As New Point3d
        If IsRidge Then
            ' The ridge brace meets the last purlin and every other brace meets the first one.
            ' pntOrigin keeps the raw hit point for the strut cleat and its bolts.
            purlinFound = cleatLine.IntersectWithBeam(Purlins(Me.Purlins.Count - 1), pntCleat, eBodyContext.kNormal, True, False)
        Else
            purlinFound = cleatLine.IntersectWithBeam(Purlins(0), pntCleat, eBodyContext.kNormal, True, False)
        End If
        pntOrigin.setFrom(pntCleat)

        'PNT Origin is used to display the identifier
        If IsDropped Then
            'Translate cleat line to top chord edge
            tmpVctr.setFrom(SystemCS.ZAxis)
            tmpVctr.Normalize()
            tmpVctr.Multiply((PurlinData.GaugeLine1 + UnderPurlinCleatGap + eBrace.TopCleatLength / 2) * -1)
            pntCleat.Add(tmpVctr)
        End If

        'Check if the bar line hits the purlin or the intersectionpoint 
        'has obtained the right coordinates
        If purlinFound = False Then
            ' A miss leaves pntCleat meaningless, so the whole rule stops here, before any top
            ' geometry is built from it.
            Throw New CancelRuleException
        End If

        'Get the top point of the eaves brace from cleatline
        ptSBE.setFrom(pntCleat)
        tmpVctr.setFrom(SystemCS.YAxis)
        tmpVctr.Normalize()
        If IsRidge Then
            tmpVctr.Multiply(-1)
        End If
        ' The top point is pulled TopPointOffset back along the line (flipped for a ridge brace)
        ' and set back on X like the bottom point.
        tmpVctr.Multiply(eBrace.TopPointOffset * -1)
        ptSBE.Add(tmpVctr)

        tmpVctr.setFrom(SystemCS.XAxis)
        tmpVctr.Normalize()
        tmpVctr.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)
        ptSBE.Add(tmpVctr)

        'Offset the brace sideways by the tie offset
        tmpVctr = ptSBE.Subtract(ptSBS)
        ' Turning the brace direction a quarter turn about CSbs_m X gives a sideways normal. Both
        ' ends move TieOffset along it, so the brace stays parallel to its centre line.
        tmpVctr.RotateBy(CSbs_m.XAxis, Math.PI / 2)
        tmpVctr.Normalize()
        tmpVctr.Multiply(eBrace.TieOffset)
        ptSBS.Add(tmpVctr)
        ptSBE.Add(tmpVctr)

        Dim BRSBeam As StraightBeam
        m_EavesBraceRole = ConstructRole(EavesBraceModelRoleName & "#5" & m_PurlinCount & m_RowCount, eClassType.Beam, False)
        EnableBeamAttributes(m_EavesBraceRole)

        Dim ssR As Role = m_EavesBraceRole

        If IsRidge Then
            CSBSStart.RotateCSAroundY(Math.PI / 2)
        Else
            CSBSStart.RotateCSAroundY(Math.PI)
        End If

        'Create the Brace Beam
        BRSBeam = ThisJoint.CreateStraightBeam(eBrace.TieClassName, eBrace.TieSectionName, ssR, ptSBS, ptSBE, CSBSStart)
        If IsRidge Then
            CSBSStart.RotateCSAroundY(Math.PI / 2)
        End If

        'Set the Ref Axis
        BRSBeam.refAxis = eProfRefAxis.BOTTOM_RIGHT
        BRSBeam.Material = EavesBraceMaterial
        BRSBeam.Coating = EavesBraceCoating
        BRSBeam.Denotation = EavesBraceName
        BRSBeam.Note = EavesBraceOthers
        If EavesBraceCommodity <> "" Then
            BRSBeam.ItemNumber = EavesBraceCommodity
        End If

        BRSBeam.IsMainPart = True
        BRSBeam.MainPartPrefix = EavesBracePrefix
        BRSBeam.Assembly = LotOrPhase
        ResultObjects.Add(BRSBeam)

        'Set the endpoint of the eaves brace as the given distance from the end of the cleat
        tmpVctr = ptSBS.Subtract(ptSBE)
        tmpVctr.Normalize()
        tmpVctr.Multiply(eBrace.BottomEndDistance)
        ptSBS.Add(tmpVctr)
        BRSBeam.StartPoint = ptSBS

        'Save the start and end points for the purlin strut cleat creation
        Dim ptWeld As New Point3d
        ' ptWeld is only used as the weld point at the end of this method.
        ptWeld.setFrom(ptSBS)

        'Create the brace cleat at the top flange
        tmpVctr = ptSBE.Subtract(ptSBS)
        ' The end is extended TopEndDistance beyond the top point, so the brace runs past both
        ' bolt positions.
        tmpVctr.Normalize()
        tmpVctr.Multiply(eBrace.TopEndDistance)
        ptSBE.Add(tmpVctr)
        BRSBeam.EndPoint = ptSBE

        'Create the Finsihing Beam role
        m_FBCleatRole = ConstructRole(EavesBraceEndCleatModelRoleName & "#7" & m_PurlinCount & m_RowCount, eClassType.Beam, False)
        EnableBeamAttributes(m_FBCleatRole)

        Dim topBC As StraightBeam

        'Create top cleat coordinate system at the end of the cleat line
        ptSBS.setFrom(pntCleat)

        tmpVctr.setFrom(SystemCS.XAxis)
        tmpVctr.Normalize()
        tmpVctr.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)

        ptSBS.Add(tmpVctr)
        ptSBE.setFrom(ptSBS)

        tmpVctr.setFrom(SystemCS.ZAxis)
        tmpVctr.Normalize()
        tmpVctr.Multiply(eBrace.TopCleatLength / 2)
        ptSBS.Add(tmpVctr)
        tmpVctr.Multiply(-1)
        ptSBE.Add(tmpVctr)

        'Top Cleat Creation
        CSBSStart.setFrom(SystemCS)

        'Set the correct orientation for the top cleat according the top or bottom row
        If IsRidge Then
            CSBSStart.RotateCSAroundX(-Math.PI / 2)
            topBC = ThisJoint.CreateStraightBeam(eBrace.TopCleatClassName, eBrace.TopCleatSectoinName, m_FBCleatRole, ptSBS, ptSBE, CSBSStart)
        Else
            CSBSStart.RotateCSAroundX(Math.PI / 2)
            topBC = ThisJoint.CreateStraightBeam(eBrace.TopCleatClassName, eBrace.TopCleatSectoinName, m_FBCleatRole, ptSBE, ptSBS, CSBSStart)
        End If


        'Set the Ref Axis
        topBC.refAxis = eProfRefAxis.BOTTOM_RIGHT
        topBC.Material = EavesBraceEndCleatMaterial
        topBC.Coating = EavesBraceEndCleatCoating
        topBC.Denotation = EavesBraceEndCleatName
        topBC.Note = EavesBraceEndCleatOthers
        If EavesBraceEndCleatCommodity <> "" Then
            topBC.ItemNumber = EavesBraceEndCleatCommodity
        End If
        ResultObjects.Add(topBC)

        ' Collects the parts joined by the shear bolt at the purlin: the strut cleat or the
        ' purlin, the top cleat, and at most one matching row cleat.
        Dim wAstObjArr1 As AstObjectsArr = ThisJoint.CreateObjectsArray

        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#98" & m_PurlinCount & m_RowCount, eClassType.Beam, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        Dim bC As StraightBeam = Nothing

        'Create Purlin Strut Cleats and end bolts for a dropped strut
        If CreateCleats Then

            'Get the start point of the strut cleat from the cleat start and push it down one purlin depth
            'eaves beam depth and half the Z-offset
            ptSBS.setFrom(pntOrigin)

            tmpVctr.setFrom(SystemCS.ZAxis)
            tmpVctr.Normalize()
            tmpVctr.Multiply(PurlinData.GaugeLine2 / 2)
            ptSBS.Add(tmpVctr)

            tmpVctr.setFrom(SystemCS.XAxis)
            tmpVctr.Normalize()
            tmpVctr.Multiply(-22.5)
            ptSBS.Add(tmpVctr)

            'End point of the strut cleat
            ptSBE.setFrom(ptSBS)

            tmpVctr.setFrom(SystemCS.ZAxis)
            tmpVctr.Normalize()
            tmpVctr.Multiply(m_DBStrutData.Cleat.Lenght / 2)
            ptSBS.Add(tmpVctr)

            tmpVctr.setFrom(SystemCS.ZAxis)
            tmpVctr.Normalize()
            tmpVctr.Multiply(PurlinData.GaugeLine2 / 2 + PurlinData.GaugeLine1 + eBrace.TopCleatLength + UnderPurlinCleatGap)
            tmpVctr.Multiply(-1)
            ptSBE.Add(tmpVctr)

            'Create the coordinate system for the bolt on the strut and cleat
            'Restore the original coordinate rotation about the x axis
            CSBSStart.setFrom(SystemCS)
            CSBSStart.RotateCSAroundY(Math.PI / 2)
            CSBSStart.RotateCSAroundX(-Math.PI / 2)

            'Create brace cleat

            bC = ThisJoint.CreateStraightBeam(m_DBStrutData.DroppedCleatClassName, m_DBStrutData.DroppedCleatSectionName, m_StrutEndCleatRole, ptSBS, ptSBE, CSBSStart)
            bC.SetBeamRefAxis(eProfRefAxis.BOTTOM_RIGHT)
            bC.Material = SRSEndCleatEndCleatMaterial
            bC.Coating = SRSEndCleatCoating
            bC.Denotation = SRSEndCleatName
            bC.Note = SRSEndCleatOthers
            If SRSEndCleatCommodity <> "" Then
                bC.ItemNumber = SRSEndCleatCommodity
            End If
            ResultObjects.Add(bC)

            'CSK bolts creation
            wAstObjArr1.Add(bC)

            'Set the coordinate system for the bolt
            'Place the bolt coordinate system on the intersection of the fb and cleat
            CSBSStart.setFrom(SystemCS)

            tmpVctr.setFrom(SystemCS.ZAxis)
            tmpVctr.Normalize()
            tmpVctr.Multiply(PurlinData.GaugeLine2 / 2)
            tmpPnt.setFrom(pntOrigin)
            tmpPnt.Add(tmpVctr)
            CSBSStart.Origin = tmpPnt

            CSBSStart.RotateCSAroundX(Math.PI / 2)

            ' With a strut at this position, one hole is punched at -GaugeLine2/2 on local Y
            ' (mirrored for HookBolts), and the frame then moves twice that distance the other
            ' way. With GaugeLine2 = 60 the hole lands at y = -30 and the single bolt column at y
            ' = +30.
            Dim numberOfHolesInX As Integer = Me.m_DBStrutData.NumberOfBolts_Y
            If IsThereSRS Then

                'Create a hole on the strut for the purlin cleat
                numberOfHolesInX = 1
                tmpVctr.Create(0, PurlinData.GaugeLine2 / -2, 0)
                If CladdingFixing = "HookBolts" Then
                    tmpVctr.Multiply(-1)
                End If
                CSBSStart.TranslateCS(tmpVctr)

                Dim sRL1 As Role = ConstructRole("Hole#22", eClassType.Hole, False)
                Dim holes1 As Hole = bC.CreateHolePattern(sRL1, eHoleType.PseudoCircularHole, ePatternArranger.RectangularArranger, m_DBStrutData.BoltDiameter + 2, eBeamEnd.NoneEnd, CSBSStart)
                holes1.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(holes1)
                tmpVctr.Multiply(-2)
                CSBSStart.TranslateCS(tmpVctr)

            End If

            ' Bolt group of NumberOfBolts_X by numberOfHolesInX at pitches HolesPitch_X and
            ' GaugeLine2. It always joins the first purlin and the strut cleat.
            Dim bltCleatSide As Bolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, Me.BoltType, m_DBStrutData.HolesPitch_X, PurlinData.GaugeLine2, m_DBStrutData.NumberOfBolts_X, numberOfHolesInX, m_DBStrutData.BoltDiameter, CSBSStart)
            bltCleatSide.AssemblyLocation = eAssembleLocation.None_Assembly_Location
            bltCleatSide.BoltSet = BoltAssembly
            bltCleatSide.SetHoleTolerance(2, True)

            'CSK Bolt Connection
            wAstObjArr = ThisJoint.CreateObjectsArray
            wAstObjArr.Add(Purlins(0))
            wAstObjArr.Add(bC)
            bltCleatSide.Connect(wAstObjArr, eAssembleLocation.None_Assembly_Location)
            ResultObjects.Add(bltCleatSide)

        End If

        'Add uc beam to strut cleat array
        If IsRidge Then
            wAstObjArr1.Add(Purlins(Purlins.Count - 1))
        ElseIf IsDropped = False Then
            wAstObjArr1.Add(Purlins(0))
        End If

        wAstObjArr1.Add(topBC)

        'Search for the corresponding cleat and place a cleated bolt on the web
        If IsRidge Then
            ' Each stored row cleat's start point is taken into the CSBS frame. The first non-null
            ' one whose local x lies within 2 × TieOffset of the station is bolted in too; at most
            ' one is added.
            For i = 0 To m_LastRowCleats.GetUpperBound(0)
                Dim sObj As Object = m_LastRowCleats(i)
                If sObj IsNot Nothing Then
                    Dim tmpCleat As StraightBeam = DirectCast(sObj, StraightBeam)
                    tmpPnt = tmpCleat.StartPoint
                    tmpPnt.TransformBy(CType(CSBS.Matrix3d, IMatrix3d).Inverse)
                    If Abs(tmpPnt.x) < eBrace.TieOffset * 2 Then
                        wAstObjArr1.Add(tmpCleat)
                        Exit For
                    End If
                End If
            Next
        Else
            For i = 0 To m_FirstRowCleats.GetUpperBound(0)
                Dim sObj As Object = m_FirstRowCleats(i)
                If sObj IsNot Nothing Then
                    Dim tmpCleat As StraightBeam = DirectCast(sObj, StraightBeam)
                    tmpPnt = tmpCleat.StartPoint
                    tmpPnt.TransformBy(CType(CSBS.Matrix3d, IMatrix3d).Inverse)
                    If Abs(tmpPnt.x) < eBrace.TieOffset * 2 Then
                        wAstObjArr1.Add(tmpCleat)
                        Exit For
                    End If
                End If
            Next
        End If


        'Top Cleat Bolt Creation
        '----------------------------------

        'Restore the original coordinate rotation about the x axis
        CSBSStart.setFrom(SystemCS)

        If IsRidge Then
            CSBSStart.RotateCSAroundX(-Math.PI / 2)
        Else
            CSBSStart.RotateCSAroundX(Math.PI / 2)
        End If

        'Place the bolt coordinate system on the intersection of the FL and PL
        CSBSStart.Origin = pntCleat

        Dim StBolt1Role As Role = ConstructRole(BoltRoleName & "#99", eClassType.MinorBolt, False)
        EnableBoltAttributes(StBolt1Role)
        ' A single shear bolt at the purlin point, passing through every part collected in
        ' wAstObjArr1.
        Dim blBShear1 As Bolt = ThisJoint.CreateBoltInfinitMid(StBolt1Role, BoltGrade, Me.BoltType, 0, 0, 1, 1, m_StrutData.BoltDiameter, CSBSStart)
        blBShear1.AssemblyLocation = eAssembleLocation.None_Assembly_Location
        blBShear1.BoltSet = BoltAssembly
        blBShear1.SetHoleTolerance(2, False)
        blBShear1.Connect(wAstObjArr1, eAssembleLocation.None_Assembly_Location)
        ResultObjects.Add(blBShear1)

        ' The hole goes into the bolted purlin (the last one for a ridge brace) one gauge line away
        ' from the bolt, and the side flips for HookBolts and for a ridge brace.
        If Not IsThereSRSOverPurlin Then

            'Add a hole on the FL
            CSBSStart.setFrom(CSBS)
            CSBSStart.Origin = pntCleat
            ' The hole lies one GaugeLine2 below the bolt along local Z. HookBolts and a ridge
            ' brace each flip the sign, so both together put it back below.
            tmpVctr.Create(0, 0, PurlinData.GaugeLine2 / -1)
            If Me.CladdingFixing = "HookBolts" Then
                tmpVctr.Multiply(-1)
            End If
            If IsRidge Then
                tmpVctr.Multiply(-1)
            End If
            CSBSStart.TranslateCS(tmpVctr)
            CSBSStart.RotateCSAroundX(Math.PI / 2)
            Dim sRL1 As Role = ConstructRole("Hole", eClassType.Hole, False)
            Dim holes1 As Hole = CType(Purlins(If(IsRidge, Purlins.Count - 1, 0)), StraightBeam).CreateHolePattern(sRL1, eHoleType.PseudoCircularHole, ePatternArranger.RectangularArranger, m_StrutData.BoltDiameter + 2, eBeamEnd.NoneEnd, CSBSStart)
            holes1.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, 1)
            ResultObjects.Add(holes1)

        End If


        'Top bolts
        'Set the new coordinate system
        tmpVctr.setFrom(SystemCS.XAxis)
        tmpVctr.Normalize()
        tmpVctr.Multiply(eBrace.SetoutDistance * -1)
        tmpPnt.setFrom(pntCleat)
        tmpPnt.Add(tmpVctr)

        tmpVctr.setFrom(SystemCS.YAxis)
        tmpVctr.Normalize()

        tmpVctr.Multiply(eBrace.TopPointOffset * -1)
        If IsRidge Then
            tmpVctr.Multiply(-1)
        End If
        tmpPnt.Add(tmpVctr)

        'Set new orientation for the bolt
        CSBSStart.setFrom(SystemCS)
        CSBSStart.RotateCSAroundY(-Math.PI / 2)
        CSBSStart.Origin = tmpPnt

        Dim topBolt1 As Bolt = ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts2Role, BoltGrade, BoltType, 0, 0, 1, 1, eBrace.TopBoltsDiameter, CSBSStart)
        topBolt1.BoltSet = BoltAssembly
        topBolt1.SetHoleTolerance(2, True)
        wAstObjArr1 = ThisJoint.CreateObjectsArray
        wAstObjArr1.Add(topBC)
        wAstObjArr1.Add(BRSBeam)

        ' The assembly-location switch applies to the top bolt and to the first bottom bolt; the
        ' second bottom bolt is always unassembled.
        If ShopAssemblyForUnderPurlinCleat Then
            topBolt1.AssemblyLocation = eAssembleLocation.Shop_Assembly_Location
            topBolt1.Connect(wAstObjArr1, eAssembleLocation.Shop_Assembly_Location)
        Else
            topBolt1.AssemblyLocation = eAssembleLocation.None_Assembly_Location
            topBolt1.Connect(wAstObjArr1, eAssembleLocation.None_Assembly_Location)
        End If
        ResultObjects.Add(topBolt1)

        'Last Bolt at Bottom
        'Create the bolt  coordinate system
        CSBSStart.setFrom(BRSBeam.getSysCSStart)
        If IsRidge Then
            tmpPnt.Create(eBrace.BottomHolesPitch / -2 + -eBrace.BottomEndDistance, eBrace.TieOffset, 0)
            tmpPnt.TransformBy(CSBSStart.Matrix3d)
            CSBSStart.Origin = tmpPnt
            CSBSStart.RotateCSAroundX(-Math.PI / 2)
        Else
            CSBSStart.RotateCSAroundX(Math.PI)
            tmpPnt.Create(eBrace.BottomHolesPitch / -2 + -eBrace.BottomEndDistance, 0, -eBrace.TieOffset)
            tmpPnt.TransformBy(CSBSStart.Matrix3d)
            CSBSStart.Origin = tmpPnt
        End If

        'Create bottom bolt
        Dim cS3dTmp As New CS3d
        cS3dTmp.setFrom(CSBSStart)
        tmpVctr.setFrom(cS3dTmp.XAxis)
        tmpVctr.Normalize()
        ' The first bolt moves half a pitch forward. With pitch 60 and end distance 30 it lands at
        ' x = -(30 + 30) + 30 = -30 in that frame.
        tmpVctr.Multiply(eBrace.BottomHolesPitch / 2)
        tmpPnt.setFrom(cS3dTmp.Origin)

        tmpPnt.Add(tmpVctr)
        cS3dTmp.Origin = tmpPnt

        cS3dTmp.RotateCSAroundX(Math.PI / 2)
        Dim blBrace1 As Bolt = ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts1Role, BoltGrade, BoltType, eBrace.BottomHolesPitch, 0, 1, 1, eBrace.BottomBoltsDiameter, cS3dTmp)
        blBrace1.BoltSet = BoltAssembly
        blBrace1.SetHoleTolerance(2, True)

        Dim AstOArr As AstObjectsArr = ThisJoint.CreateObjectsArray
        AstOArr.Add(BRSBeam)
        AstOArr.Add(BottomCleat)
        If ShopAssemblyForUnderPurlinCleat Then
            blBrace1.AssemblyLocation = eAssembleLocation.Shop_Assembly_Location
            blBrace1.Connect(AstOArr, eAssembleLocation.Shop_Assembly_Location)
        Else
            blBrace1.AssemblyLocation = eAssembleLocation.None_Assembly_Location
            blBrace1.Connect(AstOArr, eAssembleLocation.None_Assembly_Location)
        End If
        If IsRidge Then
            ' For a ridge brace the length calculation of this bolt does not stop at a gap.
            blBrace1.FinishCalculationAtGap = False
        End If

        ResultObjects.Add(blBrace1)

        'Create the bolt  coordinate system
        'Try to avoid multiplication error
        tmpVctr.setFrom(cS3dTmp.XAxis)
        tmpVctr.Normalize()
        ' The second bolt sits one full pitch back from the first: -30 - 60 = -90 in the example
        ' above. It holds only the brace, and its grip is lengthened by TopCleatThickness.
        tmpVctr.Multiply(eBrace.BottomHolesPitch * -1)
        tmpPnt.setFrom(cS3dTmp.Origin)
        tmpPnt.Add(tmpVctr)
        cS3dTmp.Origin = tmpPnt

        Dim blBrace2 As Bolt = ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts1Role, BoltGrade, BoltType, eBrace.BottomHolesPitch, 0, 1, 1, eBrace.BottomBoltsDiameter, cS3dTmp)
        blBrace2.AssemblyLocation = eAssembleLocation.None_Assembly_Location
        blBrace2.BoltSet = BoltAssembly

        blBrace2.SetHoleTolerance(2, True)
        blBrace2.BindingLengthAddition = eBrace.TopCleatThickness

        AstOArr = ThisJoint.CreateObjectsArray
        AstOArr.Add(BRSBeam)
        blBrace2.Connect(AstOArr, eAssembleLocation.None_Assembly_Location)
        ResultObjects.Add(blBrace2)

        'Create the web hole
        tmpPnt.Create(eBrace.BottomHolesPitch / 2, 0, 0)
        tmpPnt.TransformBy(CSBSStart.Matrix3d)
        CSBSStart.setFrom(CSbs_m)
        CSBSStart.Origin = tmpPnt
        CSBSStart.RotateCSAroundY(Math.PI / 2)

        If IsRidge Then
            tmpVctr.Create(0, 0, 0)
            CSBSStart.TranslateCS(tmpVctr)
        End If

        Dim SlotHoleRole As Role = ThisJoint.CreateRole("Hole")
        Dim vHole1 As Hole = BottomCleat.CreateHolePattern(SlotHoleRole, eHoleType.SlottedHole, ePatternArranger.CircularArranger, eBrace.BottomBoltsDiameter + 2, eBeamEnd.EndE2, CSBSStart)
        vHole1.SetCircularArrangerInfo(eBrace.BottomHolesPitch, 1)
        vHole1.SetHoleSlotLength(eBrace.BottomHolesPitch * Math.PI * 2 / 4.5 + eBrace.BottomBoltsDiameter + 2)
        ResultObjects.Add(vHole1)

        'Weld the brace beam to the Eaves Beam
        Dim topWeld As Weld = ThisJoint.CreateWeld(m_WeldRole, eWeldType.Neck, UpperWeldSize, ptWeld, SystemCS)
        AstOArr = ThisJoint.CreateObjectsArray
        AstOArr.Add(BRSBeam)
        AstOArr.Add(BottomCleat)
        AstOArr.Add(topBC)

        If Not bC Is Nothing Then
            AstOArr.Add(bC)
        End If

        topWeld.Connect(AstOArr, eAssembleLocation.Shop_Assembly_Location)
        ResultObjects.Add(topWeld)

    End Sub

#End Region

End Class
