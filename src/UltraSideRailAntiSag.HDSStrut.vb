' Builds one heavy-duty strut between two neighbouring side rails, SideRails(m_RailCount) and
' SideRails(m_RailCount + 1), at a distance SettingOut along the system X axis. A single probe
' line along the strut's Y axis finds a point on each rail, and these two points drive everything
' after it: a cleat on each rail, the strut beam between them cut at both ends, one factory weld
' joining the strut and both cleats, a site bolt group on each rail, and hole patterns. Flange
' checks on the first and last rail pair can move a rail point by 5 and switch that rail to
' countersunk bolts, and they rewrite the shared SideRailFlushWeb setting. Bolt groups are kept in
' m_StrutFixingBolts by row and rail, so the pair that starts at a rail can reuse the group the
' previous pair left there. Each cleat, beam, cut, weld, new bolt group and hole pattern made here
' is added to ResultObjects.
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports AstSTEELAUTOMATIONLib

Partial Public Class UltraSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' StrutData supplies the strut section, its cleat, bolt counts, pitches, gaps and offsets. The
    ''' method throws CancelRuleException when the probe line misses either rail.
    ''' </summary>
    Private Sub CreateUltraSideHDSStrut(ByVal SettingOut As Double, ByVal StrutData As ASBaseLibrary.ColdRolledStrut)

        Dim StrutCS As CS3d = New CS3dClass
        ' StrutCS keeps the axes of SystemCS and only moves its origin SettingOut along X, so
        ' every later offset is measured along those same axes. For example, a SettingOut of 1500
        ' slides the origin 1500 along X.
        StrutCS.setFrom(SystemCS)

        Dim LocationVector As Vector3d = New Vector3dClass
        Dim LocationPoint As Point3d = New Point3dClass


        LocationVector.setFrom(StrutCS.XAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(SettingOut)

        LocationPoint.setFrom(StrutCS.Origin)
        LocationPoint.Add(LocationVector)

        StrutCS.Origin = LocationPoint

        Dim RailStartPoint As Point3d = New Point3dClass
        Dim RailEndPoint As Point3d = New Point3dClass


        Dim SideRail1 As StraightBeam
        Dim SideRail2 As StraightBeam

        ' The strut spans rail m_RailCount and the next rail, so m_RailCount + 1 must also be a
        ' valid index into SideRails.
        SideRail1 = SideRails.Item(m_RailCount)

        SideRail2 = SideRails.Item(m_RailCount + 1)

        'Get the location of the point on the rail
        RailStartPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        ' The probe starts at local Y = -999999 and Z = GaugeLine1 + GaugeLine2 / 2 (for example
        ' 30 + 70 / 2 = 65) and is then moved into model space.
        RailStartPoint.TransformBy(StrutCS.Matrix3d)

        Dim ToolAxis1 As Axis = New Axis
        ToolAxis1.Direction.setFrom(StrutCS.YAxis)
        ToolAxis1.Origin.setFrom(RailStartPoint)

        Dim Point1 As Point3d = New Point3dClass
        ' Both rail points come from the same line along StrutCS Y, so they share local X and Z
        ' and differ only along Y. The cleat projection and the offsets below rely on that.
        If ToolAxis1.IntersectWithBeam(SideRail1, Point1, eBodyContext.AS_MODEL_CONTEXT, True, False) = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        ' The rail-1 hit is copied out now because Point1 is overwritten by the second probe.
        RailStartPoint.setFrom(Point1)

        If ToolAxis1.IntersectWithBeam(SideRail2, Point1, eBodyContext.AS_MODEL_CONTEXT, True, False) = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        RailEndPoint.setFrom(Point1)

        'Check the flange down width item for both rail

        Dim CheckFlangeFlag1 As Boolean = False
        ' Flag1 ends up set when the check on rail 1 returns False, and flag2 when the check on
        ' rail 2 returns False. Both checks pass the distance Height - GaugeLine1 - GaugeLine2 / 2
        ' - 3, for example 200 - 30 - 35 - 3 = 132.
        Dim CheckFlangeFlag2 As Boolean = True

        If CheckRailFlange(StrutCS, SideRail1, RailEndPoint, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) = False Then
            CheckFlangeFlag1 = True
        End If

        If CheckRailFlange(StrutCS, SideRail2, RailStartPoint, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) Then
            CheckFlangeFlag2 = False
        End If


        ' On the first pair, a set flag1 with Bottom or Both moves the rail-1 point 5 along +Y. A
        ' clear flag1 drops Bottom from SideRailFlushWeb. That member keeps the change after this
        ' call returns, and the rail-1 bolt code below reads it again.
        If m_RailCount = 0 Then
            If CheckFlangeFlag1 Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    LocationVector.setFrom(StrutCS.YAxis)
                    LocationVector.Normalize()

                    LocationVector.Multiply(5)

                    RailStartPoint.Add(LocationVector)
                End If

            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Top"
                ElseIf SideRailFlushWeb = "Bottom" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If

        ' On the last pair, rail 2 is treated the same way but shifted 5 along -Y, unless this is
        ' an eaves beam with a support hanger. In that case, or when flag2 is clear, Top is
        ' dropped, which keeps the countersunk rail-2 bolt branch from running. With NumberOfRails
        ' = 2, both blocks run in the same call.
        If m_RailCount = NumberOfRails - 2 Then
            If CheckFlangeFlag2 AndAlso (IsEavesBeam = False OrElse SideRailSupportHanger = False) Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    LocationVector.setFrom(StrutCS.YAxis)
                    LocationVector.Normalize()

                    LocationVector.Multiply(-5)

                    RailEndPoint.Add(LocationVector)
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Bottom"
                ElseIf SideRailFlushWeb = "Top" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If

        'start creating cleats on the strut

        Dim CleatLocationPoint1 As Point3d = New Point3dClass
        Dim CleatLocationPoint2 As Point3d = New Point3dClass

        ' The rail-1 thickness is used for both cleats, the strut's END_2 cut and the rail-1
        ' holes.
        Dim RailThickness As Double = GetRailThickness(SideRail1, ManufacturerName)

        CleatLocationPoint1.setFrom(RailStartPoint)

        LocationVector.setFrom(StrutCS.YAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(RailThickness)

        CleatLocationPoint1.Add(LocationVector)

        LocationVector.setFrom(StrutCS.XAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(StrutData.Cleat.Offset)

        CleatLocationPoint1.Add(LocationVector)

        LocationVector.setFrom(StrutCS.ZAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(StrutData.Cleat.Lenght / 2)


        CleatLocationPoint1.Add(LocationVector)

        CleatLocationPoint2.setFrom(CleatLocationPoint1)

        ' Until now the cleat point sits one rail thickness off rail 1 along Y, Cleat.Offset along
        ' X and half the cleat length along +Z. Doubling and flipping the Z vector puts the second
        ' point the same distance on the other side, for example +60 and -60 for a Lenght of 120.
        LocationVector.Multiply(-2)
        CleatLocationPoint2.Add(LocationVector)

        Dim CleatCS As CS3d = New CS3dClass
        CleatCS.setFrom(StrutCS)

        ' These two quarter turns orient only the first cleat. The second cleat and the strut each
        ' reset CleatCS from StrutCS and apply their own turns.
        CleatCS.RotateCSAroundY(1.5707963267948966)

        CleatCS.RotateCSAroundX(-1.5707963267948966)

        ' The role suffix is "#5" followed by the rail index and then the row index, so the rail-2
        ' cleat further down takes m_RailCount + 1.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.Assemble, False)

        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        ' Cleat on side of strut
        Dim Cleat As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole,
                                                  CleatLocationPoint2, CleatLocationPoint1, CleatCS)

        Cleat.SetBeamRefAxis(eProfRefAxis.AS_RA_right)

        Cleat.Material = EndCleatMaterial
        Cleat.Coating = EndCleatCoating
        Cleat.Denotation = EndCleatName
        Cleat.Note = EndCleatOthers

        If EndCleatCommodity <> "" Then
            Cleat.ItemNumber = EndCleatCommodity
        End If

        ResultObjects.Add(Cleat)

        ' Cleat on hidden flange of rail
        Dim CleatPlane As plane = New planeClass
        CleatPlane.CreateFromPointAndNormal(RailEndPoint, StrutCS.YAxis)

        ' Projecting onto the plane through RailEndPoint with normal Y keeps the first cleat's X
        ' and Z offsets and replaces its Y with that of the rail-2 point. The rail-thickness
        ' offset along Y is therefore not carried over.
        CleatLocationPoint1.orthoProject(CleatPlane)
        CleatLocationPoint2.orthoProject(CleatPlane)

        CleatCS.setFrom(StrutCS)

        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & CStr(m_RailCount + 1) & CStr(m_RowCount), eClassType.Assemble, False)

        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        CleatCS.RotateCSAroundZ(-1.5707963267948966)

        ' Cleat2 runs from point 1 to point 2, the reverse of Cleat, and its CleatCS has only a
        ' -90° turn about Z.
        Dim Cleat2 As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, CleatLocationPoint1, CleatLocationPoint2, CleatCS)

        Cleat2.SetBeamRefAxis(eProfRefAxis.AS_RA_right)

        Cleat2.Material = EndCleatMaterial
        Cleat2.Coating = EndCleatCoating
        Cleat2.Denotation = EndCleatName
        Cleat2.Note = EndCleatOthers

        If EndCleatCommodity <> "" Then
            Cleat2.ItemNumber = EndCleatCommodity
        End If

        ResultObjects.Add(Cleat2)

        If m_RailCount = NumberOfRails - 2 Then
            ' The last pair's rail-2 cleat is kept per row in m_EavesHangerUnderCleats.
            m_EavesHangerUnderCleats(m_RowCount) = Cleat2

        End If

        'create the SRS
        Dim RailFlangeUpperHide As Double = Cleat.getProfType().getGeometricalData(eProfCommonData.AS_PD_B)

        ' The strut line is offset from both rail points by Cleat.Offset minus the cleat section's
        ' B dimension along X, and by StrutData.Offset along Z. For example, a cleat offset of 50
        ' and B of 40 place it 10 along X.
        CleatLocationPoint1.setFrom(RailStartPoint)

        LocationVector.setFrom(StrutCS.XAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(StrutData.Cleat.Offset - RailFlangeUpperHide)

        CleatLocationPoint1.Add(LocationVector)
        CleatLocationPoint2.setFrom(RailEndPoint)
        CleatLocationPoint2.Add(LocationVector)

        LocationVector.setFrom(StrutCS.ZAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(StrutData.Offset)

        CleatLocationPoint1.Add(LocationVector)
        CleatLocationPoint2.Add(LocationVector)

        CleatCS.setFrom(StrutCS)
        CleatCS.RotateCSAroundZ(1.5707963267948966)

        ' Sections whose name contains "145" (InStr with text compare, so case-insensitive) get an
        ' extra -90° turn about X.
        If InStr(StrutData.SectionName, "145", CompareMethod.Text) > 0 Then CleatCS.RotateCSAroundX(-1.5707963267948966)

        m_SRSRole = ConstructionHelpers.ConstructRole(SRSModelRoleName & "#10" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.Assemble, False)

        RoofAntiSagBase1.EnableBeamAttributes(m_SRSRole)

        ' The strut starts at the rail-2 point and ends at the rail-1 point. The cuts below depend
        ' on this order: END_2 is the rail-1 end and END_1 is the rail-2 end.
        Dim SRSBeam As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SRSRole, CleatLocationPoint2, CleatLocationPoint1, CleatCS)

        SRSBeam.SetBeamRefAxis(StrutData.PointRefFactor)

        SRSBeam.Material = HeavyDutyStrutMaterial
        SRSBeam.Coating = HeavyDutyStrutCoating
        SRSBeam.Denotation = HeavyDutyStrutName
        SRSBeam.Note = HeavyDutyStrutOthers

        If HeavyDutyStrutCommodity <> "" Then
            SRSBeam.ItemNumber = HeavyDutyStrutCommodity
        End If

        SRSBeam.IsMainPart = True

        SRSBeam.MainPartPrefix = HeavyDutyStrutPrefix

        SRSBeam.Assembly = LotOrPhase

        ResultObjects.Add(SRSBeam)

        'create lower weld
        LocationVector.setFrom(StrutCS.YAxis)
        LocationVector.Normalize()

        ' The END_2 cut plane lies RailThickness + EndGap along +Y from the end point, for example
        ' 1.5 + 10 = 11.5.
        LocationVector.Multiply(RailThickness + StrutData.EndGap)

        LocationPoint.setFrom(SRSBeam.EndPoint())

        LocationPoint.Add(LocationVector)

        CleatPlane.CreateFromPointAndNormal(LocationPoint, StrutCS.YAxis)

        Dim SRSBeamLowerShortening As BeamShortening = SRSBeam.addBeamShortening(eBeamEnd.AS_END_2, CleatPlane)
        ResultObjects.Add(SRSBeamLowerShortening)

        'create upper weld
        LocationVector.setFrom(StrutCS.YAxis)
        LocationVector.Normalize()

        ' The END_1 cut plane lies EndGap along -Y from the start point. LocationPoint keeps this
        ' cut point, and the weld is placed there.
        LocationVector.Multiply(StrutData.EndGap * -1)

        LocationPoint.setFrom(SRSBeam.StartPoint())
        LocationPoint.Add(LocationVector)


        CleatPlane.CreateFromPointAndNormal(LocationPoint, StrutCS.YAxis)

        Dim SRSBeamUpperShortening As BeamShortening = SRSBeam.addBeamShortening(eBeamEnd.AS_END_1, CleatPlane)
        ResultObjects.Add(SRSBeamUpperShortening)

        Dim UpperWeld As Weld
        Dim ArrayOfWeldObj As AstObjectsArr
        Dim CrossSectionLocationOfWeld As Point3d = New Point3dClass

        CrossSectionLocationOfWeld.setFrom(LocationPoint)

        ArrayOfWeldObj = ThisJoint.CreateObjectsArray()
        ' One factory weld joins the strut and both cleats at the END_1 cut point, using StrutCS
        ' axes. The upper and lower seams both take LowerWeldDistanceFromUpper.
        ArrayOfWeldObj.Add(SRSBeam)
        ArrayOfWeldObj.Add(Cleat)
        ArrayOfWeldObj.Add(Cleat2)

        UpperWeld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, CrossSectionLocationOfWeld, StrutCS)
        UpperWeld.AssemblyLocation = eAssembleLocation.AS_FACTORY_LOC

        UpperWeld.ChangeSeamType(eWeldSeam.AS_UPPER_WELD, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)

        UpperWeld.ChangeSeamType(eWeldSeam.AS_LOWER_WELD, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)

        UpperWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

        UpperWeld.Connect(ArrayOfWeldObj, eAssembleLocation.AS_FACTORY_LOC)

        ResultObjects.Add(UpperWeld)

        ' Create the pattern of bolts
        Dim ArrayOfObj As AstObjectsArr = ThisJoint.CreateObjectsArray()
        ' The rail-1 group starts out holding only Cleat. SideRail1 is added only when a new group
        ' is made, so a reused group is connected to Cleat alone.
        ArrayOfObj.Add(Cleat)

        Dim Bolt As Bolt
        Dim NumberOfBoltsY As Integer = StrutData.NumberOfBolts_Y

        CleatCS.setFrom(StrutCS)
        CleatCS.Origin = RailStartPoint
        ' The rail-1 pattern is laid out around the rail-1 point with StrutCS turned +90° about X.
        ' It has NumberOfBolts_X bolts at HolesPitch_X, by NumberOfBoltsY bolts at GaugeLine2.
        CleatCS.RotateCSAroundX(1.5707963267948966)

        ' Set the bolt location point
        LocationPoint.setFrom(CleatCS.Origin)
        LocationPoint.TransformBy(SystemCS.Matrix3d.Inverse)

        ' Check if the bolts for the cleat and rail is already exist
        Dim ExistBoltLocationPoint As Point3d = New Point3dClass

        If m_StrutFixingBolts(m_RowCount, m_RailCount) IsNot Nothing Then
            ' Without amend the old bolt, just set the zero point using the system coordinator
            ExistBoltLocationPoint.setFrom(m_StrutFixingBolts(m_RowCount, m_RailCount).cs.Origin)
        End If

        ExistBoltLocationPoint.TransformBy(SystemCS.Matrix3d.Inverse)

        ' A new group is made when none is stored for this row and rail, or when IsBoltsNearBy
        ' rejects the stored group for RailStartPoint with GaugeLine2. The previous pair stores
        ' its rail-2 group at index m_RailCount + 1, so when that group is near, this pair adds
        ' its cleat to it instead of making a second group.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing OrElse Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), RailStartPoint, RailData.GaugeLine2) Then

            ' Countersunk bolts on rail 1 occur only on the first pair when flag1 is set and
            ' Bottom or Both is still in SideRailFlushWeb, the same case that moved the rail-1
            ' point by 5.
            If CheckFlangeFlag1 = True Then
                ' Change the hole method on cleat, if the SRS hide the flange of SideRail
                If m_RailCount = 0 Then
                    If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then

                        ' This group differs from the plain group only in using m_CSKBoltRole and
                        ' type "CSK". After it is made, GoTo SecondRail skips the plain group.
                        Bolt = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", StrutData.HolesPitch_X, RailData.GaugeLine2,
                                                         StrutData.NumberOfBolts_X, NumberOfBoltsY, StrutData.BoltDiameter, CleatCS)

                        Bolt.AssemblyLocation = eAssembleLocation.AS_SITE_LOC
                        Bolt.BoltSet = BoltsAssembly

                        Bolt.SetHoleTolerance(2, True)
                        m_StrutFixingBolts(m_RowCount, m_RailCount) = Bolt

                        ArrayOfObj.Add(SideRail1)

                        Bolt.Connect(ArrayOfObj, eAssembleLocation.AS_SITE_LOC)

                        ResultObjects.Add(Bolt)

                        CreateASObjects.ChangeBoltHolesToCSK(Bolt, SideRail1, ThisJoint)

                        GoTo SecondRail
                    End If
                End If

            End If

            Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, RailData.GaugeLine2,
                                                         StrutData.NumberOfBolts_X, NumberOfBoltsY, StrutData.BoltDiameter, CleatCS)

            Bolt.AssemblyLocation = eAssembleLocation.AS_SITE_LOC
            Bolt.BoltSet = BoltsAssembly

            Bolt.SetHoleTolerance(2, True)
            m_StrutFixingBolts(m_RowCount, m_RailCount) = Bolt

            ArrayOfObj.Add(SideRail1)

            Bolt.Connect(ArrayOfObj, eAssembleLocation.AS_SITE_LOC)

            ResultObjects.Add(Bolt)
        Else
            ' The reused group keeps its own position and settings; only Cleat is connected to it.
            Bolt = m_StrutFixingBolts(m_RowCount, m_RailCount)


            Bolt.Connect(ArrayOfObj, eAssembleLocation.AS_SITE_LOC)
        End If

SecondRail:

        CleatCS.setFrom(StrutCS)
        CleatCS.Origin = RailEndPoint
        NumberOfBoltsY = StrutData.NumberOfBolts_Y

        ' For an eaves beam with a support hanger, the last pair's rail-2 group has one row, and
        ' CleatCS moves by (0, 0, -GaugeLine2 / 2), for example -35 for a gauge of 70.
        If IsEavesBeam AndAlso SideRailSupportHanger Then
            If m_RailCount = NumberOfRails - 2 Then
                NumberOfBoltsY = 1

                LocationVector.Create(0, 0, RailData.GaugeLine2 / -2)

                CleatCS.TranslateCS(LocationVector)
            End If
        End If

        ' This branch can run only when the last-pair test above held, because otherwise Top was
        ' dropped. Its CleatCS is turned -90° about X instead of +90°, and the holes in SideRail2
        ' are made countersunk.
        If CheckFlangeFlag2 Then
            If m_RailCount = NumberOfRails - 2 Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    CleatCS.RotateCSAroundX(-1.5707963267948966)

                    Bolt = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", StrutData.HolesPitch_X, RailData.GaugeLine2,
                    StrutData.NumberOfBolts_X, NumberOfBoltsY, StrutData.BoltDiameter, CleatCS)
                    Bolt.AssemblyLocation = eAssembleLocation.AS_SITE_LOC

                    Bolt.BoltSet = BoltsAssembly

                    Bolt.SetHoleTolerance(2, True)
                    ArrayOfObj = ThisJoint.CreateObjectsArray()

                    ArrayOfObj.Add(Cleat2)
                    ArrayOfObj.Add(SideRail2)


                    ' Storing the group at m_RailCount + 1 lets the next pair in this row find it
                    ' as its rail-1 group.
                    m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = Bolt


                    Bolt.Connect(ArrayOfObj, eAssembleLocation.AS_SITE_LOC)
                    ResultObjects.Add(Bolt)

                    CreateASObjects.ChangeBoltHolesToCSK(Bolt, SideRail2, ThisJoint)

                    GoTo lebolts


                End If
            End If
        End If

        CleatCS.RotateCSAroundX(1.5707963267948966)

        Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, RailData.GaugeLine2,
        StrutData.NumberOfBolts_X, NumberOfBoltsY, StrutData.BoltDiameter, CleatCS)

        Bolt.AssemblyLocation = eAssembleLocation.AS_SITE_LOC

        Bolt.BoltSet = BoltsAssembly

        Bolt.SetHoleTolerance(2, True)
        ArrayOfObj = ThisJoint.CreateObjectsArray()

        ArrayOfObj.Add(Cleat2)
        ArrayOfObj.Add(SideRail2)

        ' The plain rail-2 group is stored the same way, so the next pair can reuse it.
        m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = Bolt

        Bolt.Connect(ArrayOfObj, eAssembleLocation.AS_SITE_LOC)
        ResultObjects.Add(Bolt)

lebolts:
        'create the round hole patterns
        CleatCS.setFrom(StrutCS)

        LocationVector.setFrom(StrutCS.YAxis)
        LocationVector.Normalize()
        ' The rail-1 holes sit RailThickness + CSRotation along +Y and Cleat.Offset along X from
        ' the rail-1 point, with StrutCS turned +90° about Y.
        LocationVector.Multiply(RailThickness + StrutData.CSRotation)

        LocationPoint.setFrom(RailStartPoint)
        LocationPoint.Add(LocationVector)

        LocationVector.setFrom(StrutCS.XAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(StrutData.Cleat.Offset)

        LocationPoint.Add(LocationVector)

        CleatCS.Origin = LocationPoint
        CleatCS.RotateCSAroundY(1.5707963267948966)

        Dim RoleOfType As Role = ConstructionHelpers.ConstructRole("Hole", eClassType.AS_HOLE_CLASS, False)

        ' The hole diameter is BoltDiameter + 2, for example 14 for 12. The same pattern, at the
        ' same CS, is cut into the strut and into Cleat.
        Dim Hole As Hole = SRSBeam.CreateHolePattern(RoleOfType, eHoleType.AS_HT_ROUND, ePatternArranger.AS_PA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.AS_END_1, CleatCS)

        Hole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

        ResultObjects.Add(Hole)

        Dim Hole1 As Hole = Cleat.CreateHolePattern(RoleOfType, eHoleType.AS_HT_ROUND, ePatternArranger.AS_PA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.AS_END_1, CleatCS)

        Hole1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

        ResultObjects.Add(Hole1)

        LocationPoint.setFrom(RailEndPoint)

        LocationVector.setFrom(StrutCS.YAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(StrutData.CSRotation * -1)

        LocationPoint.Add(LocationVector)

        LocationVector.setFrom(StrutCS.XAxis)
        LocationVector.Normalize()
        LocationVector.Multiply(StrutData.Cleat.Offset)

        LocationPoint.Add(LocationVector)

        ' Only the origin moves for the rail-2 holes, to CSRotation along -Y plus Cleat.Offset
        ' along X from the rail-2 point. The +90° turn about Y set for the rail-1 holes still
        ' applies.
        CleatCS.Origin = LocationPoint

        Dim Hole2 As Hole = SRSBeam.CreateHolePattern(RoleOfType, eHoleType.AS_HT_ROUND, ePatternArranger.AS_PA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.AS_END_1, CleatCS)

        Hole2.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

        ResultObjects.Add(Hole2)

        ' The strut and Cleat2 get matching patterns here, just as the strut and Cleat did at rail
        ' 1.
        Dim Hole3 As Hole = Cleat2.CreateHolePattern(RoleOfType, eHoleType.AS_HT_ROUND, ePatternArranger.AS_PA_RECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.AS_END_1, CleatCS)

        Hole3.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

        ResultObjects.Add(Hole3)

    End Sub
End Class
