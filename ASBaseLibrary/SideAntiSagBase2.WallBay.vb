Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

' The wall bay a side-rail joint works on: the rails (bottom to top), the two supports, the eaves beam
' if there is one, and the wall's coordinate system worked out from them.
Partial Public Class SideAntiSagBase2

    Private m_SideRails As New List(Of StraightBeam)
    Private m_Support1 As StraightBeam
    Private m_Support2 As StraightBeam
    Private m_EavesBeam As StraightBeam
    Private m_SystemCS As New CS3d
    Private m_RailData As RailSectionData
    Private m_BaySpan As Double

    Protected m_NumberOfRows As Integer
    Protected m_SettingOut() As Double
    Protected m_RailCount As Integer
    Protected m_RowCount As Integer
    Protected m_IsDiagonalBrace(,) As Boolean
    Protected m_StrutFixingBolts(,) As Bolt
    Protected EavesBraceData As New EavesBrace

    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With Me.JointProperties
            .Add("SideRailSystemType", "Standard", ePersistency.Persistent, , , True, True)
            .Add("SettingOut1", 0.0, ePersistency.Persistent, , , True, True)
            .Add("SettingOut2", 0.0, ePersistency.Persistent, , , True, True)
            .Add("SettingOut3", 0.0, ePersistency.Persistent, , , True, True)
            .Add("SettingOut4", 0.0, ePersistency.Persistent, , , True, True)
            ' Set by Query: whether the last input is an eaves beam.
            .Add("IsEavesBeam", False, ePersistency.Persistent, , , False, False)
        End With
    End Sub

    ' Picks the side rails, the two supports and, where the wall has one, the eaves beam; the inputs
    ' are kept in the joint in that order, the rails bottom to top.
    Public Overrides Sub Query(pAstUI As AstUI)
        MyBase.Query(pAstUI)
        Dim inputs As AstObjectsArr = ThisJoint.CreateObjectsArray()
        Dim rails As AstObjectsArr = pAstUI.PickObjects("Select the side rails")
        inputs.Add(pAstUI.PickObject("Select the first support"))
        inputs.Add(pAstUI.PickObject("Select the second support"))
        For Each rail In GeometryHelpers.SortedAlong(rails, Vector(0, 0, 1))
            inputs.Add(rail)
        Next
        Dim eaves = GeneralHelpers.PickOrNothing(pAstUI, "Select the eaves beam")
        Me("IsEavesBeam").Value = eaves IsNot Nothing
        If eaves IsNot Nothing Then inputs.Add(eaves)
        ThisJoint.InputObjects = inputs
    End Sub

    ' Works out the bay from the joint's inputs before the joint builds on it.
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        Dim inputs As New List(Of StraightBeam)
        For Each obj As StraightBeam In ThisJoint.InputObjects
            inputs.Add(obj)
        Next
        m_EavesBeam = If(IsEavesBeam, inputs(inputs.Count - 1), Nothing)
        m_SideRails = inputs.GetRange(2, inputs.Count - 2 - If(IsEavesBeam, 1, 0))
        m_RailData = RailSectionData.FromBeam(m_SideRails(0))
        If IsEavesBeam Then EavesBraceData.SetGaugeLines(m_EavesBeam)

        ' Y up the wall, Z out of it (from the supports to the rails), X = Y x Z along the rails.
        Dim bottom As Point3d = GeometryHelpers.CrossSectionCentre(m_SideRails(0))
        Dim xDir As Vector3d = m_SideRails(0).EndPoint.Subtract(m_SideRails(0).StartPoint)
        xDir.Normalize()
        Dim yDir As Vector3d = Orthogonal(Vector(0, 0, 1), xDir)
        Dim zDir As Vector3d = Orthogonal(Orthogonal(bottom.Subtract(GeometryHelpers.CrossSectionCentre(inputs(0))), xDir), yDir)
        xDir = yDir.CrossProduct(zDir)

        ' Support 1 is the one at the start of X; the origin lies on its axis, level with the bottom
        ' rail, in the rails' face against the supports.
        m_Support1 = inputs(0)
        m_Support2 = inputs(1)
        m_BaySpan = Dot(GeometryHelpers.CrossSectionCentre(m_Support2).Subtract(GeometryHelpers.CrossSectionCentre(m_Support1)), xDir)
        If m_BaySpan < 0 Then
            m_Support1 = inputs(1)
            m_Support2 = inputs(0)
            m_BaySpan = -m_BaySpan
        End If
        Dim offset As Vector3d = Vector(xDir.x, xDir.y, xDir.z)
        offset.Multiply(Dot(GeometryHelpers.CrossSectionCentre(m_Support1).Subtract(bottom), xDir))
        Dim origin As New Point3d
        origin.setFrom(bottom)
        origin.Add(offset)
        offset = Vector(zDir.x, zDir.y, zDir.z)
        offset.Multiply(-m_RailData.Height / 2.0#)
        origin.Add(offset)

        m_SystemCS = GeometryHelpers.MakeCS(origin, xDir, yDir, zDir)
    End Sub

    Private Shared Function Vector(x As Double, y As Double, z As Double) As Vector3d
        Dim v As New Vector3d
        v.Create(x, y, z)
        Return v
    End Function

    ' v less its part along the unit vector u, normalised.
    Private Shared Function Orthogonal(v As Vector3d, u As Vector3d) As Vector3d
        Dim r = Vector(v.x, v.y, v.z)
        Dim d = Dot(v, u)
        r.Create(r.x - d * u.x, r.y - d * u.y, r.z - d * u.z)
        r.Normalize()
        Return r
    End Function

    Public ReadOnly Property SideRails As List(Of StraightBeam)
        Get
            Return m_SideRails
        End Get
    End Property

    Public ReadOnly Property NumberOfRails As Integer
        Get
            Return m_SideRails.Count
        End Get
    End Property

    Public ReadOnly Property Support1 As StraightBeam
        Get
            Return m_Support1
        End Get
    End Property

    Public ReadOnly Property Support2 As StraightBeam
        Get
            Return m_Support2
        End Get
    End Property

    Public ReadOnly Property EavesBeam As StraightBeam
        Get
            Return m_EavesBeam
        End Get
    End Property

    Public ReadOnly Property IsEavesBeam As Boolean
        Get
            Return CBool(Me("IsEavesBeam").Value)
        End Get
    End Property

    Public ReadOnly Property SystemCS As CS3d
        Get
            Return m_SystemCS
        End Get
    End Property

    Public ReadOnly Property RailData As RailSectionData
        Get
            Return m_RailData
        End Get
    End Property

    ' Support axis to support axis along the rails.
    Public Property BaySpan As Double
        Get
            Return m_BaySpan
        End Get
        Set(value As Double)
            m_BaySpan = value
        End Set
    End Property

    ' Strut lines inside the bay.
    Public Property NumberOfRows As Integer
        Get
            Return m_NumberOfRows
        End Get
        Set(value As Integer)
            m_NumberOfRows = value
        End Set
    End Property

    ' "Standard": the setting-outs follow from the bay span; "UserDefined": the user gives them.
    Public Property SideRailSystemType As String
        Get
            Return CStr(Me("SideRailSystemType").Value)
        End Get
        Set(value As String)
            Me("SideRailSystemType").Value = value
        End Set
    End Property

    Public Property SettingOut1 As Double
        Get
            Return CDbl(Me("SettingOut1").Value)
        End Get
        Set(value As Double)
            Me("SettingOut1").Value = value
        End Set
    End Property

    Public Property SettingOut2 As Double
        Get
            Return CDbl(Me("SettingOut2").Value)
        End Get
        Set(value As Double)
            Me("SettingOut2").Value = value
        End Set
    End Property

    Public Property SettingOut3 As Double
        Get
            Return CDbl(Me("SettingOut3").Value)
        End Get
        Set(value As Double)
            Me("SettingOut3").Value = value
        End Set
    End Property

    Public Property SettingOut4 As Double
        Get
            Return CDbl(Me("SettingOut4").Value)
        End Get
        Set(value As Double)
            Me("SettingOut4").Value = value
        End Set
    End Property
End Class
