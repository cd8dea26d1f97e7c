' Builds one strut between two neighbouring purlins of the roof anti-sag joint, at a given
' distance along the system X axis. It first finds where a line along local Y, at gauge-line
' height, meets the purlins at m_PurlinCount and m_PurlinCount + 1. It then places an end cleat at
' each purlin and the strut between them with planar end cuts, welds strut and cleats together,
' bolts each cleat to its purlin and adds hole patterns. Every created object goes into
' ResultObjects. Bolt groups are kept in m_StrutFixingBolts, indexed by row and purlin, so a group
' placed on a purlin by an earlier strut can be reused rather than duplicated.
Imports System.Math
Imports DSCGEOMCOMLib
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

    ''' <summary>
    ''' Needs Purlins to hold items at m_PurlinCount and m_PurlinCount + 1, and needs SystemCS,
    ''' PurlinData and the counters set beforehand; it throws CancelRuleException when the line
    ''' misses either purlin.
    ''' </summary>
    Private Sub CreateUltraRoofHDSStrut(ByVal SettingOut As Double, ByVal StrutData As ASBaseLibrary.ColdRolledStrut)
        'Create a CS parallel to the system CS translated for the SettingOut
        Dim Csu As CS3d = New CS3d
        ' Csu keeps SystemCS's axes and only moves its origin along X by SettingOut, so a
        ' SettingOut of 1500 shifts it 1500 along the system X axis.
        Csu.setFrom(SystemCS)
        Dim stVector As Vector3d = New Vector3d
        Dim stPoint As Point3d = New Point3d
        stVector.setFrom(Csu.XAxis)
        stVector.Normalize()
        stVector.Multiply(SettingOut)
        stPoint.setFrom(Csu.Origin)
        stPoint.Add(stVector)
        Csu.Origin = stPoint

        'Find the intersection of the centre line of the HDS with the two purlins below it
        Dim stPoint1 As Point3d = New Point3d
        Dim stPoint2 As Point3d = New Point3d
        Dim PPurlin As StraightBeam = Purlins.Item(m_PurlinCount)
        Dim NPurlin As StraightBeam = Purlins.Item(m_PurlinCount + 1)
        ' The point sits far along negative local Y so the search line starts well clear of both
        ' purlins; its height is GaugeLine1 plus half of GaugeLine2, so gauge lines of 40 and 60
        ' give 70.
        stPoint1.Create(0, -999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        stPoint1.TransformBy(Csu.Matrix3d)
        Dim stTempAxis As Axis = New Axis
        stTempAxis.Direction.setFrom(Csu.YAxis)
        stTempAxis.Origin.setFrom(stPoint1)
        Dim tempPoint As Point3d = New Point3d
        ' Reuses the same axis and the same temporary point for both purlins, so each hit is
        ' copied out before the next intersection overwrites it.
        If Not stTempAxis.IntersectWithBeam(PPurlin, tempPoint, 0, True, False) Then _
                Throw New CancelRuleException("No intersection point was found.")
        stPoint1.setFrom(tempPoint)
        If Not stTempAxis.IntersectWithBeam(NPurlin, tempPoint, 0, True, False) Then _
                Throw New CancelRuleException("No intersection point was found.")
        stPoint2.setFrom(tempPoint)

        'Create the end cleats
        Dim TempStPoint1 As Point3d = New Point3d
        Dim TempStPoint2 As Point3d = New Point3d
        ' This thickness offsets the upper cleat and, later, the strut's upper end cut and its
        ' upper hole origin.
        Dim dTopPurlinThickness As Double = SideAntiSagBase2.GetRailThickness(PPurlin, ManufacturerName)
        TempStPoint1.setFrom(stPoint1)
        stVector.setFrom(Csu.YAxis)
        stVector.Normalize()
        stVector.Multiply(dTopPurlinThickness)
        TempStPoint1.Add (stVector)
        stVector.setFrom(Csu.XAxis)
        stVector.Normalize()
        stVector.Multiply(-StrutData.Cleat.Offset)
        TempStPoint1.Add (stVector)
        stVector.setFrom(Csu.ZAxis)
        stVector.Normalize()
        ' The two cleat ends lie half the cleat length either side along Z, so a length of 100
        ' gives ends at +50 and -50; multiplying the same vector by -2 gives the second end.
        stVector.Multiply(StrutData.Cleat.Lenght / 2)
        TempStPoint1.Add (stVector)
        TempStPoint2.setFrom(TempStPoint1)
        stVector.Multiply(-2)
        TempStPoint2.Add (stVector)

        'SRS End Cleat for the SRS nearer the purlin above the anti-sag
        Dim TempCS As CS3d = New CS3d
        TempCS.setFrom(Csu)
        TempCS.RotateCSAroundY(PI / 2)
        TempCS.RotateCSAroundX(-PI / 2)
        ' The role name joins the purlin and row numbers as text, so purlin 3 in row 1 gives
        ' "#831".
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#8" & m_PurlinCount & m_RowCount, eClassType.BEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        Dim UpperCleat As StraightBeam
        UpperCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, TempStPoint1, TempStPoint2, TempCS)
        UpperCleat.SetBeamRefAxis(eProfRefAxis.AS_RA_right)
        UpperCleat.Material = SRSEndCleatEndCleatMaterial
        UpperCleat.Coating = SRSEndCleatCoating
        UpperCleat.Denotation = SRSEndCleatName
        UpperCleat.Note = SRSEndCleatOthers
        If Not SRSEndCleatCommodity = "" Then _
                UpperCleat.ItemNumber = SRSEndCleatCommodity
        ResultObjects.Add(UpperCleat)

        'SRS End Cleat for the SRS nearer the purlin below the anti-sag
        Dim stPlane As Plane = New plane
        ' Projecting both ends onto a plane through stPoint2 that is normal to Y moves the cleat
        ' to the lower purlin's Y level. Unlike the upper cleat, it gets no purlin-thickness
        ' offset.
        stPlane.CreateFromPointAndNormal(stPoint2, Csu.YAxis)
        TempStPoint1.orthoProject(stPlane)
        TempStPoint2.orthoProject(stPlane)
        TempCS.setFrom(Csu)
        ' The row number is appended a second time so this role name differs from the upper
        ' cleat's.
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#8" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.BEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        TempCS.RotateCSAroundZ(-PI / 2)
        Dim LowerCleat As StraightBeam
        LowerCleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, TempStPoint2, TempStPoint1, TempCS)
        LowerCleat.SetBeamRefAxis(eProfRefAxis.AS_RA_right)
        LowerCleat.Material = SRSEndCleatEndCleatMaterial
        LowerCleat.Coating = SRSEndCleatCoating
        LowerCleat.Denotation = SRSEndCleatName
        LowerCleat.Note = SRSEndCleatOthers
        If Not SRSEndCleatCommodity = "" Then _
                LowerCleat.ItemNumber = SRSEndCleatCommodity
        ResultObjects.Add(LowerCleat)

        'Construct The Strut
        Dim TempMemberThick As Double = UpperCleat.getProfType().getGeometricalData(eProfCommonData.PROF_DATA_THICKNESS)
        TempStPoint1.setFrom(stPoint1)
        stVector.setFrom(Csu.XAxis)
        stVector.Normalize()
        stVector.Multiply(StrutData.Cleat.Offset - TempMemberThick)
        stVector.Multiply(-1)
        TempStPoint1.Add (stVector)

        TempStPoint2.setFrom(stPoint2)
        TempStPoint2.Add (stVector)
        stVector.setFrom(Csu.ZAxis)
        stVector.Normalize()
        stVector.Multiply(StrutData.Offset)
        TempStPoint1.Add (stVector)
        TempStPoint2.Add (stVector)

        'Construct the Strut
        TempCS.setFrom(Csu)
        TempCS.RotateCSAroundZ(PI / 2)
        m_StrutRole = ConstructRole(SRSModelRoleName & "#31" & m_PurlinCount & m_RowCount, eClassType.BEAM, False)
        EnableBeamAttributes(m_StrutRole)
        Dim stStartBeamShortening As BeamShortening
        Dim stEndBeamSHortening As BeamShortening
        Dim TempSTR As StraightBeam
        ' Sections whose name contains "145", compared without case, are turned a further quarter
        ' turn about X and drawn from the lower point to the upper one.
        If InStr(StrutData.SectionName, "145", vbTextCompare) > 0 Then
            TempCS.RotateCSAroundX(-PI / 2)
            ' In either branch the cut beside the upper purlin lies at the purlin thickness plus
            ' EndGap along Y, and the cut beside the lower purlin lies at EndGap against Y. Only
            ' which of these is the beam's start or end changes.
            TempSTR = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_StrutRole, TempStPoint2, TempStPoint1, TempCS)
            TempSTR.SetBeamRefAxis(StrutData.PointRefFactor)
            stVector.setFrom(Csu.YAxis)
            stVector.Normalize()
            stVector.Multiply(dTopPurlinThickness + StrutData.EndGap)
            stPoint.setFrom(TempSTR.EndPoint)
            stPoint.Add (stVector)
            stPlane.CreateFromPointAndNormal(stPoint, Csu.YAxis)
            ' Each cut plane is normal to Y and passes through the offset point. The cut is
            ' applied to whichever beam end lies nearest the upper purlin in this branch.
            stEndBeamSHortening = TempSTR.addBeamShortening(eBeamEnd.eENDBeam, stPlane)
            ResultObjects.Add(stEndBeamSHortening)
            stVector.setFrom(Csu.YAxis)
            stVector.Normalize()
            stVector.Multiply(StrutData.EndGap * -1)
            stPoint.setFrom(TempSTR.StartPoint)
            stPoint.Add (stVector)
            stPlane.CreateFromPointAndNormal(stPoint, Csu.YAxis)
            stStartBeamShortening = TempSTR.addBeamShortening(eBeamEnd.eSTARTBeam, stPlane)
            ResultObjects.Add(stStartBeamShortening)
        Else
            ' Drawn from the upper point to the lower one, so here the start is at the upper
            ' purlin.
            TempSTR = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_StrutRole, TempStPoint1, TempStPoint2, TempCS)
            TempSTR.SetBeamRefAxis(StrutData.PointRefFactor)
            stVector.setFrom(Csu.YAxis)
            stVector.Normalize()
            stVector.Multiply(dTopPurlinThickness + StrutData.EndGap)
            stPoint.setFrom(TempSTR.StartPoint)
            stPoint.Add (stVector)
            stPlane.CreateFromPointAndNormal(stPoint, Csu.YAxis)
            stStartBeamShortening = TempSTR.addBeamShortening(eBeamEnd.eSTARTBeam, stPlane)
            ResultObjects.Add(stStartBeamShortening)
            stVector.setFrom(Csu.YAxis)
            stVector.Normalize()
            stVector.Multiply(StrutData.EndGap * -1)
            stPoint.setFrom(TempSTR.EndPoint)
            stPoint.Add (stVector)
            stPlane.CreateFromPointAndNormal(stPoint, Csu.YAxis)
            stEndBeamSHortening = TempSTR.addBeamShortening(eBeamEnd.eENDBeam, stPlane)
            ResultObjects.Add(stEndBeamSHortening)
        End If
        TempSTR.Material = SRSMaterial
        TempSTR.Coating = SRSCoating
        TempSTR.Denotation = SRSName
        TempSTR.Note = SRSOthers
        If Not SRSCommodity = "" Then _
                TempSTR.ItemNumber = SRSCommodity
        ' Only the strut is marked as the main part, with the configured prefix and LotOrPhase as
        ' its assembly.
        TempSTR.IsMainPart = True
        TempSTR.MainPartPrefix = SRSPrefix
        TempSTR.Assembly = LotOrPhase
        ResultObjects.Add(TempSTR)

        'Welds between the SRSs and the HDS
        Dim AstWeld As Weld
        Dim TempJointsArr As AstObjectsArr
        Dim stTempPoint As Point3d = New Point3d
        ' stPoint still holds the last cut-plane point, which in both branches lies at the strut
        ' end beside the lower purlin, so the weld is placed there.
        stTempPoint.setFrom(stPoint)
        TempJointsArr = ThisJoint.CreateObjectsArray
        TempJointsArr.Add(TempSTR)
        TempJointsArr.Add(UpperCleat)
        TempJointsArr.Add(LowerCleat)
        ' One weld object joins the strut to both cleats, with upper and lower seams set from the
        ' shared weld settings.
        AstWeld = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, stTempPoint, Csu)
        AstWeld.AssemblyLocation = eAssembleLocation.eTOP_ASSEMBLY
        AstWeld.ChangeSeamType(eWeldSeam.eUPPER_SEAM, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
        AstWeld.ChangeSeamType(eWeldSeam.eLOWER_SEAM, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
        AstWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        AstWeld.Connect(TempJointsArr, eAssembleLocation.eTOP_ASSEMBLY)
        ResultObjects.Add(AstWeld)

        'Create infinit mid bolts to fix the end cleats to the purlins.
        Dim TempBoltsCollection As AstObjectsArr = ThisJoint.CreateObjectsArray
        TempBoltsCollection.Add(UpperCleat)
        Dim TempBolt As Bolt
        Dim TempNumOfYBolts As Integer = StrutData.NumberOfBolts_Y

        'Bolts between the strut and upper purlin
        TempCS.setFrom(Csu)
        TempCS.Origin = stPoint1
        TempCS.RotateCSAroundX(PI / 2)
        stPoint.setFrom(TempCS.Origin)
        stPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim stPoint3 As Point3d = New Point3d
        ' When a group is stored for this row and purlin, its origin is read and, like the strut's
        ' upper origin, mapped back into system coordinates.
        If Not m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing Then stPoint3.setFrom(m_StrutFixingBolts(m_RowCount, m_PurlinCount).cs.Origin)
        stPoint3.TransformBy(SystemCS.Matrix3d.Inverse)
        ' A stored group is reused when IsBoltsNearBy, given GaugeLine2, accepts it against
        ' stPoint1. The group is then connected only to the new upper cleat, because it was made
        ' with the purlin already in its connection.
        If m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing OrElse _
                Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_PurlinCount), stPoint1, PurlinData.GaugeLine2) Then

            ' The grid uses HolesPitch_X and NumberOfBolts_X across one way and GaugeLine2 and
            ' NumberOfBolts_Y the other, centred on the rotated CS whose origin is the purlin hit
            ' point.
            TempBolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, TempNumOfYBolts, StrutData.BoltDiameter, TempCS)
            TempBolt.AssemblyLocation = eAssembleLocation.eBOTTOM_ASSEMBLY
            TempBolt.BoltSet = BoltAssembly
            TempBolt.SetHoleTolerance(2, True)
            m_StrutFixingBolts(m_RowCount, m_PurlinCount) = TempBolt
            TempBoltsCollection.Add (PPurlin)
            TempBolt.Connect(TempBoltsCollection, eAssembleLocation.eBOTTOM_ASSEMBLY)
            ResultObjects.Add(TempBolt)
        Else
            TempBolt = m_StrutFixingBolts(m_RowCount, m_PurlinCount)
            TempBolt.Connect(TempBoltsCollection, eAssembleLocation.eBOTTOM_ASSEMBLY)
        End If

        'Bolts between the strut and lower purlin
        TempCS.setFrom(Csu)
        TempCS.Origin = stPoint2
        TempNumOfYBolts = StrutData.NumberOfBolts_Y
        TempCS.RotateCSAroundX(PI / 2)
        TempBolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, TempNumOfYBolts, StrutData.BoltDiameter, TempCS)
        TempBolt.AssemblyLocation = eAssembleLocation.eBOTTOM_ASSEMBLY
        TempBolt.BoltSet = BoltAssembly
        TempBolt.SetHoleTolerance(2, True)
        TempBoltsCollection = ThisJoint.CreateObjectsArray
        TempBoltsCollection.Add (LowerCleat)
        TempBoltsCollection.Add (NPurlin)
        ' The group is stored at m_PurlinCount + 1, the slot the upper-purlin lookup reads when
        ' this method runs with m_PurlinCount one higher.
        m_StrutFixingBolts(m_RowCount, m_PurlinCount + 1) = TempBolt
        TempBolt.Connect(TempBoltsCollection, eAssembleLocation.eBOTTOM_ASSEMBLY)
        ResultObjects.Add(TempBolt)

        'Create holes in the strut and the cleats
        Dim TempCompHole As Hole
        Dim TempHoleRole As Role
        TempCS.setFrom(Csu)
        stVector.setFrom(Csu.YAxis)
        stVector.Normalize()
        ' The hole origin is moved along Y by the purlin thickness plus StrutData.CSRotation and
        ' back along X by the cleat offset, which is the same X shift the upper cleat was given.
        stVector.Multiply((dTopPurlinThickness + StrutData.CSRotation))
        stPoint.setFrom(stPoint1)
        stPoint.Add (stVector)
        stVector.setFrom(Csu.XAxis)
        stVector.Normalize()
        stVector.Multiply(-StrutData.Cleat.Offset)
        stPoint.Add (stVector)
        TempCS.Origin = stPoint

        TempCS.RotateCSAroundY(PI / 2)
        TempHoleRole = ConstructRole("Hole", eClassType.HOLE, False)
        ' The holes are 2 larger than the bolts, so a bolt diameter of 12 gives holes of 14. The
        ' same CS and pattern are used for the strut and the upper cleat so their holes line up.
        TempCompHole = TempSTR.CreateHolePattern(TempHoleRole, eHoleType.eCIRCULAR, ePatternArranger.eRECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.eSTARTBeam, TempCS)
        TempCompHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(TempCompHole)
        TempCompHole = UpperCleat.CreateHolePattern(TempHoleRole, eHoleType.eCIRCULAR, ePatternArranger.eRECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.eSTARTBeam, TempCS)
        TempCompHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(TempCompHole)

        stPoint.setFrom(stPoint2)
        stVector.setFrom(Csu.YAxis)
        stVector.Normalize()
        stVector.Multiply((StrutData.CSRotation * -1))
        stPoint.Add (stVector)
        stVector.setFrom(Csu.XAxis)
        stVector.Normalize()
        stVector.Multiply(StrutData.Cleat.Offset)
        stPoint.Add (stVector)
        ' Only the origin changes, so the quarter turn about Y applied above still holds for the
        ' lower patterns. This origin is moved against Y by CSRotation, with no thickness term.
        TempCS.Origin = stPoint
        TempCompHole = TempSTR.CreateHolePattern(TempHoleRole, eHoleType.eCIRCULAR, ePatternArranger.eRECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.eSTARTBeam, TempCS)
        TempCompHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(TempCompHole)
        ' The lower cleat gets the same pattern at the same CS as the strut's second pattern so
        ' these holes also line up.
        TempCompHole = LowerCleat.CreateHolePattern(TempHoleRole, eHoleType.eCIRCULAR, ePatternArranger.eRECTANGULAR, StrutData.BoltDiameter + 2, eBeamEnd.eSTARTBeam, TempCS)
        TempCompHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
        ResultObjects.Add(TempCompHole)
    End Sub

End Class
