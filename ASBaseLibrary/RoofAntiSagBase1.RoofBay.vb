Imports System.Runtime.InteropServices
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

' A roof bay: the purlins picked bottom to top and, as the roof has them, the eaves beam, the ridge
' eaves beam, the rafters and the eaves-brace cleats; CreateObjects works out the bay from them.
Partial Public Class RoofAntiSagBase1

    ''' <summary>
    ''' Defaults to False, and then CreateObjects drops a picked eaves beam that IsHotRolled calls
    ''' hot-rolled. Only a subclass that sets it True keeps such a beam as EavesBeam.
    ''' </summary>
    Public Property LowerHotRolledEavesIsValid As Boolean
    Public Property UserDefinedControlInBase As Boolean
    Public Property IsEbCleatsRowsApplyToRoof As Boolean
    ''' <summary>
    ''' Defaults to False, and then CreateObjects clears the lower eaves-brace cleats it found, so
    ''' NumberOfLowerEbCleats is 0. The upper flag below does the same for the upper cleats.
    ''' </summary>
    Public Property IsLowerEavesStiffenerSelectionRequired As Boolean
    Public Property IsUpperEavesStiffenerSelectionRequired As Boolean
    Public Property IsCantileverRoofConditionTobeChange As Boolean
    ' Section names of the eaves-brace cleats a user may pick.
    Protected m_EavesBraceCleats() As String = {}

    ''' <summary>
    ''' The picks that are not purlins. Query fills it; for a joint loaded from file, CreateObjects
    ''' fills it from the inputs instead.
    ''' </summary>
    Private m_Picked As New List(Of StraightBeam)
    ''' <summary>
    ''' Kept in pick order. CreateObjects takes element 0 as the bottom purlin and the last element
    ''' as the top one.
    ''' </summary>
    Public Property Purlins As New AstObjectsArr
    Public Property EavesBeam As StraightBeam
    Public Property RidgeEavesBeam As StraightBeam
    Public Property Rafter1 As StraightBeam
    Public Property Rafter2 As StraightBeam
    Public Property LowerEavesBraceCleats As New AstObjectsArr
    Public Property UpperEavesBraceCleats As New AstObjectsArr
    Public Property IsCantilever As Boolean
    Public Property IsBottomEavesHotRolled As Boolean
    Public Property IsRidgeHotRolled As Boolean
    Public Property NumberOfPurlins As Integer
    Public Property NumberOfRows As Integer
    ' X along the purlins from the bay's start, Y up the slope across them, Z square to the roof
    ' with the origin at the underside of the first purlin.
    Public Property SystemCS As New CS3d
    Public Property RoofSlope As Double
    Public Property RoofBaySpan As Double
    Public Property PurlinData As New RailSectionData

    ''' <summary>
    ''' Of the fields from here down, CreateObjects sets only the eaves braces and the weld and bolt
    ''' roles.
    ''' </summary>
    Protected m_PurlinCount, m_RowCount, m_NumberOfRows As Integer
    Protected m_SettingOut() As Double
    Protected m_IsDiagonalBrace(,) As Boolean
    Protected m_StrutFixingBolts(,) As Bolt
    Protected m_StrutData, m_DBStrutData, m_AdjDbStrutData As ColdRolledStrut
    Protected m_DiagonalBrace As DiagonalBrace
    Protected m_EavesBrace, m_RidgeEaves As EavesBrace
    Protected m_SagBarRole, m_StrutEndCleatRole, m_StrutRole, m_DiagonalBraceStadardRole, m_DiagonalBraceHeavyRole As Role
    Protected m_EavesBraceCleatRole, m_EavesBraceRole, m_FBCleatRole As Role
    Protected m_WeldRole, m_StrutBoltsRole, m_DiagonalBraceBoltsRole, m_EavesStiffBoltsRole, m_EavesBoltsRole As Role
    Protected m_EavesBraceBolts1Role, m_EavesBraceBolts2Role As Role

    Public ReadOnly Property IsEavesBeam As Boolean
        Get
            Return EavesBeam IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsRidgeEavesBeam As Boolean
        Get
            Return RidgeEavesBeam IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property NumberOfLowerEbCleats As Integer
        Get
            Return LowerEavesBraceCleats.Count
        End Get
    End Property

    Public ReadOnly Property NumberOfUpperEbCleats As Integer
        Get
            Return UpperEavesBraceCleats.Count
        End Get
    End Property

    ''' <summary>
    ''' Reads through the rule's default Item, which throws KeyNotFoundException until
    ''' SupplyProperties has added the key. The stored Object is converted to the property's type on
    ''' return.
    ''' </summary>
    Public Property RoofSystemType As String
        Get
            Return Item("RoofSystemType").Value
        End Get
        Set(value As String)
            Item("RoofSystemType").Value = value
        End Set
    End Property

    ' DuoPitch or MonoPitch: the building's, which the picked bay cannot show.
    Public Property RoofCondition As String
        Get
            Return Item("RoofCondition").Value
        End Get
        Set(value As String)
            Item("RoofCondition").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The defaults or template tables can replace the coded 0.0. ReadValue turns the text into a
    ''' Double through Val, so "12.5" gives 12.5.
    ''' </summary>
    Public Property SettingOut1 As Double
        Get
            Return Item("SettingOut1").Value
        End Get
        Set(value As Double)
            Item("SettingOut1").Value = value
        End Set
    End Property

    Public Property SettingOut2 As Double
        Get
            Return Item("SettingOut2").Value
        End Get
        Set(value As Double)
            Item("SettingOut2").Value = value
        End Set
    End Property

    Public Property SettingOut3 As Double
        Get
            Return Item("SettingOut3").Value
        End Get
        Set(value As Double)
            Item("SettingOut3").Value = value
        End Set
    End Property

    Public Property SettingOut4 As Double
        Get
            Return Item("SettingOut4").Value
        End Get
        Set(value As Double)
            Item("SettingOut4").Value = value
        End Set
    End Property

    ' The bolt and weld settings of the parts (defaults table).
    Public Property BoltGrade As String
        Get
            Return Item("BoltsGrade").Value
        End Get
        Set(value As String)
            Item("BoltsGrade").Value = value
        End Set
    End Property

    Public Property BoltType As String
        Get
            Return Item("BoltsType").Value
        End Get
        Set(value As String)
            Item("BoltsType").Value = value
        End Set
    End Property

    Public Property BoltAssembly As String
        Get
            Return Item("BoltsAssembly").Value
        End Get
        Set(value As String)
            Item("BoltsAssembly").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Prefix of the bolt roles CreateObjects makes. With the default "Bolt", they are "Bolt#2" to
    ''' "Bolt#7".
    ''' </summary>
    Public Property BoltRoleName As String
        Get
            Return Item("BoltsModelRoleName").Value
        End Get
        Set(value As String)
            Item("BoltsModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Coded as Integer 0, so a table text such as "3" goes through Val and becomes the Integer 3.
    ''' </summary>
    Public ReadOnly Property UpperWeldType As Integer
        Get
            Return Item("UpperWeldType").Value
        End Get
    End Property

    Public ReadOnly Property LowerWeldType As Integer
        Get
            Return Item("LowerWeldType").Value
        End Get
    End Property

    Public ReadOnly Property UpperWeldShape As Integer
        Get
            Return Item("UpperWeldShape").Value
        End Get
    End Property

    Public ReadOnly Property LowerWeldShape As Integer
        Get
            Return Item("LowerWeldShape").Value
        End Get
    End Property

    Public ReadOnly Property UpperWeldPreparation As Integer
        Get
            Return Item("UpperWeldPreparation").Value
        End Get
    End Property

    Public ReadOnly Property LowerWeldPreparation As Integer
        Get
            Return Item("LowerWeldPreparation").Value
        End Get
    End Property

    Public ReadOnly Property UpperWeldSize As Double
        Get
            Return Item("UpperWeldSize").Value
        End Get
    End Property

    Public ReadOnly Property LowerWeldSize As Double
        Get
            Return Item("LowerWeldSize").Value
        End Get
    End Property

    Public ReadOnly Property LowerWeldUpperDist As Double
        Get
            Return Item("LowerWeldUpperDist").Value
        End Get
    End Property

    Public ReadOnly Property WeldSingleLength As Double
        Get
            Return Item("WeldSingleLength").Value
        End Get
    End Property

    Public ReadOnly Property WeldContinuous As Integer
        Get
            Return Item("WeldContinuous").Value
        End Get
    End Property

    Public ReadOnly Property WeldText As String
        Get
            Return Item("WeldText").Value
        End Get
    End Property

    ''' <summary>
    ''' Each key is Persistent with sinceVersion 1, so OutField files it and InField reads it back
    ''' when the stored version is at least 1. The tables may override each key except PurlinCount.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("RoofSystemType", "Standard", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("RoofCondition", "DuoPitch", ePersistency.Persistent, 1, Nothing, True, True)
            For i = 1 To 4
                .Add("SettingOut" & i, 0.0#, ePersistency.Persistent, 1, Nothing, True, True)
            Next
            .AddBoltAndWeldKeys()
            ' Set by Query: the first inputs that are purlins, so that a loaded joint tells them apart.
            .Add("PurlinCount", 0, ePersistency.Persistent, 1, Nothing, False, False)
        End With
    End Sub

    ' The purlins in one selection, bottom to top; then, until the user ends the selection, the
    ' eaves beam, the ridge eaves beam, the rafters and the eaves-brace cleats, in any order.
    Public Overrides Sub Query(pAstUI As AstUI)
        ' Reads the tables once, before the picks.
        MyBase.Query(pAstUI)
        Dim inputs = ThisJoint.CreateObjectsArray()
        ' Whatever order the user picks in is kept; everything below treats it as bottom to top.
        Purlins = pAstUI.PickObjects("Select the purlins, bottom to top")
        m_Picked.Clear()
        Try
            ' This loop ends only when the host cancels the selection with SelectionCancelCode,
            ' which the Catch swallows. Any other COMException leaves Query.
            Do
                For Each o In pAstUI.PickObjects("Select the eaves beam, ridge eaves beam, rafters and eaves brace cleats")
                    m_Picked.Add(o)
                Next
            Loop
        Catch ex As COMException When ex.ErrorCode = ASErrorCodes.SelectionCancelCode
        End Try
        For Each o In Purlins
            inputs.Add(o)
        Next
        For Each o In m_Picked
            inputs.Add(o)
        Next
        ' Purlins first, then the other picks. Together with PurlinCount, this order lets
        ' CreateObjects split a loaded joint's inputs back into the two lists.
        ThisJoint.InputObjects = inputs
        Me("PurlinCount").Value = Purlins.Count
    End Sub

    ' Works out the bay from the picked beams, then makes the result list and the roles the joint
    ' uses but does not make.
    Public Overrides Sub CreateObjects()
        ' Reads the tables and clears IsFirstRun on a rerun. It must run before Purlins(0) is
        ' used, because it also builds the result array.
        MyBase.CreateObjects()
        ' A joint loaded without Query takes its picks back from its inputs, in Query's order.
        If Purlins.Count = 0 Then
            For Each o In ThisJoint.InputObjects
                If Purlins.Count < Me("PurlinCount").Value Then Purlins.Add(o) Else m_Picked.Add(o)
            Next
        End If
        NumberOfPurlins = Purlins.Count
        ' Needs at least one purlin; an empty Purlins fails here.
        Dim first As StraightBeam = Purlins(0), last As StraightBeam = Purlins(NumberOfPurlins - 1)
        Dim cs As New CS3d
        Dim x = first.EndPoint.Subtract(first.StartPoint)
        x.Normalize()
        cs.ZAxis = first.getSysCSStart().ZAxis
        ' Y is Z cross X. If the last purlin's start lies more than 90 degrees off that direction,
        ' X is reversed, which also reverses Y so it points from the first purlin toward the last,
        ' up the slope.
        If last.StartPoint.Subtract(first.StartPoint).GetAngle(cs.ZAxis.CrossProduct(x)) > Math.PI / 2 Then x.Multiply(-1)
        cs.XAxis = x
        cs.YAxis = cs.ZAxis.CrossProduct(x)
        ' The underside of the first purlin, below its start.
        Dim axis As New Axis(cs.ZAxis, first.StartPoint)
        Dim down = cs.ZAxis
        down.Multiply(-99999)
        axis.Origin.Add(down)
        Dim bottom As New Point3d
        axis.IntersectWithBeam(first, bottom)
        cs.Origin = bottom

        ' Cleared so that a rerun does not keep beams found on an earlier run.
        EavesBeam = Nothing : RidgeEavesBeam = Nothing : Rafter1 = Nothing : Rafter2 = Nothing
        Dim rafters As New List(Of StraightBeam)
        Dim lower As New List(Of StraightBeam), upper As New List(Of StraightBeam)
        Dim topY = Centre(cs, last).y
        ' Order of the tests matters. A cleat section name wins even for a beam parallel to the
        ' purlins. A non-parallel beam is a rafter. A parallel beam below the first purlin's
        ' underside is the eaves beam, and one above the last purlin's centre is the ridge eaves
        ' beam. Parallel beams in between are ignored, and among several matches the last pick
        ' wins.
        For Each b In m_Picked
            Dim p = Centre(cs, b)
            Dim along = b.EndPoint.Subtract(b.StartPoint)
            If m_EavesBraceCleats.Contains(b.getProfType().getSectionName(), StringComparer.OrdinalIgnoreCase) Then
                ' Cleats are split at half the top purlin's height: with topY 6000, a cleat at y
                ' 2000 is lower and one at 3500 is upper.
                If p.y < topY / 2 Then lower.Add(b) Else upper.Add(b)
            ElseIf Not along.IsParallelTo(x) Then
                rafters.Add(b)
            ElseIf p.y < 0 Then
                EavesBeam = b
            ElseIf p.y > topY Then
                RidgeEavesBeam = b
            End If
        Next
        If Not IsLowerEavesStiffenerSelectionRequired Then lower.Clear()
        If Not IsUpperEavesStiffenerSelectionRequired Then upper.Clear()
        ' Ordered by their middles along X, in new arrays of the joint.
        LowerEavesBraceCleats = GeometryHelpers.SortedAlong(lower, x)
        UpperEavesBraceCleats = GeometryHelpers.SortedAlong(upper, x)
        IsBottomEavesHotRolled = IsEavesBeam AndAlso IsHotRolled(EavesBeam)
        If IsBottomEavesHotRolled AndAlso Not LowerHotRolledEavesIsValid Then
            EavesBeam = Nothing
            IsBottomEavesHotRolled = False
        End If
        IsRidgeHotRolled = IsRidgeEavesBeam AndAlso IsHotRolled(RidgeEavesBeam)

        ' The bay runs between the rafters; with one rafter it is the purlins' overhang beyond it
        ' (a cantilever), the shorter side; with none, the first purlin's length.
        Dim ends = {Local(cs, first.StartPoint).x, Local(cs, first.EndPoint).x}
        Dim x0 = ends.Min(), x1 = ends.Max()
        rafters.Sort(Function(a, b) Centre(cs, a).x.CompareTo(Centre(cs, b).x))
        IsCantilever = rafters.Count = 1
        ' With more than two rafters, only the outermost two bound the bay.
        If rafters.Count >= 2 Then
            Rafter1 = rafters(0) : Rafter2 = rafters(rafters.Count - 1)
            x0 = Centre(cs, Rafter1).x
            x1 = Centre(cs, Rafter2).x
        ElseIf IsCantilever Then
            Dim r = Centre(cs, rafters(0)).x
            ' Example: ends 0 and 6000 with the rafter at 4500 give 4500 > 1500, so the rafter
            ' becomes Rafter1 and the bay runs from 4500 to 6000, a span of 1500.
            If r - x0 > x1 - r Then
                Rafter1 = rafters(0) : x0 = r
            Else
                Rafter2 = rafters(0) : x1 = r
            End If
        End If
        Dim shift As New Vector3d
        shift.Create(x0, 0, 0)
        cs.TranslateCS(shift)
        SystemCS = cs
        RoofBaySpan = x1 - x0
        ' The Y axis's Z component is the sine of the slope. Min guards Asin against rounding
        ' above 1. Example: 0.0872 gives about 5 degrees.
        RoofSlope = Math.Asin(Math.Min(1, Math.Abs(cs.YAxis.z))) * 180 / Math.PI

        PurlinData = RailSectionData.FromBeam(first)
        ' With no eaves beam, this is an EavesBrace with none of its sizes set.
        m_EavesBrace = EavesBraceOf(EavesBeam)
        m_RidgeEaves = EavesBraceOf(RidgeEavesBeam)

        m_WeldRole = ConstructionHelpers.ConstructRole("Weld", eClassType.ASTFILLETWELD, False)
        m_StrutBoltsRole = BoltRole("#2")
        m_DiagonalBraceBoltsRole = BoltRole("#3")
        m_EavesStiffBoltsRole = BoltRole("#4")
        m_EavesBoltsRole = BoltRole("#5")
        m_EavesBraceBolts1Role = BoltRole("#6")
        m_EavesBraceBolts2Role = BoltRole("#7")
    End Sub

    Private Function BoltRole(suffix As String) As Role
        Dim r = ConstructionHelpers.ConstructRole(BoltRoleName & suffix, eClassType.BOLT_CLASS, False)
        EnableBoltAttributes(r)
        Return r
    End Function

    ''' <summary>
    ''' Works on a copy, so p is not moved; the inverse matrix gives p's coordinates in cs.
    ''' </summary>
    Private Shared Function Local(cs As CS3d, p As Point3d) As Point3d
        Dim q As New Point3d
        q.setFrom(p)
        q.TransformBy(cs.Matrix3d.Inverse)
        Return q
    End Function

    ' The beam's cross-section centre at its middle, in cs.
    Private Shared Function Centre(cs As CS3d, b As StraightBeam) As Point3d
        Return Local(cs, GeometryHelpers.CrossSectionCentre(b))
    End Function

    ' Cold-rolled sections are lipped Z or C sections; any other section is hot-rolled.
    Private Shared Function IsHotRolled(b As StraightBeam) As Boolean
        Dim p = b.getProfType()
        Return Not ((p.SectionKind = "Z" OrElse p.SectionKind = "C") AndAlso p.Lip > 0)
    End Function

    ' The eaves beam's own sizes, which GetEavesBraceData leaves to the caller.
    Private Function EavesBraceOf(b As StraightBeam) As EavesBrace
        Dim e As New EavesBrace
        If b Is Nothing Then Return e
        e.EavesBeamThickness = SideAntiSagBase2.GetRailThickness(b, ManufacturerName)
        e.SetGaugeLines(b)
        Return e
    End Function
End Class
