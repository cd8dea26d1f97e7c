' Builds one diagonal anti-sag brace on a roof between a bottom point and a top point, and
' registers every object it creates in ResultObjects. The method starts from the two supplied
' points and offsets them in a local copy of SystemCS. The offsets depend on the brace type,
' whether the brace sits in the middle row, the connection style and the side, which the sign of
' multiFactor selects. It then checks the brace angle, creates and attributes the beam, and trims
' both ends. Last, where the case calls for it, it adds an end cleat with a hole and one bolt that
' ties the brace to the cleat or the rafter.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "Create Single Diagonal Brace"
    ''' <summary>
    ''' Returns False when the brace angle is out of range. For a cantilever nothing is created in
    ''' that case; otherwise a placeholder brace is still built. A negative multiFactor means the
    ''' Rafter1 side and a positive one the Rafter2 side, and settingOut*multiFactor is the signed
    ''' distance along local X from BottomPoint to the top end.
    ''' </summary>
    Private Function CreateUltraSingleBrace(multiFactor As Double, settingOut As Double, BottomPoint As Point3d, TopPoint As Point3d, Optional IsMiddle As Boolean = False) As Boolean
        Dim result = True
        Dim LocalVector As New Vector3d
        Dim LocalCS As New CS3d
        LocalCS.SetFrom(SystemCS)
        Dim TopAnchorPoint As New Point3d
        Dim BottomAnchorPoint As New Point3d
        Dim DiagonalRole As Role
        Dim IsRolled As Boolean = False
        ' Both roles are rebuilt on every call, whichever one is used. On the positive side
        ' m_RowCount is appended twice, so each side gets its own role name for the same purlin
        ' and row counts.
        If multiFactor < 0 Then
            m_DiagonalBraceStadardRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleNameDB & "#9" & m_PurlinCount & m_RowCount, eClassType.STL_CLASSTYPE_SUB_PROFILE, False)
            EnableBeamAttributes(m_DiagonalBraceStadardRole)
            m_DiagonalBraceHeavyRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleNameDB2E & "#10" & m_PurlinCount & m_RowCount, eClassType.STL_CLASSTYPE_SUB_PROFILE, False)
            EnableBeamAttributes(m_DiagonalBraceHeavyRole)
        Else
            m_DiagonalBraceStadardRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleNameDB & "#9" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.STL_CLASSTYPE_SUB_PROFILE, False)
            EnableBeamAttributes(m_DiagonalBraceStadardRole)
            m_DiagonalBraceHeavyRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleNameDB2E & "#10" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.STL_CLASSTYPE_SUB_PROFILE, False)
            EnableBeamAttributes(m_DiagonalBraceHeavyRole)
        End If

        ' The heavy role and the rolled geometry apply to ROOF_HDSRS struts, and also to tiled
        ' roofs without steel deck that are steeper than 30.
        If m_MainStrutType = "ROOF_HDSRS" OrElse (CladdingType = "TiledNoSteelDeck" AndAlso RoofSlope > 30) Then
            DiagonalRole = m_DiagonalBraceHeavyRole
            IsRolled = True
        Else
            DiagonalRole = m_DiagonalBraceStadardRole
        End If

        ' The bottom end moves along local Y by CSRotation (rolled) or OffsetZ. The vector is then
        ' negated and kept, so later branches can move the top end by the same amount in the
        ' opposite Y direction.
        BottomAnchorPoint.SetFrom(BottomPoint)
        LocalVector.SetFrom(LocalCS.YAxis)
        LocalVector.Normalize()
        If IsRolled Then
            LocalVector.Multiply(m_DBStrutData.CSRotation)
        Else
            LocalVector.Multiply(m_DiagonalBrace.OffsetZ)
        End If
        BottomAnchorPoint.Add(LocalVector)
        LocalVector.Multiply(-1)
        TopAnchorPoint.SetFrom(TopPoint)

        Dim BraceClassName As String = m_DiagonalBrace.ClassName, BraceSectionName As String = m_DiagonalBrace.SectionName
        '填充杆位于中间一行的时候
        If IsMiddle Then
            ' Rolled middle braces recompute both anchors from scratch. The bottom moves +Y and
            ' the top -Y by CSRotation, followed by side-dependent X offsets and a shared Z lift.
            If IsRolled Then
                BottomAnchorPoint.SetFrom(BottomPoint)
                LocalVector.SetFrom(LocalCS.YAxis)
                LocalVector.Normalize()
                LocalVector.Multiply(m_DBStrutData.CSRotation)
                BottomAnchorPoint.Add(LocalVector)
                LocalVector.Multiply(-1)
                TopAnchorPoint.SetFrom(TopPoint)
                TopAnchorPoint.Add(LocalVector)
                LocalVector.SetFrom(LocalCS.XAxis)
                LocalVector.Normalize()
                ' The X shift of the bottom end differs between the two sides by 4.2, so the two
                ' mirrored braces do not land on the same cleat position.
                If multiFactor < 0 Then
                    LocalVector.Multiply(-m_DBStrutData.Cleat.Offset)
                Else
                    LocalVector.Multiply(-m_DBStrutData.Cleat.Offset + 4.2)
                End If
                BottomAnchorPoint.Add(LocalVector)
                LocalVector.SetFrom(LocalCS.XAxis)
                LocalVector.Normalize()
                If multiFactor < 0 Then
                    ' The top X shift is the set-out, less the cleat offset, corrected by
                    ' HolesPitchY in opposite senses per side. With settingOut 1000 and
                    ' multiFactor -1 it becomes -1000 - Cleat.Offset + 4.2 + HolesPitchY.
                    LocalVector.Multiply(settingOut * multiFactor - m_DBStrutData.Cleat.Offset + 4.2 + m_DiagonalBrace.HolesPitchY)
                Else
                    LocalVector.Multiply(settingOut * multiFactor - m_DBStrutData.Cleat.Offset - m_DiagonalBrace.HolesPitchY)
                End If
                TopAnchorPoint.Add(LocalVector)

                LocalVector.SetFrom(LocalCS.ZAxis)
                LocalVector.Normalize()
                ' Both ends get the same Z offset, which keeps the brace parallel to the local XY
                ' plane.
                LocalVector.Multiply(PurlinData.GaugeLine2 / 2 - m_DBStrutData.Cleat.Rotation / 2)
                BottomAnchorPoint.Add(LocalVector)
                TopAnchorPoint.Add(LocalVector)
            Else
                ' A non-rolled middle brace only moves its top by the saved -Y vector and the
                ' signed set-out, and it switches to the double class and section.
                TopAnchorPoint.Add(LocalVector)
                LocalVector.SetFrom(LocalCS.XAxis)
                LocalVector.Normalize()
                LocalVector.Multiply(settingOut * multiFactor)
                TopAnchorPoint.Add(LocalVector)
                BraceClassName = m_DiagonalBrace.DoubleClassName
                BraceSectionName = m_DiagonalBrace.DoubleSectionName
            End If
        Else
            '端部为Cleat连接时，处理端点
            If DiagonalBraceConnection = "Purlincleat" Then
                ' The saved vector still points along -Y, so after normalising it the top end is
                ' pulled back in Y by HolesPitchY, the bolt pitch on the cleat.
                LocalVector.Normalize()
                LocalVector.Multiply(m_DiagonalBrace.HolesPitchY)
                TopAnchorPoint.Add(LocalVector)
                LocalVector.SetFrom(LocalCS.XAxis)
                LocalVector.Normalize()
                ' The set-out is reduced by HolesPitchX before the side sign is applied. For
                ' example, settingOut 800, HolesPitchX 50 and multiFactor 1 move the top end +750
                ' along X.
                LocalVector.Multiply((settingOut - m_DiagonalBrace.HolesPitchX) * multiFactor)
                TopAnchorPoint.Add(LocalVector)

                ' Rolled braces also move the bottom end in X by the same side-dependent cleat
                ' offset used for middle rows.
                If IsRolled Then
                    LocalVector.SetFrom(LocalCS.XAxis)
                    LocalVector.Normalize()
                    If multiFactor < 0 Then
                        LocalVector.Multiply(-m_DBStrutData.Cleat.Offset)
                    Else
                        LocalVector.Multiply(-m_DBStrutData.Cleat.Offset + 4.2)
                    End If
                    BottomAnchorPoint.Add(LocalVector)
                End If
            Else
                LocalVector.SetFrom(LocalCS.XAxis)
                LocalVector.Normalize()
                LocalVector.Multiply(settingOut * multiFactor)
                TopAnchorPoint.Add(LocalVector)
                LocalVector.SetFrom(LocalCS.ZAxis)
                LocalVector.Multiply(-1)

                ' A ray is cast along -Z from the shifted top point. IntersectWithBeam writes the
                ' hit on the side's rafter back into TopAnchorPoint.
                Dim localAxis = New Axis(LocalVector, TopAnchorPoint)
                If multiFactor < 0 Then
                    localAxis.IntersectWithBeam(Rafter1, TopAnchorPoint, 0, True, False)
                Else
                    localAxis.IntersectWithBeam(Rafter2, TopAnchorPoint, 0, True, False)
                End If
                ' The set-out X follows the side sign, while the set-out Y is always subtracted.
                ' The vector is built in local coordinates and turned into world coordinates
                ' through the local matrix.
                LocalVector.Create(-DiagonalBraceSetOutX * multiFactor, -DiagonalBraceSetOutY, 0)
                LocalVector.TransformBy(LocalCS.Matrix3d)
                TopAnchorPoint.Add(LocalVector)

                ' Projecting the bottom end onto the Z-normal plane through the top end puts both
                ' ends at the same local Z, so the brace lies flat.
                Dim LocalPlane As New plane
                LocalPlane.CreateFromPointAndNormal(TopAnchorPoint, LocalCS.ZAxis)
                BottomAnchorPoint.orthoProject(LocalPlane)

                If IsRolled Then
                    LocalVector.SetFrom(LocalCS.XAxis)
                    LocalVector.Normalize()
                    If multiFactor < 0 Then
                        LocalVector.Multiply(-m_DBStrutData.Cleat.Offset)
                    Else
                        LocalVector.Multiply(-m_DBStrutData.Cleat.Offset + 4.2)
                    End If
                    BottomAnchorPoint.Add(LocalVector)
                End If
            End If
        End If

        Dim DiagonalAngle As Double = 0
        ' The angle to the world X axis is folded into 0..90 degrees, so the two mirrored braces
        ' are judged alike. For example, 120 degrees becomes 60.
        LocalVector = TopAnchorPoint.Subtract(BottomAnchorPoint)
        DiagonalAngle = LocalVector.GetAngle(SystemCS.XAxis)
        DiagonalAngle = DiagonalAngle * 180 / Math.PI
        If DiagonalAngle > 90 Then
            DiagonalAngle = 180 - DiagonalAngle
        End If

        ' There is a half-degree tolerance on both limits. With a minimum of 30, an angle of 29.6
        ' passes (30.1 is not below 30), while 29.4 fails.
        If DiagonalAngle + 0.5 < MinAngleOfDiagonalBrace OrElse DiagonalAngle - 0.5 > MaxAngleOfDiagonalBrace Then
            ' A cantilever returns at once without creating a beam, but the roles built above
            ' already exist at this point.
            If IsCantilever Then
                Return False
            Else
                ' Elsewhere the brace is still built with a placeholder class and section, so it
                ' stays visible in the model, and the caller receives False.
                result = False
                BraceClassName = "Ultra Purlin Cleat"
                BraceSectionName = "ULT-Unavailable"
            End If
        End If

        Dim DiagonalBraceLCS As New CS3d
        DiagonalBraceLCS.SetFrom(LocalCS)
        ' The brace is placed on its shaft center and shifted in X by -SupportOffsetX relative to
        ' its anchor line.
        Dim DiagonalBrace0 = ThisJoint.CreateStraightBeam(BraceClassName, BraceSectionName, DiagonalRole, BottomAnchorPoint, TopAnchorPoint, DiagonalBraceLCS)
        DiagonalBrace0.SetBeamRefAxis(eProfRefAxis.STL_SHAFT_CENTER)
        DiagonalBrace0.BeamOffsetX = -m_DiagonalBrace.SupportOffsetX
        ' The attribute set follows the strut type and the middle flag, not the role chosen above.
        ' A rolled tiled-roof brace therefore gets the heavy role but the DB or DB2E attributes.
        ' ItemNumber is only set when a commodity value is given.
        If m_MainStrutType = "ROOF_HDSRS" Then
            DiagonalBrace0.Material = DiagonalBraceMaterialDB
            DiagonalBrace0.Coating = DiagonalBraceCoatingDB
            DiagonalBrace0.Denotation = DiagonalBraceNameDB
            DiagonalBrace0.Note = DiagonalBraceOthersDB
            If DiagonalBraceCommodityDB <> "" Then
                DiagonalBrace0.ItemNumber = DiagonalBraceCommodityDB
            End If
            DiagonalBrace0.IsMainPart = True
            DiagonalBrace0.MainPartPrefix = DiagonalBracePrefixDB
            DiagonalBrace0.Assembly = LotOrPhase
        Else
            If IsMiddle Then
                DiagonalBrace0.Material = DiagonalBraceMaterialDB2E
                DiagonalBrace0.Coating = DiagonalBraceCoatingDB2E
                DiagonalBrace0.Denotation = DiagonalBraceNameDB2E
                DiagonalBrace0.Note = DiagonalBraceOthersDB2E
                If DiagonalBraceCommodityDB2E <> "" Then
                    DiagonalBrace0.ItemNumber = DiagonalBraceCommodityDB2E
                End If
                DiagonalBrace0.IsMainPart = True
                DiagonalBrace0.MainPartPrefix = DiagonalBracePrefixDB2E
                DiagonalBrace0.Assembly = LotOrPhase
            Else
                DiagonalBrace0.Material = DiagonalBraceMaterialDB
                DiagonalBrace0.Coating = DiagonalBraceCoatingDB
                DiagonalBrace0.Denotation = DiagonalBraceNameDB
                DiagonalBrace0.Note = DiagonalBraceOthersDB
                If DiagonalBraceCommodityDB <> "" Then
                    DiagonalBrace0.ItemNumber = DiagonalBraceCommodityDB
                End If
                DiagonalBrace0.IsMainPart = True
                DiagonalBrace0.MainPartPrefix = DiagonalBracePrefixDB
                DiagonalBrace0.Assembly = LotOrPhase
            End If
        End If
        ResultObjects.Add(DiagonalBrace0)

        Dim LocalPlane1 As New plane
        Dim LocalPoint As New Point3d
        ' The start cut plane sits ShortenAtStart along the brace from the bottom end, with the
        ' brace direction as its normal. A non-rolled middle brace is trimmed 10 more.
        LocalVector.SetFrom(TopAnchorPoint.Subtract(BottomAnchorPoint))
        LocalVector.Normalize()
        If IsMiddle AndAlso Not IsRolled Then
            LocalVector.Multiply(m_DiagonalBrace.ShortenAtStart + 10)
        Else
            LocalVector.Multiply(m_DiagonalBrace.ShortenAtStart)
        End If
        LocalPoint.SetFrom(BottomAnchorPoint)
        LocalPoint.Add(LocalVector)
        LocalPlane1.CreateFromPointAndNormal(LocalPoint, LocalVector)
        Dim DiagonalShort1 = DiagonalBrace0.addBeamShortening(eBeamEnd.BBE_BEAM_START, LocalPlane1)
        ResultObjects.Add(DiagonalShort1)
        ' The vector was scaled above, so it is normalised again before it is reused for the end
        ' cut.
        LocalVector.Normalize()
        ' Other braces are bolted at the top point, so their end plane lies ShortenAtEnd beyond it:
        ' the brace runs past its bolt by that end distance.
        If IsMiddle AndAlso Not IsRolled Then
            ' A non-rolled middle brace is trimmed back inside its top end by ShortenAtStart + 10,
            ' the same as its start, with the plane normal pointing back toward the bottom.
            LocalVector.Multiply(-m_DiagonalBrace.ShortenAtStart - 10)
        Else
            LocalVector.Multiply(m_DiagonalBrace.ShortenAtEnd)
        End If

        LocalPoint.SetFrom(TopAnchorPoint)
        LocalPoint.Add(LocalVector)
        LocalPlane1.CreateFromPointAndNormal(LocalPoint, LocalVector)

        Dim DiagonalShort2 = DiagonalBrace0.addBeamShortening(eBeamEnd.BBE_BEAM_END, LocalPlane1)
        ResultObjects.Add(DiagonalShort2)

        ' Non-rolled middle braces get no cleat and no bolt here. All other braces get a bolt at
        ' the top end.
        If Not IsMiddle OrElse IsRolled Then
            Dim DiagonalAssembly = ThisJoint.CreateObjectsArray
            '临时处理，PurlinCleat看作是有孔
            If DiagonalBraceConnection = "Purlincleat" OrElse (IsRolled AndAlso IsMiddle) Then
                ' DiagonalBraceLCS is reset before each use, because the rotations below
                ' accumulate on it.
                DiagonalBraceLCS.SetFrom(LocalCS)
                DiagonalBraceLCS.Origin = TopAnchorPoint
                ' Rolled middle cleats are turned a quarter turn about Z, in opposite senses on
                ' the two sides.
                If IsRolled Then
                    If IsMiddle Then
                        If multiFactor < 0 Then
                            DiagonalBraceLCS.RotateCSAroundZ(Math.PI / 2)
                        Else
                            DiagonalBraceLCS.RotateCSAroundZ(Math.PI / -2)
                        End If
                    End If
                End If
                Dim point00 As New Point3d
                Dim point11 As New Point3d
                point00.SetFrom(TopAnchorPoint)
                ' The cleat runs Lenght long, centred on the top end along local X and offset
                ' HolesPitchY in local Y.
                LocalVector.Create(m_DiagonalBrace.Cleat.Lenght / -2, m_DiagonalBrace.HolesPitchY, 0)
                LocalVector.TransformBy(DiagonalBraceLCS.Matrix3d)
                point00.Add(LocalVector)

                point11.SetFrom(TopAnchorPoint)
                LocalVector.Create(m_DiagonalBrace.Cleat.Lenght / 2, m_DiagonalBrace.HolesPitchY, 0)
                LocalVector.TransformBy(DiagonalBraceLCS.Matrix3d)
                point11.Add(LocalVector)

                ' This rotation turns the cleat profile about its length; it is applied after the
                ' two end points are fixed.
                DiagonalBraceLCS.RotateCSAroundX(Math.PI / 2)
                m_DiagonalBraceCleatRole = ConstructionHelpers.ConstructRole(DiagonalBraceEndCleatModelRoleName & "#11" & m_PurlinCount & m_RowCount, eClassType.STL_CLASSTYPE_SUB_PROFILE, False)
                EnableBeamAttributes(m_DiagonalBraceCleatRole)
                Dim cleatDiagonal1 = ThisJoint.CreateStraightBeam(m_DiagonalBrace.Cleat.ClassName, m_DiagonalBrace.Cleat.SectionName, m_DiagonalBraceCleatRole, point00, point11, DiagonalBraceLCS)
                cleatDiagonal1.SetBeamRefAxis(eProfRefAxis.STL_SHAFT_CENTER)
                cleatDiagonal1.Material = DiagonalBraceEndCleatMaterial
                cleatDiagonal1.Coating = DiagonalBraceEndCleatCoating
                cleatDiagonal1.Denotation = DiagonalBraceEndCleatName
                cleatDiagonal1.Note = DiagonalBraceEndCleatOthers
                If DiagonalBraceEndCleatCommodity <> "" Then
                    cleatDiagonal1.ItemNumber = DiagonalBraceEndCleatCommodity
                End If
                ResultObjects.Add(cleatDiagonal1)

                DiagonalBraceLCS.SetFrom(LocalCS)
                DiagonalBraceLCS.Origin = TopAnchorPoint
                ' The hole system sits at the top end, rotated to face the cleat leg and moved by
                ' the cleat offset and 40 in local Z. For rolled middle cleats the sign of that 40
                ' follows the side.
                If IsRolled AndAlso IsMiddle Then
                    DiagonalBraceLCS.RotateCSAroundY(Math.PI / 2)
                    If multiFactor < 0 Then
                        LocalVector.Create(m_DiagonalBrace.Cleat.Offset, 0, -40)
                    Else
                        LocalVector.Create(m_DiagonalBrace.Cleat.Offset, 0, 40)
                    End If
                Else
                    DiagonalBraceLCS.RotateCSAroundX(Math.PI / 2)
                    LocalVector.Create(0, -m_DiagonalBrace.Cleat.Offset, -40)
                End If

                DiagonalBraceLCS.TranslateCS(LocalVector)
                ' The rectangular arranger with one row and one column makes a single drilled
                ' hole, 2 larger than the bolt diameter.
                Dim HoleDiagonal1 = cleatDiagonal1.CreateHolePattern(ConstructionHelpers.ConstructRole("Hole", eClassType.STL_CLASSTYPE_FEATURE, False), eHoleType.STL_DRILL_HOLE, ePatternArranger.STL_RECTANGULAR_ARRANGER, m_DiagonalBrace.BoltsDiameter + 2, 0, DiagonalBraceLCS)
                HoleDiagonal1.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(HoleDiagonal1)

                DiagonalAssembly.Add(DiagonalBrace0)
                DiagonalAssembly.Add(cleatDiagonal1)
            Else
                ' Without a cleat, the bolt joins the brace directly to the rafter on its own
                ' side.
                DiagonalAssembly.Add(DiagonalBrace0)
                If multiFactor < 0 Then
                    DiagonalAssembly.Add(Rafter1)
                Else
                    DiagonalAssembly.Add(Rafter2)
                End If
            End If
            ' A single bolt of BoltsDiameter is centred at the top end in the unrotated local
            ' system.
            DiagonalBraceLCS.SetFrom(LocalCS)
            DiagonalBraceLCS.Origin = TopAnchorPoint
            Dim DiagonalBraceMidBolt = ThisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole, BoltGrade, BoltType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, DiagonalBraceLCS)
            ' The bolt's assembly location depends only on the connection style. A rolled middle
            ' brace that is not Purlincleat still gets a cleat, but its bolt is marked as
            ' supported.
            If DiagonalBraceConnection = "Purlincleat" Then
                DiagonalBraceMidBolt.AssemblyLocation = eAssembleLocation.STL_CONNECTION
                DiagonalBraceMidBolt.BoltSet = BoltAssembly
                DiagonalBraceMidBolt.Connect(DiagonalAssembly, eAssembleLocation.STL_CONNECTION)
                ResultObjects.Add(DiagonalBraceMidBolt)
            Else
                DiagonalBraceMidBolt.AssemblyLocation = eAssembleLocation.STL_SUPPORTED
                DiagonalBraceMidBolt.BoltSet = BoltAssembly
                DiagonalBraceMidBolt.Connect(DiagonalAssembly, eAssembleLocation.STL_SUPPORTED)
                ResultObjects.Add(DiagonalBraceMidBolt)
            End If
        End If

        ' True unless the angle check replaced the section with the placeholder.
        Return result
    End Function

#End Region

End Class
