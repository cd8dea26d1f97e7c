Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

' The apex tie joints' base: picks the two apex purlins, finds the restraint items already fixed to
' the first one, and works out each slope's CS, the roof width and slope and the purlin data.
Partial Public Class RoofApexTieBase1
  Inherits ASRuleBase

  ' Section names of the restraint items (ties, rods, struts) an apex system lines up with.
  Protected m_RestrainedNames() As String
  Protected m_SettingOut() As Double
  Protected m_NumberOfRows As Integer
  Protected m_RowCount As Integer
  Protected m_WeldRole As Role

  Public Property Purlin1 As StraightBeam
  Public Property Purlin2 As StraightBeam
  Public Property ExistingItems As AstObjectsArr
  Public Property ExistingReferencePoints As Point3dArray
  ' One per slope: X along the purlin (both Z upward, so the two X run opposite ways), Y the web
  ' normal toward the other purlin, Z the web depth; origin on the web face toward the other
  ' purlin, at mid-depth, at the purlin end where the setting out starts.
  Public Property SystemCS1 As CS3d
  Public Property SystemCS2 As CS3d
  ' The length the setting out divides (the first purlin's) and the first slope in degrees.
  Public Property RoofWidth As Double
  Public Property RoofSlope1 As Double
  Public Property PurlinData As RailSectionData

  Public ReadOnly Property NumberOfExistingItems As Integer
    Get
      Return If(ExistingItems Is Nothing, 0, ExistingItems.Count)
    End Get
  End Property

  Public Property ApexSystemType As String
    Get
      Return Me("ApexSystemType").Value
    End Get
    Set(value As String)
      Me("ApexSystemType").Value = value
    End Set
  End Property

  Public Property SettingOut1 As Double
    Get
      Return Me("SettingOut1").Value
    End Get
    Set(value As Double)
      Me("SettingOut1").Value = value
    End Set
  End Property

  Public Property SettingOut2 As Double
    Get
      Return Me("SettingOut2").Value
    End Get
    Set(value As Double)
      Me("SettingOut2").Value = value
    End Set
  End Property

  Public Property SettingOut3 As Double
    Get
      Return Me("SettingOut3").Value
    End Get
    Set(value As Double)
      Me("SettingOut3").Value = value
    End Set
  End Property

  Public Property SettingOut4 As Double
    Get
      Return Me("SettingOut4").Value
    End Get
    Set(value As Double)
      Me("SettingOut4").Value = value
    End Set
  End Property

  Public Property MirrorApexTie As Boolean
    Get
      Return Me("MirrorApexTie").Value
    End Get
    Set(value As Boolean)
      Me("MirrorApexTie").Value = value
    End Set
  End Property

  ' "Restrained", "NonRestrained" or "TiledSteelDeck", from the template unless set.
  Public Property CladdingType As String
    Get
      Return Me("CladdingType").Value
    End Get
    Set(value As String)
      Me("CladdingType").Value = value
    End Set
  End Property

  Public Property RestraintType As String
    Get
      Return Me("RestraintType").Value
    End Get
    Set(value As String)
      Me("RestraintType").Value = value
    End Set
  End Property

  Public Property LotOrPhase As String
    Get
      Return Me("LotOrPhase").Value
    End Get
    Set(value As String)
      Me("LotOrPhase").Value = value
    End Set
  End Property

  Public Property BoltGrade As String
    Get
      Return Me("BoltsGrade").Value
    End Get
    Set(value As String)
      Me("BoltsGrade").Value = value
    End Set
  End Property

  Public Property BoltType As String
    Get
      Return Me("BoltsType").Value
    End Get
    Set(value As String)
      Me("BoltsType").Value = value
    End Set
  End Property

  Public Property BoltAssembly As String
    Get
      Return Me("BoltsAssembly").Value
    End Get
    Set(value As String)
      Me("BoltsAssembly").Value = value
    End Set
  End Property

  Public Property BoltRoleName As String
    Get
      Return Me("BoltsModelRoleName").Value
    End Get
    Set(value As String)
      Me("BoltsModelRoleName").Value = value
    End Set
  End Property

  Public ReadOnly Property UpperWeldType As Integer
    Get
      Return Me("UpperWeldType").Value
    End Get
  End Property

  Public ReadOnly Property LowerWeldType As Integer
    Get
      Return Me("LowerWeldType").Value
    End Get
  End Property

  Public ReadOnly Property UpperWeldShape As Integer
    Get
      Return Me("UpperWeldShape").Value
    End Get
  End Property

  Public ReadOnly Property LowerWeldShape As Integer
    Get
      Return Me("LowerWeldShape").Value
    End Get
  End Property

  Public ReadOnly Property UpperWeldPreparation As Integer
    Get
      Return Me("UpperWeldPreparation").Value
    End Get
  End Property

  Public ReadOnly Property LowerWeldPreparation As Integer
    Get
      Return Me("LowerWeldPreparation").Value
    End Get
  End Property

  Public ReadOnly Property UpperWeldSize As Double
    Get
      Return Me("UpperWeldSize").Value
    End Get
  End Property

  Public ReadOnly Property LowerWeldSize As Double
    Get
      Return Me("LowerWeldSize").Value
    End Get
  End Property

  Public ReadOnly Property LowerWeldUpperDist As Double
    Get
      Return Me("LowerWeldUpperDist").Value
    End Get
  End Property

  Public ReadOnly Property WeldSingleLength As Double
    Get
      Return Me("WeldSingleLength").Value
    End Get
  End Property

  Public ReadOnly Property WeldContinuous As Integer
    Get
      Return Me("WeldContinuous").Value
    End Get
  End Property

  Public ReadOnly Property WeldText As String
    Get
      Return Me("WeldText").Value
    End Get
  End Property

  Protected Overrides Sub SupplyProperties()
    With JointProperties
      .Add("ApexSystemType", "Standard", BasicPropertyType, 1)
      .Add("SettingOut1", 0.0, BasicPropertyType, 1)
      .Add("SettingOut2", 0.0, BasicPropertyType, 1)
      .Add("SettingOut3", 0.0, BasicPropertyType, 1)
      .Add("SettingOut4", 0.0, BasicPropertyType, 1)
      .Add("MirrorApexTie", False, BasicPropertyType, 1)
      .Add("CladdingType", "", BasicPropertyType, 1)
      .Add("RestraintType", "", BasicPropertyType, 1)
      .Add("LotOrPhase", "", ePersistency.PermanentPersistent, 1)
      .AddBoltAndWeldKeys()
    End With
  End Sub

  ' The two apex purlins, one per slope; the restraint items bolted to the first become inputs too.
  Public Overrides Sub Query(pAstUI As AstUI)
    MyBase.Query(pAstUI)
    Dim inputs As AstObjectsArr = ThisJoint.CreateObjectsArray()
    inputs.Add(pAstUI.PickObject("Select the apex purlin of the first slope"))
    inputs.Add(pAstUI.PickObject("Select the apex purlin of the second slope"))
    For Each item As Object In RestraintItemsAt(inputs.Item(0))
      inputs.Add(item)
    Next
    ThisJoint.InputObjects = inputs
  End Sub

  Public Overrides Sub CreateObjects()
    MyBase.CreateObjects()
    Dim inputs As AstObjectsArr = ThisJoint.InputObjects
    Purlin1 = inputs.Item(0)
    Purlin2 = inputs.Item(1)
    ExistingItems = ThisJoint.CreateObjectsArray()
    For i As Integer = 2 To inputs.Count - 1
      ExistingItems.Add(inputs.Item(i))
    Next

    SystemCS1 = SlopeCS(Purlin1, Purlin2)
    SystemCS2 = SlopeCS(Purlin2, Purlin1)
    ' The second origin faces the first across the apex.
    Dim across As New plane
    across.CreateFromPointAndNormal(SystemCS1.Origin, SystemCS1.XAxis)
    Dim origin As Point3d = SystemCS2.Origin
    origin.orthoProject(across)
    SystemCS2.Origin = origin

    RoofWidth = Purlin1.StartPoint.DistanceTo(Purlin1.EndPoint)
    RoofSlope1 = Math.Acos(Math.Min(1.0, Math.Abs(SystemCS1.ZAxis.z))) * 180.0 / Math.PI
    PurlinData = GetPurlinData(Purlin1)

    m_WeldRole = ConstructionHelpers.ConstructRole("Weld#6", eClassType.STWeldedJoint)
  End Sub

  ' The beams of a restraint section (m_RestrainedNames) that a bolt joins to the purlin.
  Private Function RestraintItemsAt(purlin As StraightBeam) As List(Of Object)
    Dim found As New List(Of Object)
    For Each connected As Object In purlin.GetConnectedObjects()
      If TypeOf connected IsNot Bolt Then Continue For
      For Each part As Object In CType(connected, Bolt).GetConnectedObjects()
        If part IsNot purlin AndAlso Not found.Contains(part) AndAlso TypeOf part Is StraightBeam _
            AndAlso Array.IndexOf(m_RestrainedNames, CType(part, StraightBeam).getProfType().getSectionName()) >= 0 Then
          found.Add(part)
        End If
      Next
    Next
    Return found
  End Function

  Private Shared Function SlopeCS(purlin As StraightBeam, other As StraightBeam) As CS3d
    Dim beamCS As CS3d = purlin.getSysCSMid()
    Dim x As Vector3d = beamCS.XAxis
    Dim z As Vector3d = beamCS.ZAxis
    If z.z < 0.0 Then z.Multiply(-1.0)
    Dim y As Vector3d = z.CrossProduct(x)
    If Dot(other.getSysCSMid().Origin.Subtract(beamCS.Origin), y) < 0.0 Then
      x.Multiply(-1.0)
      y.Multiply(-1.0)
    End If

    ' The web face toward the other purlin, at mid-depth.
    Dim outside As Point3d = GeometryHelpers.CrossSectionCentre(purlin)
    Dim v As New Vector3d
    v.setFrom(y)
    v.Multiply(1000.0)
    outside.Add(v)
    v.Multiply(-1.0)
    Dim face As New Point3d
    purlin.IntersectWithLine(outside, v, face)

    ' Back along X to the purlin end where the setting out starts.
    Dim back As Double = Math.Min(Dot(purlin.StartPoint.Subtract(face), x), Dot(purlin.EndPoint.Subtract(face), x))
    v.setFrom(x)
    v.Multiply(back)
    face.Add(v)

    Return GeometryHelpers.MakeCS(face, x, y, x.CrossProduct(y))
  End Function

  ' Gauge lines are measured from the bottom flange along the web (SystemCS Z).
  Private Shared Function GetPurlinData(purlin As StraightBeam) As RailSectionData
    Dim data As RailSectionData = RailSectionData.FromBeam(purlin)
    data.Thickness = purlin.getProfType().getGeometricalData(eProfCommonData.PROF_DATA_THICKNESS)
    data.GaugeLines = If(data.GaugeLine2 > 0.0, 2, 1)
    Return data
  End Function
End Class

' The apex purlins' section data adds the wall thickness and the number of gauge lines.
Partial Public Class RailSectionData
  Public Thickness, GaugeLines As Double
End Class
