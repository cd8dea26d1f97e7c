' Builds the side-wall diagonal braces for one rail row of a bay, working in a coordinate system
' copied from SystemCS with its origin moved along X by SettingOut. A top point on the upper rail
' and a bottom point on the lower rail or eaves beam are found by intersecting Y-direction axes
' with those beams. The bottom points are then corrected for rail cleat thickness, and all points
' are moved in Z for column fixing or a cleat offset. Where the current row falls against the
' middle of the rail's row count decides whether one or two CreateSinglePRIRORASideBrace calls are
' made. It reads shared state set beforehand, chiefly m_RailCount, m_RowCount, m_RowSetoutCount,
' IsPCRdrawn and the left and right fixing settings.
Imports ASBaseLibrary
Imports ASBaseLibrary.GeometryHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Returns True only when every brace this row needs was created; the angle flags are passed
    ''' ByRef straight through to CreateSinglePRIRORASideBrace.
    ''' </summary>
    Private Function CreatePRIRORASideDiagonalBrace(dbData As DiagonalBrace, PreSettingOut As Double, SettingOut As Double, PostSettingOut As Double, strutType As String, Optional forEaves As Boolean = False, Optional IsTest As Boolean = False, Optional ByRef LessThanMinAng As Boolean = False, Optional ByRef GreaterThanMaxAng As Boolean = False, Optional IsPCRExist As Boolean = False) As Boolean
        'getting system cs. Rest all geometry is created according to this cs
        Dim cs As CS3d = New CS3dClass
        cs.setFrom(SystemCS)
        Dim dir As Vector3d = New Vector3dClass
        Dim pntOrigin As Point3d = New Point3dClass

        ' The origin moves by SettingOut along X, so later X offsets of −SettingOut and BaySpan −
        ' SettingOut lead back to the left and right supports.
        dir.setFrom(cs.XAxis)
        dir.Normalize()
        'This setting out is distance of outer edge of PCR from outer edge of support
        'Hence no need to less thickness of cleat in case of PCR.
        dir.Multiply(SettingOut)
        pntOrigin.setFrom(cs.Origin)
        pntOrigin.Add(dir)
        cs.Origin = pntOrigin

        Dim spBeamRail1 As StraightBeam
        Dim spBeamRail2 As StraightBeam
        Dim pntP1 As Point3d = New Point3dClass
        Dim pntP2 As Point3d = New Point3dClass
        ' For eaves the brace spans from the last side rail up to the eaves beam; otherwise it
        ' spans from the rail at m_RailCount to the next one, so m_RailCount + 1 must be a valid
        ' rail index.
        If forEaves = True Then
            spBeamRail1 = SideRails.Item(SideRails.Count - 1)
            spBeamRail2 = EavesBeam
        Else
            spBeamRail1 = SideRails.Item(m_RailCount)
            spBeamRail2 = SideRails.Item(m_RailCount + 1)
        End If
        ' The axis starts far out along +Y at the gauge-line height, so its intersection gives the
        ' top point on the first rail at that level; a failed intersection cancels the rule.
        pntP1.Create(0, 9999999, RailData.GaugeLine1)
        pntP1.TransformBy(cs.Matrix3d)
        Dim ax As New Axis
        ax.Direction.setFrom(cs.YAxis)
        ax.Origin.setFrom(pntP1)
        Dim pntIntersect As Point3d = New Point3dClass
        If ax.IntersectWithBeam(spBeamRail1, pntIntersect) = False Then Throw New CancelRuleException()
        pntP1.setFrom(pntIntersect)
        ' The eaves beam is probed 10 below its top (RailData.Height − 10) instead of at the gauge
        ' line.
        If forEaves Then
            pntP2.Create(0, -9999999, RailData.Height - 10) 'Changed from EavesBeamTopDatum to RailData.Height for copy sub session
        Else
            pntP2.Create(0, -9999999, RailData.GaugeLine1)
        End If
        pntP2.TransformBy(cs.Matrix3d)
        ax.Direction.setFrom(cs.YAxis)
        ax.Direction.Multiply(-1)
        ax.Origin.setFrom(pntP2)
        If ax.IntersectWithBeam(spBeamRail2, pntIntersect) = False Then Throw New CancelRuleException()
        pntP2.setFrom(pntIntersect)
        ' This brings the eaves point back to gauge-line height, e.g. Height 200 and GaugeLine1 60
        ' give a probe at 190 and a shift of 60 − 190 = −130.
        If forEaves Then
            dir.setFrom(cs.ZAxis)
            dir.Normalize()
            dir.Multiply(RailData.GaugeLine1 - (RailData.Height - 10))
            pntP2.Add(dir)
        End If

        ' These stay 0 unless either side uses column fixing, and they are only read in the
        ' column-fixing branches below.
        Dim sup1HalfThick As Double = 0
        Dim sup2HalfThick As Double = 0
        If SideDiagonalBraceTopFixingLeft = "ColumnFixing" OrElse SideDiagonalBraceTopFixingRight = "ColumnFixing" Then
            Dim WebThickness As Double = Support1.getProfType().getGeometricalData(eProfCommonData.PCD_WebThickness)
            pntOrigin = CrossSectionCentre(Support1, eBeamEnd.BE_Start)
            pntOrigin.TransformBy(cs.Matrix3d.Inverse)
            'Half distance between outerflange and webcenterline
            'Brace end connected to webcenterline.Hence need to less thickness of cleat in case of PCR &hence line is drawn in system negative z direction.
            sup1HalfThick = Math.Abs(pntOrigin.z) - WebThickness / 2

            WebThickness = Support2.getProfType().getGeometricalData(eProfCommonData.PCD_WebThickness)
            pntOrigin = CrossSectionCentre(Support2, eBeamEnd.BE_Start)
            pntOrigin.TransformBy(cs.Matrix3d.Inverse)
            'Half distance between outerflange and web center line
            'Brace end connected to webcenterline.Hence need to less thickness of cleat in case of PCR &hence line is drawn in system negative z direction.
            sup2HalfThick = Math.Abs(pntOrigin.z) - WebThickness / 2

            'For Upper diagonal(First diagonal brace) is placed at other and second diagonal brace is placed at web.That is  braces are unsymmetric 
            dir.setFrom(cs.ZAxis)
            dir.Normalize()

            'Translate center point to web center
            'Here web center is latest PFC In case of eaves from eaves beam to center of PFC is RailData.GaugeLine1,so need to translate withg taugeline1 in z direction
            dir.Multiply(-RailData.GaugeLine1)
        End If

        ' pntBraceBottom keeps the uncorrected lower intersection, so the right-side cleat
        ' correction is applied to it independently of pntP2.
        Dim pntBraceBottom As Point3d
        Dim RailCleatThickness As Double
        Dim preSettingoutApplied As Boolean
        Dim suffixApplied As Boolean
        Dim postSettingoutValue As Double
        pntBraceBottom = New Point3dClass
        pntBraceBottom.setFrom(pntP2)
        ' Cleat corrections apply only to the first row, the last row, or when a PCR is drawn,
        ' because only those braces meet the end supports.
        If m_RowCount = 0 OrElse m_RowCount = m_RowSetoutCount(m_RailCount) - 1 OrElse IsPCRdrawn Then

            If IsTest = False Then
                ' This test passes unless both sides are ColumnFixing.
                If SideDiagonalBraceTopFixingLeft <> "ColumnFixing" OrElse SideDiagonalBraceTopFixingRight <> "ColumnFixing" Then
                    Dim returnsuffix As Boolean = True


                    ' When CheckRailFlange reports True the suffix is switched off, and that
                    ' reverses which section type receives the cleat shift below.
                    If CheckRailFlange(cs, spBeamRail2, pntP1, RailData.Height - RailData.GaugeLine1 - 3, 3) = True Then
                        returnsuffix = False
                    End If
                    pntOrigin.setFrom(pntP2)
                    dir.setFrom(cs.XAxis)
                    dir.Normalize()
                    Dim strBolt As Bolt
                    Dim trDirection As Vector3d = New Vector3dClass
                    ' Left support: stepping back by SettingOut from the shifted origin finds the
                    ' bolt nearest the left end of the lower rail.
                    If m_RowCount = 0 OrElse IsPCRdrawn = True Then
                        dir.Multiply(-SettingOut)
                        pntOrigin.Add(dir)
                        ' The search distance is 50 for firewall cleats, the configured left X
                        ' position for non-standard cleats, and 33 for every other fixing.
                        If SideDiagonalBraceTopFixingLeft = "RailCleatFirewall" Then
                            strBolt = GetNearestBolt(spBeamRail2, 50, pntOrigin, False, Nothing, Nothing, False)
                        ElseIf SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then
                            strBolt = GetNearestBolt(spBeamRail2, SideDiagonalBraceBoltPositionXLeft, pntOrigin, False, Nothing, Nothing, False)
                        Else
                            strBolt = GetNearestBolt(spBeamRail2, 33, pntOrigin, False, Nothing, Nothing, False)
                        End If

                        If strBolt IsNot Nothing Then RailCleatThickness = GetRailCleatThickness(strBolt, pntOrigin, preSettingoutApplied, suffixApplied, postSettingoutValue)
                        trDirection.setFrom(cs.YAxis)
                        trDirection.Normalize()
                        trDirection.Multiply(-RailCleatThickness)
                        ' The cleat shift is applied in opposite cases for C sections and other
                        ' sections: with returnsuffix False for C sections, and with returnsuffix
                        ' True for the rest.
                        If IsCSection = True Then
                            If returnsuffix <> True Then
                                pntP2.Add(trDirection)
                            End If
                        Else
                            If returnsuffix = True Then
                                pntP2.Add(trDirection)
                            End If
                        End If
                    End If
                    pntOrigin.setFrom(pntBraceBottom)
                    dir.setFrom(cs.XAxis)
                    dir.Normalize()
                    ' Right support: BaySpan − SettingOut from the shifted origin puts pntOrigin
                    ' at BaySpan from the system origin, and the last GetNearestBolt argument is
                    ' True for this side.
                    If m_RowCount = m_RowSetoutCount(m_RailCount) - 1 OrElse IsPCRdrawn = True Then
                        dir.Multiply(BaySpan - SettingOut)
                        pntOrigin.Add(dir)
                        If SideDiagonalBraceTopFixingRight = "RailCleatFirewall" Then
                            strBolt = GetNearestBolt(spBeamRail2, 50, pntOrigin, False, Nothing, Nothing, True)
                        ElseIf SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then
                            strBolt = GetNearestBolt(spBeamRail2, SideDiagonalBraceBoltPositionXRight, pntOrigin, False, Nothing, Nothing, True)
                        Else
                            strBolt = GetNearestBolt(spBeamRail2, 33, pntOrigin, False, Nothing, Nothing, True)
                        End If

                        If strBolt IsNot Nothing Then RailCleatThickness = GetRailCleatThickness(strBolt, pntOrigin, preSettingoutApplied, suffixApplied, postSettingoutValue)
                        trDirection.setFrom(cs.YAxis)
                        trDirection.Normalize()
                        trDirection.Multiply(-RailCleatThickness)
                        If IsCSection = True Then
                            If returnsuffix <> True Then
                                pntBraceBottom.Add(trDirection)
                            End If
                        Else
                            If returnsuffix = True Then
                                pntBraceBottom.Add(trDirection)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' applySuffix changes only in the middle-row branch, and each Create flag ends up either
        ' set to True or holding a CreateSinglePRIRORASideBrace result.
        Dim applySuffix As Boolean = False
        Dim createPreBracing As Boolean = False
        Dim createPostBracing As Boolean = False
        ' The row count is compared with its midpoint using floating division, e.g. with 5 rows
        ' the midpoint is 3, rows 0–1 take this branch, row 2 the middle one and rows 3–4 the
        ' next; with 4 rows the midpoint is 2.5 and no row is in the middle.
        If m_RowCount + 1 < (m_RowSetoutCount(m_RailCount) + 1) / 2 Then
            If SideDiagonalBraceTopFixingLeft = "ColumnFixing" Then
                ' Only the end row, or a drawn PCR, meets the column, so only then do the points
                ' move to the web centre (−sup1HalfThick − GaugeLine1 in Z); the bottom point also
                ' steps in Y by −(SettingOutYLeft − HolesPitchY).
                If m_RowCount = 0 OrElse IsPCRdrawn Then
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(-sup1HalfThick - RailData.GaugeLine1)
                    pntP1.Add(dir)
                    pntP2.Add(dir)

                    dir.setFrom(cs.YAxis)
                    dir.Normalize()
                    dir.Multiply((SideDiagonalBraceSettingOutYLeft - dbData.HolesPitchY) * -1)
                    pntP2.Add(dir)
                Else
                    ' Rows away from the column are moved by the cleat offset in Z instead.
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(dbData.Cleat.Offset)
                    pntP1.Add(dir)
                    pntP2.Add(dir)
                End If
            Else
                dir.setFrom(cs.ZAxis)
                dir.Normalize()
                dir.Multiply(dbData.Cleat.Offset)
                pntP1.Add(dir)
                pntP2.Add(dir)
            End If
            'if row count is less than mid then create braceat start in reverse direciton
            createPreBracing = CreateSinglePRIRORASideBrace(dbData, -1, PreSettingOut, pntP1, pntP2, strutType, False, spBeamRail1, spBeamRail2, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)
            ' No right-hand brace is needed in this half, so the result depends only on the
            ' left-hand brace.
            createPostBracing = True
        ElseIf m_RowCount + 1 > (m_RowSetoutCount(m_RailCount) + 1) / 2 Then
            If SideDiagonalBraceTopFixingRight = "ColumnFixing" Then
                If m_RowCount = m_RowSetoutCount(m_RailCount) - 1 OrElse IsPCRdrawn Then
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(-sup2HalfThick - RailData.GaugeLine1)
                    pntP1.Add(dir)
                    pntBraceBottom.Add(dir)

                    dir.setFrom(cs.YAxis)
                    dir.Normalize()
                    dir.Multiply((SideDiagonalBraceSettingOutYRight - dbData.HolesPitchY) * -1)
                    pntBraceBottom.Add(dir)
                Else
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(dbData.Cleat.Offset)
                    pntP1.Add(dir)
                    pntBraceBottom.Add(dir)
                End If
            Else
                dir.setFrom(cs.ZAxis)
                dir.Normalize()
                dir.Multiply(dbData.Cleat.Offset)
                pntP1.Add(dir)
                pntBraceBottom.Add(dir)
            End If
            'if row count is gretare than mid then create braceat end in forward direction
            createPostBracing = CreateSinglePRIRORASideBrace(dbData, 1, PostSettingOut, pntP1, pntBraceBottom, strutType, False, spBeamRail1, spBeamRail2, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)
            ' No left-hand brace is needed here, so the result depends only on the right-hand
            ' brace.
            createPreBracing = True
        Else
            'if even number dia braces arrangemtn create single brace at start in forward direction
            Dim pntP2Rightside As Point3d = New Point3dClass
            pntP2Rightside.setFrom(pntP1)
            If SideDiagonalBraceTopFixingLeft = "ColumnFixing" Then
                ' Here column fixing applies when the rail has a single row, where the middle row
                ' is also the end row, or when a PCR is drawn.
                If m_RowSetoutCount(m_RailCount) = 1 OrElse IsPCRdrawn Then
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(-sup1HalfThick - RailData.GaugeLine1)
                    pntP1.Add(dir)
                    pntP2.Add(dir)

                    dir.setFrom(cs.YAxis)
                    dir.Normalize()
                    dir.Multiply((SideDiagonalBraceSettingOutYLeft - dbData.HolesPitchY) * -1)
                    pntP2.Add(dir)
                Else
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(dbData.Cleat.Offset)
                    pntP1.Add(dir)
                    pntP2.Add(dir)
                End If
            Else
                dir.setFrom(cs.ZAxis)
                dir.Normalize()
                dir.Multiply(dbData.Cleat.Offset)
                pntP1.Add(dir)
                pntP2.Add(dir)
            End If
            If SideDiagonalBraceTopFixingRight = "ColumnFixing" Then
                If m_RowSetoutCount(m_RailCount) = 1 OrElse IsPCRdrawn Then
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(-sup2HalfThick - RailData.GaugeLine1)
                    pntP2Rightside.Add(dir)
                    pntBraceBottom.Add(dir)

                    dir.setFrom(cs.YAxis)
                    dir.Normalize()
                    dir.Multiply((SideDiagonalBraceSettingOutYRight - dbData.HolesPitchY) * -1)
                    pntBraceBottom.Add(dir)
                Else
                    dir.setFrom(cs.ZAxis)
                    dir.Normalize()
                    dir.Multiply(dbData.Cleat.Offset)
                    pntP2Rightside.Add(dir)
                    pntBraceBottom.Add(dir)
                End If
            Else
                dir.setFrom(cs.ZAxis)
                dir.Normalize()
                dir.Multiply(dbData.Cleat.Offset)
                pntP2Rightside.Add(dir)
                pntBraceBottom.Add(dir)
            End If
            ' The suffix applies only when the rail has more than two rows, e.g. 3 or 5 but not 1,
            ' and is always cleared when a PCR exists.
            If m_RowSetoutCount(m_RailCount) > 2 Then
                applySuffix = True
            End If
            If IsPCRExist Then
                applySuffix = False
            End If
            createPreBracing = CreateSinglePRIRORASideBrace(dbData, -1, PreSettingOut, pntP1, pntP2, strutType, applySuffix, spBeamRail1, spBeamRail2, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)
            createPostBracing = CreateSinglePRIRORASideBrace(dbData, 1, PostSettingOut, pntP2Rightside, pntBraceBottom, strutType, applySuffix, spBeamRail1, spBeamRail2, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)

        End If

        ' Both braces must succeed; if either CreateSinglePRIRORASideBrace call returned False the
        ' method returns False.
        If createPreBracing = True AndAlso createPostBracing <> False Then
            CreatePRIRORASideDiagonalBrace = True
        Else
            CreatePRIRORASideDiagonalBrace = False
        End If
    End Function
End Class
