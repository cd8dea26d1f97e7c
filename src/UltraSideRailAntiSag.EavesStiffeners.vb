' Builds, for one rail row, an eaves stiffener cleat, a packing plate, an optional bottom cleat
' and a bolt group that ties them to the eaves beam. A working coordinate system is taken from
' SystemCS and moved along its X axis by the setting-out distance. A line along its Y axis is
' intersected with the eaves beam, and every part is offset from that point. The parts are
' collected in one objects array, which the row's hanger bolt and a new eaves brace bolt group
' connect. The code shares m_RowCount, the role fields and m_EavesBraceCleats with the rest of the
' class.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports ASBaseLibrary
Imports System.Runtime.InteropServices
Imports ASBaseLibrary.ConstructionHelpers
Imports System.Linq

Partial Public Class UltraSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2
    '----------------------------------------------------------------------------------------------------
#Region "Class Globals"
    '----------------------------------------------------------------------------------------------------

#End Region

    ''' <summary>
    ''' Creates the eaves brace with cleats, stiffeners and packing plates
    ''' </summary>
    ''' <param name="settingOut">The setting out distance from the eaves beam (m)</param>
    Private Sub CreateEavesStiffeners(settingOut As Double)
        ' cs1 starts from SystemCS and is moved along X by settingOut; all later offsets are
        ' measured along its axes.
        Dim cs1 As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass()
        cs1.setFrom(SystemCS)

        Dim v As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass()
        Dim pnt As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()

        v.Create(settingOut, 0, 0)
        cs1.TranslateCS(v)

        ' create insertion point

        Dim insertionPoint As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()
        ' The search line starts at a large negative Y, at height GaugeLine1 + GaugeLine2, and
        ' runs along cs1's Y axis toward the eaves beam.
        insertionPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        insertionPoint.TransformBy(cs1.Matrix3d)
        Dim ins_axis As New ASBaseLibrary.Axis()

        ins_axis.Direction.setFrom(cs1.YAxis)
        ins_axis.Origin.setFrom(insertionPoint)

        Dim ipoint As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()

        ' Without a hit on the eaves beam the rule is cancelled before any part is created.
        If Not ins_axis.IntersectWithBeam(EavesBeam, ipoint, eBodyContext.eBodyContext_Undefined, True, False) Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        insertionPoint.setFrom(ipoint)

        v.setFrom(cs1.ZAxis)
        v.Normalize()
        ' The hit lies at Z = GaugeLine1 + GaugeLine2 in cs1, so this lift puts the insertion
        ' point at Z = Height; for example, Height 200 and gauges 60 + 70 give a hit at 130 and a
        ' lift of 70.
        v.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2)
        insertionPoint.Add(v)

        '    Eaves Stifferners

        ' Create the cs for the stifferner

        Dim cs4 As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass()
        Dim pnt1 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()
        Dim pnt2 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()

        ' Set the refPoint for the start point
        pnt1.setFrom(insertionPoint)
        ' The stiffener's centre is dropped by WebBendDistance and moved along Y by
        ' StiffenerBottomGap from the insertion point.
        v.setFrom(cs1.ZAxis)
        v.Normalize()
        v.Multiply(-EavesBraceData.WebBendDistance)
        pnt1.Add(v)

        v.setFrom(cs1.YAxis)
        v.Normalize()
        v.Multiply(EavesBraceData.StiffenerBottomGap)
        pnt1.Add(v)

        ' Set the refPoint for the end point
        pnt2.setFrom(pnt1)
        ' The ends are spread half the length each way along X, so the stiffener is centred on
        ' that point; a length of 300 gives ±150. Multiply(-1) reuses the same vector for the
        ' opposite end.
        v.setFrom(cs1.XAxis)
        v.Normalize()
        v.Multiply(EavesBraceData.StiffenerLength / 2)
        pnt1.Add(v)
        v.Multiply(-1)
        pnt2.Add(v)

        cs4.setFrom(cs1)

        ' cs4 keeps cs1's axes, sits at the insertion point and is turned -90° about X; it orients
        ' both the stiffener and the packing plate.
        cs4.Origin = insertionPoint
        cs4.RotateCSAroundX(-(Math.PI / 2))

        ' The row count is appended to the role name, so each row gets its own role.
        m_EavesStiffenerCleatRole = ConstructionHelpers.ConstructRole(EavesStiffenerCleatModelRoleName & "#4" & m_RowCount, eClassType.StraightBeam_SC, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_EavesStiffenerCleatRole)
        Dim stiff As StraightBeam = ThisJoint.CreateStraightBeam(EavesBraceData.StiffenerClassName, EavesBraceData.StiffenerSectionName, m_EavesStiffenerCleatRole,
                                          pnt1, pnt2, cs4)
        stiff.SetBeamRefAxis(eProfRefAxis.aTop_center)
        stiff.Material = EavesStiffenerCleatMaterial
        stiff.Coating = EavesStiffenerCleatCoating
        stiff.Denotation = EavesStiffenerCleatName
        stiff.Note = EndCleatOthers
        ' An empty commodity leaves ItemNumber unset.
        If EavesStiffenerCleatCommodity <> "" Then
            stiff.ItemNumber = EavesStiffenerCleatCommodity
        End If
        ResultObjects.Add(stiff)
        ' Add the bolt for the hanger

        Dim boltObjects As AstObjectsArr = ThisJoint.CreateObjectsArray()

        ' Hanger bolt
        boltObjects.Add(stiff)
        boltObjects.Add(EavesBeam)
        ' The hanger bolt for this row is optional; when present it is connected to the stiffener
        ' and the eaves beam collected so far.
        If m_EavesHangerBolt(m_RowCount) IsNot Nothing Then
            m_EavesHangerBolt(m_RowCount).Connect(boltObjects, eAssembleLocation.aAL_undefined)
        End If

        '    Eaves Brace packing Plates
        pnt1.setFrom(insertionPoint)
        ' Set the refPoint for the start point
        v.setFrom(cs1.ZAxis)
        v.Normalize()
        v.Multiply(-EavesBraceData.WebBendDistance)
        pnt1.Add(v)
        v.setFrom(cs1.YAxis)
        v.Normalize()
        ' The packing plate is centred midway between the two eaves beam gauge lines, at
        ' GaugeLine1 + GaugeLine2 / 2 along Y.
        v.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
        pnt1.Add(v)

        ' Set the refPoint for the end point
        pnt2.setFrom(pnt1)
        v.setFrom(cs1.YAxis)
        v.Normalize()
        v.Multiply(EavesBraceData.EavesBeamGaugeLine2 / 2 + EavesBraceData.PackingPlateEndDist)
        pnt1.Add(v)
        v.Multiply(-1)
        pnt2.Add(v)

        Dim packingPlate As StraightBeam = ThisJoint.CreateStraightBeam(EavesBraceData.PpClassName, EavesBraceData.PpSectionName,
                                                     m_PackingPlateRole, pnt1, pnt2, cs4)
        packingPlate.SetBeamRefAxis(eProfRefAxis.aLeft_center)
        packingPlate.Material = EavesStiffenerCleatMaterial
        packingPlate.Coating = EavesStiffenerCleatCoating
        packingPlate.Denotation = EavesStiffenerCleatName
        packingPlate.Note = EndCleatOthers
        If EavesStiffenerCleatCommodity <> "" Then
            packingPlate.ItemNumber = EavesStiffenerCleatCommodity
        End If
        ResultObjects.Add(packingPlate)
        ' The plate joins the objects array only after the hanger bolt's Connect call.
        boltObjects.Add(packingPlate)
        ' The bottom cleat is built only when EavesBraceCleat is set.
        If EavesBraceCleat Then
            '    Eaves Brace bottom cleats
            pnt1.setFrom(insertionPoint)
            ' Set the refPoint for the start point
            v.setFrom(cs1.YAxis)
            v.Normalize()
            v.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
            pnt1.Add(v)
            v.setFrom(cs1.XAxis)
            v.Normalize()
            ' The cleat is set out sideways by SetoutDistance + BottomCleatThickness along -X, or
            ' along +X when the hand is changed.
            v.Multiply(-EavesBraceData.SetoutDistance - EavesBraceData.BottomCleatThickness)
            If EavesBraceCleatChangeHand Then
                v.Multiply(-1)
            End If
            pnt1.Add(v)
            ' The stiffener's own profile thickness is read so that the cleat is placed that much
            ' lower than the stiffener.
            Dim stiffThickness As Double = stiff.getProfType().getGeometricalData(eProfCommonData.aThickness)
            v.setFrom(cs1.ZAxis)
            v.Normalize()
            v.Multiply(-EavesBraceData.WebBendDistance - stiffThickness)
            pnt1.Add(v)

            ' Set the refPoint for the end point
            pnt2.setFrom(pnt1)
            v.setFrom(cs1.YAxis)
            v.Normalize()
            v.Multiply(EavesBraceData.BottomCleatLength / 2)
            pnt1.Add(v)
            v.Multiply(-1)
            pnt2.Add(v)
            ' cs4 is reset to cs1's axes and position, then turned 90° about Z and 180° about X
            ' for the cleat.
            cs4.setFrom(cs1)
            cs4.RotateCSAroundZ(Math.PI / 2)
            cs4.RotateCSAroundX(Math.PI)

            m_EavesBraceCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatModelRoleName & "#3" & m_RowCount, eClassType.StraightBeam_SC, False)
            ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)
            Dim cleatBeam As StraightBeam
            ' A changed hand also swaps the end points, which reverses the cleat's run direction
            ' as well as its side.
            If EavesBraceCleatChangeHand Then
                cleatBeam = ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName,
                                                         EavesBraceData.BottomCleatSectionName, m_EavesBraceCleatRole,
                                                         pnt2, pnt1, cs4)
            Else
                cleatBeam = ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName,
                                                         EavesBraceData.BottomCleatSectionName, m_EavesBraceCleatRole,
                                                         pnt1, pnt2, cs4)
            End If
            cleatBeam.SetBeamRefAxis(eProfRefAxis.aTop_center)
            cleatBeam.Material = EavesBraceCleatMaterial
            cleatBeam.Coating = EavesBraceCleatCoating
            cleatBeam.Denotation = EavesBraceCleatName
            cleatBeam.Note = EndCleatOthers
            If EavesBraceCleatCommodity <> "" Then
                cleatBeam.ItemNumber = EavesBraceCleatCommodity
            End If
            boltObjects.Add(cleatBeam)
            ' The cleat is kept in m_EavesBraceCleats rather than being added to ResultObjects
            ' here.
            m_EavesBraceCleats.Add(cleatBeam)
        End If

        ' Create the Eaves Brace Bolts
        cs4.setFrom(cs1)
        cs4.Origin = insertionPoint
        ' The bolt system sits at the insertion point, moved along Y to the midpoint between the
        ' gauge lines, the same centre as the packing plate.
        v.Create(0, EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2, 0)
        cs4.TranslateCS(v)
        Dim boltType As String
        Dim eavesBraceBolt As Bolt
        boltType = BoltsType

        ' Countersunk bolts override the configured bolt type with "CSK".
        If CounterSunkBolts Then
            boltType = "CSK"
        End If

        eavesBraceBolt = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, boltType,
                                                0, EavesBraceData.EavesBeamGaugeLine2, 1, 2,
                                                EavesBraceData.WebBoltsDiameter, cs4)
        eavesBraceBolt.AssemblyLocation = eAssembleLocation.aAL_undefined
        eavesBraceBolt.BoltSet = BoltsAssembly
        eavesBraceBolt.SetHoleTolerance(2, True)
        ' The brace bolts connect everything collected: the stiffener, the eaves beam, the packing
        ' plate and, when built, the bottom cleat.
        eavesBraceBolt.Connect(boltObjects, eAssembleLocation.aAL_undefined)
        ResultObjects.Add(eavesBraceBolt)

        ' Support for CSK bolts
        If CounterSunkBolts Then
            ' The bolt holes are switched to countersunk in the eaves beam after the bolts have
            ' been connected.
            CreateASObjects.ChangeBoltHolesToCSK(eavesBraceBolt, EavesBeam, ThisJoint)
        End If

    End Sub


End Class
