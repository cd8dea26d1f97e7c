' Builds one diagonal side brace between a bottom and a top point and returns False when its angle
' falls outside the allowed range. It first moves both ends by offsets from the brace data, using
' the side sign multiFactor, the middle flag and the strut type. It then checks the brace angle; a
' test call ends there. Otherwise it creates the brace beam and its shortenings. For Side_Tubular
' and Side_SRS struts it adds a notched end cleat, an optional shoulder plate and a weld. For all
' other struts it adds a bolt that joins the brace to a drilled end cleat or directly to a
' support. Every created object is appended to ResultObjects.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports ASBaseLibrary
Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' The sign of multiFactor picks the side: negative is left, positive is right, and it also
    ''' scales the X offsets. When IsTest is set and forEaves is False, the call returns right after
    ''' the angle check and builds nothing. When forEaves is True there is no angle check, so the
    ''' geometry is built even in a test call. The ByRef angle flags are only ever set to True here
    ''' and never cleared, so the caller must reset them between calls.
    ''' </summary>
    Private Function CreateSinglePRIRORASideBrace(dbData As DiagonalBrace, multiFactor As Double, settingOut As Double, _
    BottomPoint As Point3d, TopPoint As Point3d, strutType As String, _
    IsMiddle As Boolean, bottomRail As StraightBeam, topRail As StraightBeam, _
    forEaves As Boolean, IsTest As Boolean, ByRef LessThanMinAng As Boolean, ByRef GreaterThanMaxAng As Boolean, IsPCRExist As Boolean) As Boolean


        Dim DiagonalBraceCreated As Boolean = True
        Dim IsSRS As Boolean = False
        ' IsSRS drives most of the later branches: it selects the welded end cleat path instead of
        ' the bolted one, and different offset formulas.
        If strutType = "Side_Tubular" OrElse strutType = "Side_SRS" Then IsSRS = True
        Dim V3D As New Vector3d
        Dim BraceBeam As StraightBeam
        Dim CSys As New CS3d
        ' Every offset below is taken along the axes of CSys, which starts out equal to SystemCS.
        CSys.setFrom(SystemCS)
        Dim Pt1 As New Point3dClass
        Dim Pt2 As New Point3dClass
        Dim ShoulderPart As SpecialPart
        ' The role suffix "21" or "2", followed by the rail and row counts, keeps left and right
        ' braces apart. For example, with rail 3 and row 1 the suffix is "#2131" on the left and
        ' "#231" on the right. The end cleat role below uses the same scheme with "61" and "6".
        If multiFactor < 0 Then
            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleName & "#" & "21" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.StraightBeam, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceRole)
        Else

            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleName & "#" & "2" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.StraightBeam, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_DiagonalBraceRole)

        End If
        Dim CurrentRole As Role = m_DiagonalBraceRole

        V3D.setFrom(CSys.XAxis)
        V3D.Normalize()
        ' Start point X shift. For the two tubular types it is SupportOffsetX * multiFactor. For
        ' other struts it is SupportOffsetX - 4.2 on the left and SupportOffsetX on the right,
        ' with no sign flip. For example, with an offset of 50 and multiFactor -1, the result is
        ' -50 for the tubular types and 45.8 otherwise.
        If IsSRS Then V3D.Multiply(dbData.SupportOffsetX * multiFactor) Else If multiFactor < 0 Then V3D.Multiply(dbData.SupportOffsetX - 4.2) Else V3D.Multiply(dbData.SupportOffsetX)

        Pt1.setFrom(BottomPoint)
        Pt1.Add(V3D)

        V3D.setFrom(CSys.XAxis)
        V3D.Normalize()
        ' V3D is left holding X * multiFactor, so each following Multiply yields multiFactor times
        ' the given distance along X.
        V3D.Multiply(multiFactor)
        If IsMiddle Then
            ' Middle brace top shift. For the tubular types it is multiFactor*(settingOut -
            ' SupportOffsetX). Otherwise it is multiFactor*(settingOut +
            ' SupportOffsetX*multiFactor). For example, with settingOut 600, offset 50 and
            ' multiFactor -1, the second form gives -1*(600-50) = -550.
            If IsSRS Then V3D.Multiply(settingOut - dbData.SupportOffsetX) Else V3D.Multiply(settingOut + dbData.SupportOffsetX * multiFactor)
            Pt2.setFrom(TopPoint)
            Pt2.Add(V3D)

            V3D.setFrom(CSys.YAxis)
            V3D.Normalize()
            ' The Y offset is added to the start and subtracted from the end, so the two ends are
            ' pulled apart in Y by twice SupportOffsetY.
            V3D.Multiply(dbData.SupportOffsetY)
            Pt1.Add(V3D)
            V3D.Multiply(-1)
            Pt2.Add(V3D)

            If Not IsSRS Then
                V3D.setFrom(CSys.XAxis)
                V3D.Normalize()
                ' On the right the shift is (-HolesPitchY-4.2)*multiFactor. On the left it is
                ' -HolesPitchY*multiFactor, which is positive. For example, with HolesPitchY 30
                ' the shift is -34.2 for multiFactor 1 and +30 for multiFactor -1.
                If multiFactor > 0 Then V3D.Multiply((-dbData.HolesPitchY - 4.2) * multiFactor) Else V3D.Multiply(-dbData.HolesPitchY * multiFactor)
                Pt2.Add(V3D)
                If strutType = "Side_HDS" Then
                    'make Z
                    V3D.setFrom(CSys.ZAxis)
                    V3D.Normalize()
                    ' Side_HDS lifts both ends in Z by half of GaugeLine2 minus half of the cleat
                    ' Rotation value.
                    V3D.Multiply((RailData.GaugeLine2 / 2) - (m_DBStrutData.Cleat.Rotation / 2))
                    Pt1.Add(V3D)
                    Pt2.Add(V3D)
                Else
                    V3D.setFrom(CSys.ZAxis)
                    V3D.Normalize()
                    ' For the other non-tubular middle struts, both ends are lifted by the rail
                    ' height minus GaugeLine1 and the two cleat rotation fields.
                    V3D.Multiply(RailData.Height - RailData.GaugeLine1 - m_DBStrutData.Cleat.CSRotation - m_DBStrutData.Cleat.Rotation)
                    Pt1.Add(V3D)
                    Pt2.Add(V3D)
                End If

            End If

        Else
            ' V3D still holds X * multiFactor here, so the top point moves multiFactor*(settingOut
            ' - HolesPitchX) along X.
            V3D.Multiply(settingOut - dbData.HolesPitchX)
            Pt2.setFrom(TopPoint)
            Pt2.Add(V3D)

            V3D.setFrom(CSys.YAxis)
            V3D.Normalize()
            V3D.Multiply(dbData.SupportOffsetY)
            Pt1.Add(V3D)

            ' V3D still points along +Y at this line. Normalizing and scaling it by -HolesPitchY
            ' moves the end point against Y, while the start point has moved +SupportOffsetY.
            V3D.Normalize()
            V3D.Multiply(-dbData.HolesPitchY)
            Pt2.Add(V3D)

            If IsPCRExist Then
                V3D.setFrom(CSys.ZAxis)
                V3D.Normalize()
                ' Both ends drop along Z by twice Cleat.Offset less 3. For example, with an Offset
                ' of 10 the shift is -17.
                V3D.Multiply(dbData.Cleat.Offset * (-2) + 3)
                Pt1.Add(V3D)
                Pt2.Add(V3D)
            End If
            ' The extra X shift at the top depends on the top fixing of that side. ColumnFixing,
            ' and a multiFactor of zero, fall through to the final Else branch. A fixing string
            ' other than the two cleat names leaves the shift at 0 in the first two branches. For
            ' example, on the right with RailCleatFirewall and HolesPitchX 70, the shift is
            ' 70-32-18 = 20. On the left with RailCleatNonStandard, HolesPitchX 70 and bolt
            ' position 40, the shift is -30.
            Dim OffSetX As Double = 0
            If multiFactor < 0 AndAlso SideDiagonalBraceTopFixingLeft <> "ColumnFixing" Then
                If SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then
                    OffSetX = -dbData.HolesPitchX + SideDiagonalBraceBoltPositionXLeft
                ElseIf SideDiagonalBraceTopFixingLeft = "RailCleatFirewall" Then
                    OffSetX = -dbData.HolesPitchX + 32.0# + 18.0#
                End If
            ElseIf multiFactor > 0 AndAlso SideDiagonalBraceTopFixingRight <> "ColumnFixing" Then
                If SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then
                    OffSetX = dbData.HolesPitchX - SideDiagonalBraceBoltPositionXRight
                ElseIf SideDiagonalBraceTopFixingRight = "RailCleatFirewall" Then
                    OffSetX = dbData.HolesPitchX - 32.0# - 18.0#
                End If
            Else
                ' Final Else branch: the shift is HolesPitchX * multiFactor, corrected by that
                ' side's setting-out value, which is added on the left and subtracted on the
                ' right.
                OffSetX = dbData.HolesPitchX * multiFactor
                If multiFactor < 0 Then
                    OffSetX = OffSetX + SideDiagonalBraceSettingOutXLeft
                Else
                    OffSetX = OffSetX - SideDiagonalBraceSettingOutXRight
                End If
            End If

            V3D.setFrom(CSys.XAxis)
            V3D.Normalize()
            V3D.Multiply(OffSetX)
            Pt2.Add(V3D)
        End If
        Dim BraceAngle As Double = 0
        Dim [Class] As String = dbData.ClassName
        Dim Section As String = dbData.SectionName
        ' A middle brace of a tubular type uses the double class and double section instead of the
        ' single ones.
        If IsMiddle And IsSRS Then [Class] = dbData.DoubleClassName : Section = dbData.DoubleSectionName
        If Not forEaves Then
            V3D = Pt2.Subtract(Pt1)
            ' The angle is measured against the X axis and converted to degrees. Values above 90
            ' are folded back, for example 120 becomes 60, so the direction of the brace does not
            ' matter.
            BraceAngle = V3D.GetAngle(SystemCS.XAxis)
            BraceAngle = BraceAngle * 180 / Math.PI
            If BraceAngle > 90 Then BraceAngle = 180 - BraceAngle
            ' There is a 0.5 degree tolerance on each limit. For example, with a minimum of 30, an
            ' angle of 29.6 passes and an angle of 29.4 fails.
            If (BraceAngle + 0.5 < MinAngleOfDiagonalBrace) OrElse (BraceAngle - 0.5 > MaxAngleOfDiagonalBrace) Then
                If BraceAngle < MinAngleOfDiagonalBrace Then LessThanMinAng = True
                If BraceAngle > MinAngleOfDiagonalBrace Then GreaterThanMaxAng = True
                ' A test call stops here before any model object exists. A real call still builds
                ' the brace, but with the placeholder class and section, and the function then
                ' returns False.
                If IsTest Then
                    Return False
                Else
                    DiagonalBraceCreated = False
                    [Class] = "Ultra Purlin Cleat"
                    Section = "ULT-Unavailable"
                End If
            Else
                If IsTest Then Return True
            End If
        End If

        Dim CSysBolt As New DSCGEOMCOMLib.CS3d
        Dim BoltRole As Role = ConstructionHelpers.ConstructRole("Bolt#99", eClassType.BoltPattern, False)
        RoofAntiSagBase1.EnableBoltAttributes(BoltRole)
        Dim cent1 As New Point3dClass
        Dim cent2 As New Point3dClass

        ' The brace runs from Pt1 to Pt2 in CSys and takes its material, naming and assembly from
        ' the diagonal brace settings.
        BraceBeam = ThisJoint.CreateStraightBeam([Class], Section, CurrentRole, Pt1, Pt2, CSys)
        BraceBeam.Material = DiagonalBraceMaterial
        BraceBeam.Coating = DiagonalBraceCoating
        BraceBeam.Denotation = DiagonalBraceName
        BraceBeam.Note = DiagonalBraceOthers
        ' The item number is only overwritten when a commodity is given, so an empty setting keeps
        ' the default.
        If DiagonalBraceCommodity <> "" Then BraceBeam.ItemNumber = DiagonalBraceCommodity
        BraceBeam.IsMainPart = True
        BraceBeam.MainPartPrefix = DiagonalBracePrefix
        BraceBeam.Assembly = LotOrPhase
        ResultObjects.Add(BraceBeam)
        Dim BeamShortening As BeamShortening
        Dim ShorteningPlane As New planeClass
        Dim Pt As New Point3dClass
        V3D.setFrom(Pt2.Subtract(Pt1))
        V3D.Normalize()
        ' The start shortening plane lies ShortenAtStart along the brace from Pt1 and is normal to
        ' the brace. For the tubular types 189 is subtracted first; for example, 200 gives a plane
        ' 11 from Pt1.
        If IsSRS Then V3D.Multiply(dbData.ShortenAtStart - 189) Else V3D.Multiply(dbData.ShortenAtStart)

        Pt.setFrom(Pt1)
        Pt.Add(V3D)
        ShorteningPlane.CreateFromPointAndNormal(Pt, V3D)
        BeamShortening = BraceBeam.addBeamShortening(eBeamEnd.eStart, ShorteningPlane)
        ResultObjects.Add(BeamShortening)
        ' Only non-tubular braces get a middle reference axis, an X offset of -OffsetZ and an end
        ' shortening. V3D still points from Pt1 to Pt2, so a positive ShortenAtEnd puts that plane
        ' beyond Pt2.
        If Not IsSRS Then
            BraceBeam.SetBeamRefAxis(eProfRefAxis.eMiddle)
            BraceBeam.BeamOffsetX = (-dbData.OffsetZ)
            V3D.Normalize()
            V3D.Multiply(dbData.ShortenAtEnd)
            Pt.setFrom(Pt2)
            Pt.Add(V3D)
            ShorteningPlane.CreateFromPointAndNormal(Pt, V3D)
            BeamShortening = BraceBeam.addBeamShortening(eBeamEnd.eEnd, ShorteningPlane)
            ResultObjects.Add(BeamShortening)
        End If

        Dim HolePt1 As New Point3dClass
        Dim HolePt2 As New Point3dClass

        ' All hole patterns below share this one hole role.
        Dim HoleRole As Role = ConstructionHelpers.ConstructRole("Hole", eClassType.Hole, False)

        Dim endPlate As StraightBeam
        If multiFactor < 0 Then
            m_DBEndCleatRole = ConstructionHelpers.ConstructRole(DiagonalBraceEndCleatModelRoleName & "#" & "61" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.StraightBeam, False) : RoofAntiSagBase1.EnableBeamAttributes(m_DBEndCleatRole)
        Else
            m_DBEndCleatRole = ConstructionHelpers.ConstructRole(DiagonalBraceEndCleatModelRoleName & "#" & "6" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.StraightBeam, False) : RoofAntiSagBase1.EnableBeamAttributes(m_DBEndCleatRole)
        End If
        ' Tubular branch. Only a brace that is not a middle brace gets an end cleat, notches and
        ' an optional shoulder plate, but every tubular brace gets a weld.
        If IsSRS Then
            If Not IsMiddle Then
                ' The cleat runs from local (-Lenght/2, HolesPitchY) to (+Lenght/2, HolesPitchY)
                ' about Pt2. For example, with Lenght 100 and HolesPitchY 30 these are (-50,30,0)
                ' and (50,30,0), turned into world axes by CSysBolt.
                CSysBolt.setFrom(CSys)
                CSysBolt.Origin = Pt2
                HolePt1.setFrom(Pt2)
                V3D.Create(dbData.Cleat.Lenght / -2, dbData.HolesPitchY, 0)
                V3D.TransformBy(CSysBolt.Matrix3d)
                HolePt1.Add(V3D)

                HolePt2.setFrom(Pt2)
                V3D.Create(dbData.Cleat.Lenght / 2, dbData.HolesPitchY, 0)
                V3D.TransformBy(CSysBolt.Matrix3d)
                HolePt2.Add(V3D)
                endPlate = ThisJoint.CreateStraightBeam(dbData.Cleat.ClassName, dbData.Cleat.SectionName, m_DBEndCleatRole, HolePt1, HolePt2, CSysBolt)
                endPlate.SetBeamRefAxis(eProfRefAxis.eUpperMiddle)
                endPlate.Material = DiagonalBraceEndCleatMaterial
                endPlate.Coating = DiagonalBraceEndCleatCoating
                endPlate.Denotation = DiagonalBraceEndCleatName
                endPlate.Note = DiagonalBraceEndCleatOthers
                If DiagonalBraceEndCleatCommodity <> "" Then endPlate.ItemNumber = DiagonalBraceEndCleatCommodity
                endPlate.IsMainPart = False
                Dim PartSecHole As Hole


                ResultObjects.Add(endPlate)

                CSysBolt.setFrom(CSys)
                ' The first hole sits at the cleat midpoint, turned 90 degrees about X, with a
                ' diameter 0.5 larger than the bolt. The next two sit at Pt2 with a clearance of
                ' 1.0; the second of these is turned 180 degrees about X.
                CSysBolt.Origin = GeometryHelpers.RelativePoint(HolePt1, HolePt2, 0.5)
                CSysBolt.RotateCSAroundX(Math.PI / 2)
                'circle hole on 1st plate
                PartSecHole = endPlate.CreateHolePattern(HoleRole, eHoleType.eCircleCS, ePatternArranger.eRectangularArrangerID, dbData.BoltsDiameter + 0.5, eBeamEnd.eNone, CSysBolt)
                PartSecHole.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(PartSecHole)
                CSysBolt.setFrom(CSys)
                CSysBolt.Origin = Pt2
                'circle hole on 1st plate
                PartSecHole = endPlate.CreateHolePattern(HoleRole, eHoleType.eCircleCS, ePatternArranger.eRectangularArrangerID, dbData.BoltsDiameter + 1.0, eBeamEnd.eNone, CSysBolt)
                PartSecHole.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(PartSecHole)

                'circle hole on 2nd plate
                CSysBolt.setFrom(CSys)
                CSysBolt.Origin = Pt2
                CSysBolt.RotateCSAroundX(Math.PI / 1)
                PartSecHole = endPlate.CreateHolePattern(HoleRole, eHoleType.eCircleCS, ePatternArranger.eRectangularArrangerID, dbData.BoltsDiameter + 1.0, eBeamEnd.eNone, CSysBolt)
                PartSecHole.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(PartSecHole)

                'Create notches

                Dim cleatPointP1 As New Point3dClass
                Dim cleatPointP2 As New Point3dClass
                Dim cleatPointP4 As New Point3dClass
                ' These three local points form a small corner triangle near (-19,-19) about Pt2.
                ' The first point is repeated to close the contour before it is cut at the cleat
                ' start.
                cleatPointP4.Create(-19, -16, 0)
                cleatPointP2.Create(-16, -19, 0)
                cleatPointP1.Create(-19, -19, 0)


                '1
                CSysBolt.setFrom(CSys)
                CSysBolt.Origin = Pt2

                Dim newPointP1 As New Point3dClass
                Dim newPointP2 As New Point3dClass
                Dim newPointP4 As New Point3dClass
                newPointP1.setFrom(cleatPointP1)
                newPointP2.setFrom(cleatPointP2)
                newPointP4.setFrom(cleatPointP4)

                newPointP1.TransformBy(CSysBolt.Matrix3d)
                newPointP2.TransformBy(CSysBolt.Matrix3d)
                newPointP4.TransformBy(CSysBolt.Matrix3d)
                'create polygon
                Dim polyPointArr As New Point3dArray
                polyPointArr.Add(newPointP1)
                polyPointArr.Add(newPointP2)
                polyPointArr.Add(newPointP4)
                polyPointArr.Add(newPointP1)
                Dim Role_NotVisible As Role = ConstructionHelpers.ConstructRole("Not_Visible", eClassType.Contour, False)

                Dim Poly3d As New AugPolygon3d
                Poly3d.AppendVertices(polyPointArr)

                Dim MultiContourNotch1 As BeamMultiContourNotch
                MultiContourNotch1 = endPlate.addBeamMultiContourNotch(Role_NotVisible, eBeamEnd.eStart, Poly3d)
                ResultObjects.Add(MultiContourNotch1)

                '2
                newPointP1.setFrom(cleatPointP1)
                newPointP2.setFrom(cleatPointP2)
                newPointP4.setFrom(cleatPointP4)

                ' Turning CSysBolt 180 degrees about Y mirrors the same triangle so it can be cut
                ' at the cleat end. The origin is still Pt2.
                CSysBolt.RotateCSAroundY(Math.PI)
                newPointP1.TransformBy(CSysBolt.Matrix3d)
                newPointP2.TransformBy(CSysBolt.Matrix3d)
                newPointP4.TransformBy(CSysBolt.Matrix3d)
                'create polygon
                polyPointArr = New Point3dArray
                polyPointArr.Add(newPointP1)
                polyPointArr.Add(newPointP2)
                polyPointArr.Add(newPointP4)
                polyPointArr.Add(newPointP1)
                Poly3d = New AugPolygon3d
                Poly3d.AppendVertices(polyPointArr)
                Dim MultiContourNotch2 As BeamMultiContourNotch
                MultiContourNotch2 = endPlate.addBeamMultiContourNotch(Role_NotVisible, eBeamEnd.eEnd, Poly3d)
                ResultObjects.Add(MultiContourNotch2)

                'Middle

                'Middle 1
                Dim cleatPointP3 As New Point3dClass
                Dim newPointP3 As New Point3dClass
                ' The middle notch is a 2.5 by 10 rectangle at local y 29, spanning x -19 to -16.5
                ' and z -5 to 5. Unlike the triangles, its first point is not repeated.
                cleatPointP1.Create(-19, 29, -5)
                cleatPointP2.Create(-16.5, 29, -5)
                cleatPointP4.Create(-16.5, 29, 5)
                cleatPointP3.Create(-19, 29, 5)
                newPointP1.setFrom(cleatPointP1)
                newPointP2.setFrom(cleatPointP2)
                newPointP4.setFrom(cleatPointP4)
                newPointP3.setFrom(cleatPointP3)

                ' CSysBolt must be reset here, because the triangle step left it rotated. It is
                ' then rotated again for the mirrored copy.
                CSysBolt.setFrom(CSys)
                CSysBolt.Origin = Pt2
                newPointP1.TransformBy(CSysBolt.Matrix3d)
                newPointP2.TransformBy(CSysBolt.Matrix3d)
                newPointP4.TransformBy(CSysBolt.Matrix3d)
                newPointP3.TransformBy(CSysBolt.Matrix3d)
                'create polygon
                polyPointArr = New Point3dArray
                polyPointArr.Add(newPointP1)
                polyPointArr.Add(newPointP2)
                polyPointArr.Add(newPointP4)
                polyPointArr.Add(newPointP3)
                Poly3d = New AugPolygon3d
                Poly3d.AppendVertices(polyPointArr)
                MultiContourNotch1 = endPlate.addBeamMultiContourNotch(Role_NotVisible, eBeamEnd.eStart, Poly3d)
                ResultObjects.Add(MultiContourNotch1)

                'Middle 2
                newPointP1.setFrom(cleatPointP1)
                newPointP2.setFrom(cleatPointP2)
                newPointP4.setFrom(cleatPointP4)
                newPointP3.setFrom(cleatPointP3)

                CSysBolt.RotateCSAroundY(Math.PI)
                newPointP1.TransformBy(CSysBolt.Matrix3d)
                newPointP2.TransformBy(CSysBolt.Matrix3d)
                newPointP4.TransformBy(CSysBolt.Matrix3d)
                newPointP3.TransformBy(CSysBolt.Matrix3d)
                'create polygon
                polyPointArr = New Point3dArray
                polyPointArr.Add(newPointP1)
                polyPointArr.Add(newPointP2)
                polyPointArr.Add(newPointP4)
                polyPointArr.Add(newPointP3)
                Poly3d = New AugPolygon3d
                Poly3d.AppendVertices(polyPointArr)
                MultiContourNotch2 = endPlate.addBeamMultiContourNotch(Role_NotVisible, eBeamEnd.eEnd, Poly3d)
                ResultObjects.Add(MultiContourNotch2)


                If strutType = "Side_Tubular" Then
                    'Create shoulder plate
                    CSysBolt.setFrom(CSys)
                    ' The shoulder plate is placed at the bottom point raised by GaugeLine2 along
                    ' Z and turned -90 degrees about X. On the left it is also turned 180 degrees
                    ' about Z.
                    Pt.setFrom(BottomPoint)
                    V3D.setFrom(CSys.ZAxis)
                    V3D.Normalize()
                    V3D.Multiply(RailData.GaugeLine2)
                    Pt.Add(V3D)
                    CSysBolt.Origin = Pt
                    CSysBolt.RotateCSAroundX(-Math.PI / 2)
                    If multiFactor < 0 Then CSysBolt.RotateCSAroundZ(Math.PI)

                    ' The auxiliary role has its cover attributes zeroed. The part uses the double
                    ' section name for its block, denotation and item number, with a fixed weight
                    ' of 0.061.
                    Dim Role_ShoulderAuxiliaryRole As Role = ConstructionHelpers.ConstructRole(DiagonalBraceEndCleatModelRoleName & "#" & "51", eClassType.SteelAssemblerPart, True)
                    Role_ShoulderAuxiliaryRole.Attribute(eAttributeCodes.eAC_SteelCover_Steel_CC) = 0
                    Role_ShoulderAuxiliaryRole.Attribute(eAttributeCodes.eAC_SteelCover_CC) = 0
                    Role_ShoulderAuxiliaryRole.Attribute(eAttributeCodes.eAC_SteelCover_Steel_H) = 0
                    Role_ShoulderAuxiliaryRole.Attribute(eAttributeCodes.eAC_SteelCover_Plate_Thickness) = 0
                    Role_ShoulderAuxiliaryRole.Attribute(eAttributeCodes.eAC_SteelCover_H) = 0
                    Role_ShoulderAuxiliaryRole.Attribute(eAttributeCodes.eAC_SteelCover_Size) = 0
                    ShoulderPart = ThisJoint.CreateSpecialPart(Role_ShoulderAuxiliaryRole, 1, dbData.DoubleSectionName, CSysBolt)
                    ShoulderPart.UseBlockNameAsDennotation = True
                    ShoulderPart.Material = DiagonalBraceEndCleatMaterial
                    ShoulderPart.Coating = DiagonalBraceEndCleatCoating
                    ShoulderPart.Denotation = dbData.DoubleSectionName
                    ShoulderPart.Note = DiagonalBraceEndCleatOthers
                    If dbData.DoubleSectionName <> "" Then ShoulderPart.ItemNumber = dbData.DoubleSectionName
                    ShoulderPart.Weight = 0.061
                    ShoulderPart.IsMainPart = False
                    ResultObjects.Add(ShoulderPart)

                End If
            End If
            If IsSRS Then
                Dim WeldG As Weld
                Dim PointWeld As New Point3dClass
                ' The weld point is Pt2 moved ShortenAtEnd along the brace direction.
                PointWeld.setFrom(Pt2)

                V3D = Pt2.Subtract(Pt1)
                V3D.Normalize()
                V3D.Multiply(dbData.ShortenAtEnd)
                PointWeld.Add(V3D)

                WeldG = ThisJoint.CreateWeld(m_WeldsRole, eWeldType.eFillet, UpperWeldSize, PointWeld, SystemCS)

                ' specify relation between the weld head and the connected objects.
                Dim MyObjectsArr1 As AstObjectsArr
                MyObjectsArr1 = ThisJoint.CreateObjectsArray()
                MyObjectsArr1.Add(BraceBeam)
                ' endPlate and ShoulderPart are Nothing unless they were created above, for
                ' example on a middle brace, so only the objects that exist are tied to the weld.
                If Not endPlate Is Nothing Then
                    MyObjectsArr1.Add(endPlate)
                End If

                If Not ShoulderPart Is Nothing Then
                    MyObjectsArr1.Add(ShoulderPart)
                End If
                WeldG.Connect(MyObjectsArr1, eAssembleLocation.eBtmDown)

                ResultObjects.Add(WeldG)

            End If
        Else

            Dim MyObjectsArr1 As AstObjectsArr
            MyObjectsArr1 = ThisJoint.CreateObjectsArray()
            CSysBolt.setFrom(CSys)
            Pt.setFrom(Pt2)
            ' Bolted branch. When IsPCRExist is set, the bolt point drops 3 along Z and the bolt
            ' system is turned over about Y.
            If IsPCRExist Then
                V3D.setFrom(CSys.ZAxis)
                V3D.Normalize()
                V3D.Multiply(-3)
                Pt.Add(V3D)
                CSysBolt.RotateCSAroundY(Math.PI)
            End If
            CSysBolt.Origin = Pt
            ' AndAlso binds tighter than OrElse, so a cleat is made when the fixing on this side
            ' is not ColumnFixing, or when the brace is a middle brace. Otherwise the bolt goes
            ' straight into Support1 on the left or Support2 on the right.
            If (SideDiagonalBraceTopFixingLeft <> "ColumnFixing" AndAlso multiFactor < 0) OrElse SideDiagonalBraceTopFixingRight <> "ColumnFixing" AndAlso multiFactor > 0 OrElse IsMiddle Then

                ' A middle cleat is turned -90 degrees times multiFactor about Z, which is -90 on
                ' the right and +90 on the left.
                If IsMiddle Then CSysBolt.RotateCSAroundZ(-Math.PI / 2 * multiFactor)
                HolePt1.setFrom(Pt)
                HolePt2.setFrom(Pt)

                V3D.Create(dbData.Cleat.Lenght / -2, dbData.HolesPitchY, 0)

                V3D.TransformBy(CSysBolt.Matrix3d)
                HolePt1.Add(V3D)
                V3D.Create(dbData.Cleat.Lenght / 2, dbData.HolesPitchY, 0)
                V3D.TransformBy(CSysBolt.Matrix3d)
                HolePt2.Add(V3D)
                ' This rotation comes after the end points are fixed, so it only turns the cleat
                ' profile about its own length.
                CSysBolt.RotateCSAroundX(Math.PI / 2)
                endPlate = ThisJoint.CreateStraightBeam(dbData.Cleat.ClassName, dbData.Cleat.SectionName, m_DBEndCleatRole, HolePt1, HolePt2, CSysBolt)
                endPlate.SetBeamRefAxis(eProfRefAxis.eMiddle)
                endPlate.Material = DiagonalBraceEndCleatMaterial
                endPlate.Coating = DiagonalBraceEndCleatCoating
                endPlate.Denotation = DiagonalBraceEndCleatName
                endPlate.Note = DiagonalBraceEndCleatOthers
                If DiagonalBraceEndCleatCommodity <> "" Then endPlate.ItemNumber = DiagonalBraceEndCleatCommodity
                ResultObjects.Add(endPlate)

                CSysBolt.setFrom(CSys)
                CSysBolt.Origin = Pt
                ' For a middle brace the hole system is stood up about Y, shifted Cleat.Offset
                ' along local X and flipped on the right. Otherwise it is turned about X and
                ' shifted Cleat.Offset along local Y, negated unless IsPCRExist is set. The hole
                ' is 2 larger than the bolt.
                If IsMiddle Then
                    CSysBolt.RotateCSAroundY(Math.PI / 2)
                    V3D.Create(dbData.Cleat.Offset, 0, 0)
                    CSysBolt.TranslateCS(V3D)
                    If multiFactor > 0 Then CSysBolt.RotateCSAroundX(Math.PI)
                Else
                    CSysBolt.RotateCSAroundX(Math.PI / 2)
                    If IsPCRExist Then V3D.Create(0, dbData.Cleat.Offset, 0) Else V3D.Create(0, -dbData.Cleat.Offset, 0)
                    CSysBolt.TranslateCS(V3D)
                End If
                Dim PartSecHole As Hole
                PartSecHole = endPlate.CreateHolePattern(HoleRole, eHoleType.eCircleCS, ePatternArranger.eRectangularArrangerID, dbData.BoltsDiameter + 2.0#, eBeamEnd.eNone, CSysBolt)
                PartSecHole.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(PartSecHole)

                MyObjectsArr1.Add(endPlate)
            Else
                If multiFactor < 0 Then MyObjectsArr1.Add(Support1) Else MyObjectsArr1.Add(Support2)
            End If
            ' The brace is always the last object in the array, after the cleat or the support.
            MyObjectsArr1.Add(BraceBeam)
            CSysBolt.setFrom(CSys)
            CSysBolt.Origin = Pt
            ' A single bolt (1 by 1 arranger) is placed at the bolt point in the unrotated axes.
            Dim Bolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, dbData.BoltsDiameter, CSysBolt)
            Bolt.AssemblyLocation = eAssembleLocation.eBtmDown
            Bolt.BoltSet = BoltsAssembly
            ' This test must match the one that decided between cleat and support. A cleat
            ' connection uses eBtmDown; a direct support connection uses eUnknown.
            If (SideDiagonalBraceTopFixingLeft <> "ColumnFixing" AndAlso multiFactor < 0) OrElse SideDiagonalBraceTopFixingRight <> "ColumnFixing" AndAlso multiFactor > 0 OrElse IsMiddle Then
                Bolt.Connect(MyObjectsArr1, eAssembleLocation.eBtmDown)
            Else
                Bolt.Connect(MyObjectsArr1, eAssembleLocation.eUnknown)
            End If

            ResultObjects.Add(Bolt)

        End If

        ' The result is True except when a real call found the angle out of range.
        CreateSinglePRIRORASideBrace = DiagonalBraceCreated

    End Function
End Class
