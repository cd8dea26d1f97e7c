' Stand-in for the CAD host's model objects (AstSTEELAUTOMATIONLib): beams, bolts, welds, plates,
' holes and cuts keep what the joints give them; each prints itself on one line (ToString).
Imports DSCGEOMCOMLib

Namespace AstSTEELAUTOMATIONLib

    Public Interface IAstObject
        Function IsKindOf(type As eClassType) As Boolean
    End Interface

    Partial Public Class Role
        Public Property Name As String = ""
        Public Property ClassType As eClassType

        ' Not printed, so not kept.
        Public WriteOnly Property Attribute(code As eAttributeCodes) As Object
            Set(value As Object)
            End Set
        End Property
    End Class

    Partial Public MustInherit Class AstObject
        Implements IAstObject
        Private Shared s_NextId As Integer
        Public ReadOnly Property Id As Integer = Threading.Interlocked.Increment(s_NextId)
        Public Property Role As Role
        Protected MustOverride ReadOnly Property Kind As eClassType

        Public Function IsKindOf(type As eClassType) As Boolean Implements IAstObject.IsKindOf
            Return type = Kind
        End Function

        Protected Friend Function RoleName() As String
            Return If(Role Is Nothing OrElse Role.Name = "", "-", Role.Name)
        End Function

        Protected Shared Function Pts(points As IEnumerable(Of Point3d)) As String
            Return String.Join(" ", points.Select(Function(p) p.ToString()))
        End Function
    End Class

    ' Parts that carry the usual item attributes; bolts and welds join the parts given to Connect.
    Partial Public MustInherit Class AstPart
        Inherits AstObject
        Public Property AssemblyLocation As eAssembleLocation
        Friend ReadOnly Parts As New List(Of Object)
        ' The bolts and welds that joined this part (see Joint.CreatedObjects).
        Friend ReadOnly JoinedBy As New List(Of AstPart)

        Public Sub Connect(objs As AstObjectsArr, Optional location As eAssembleLocation = eAssembleLocation.AL_UNDEFINED)
            For Each o In objs
                If o IsNot Nothing AndAlso Not Parts.Contains(o) Then
                    Parts.Add(o)
                    If TypeOf o Is AstPart Then CType(o, AstPart).JoinedBy.Add(Me)
                End If
            Next
            If location <> eAssembleLocation.AL_UNDEFINED Then AssemblyLocation = location
        End Sub
        Public Property Material As String = ""
        Public Property Coating As String = ""
        Public Property Denotation As String = ""
        Public Property Note As String = ""
        Public Property ItemNumber As String = ""
        Public Property Assembly As String = ""
        Public Property MainPartPrefix As String = ""
        Public Property IsMainPart As Boolean
    End Class

    Public Interface IStraightBeam
        Function getProfType() As ProfType
    End Interface

    Partial Public Class StraightBeam
        Inherits AstPart
        Implements IStraightBeam
        Private ReadOnly m_Profile As ProfType
        Private m_Start, m_End As Point3d
        Private ReadOnly m_Up As Vector3d
        Public Property refAxis As eProfRefAxis
        Public Property BeamOffsetX As Double
        Public Property BeamOffsetY As Double
        ' The bolts joined to the beam in the model (see Joint.CreatedObjects, HostModel).
        Friend ReadOnly Connected As New List(Of Object)

        ' up: the section's height direction (the beam's Z); only its part square to the axis counts.
        Public Sub New(profile As ProfType, role As Role, p1 As Point3d, p2 As Point3d, up As Vector3d)
            Me.Role = role
            m_Profile = profile
            m_Start = p1.Copy() : m_End = p2.Copy() : m_Up = up.Copy()
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.StraightBeam
            End Get
        End Property

        Public Property StartPoint As Point3d
            Get
                Return m_Start.Copy()
            End Get
            Set(value As Point3d)
                m_Start = value.Copy()
            End Set
        End Property

        Public Property EndPoint As Point3d
            Get
                Return m_End.Copy()
            End Get
            Set(value As Point3d)
                m_End = value.Copy()
            End Set
        End Property

        Public Sub SetBeamRefAxis(axis As eProfRefAxis)
            refAxis = axis
        End Sub

        Public Function getProfType() As ProfType Implements IStraightBeam.getProfType
            Return m_Profile
        End Function

        ' Beam CS at a point of the system line: X start->end, Z the height direction, Y = Z x X
        ' (the web normal, the section's width direction).
        Private Function SysCS(at As Point3d) As CS3d
            Dim x = m_End.Subtract(m_Start)
            x.Normalize()
            Dim z = m_Up.Copy(), d = m_Up.Dot(x)
            z.Create(z.x - x.x * d, z.y - x.y * d, z.z - x.z * d)
            If z.Length < 0.000001 Then z = x.CrossProduct(x.AxisAcross())
            z.Normalize()
            Return CS3d.Make(at, x, z.CrossProduct(x))
        End Function

        Public Function getSysCSStart() As CS3d
            Return SysCS(m_Start)
        End Function

        Public Function getSysCSEnd() As CS3d
            Return SysCS(m_End)
        End Function

        Public Function getSysCSMid() As CS3d
            Return SysCS(Point3d.Make((m_Start.x + m_End.x) / 2, (m_Start.y + m_End.y) / 2, (m_Start.z + m_End.z) / 2))
        End Function

        Public Function getSysCSAt(atEnd As eBeamEnd) As CS3d
            Select Case atEnd
                Case eBeamEnd.eBeamStartPt : Return getSysCSStart()
                Case eBeamEnd.eBeamEndPt : Return getSysCSEnd()
                Case Else : Return getSysCSMid()
            End Select
        End Function

        ' The section's own CS at the start: origin at the section's centre point (0,0 of its outline,
        ' whose u runs along Z and v along -Y).
        Private ReadOnly Property PhysCS As CS3d
            Get
                Dim cs = getSysCSStart()
                Dim r = m_Profile.RefPoint(refAxis)
                cs.TranslateCS(Vector3d.Make(0, r(1), -r(0)))
                Return cs
            End Get
        End Property

        ' A point on the given reference line of the placed section, and the axis direction.
        Public Sub getRefAxisWCS(axis As eProfRefAxis, ByRef pt As Point3d, ByRef dir As Vector3d)
            Dim cs = PhysCS
            Dim r = m_Profile.RefPoint(axis)
            cs.TranslateCS(Vector3d.Make(0, -r(1), r(0)))
            pt = cs.Origin
            dir = cs.XAxis
        End Sub

        ' The hit of the infinite line with the beam's solid (outline swept from start to end) nearest to origin.
        Public Function IntersectWithLine(origin As Point3d, direction As Vector3d, ByRef hit As Point3d) As Boolean
            Dim cs = PhysCS
            Dim inv = cs.Matrix3d.Inverse
            Dim o = origin.Copy() : o.TransformBy(inv)
            Dim d = direction.Copy() : d.TransformBy(inv)
            Dim len = m_End.DistanceTo(m_Start)
            Dim best As Double = Double.NaN
            For Each iv In m_Profile.LineIntervals(Point3d.Make(o.x, o.z, -o.y), Vector3d.Make(d.x, d.z, -d.y), len)
                Dim t = If(iv(0) > 0, iv(0), If(iv(1) < 0, iv(1), 0))
                If Double.IsNaN(best) OrElse Math.Abs(t) < Math.Abs(best) Then best = t
            Next
            If Double.IsNaN(best) Then Return False
            hit = origin.Copy()
            Dim v = direction.Copy() : v.Multiply(best)
            hit.Add(v)
            Return True
        End Function

        ' The mitre between this beam at atEnd and the other beam: origin where the axes meet,
        ' Z the normal of the bisecting cut plane.
        Public Function GetMiterCS(other As StraightBeam, atEnd As eBeamEnd) As CS3d
            Dim p = If(atEnd = eBeamEnd.eBeamStartPt, m_Start, m_End)
            Dim d1 = If(atEnd = eBeamEnd.eBeamStartPt, m_Start.Subtract(m_End), m_End.Subtract(m_Start))
            d1.Normalize()
            Dim near = other.m_Start.DistanceTo(p) <= other.m_End.DistanceTo(p)
            Dim d2 = If(near, other.m_End.Subtract(other.m_Start), other.m_Start.Subtract(other.m_End))
            d2.Normalize()
            Dim n = d1.CrossProduct(d2)
            Dim o = p.Copy()
            If n.Length > 0.000001 Then
                ' closest point of this axis to the other axis
                Dim w = p.Subtract(other.m_Start)
                Dim b = d1.Dot(d2), dd = d1.Dot(w), e = d2.Dot(w)
                Dim s = (b * e - dd) / (1 - b * b)
                Dim v = d1.Copy() : v.Multiply(s)
                o.Add(v)
                n.Normalize()
            Else
                n = d1.AxisAcross().CrossProduct(d1)
                n.Normalize()
            End If
            Dim z = Vector3d.Make(d1.x + d2.x, d1.y + d2.y, d1.z + d2.z)
            If z.Length < 0.000001 Then z = d1
            z.Normalize()
            Return CS3d.Make(o, n, z.CrossProduct(n))
        End Function

        Public Function GetConnectedObjects() As AstObjectsArr
            Dim r As New AstObjectsArr
            For Each o In Connected
                r.Add(o)
            Next
            Return r
        End Function

        ''' <summary>
        ''' In this stub the cut is only recorded: the beam's start and end points and the outline
        ''' that IntersectWithLine sweeps stay as they were. In the host, a shortening trims the
        ''' beam's body at the plane.
        ''' </summary>
        Public Function addBeamShortening(atEnd As eBeamEnd, cut As plane) As BeamShortening
            Return New BeamShortening(Me, atEnd, cut)
        End Function

        Public Function addBeamMultiContourNotch(role As Role, atEnd As eBeamEnd, contour As AugPolygon3d) As BeamMultiContourNotch
            Return New BeamMultiContourNotch(Me, role, atEnd, contour)
        End Function

        Public Function CreateHolePattern(role As Role, holeType As eHoleType, arranger As ePatternArranger, diameter As Double, atEnd As eBeamEnd, cs As CS3d) As Hole
            Return New Hole(role, arranger, diameter, cs) With {.Beam = Me}
        End Function

        Public Overrides Function ToString() As String
            Return "StraightBeam " & RoleName() & " " & m_Profile.getSectionName() & " " & m_Start.ToString() & "-" & m_End.ToString()
        End Function
    End Class

    Partial Public Class Bolt
        Inherits AstPart
        Public Property Diameter As Double
        Public Property BoltSet As String = ""
        Public Property ScrewLength As Double
        Public Property BindingLengthAddition As Double
        Public Property FinishCalculationAtGap As Boolean
        Public Property Grade As String = ""
        Public Property BoltType As String = ""
        ' The parts whose holes ChangeHole sinks.
        Private ReadOnly m_SunkIn As New List(Of AstObject)
        Private m_CS As CS3d
        Private ReadOnly m_Points As New List(Of Point3d)
        ' A bolt of the model file, which no joint result takes away.
        Friend InModel As Boolean

        ' The parts the bolt joins.
        Public Function GetConnectedObjects() As AstObjectsArr
            Dim r As New AstObjectsArr
            For Each o In Parts
                r.Add(o)
            Next
            Return r
        End Function

        ' The bolts sit at the given points; the axis is cs's Z.
        Public Sub New(role As Role, diameter As Double, cs As CS3d, points As IEnumerable(Of Point3d))
            Me.Role = role
            Me.Diameter = diameter
            m_CS = cs.Copy()
            m_Points.AddRange(points.Select(Function(p) p.Copy()))
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.BOLT_CLASS
            End Get
        End Property

        Public ReadOnly Property cs As CS3d
            Get
                Return m_CS.Copy()
            End Get
        End Property

        Public ReadOnly Property Normal As Vector3d
            Get
                Return m_CS.ZAxis
            End Get
        End Property

        ' The midpoint of each bolt of the group.
        Public ReadOnly Property MidPoints As Point3dArray
            Get
                Dim a As New Point3dArray
                m_Points.ForEach(AddressOf a.Add)
                Return a
            End Get
        End Property

        ' A bolt's hole tolerance is not printed, so not kept.
        Public Sub SetHoleTolerance(tolerance As Double, applyToAll As Boolean)
        End Sub

        ' Of a changed hole only a sunk one is printed.
        Public Sub ChangeHole(part As Object, definition As BoltHoleDefinition)
            If definition.HoleType = eHoleType.SunkenHole AndAlso Not m_SunkIn.Contains(part) Then m_SunkIn.Add(part)
        End Sub

        Public Overrides Function ToString() As String
            Return "Bolt " & RoleName() & " M" & Point3d.Fmt(Diameter) & "x" & m_Points.Count & " " & Pts(m_Points) &
                If(Grade = "", "", " " & Grade) & If(BoltType = "", "", " " & BoltType) &
                If(m_SunkIn.Count = 0, "", " sunk in " & String.Join(",", m_SunkIn.Select(Function(o) o.RoleName())))
        End Function
    End Class

    Partial Public Class BoltHoleDefinition
        Public Property HoleType As eHoleType
        Public Property HoleSlotLength As Double
        Public Property HoleDirection As eAxisDirection
        Public Property HoleTolerance As Double
        Public Property HoleHeadDiameter As Double
        Public Property HoleSunkDepth As Double
        Public Property HoleAlpha_e As Double
    End Class

    Partial Public Class Weld
        Inherits AstPart
        Public Property Size As Double
        Private ReadOnly m_Point As Point3d
        ' Each seam's size (ChangeSeamType).
        Private ReadOnly m_SeamSizes As New Dictionary(Of eWeldSeam, Double)

        Public Sub New(role As Role, size As Double, pt As Point3d)
            Me.Role = role : Me.Size = size : m_Point = pt.Copy()
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.ASTFILLETWELD
            End Get
        End Property

        ''' <summary>
        ''' Only the seam's size is kept here, and the type, surface, preparation and distance
        ''' arguments are ignored. The host's call applies all of them to the given seam.
        ''' </summary>
        Public Sub ChangeSeamType(seam As eWeldSeam, type As eWeldType, surface As eWeldSurface, preparation As eWeldSeamExecType, size As Double, distance As Double)
            m_SeamSizes(seam) = size
        End Sub

        ' Not printed, so not kept.
        Public Sub ChangeWeldInfos(singleLength As Double, continuous As Integer, text As String)
        End Sub

        Public Overrides Function ToString() As String
            Dim s = If(m_SeamSizes.ContainsKey(eWeldSeam.TOP), m_SeamSizes(eWeldSeam.TOP), Size)
            Return "Weld " & RoleName() & " a" & Point3d.Fmt(s) & " " & m_Point.ToString()
        End Function
    End Class

    ' A rectangular plate in the XY plane of its CS, centred on the origin, thickness along Z.
    Partial Public Class plate
        Inherits AstPart
        Public ReadOnly Property Thickness As Double
        Private ReadOnly m_Width, m_Length As Double
        Private ReadOnly m_Origin As Point3d

        Public Sub New(role As Role, width As Double, length As Double, thickness As Double, cs As CS3d)
            ' Only the origin of cs is kept, so this stub loses the plate's orientation. In the
            ' host the plate lies in the XY plane of the CS it was created with.
            Me.Role = role : m_Width = width : m_Length = length : _Thickness = thickness : m_Origin = cs.Origin
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.Plate
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "plate " & RoleName() & " " & Point3d.Fmt(m_Width) & "x" & Point3d.Fmt(m_Length) & "x" & Point3d.Fmt(Thickness) & " " & m_Origin.ToString()
        End Function
    End Class

    Partial Public Class SpecialPart
        Inherits AstPart
        Private ReadOnly m_BlockName As String
        Public Property UseBlockNameAsDennotation As Boolean
        Public Property Weight As Double
        Private ReadOnly m_Origin As Point3d

        Public Sub New(role As Role, blockName As String, cs As CS3d)
            ' Only the origin of cs is kept, so this stub drops the rotation of the block. The
            ' host places the block with the whole CS it is given.
            Me.Role = role : m_BlockName = blockName : m_Origin = cs.Origin
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.SpecialPart
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "SpecialPart " & RoleName() & " " & m_BlockName & " " & m_Origin.ToString()
        End Function
    End Class

    ' A hole pattern in a part: the holes lie in the XY plane of its CS (rectangular grid centred
    ' on the origin, or a circle around it).
    Partial Public Class Hole
        Inherits AstObject
        Private m_Arranger As ePatternArranger
        Private ReadOnly m_Diameter As Double
        Private m_SlotLength As Double
        Private ReadOnly m_CS As CS3d
        Private m_Dx, m_Dy, m_Radius As Double
        Private m_Nx As Integer = 1, m_Ny As Integer = 1
        ' The beam the hole is cut into.
        Public Property Beam As StraightBeam

        Public Sub New(role As Role, arranger As ePatternArranger, diameter As Double, cs As CS3d)
            Me.Role = role : m_Arranger = arranger : m_Diameter = diameter
            m_CS = cs.Copy()
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.HOLE
            End Get
        End Property

        Public Sub SetRectangularArrangerInfo(dx As Double, dy As Double, nx As Integer, ny As Integer)
            m_Arranger = ePatternArranger.eRectangular
            m_Dx = dx : m_Dy = dy : m_Nx = nx : m_Ny = ny
        End Sub

        Public Sub SetCircularArrangerInfo(radius As Double, n As Integer)
            m_Arranger = ePatternArranger.CircularArranger
            m_Radius = radius : m_Nx = n : m_Ny = 1
        End Sub

        Public Sub SetHoleSlotLength(length As Double)
            m_SlotLength = length
        End Sub

        ' Slots print their length only.
        Public Sub SetHoleSlotDirection(direction As eAxisDirection)
        End Sub

        Private ReadOnly Property Centres As List(Of Point3d)
            Get
                Dim r As New List(Of Point3d)
                Dim m = m_CS.Matrix3d
                For i = 0 To m_Nx - 1
                    For j = 0 To m_Ny - 1
                        Dim p As Point3d
                        If m_Arranger = ePatternArranger.CircularArranger Then
                            Dim a = 2 * Math.PI * i / Math.Max(m_Nx, 1)
                            p = Point3d.Make(m_Radius * Math.Cos(a), m_Radius * Math.Sin(a), 0)
                        Else
                            p = Point3d.Make((i - (m_Nx - 1) / 2) * m_Dx, (j - (m_Ny - 1) / 2) * m_Dy, 0)
                        End If
                        p.TransformBy(m)
                        r.Add(p)
                    Next
                Next
                Return r
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "Hole " & RoleName() & " D" & Point3d.Fmt(m_Diameter) & If(m_SlotLength > 0, " slot" & Point3d.Fmt(m_SlotLength), "") & " " & Pts(Centres)
        End Function
    End Class

    Partial Public Class BeamShortening
        Inherits AstObject
        Private ReadOnly m_AtEnd As eBeamEnd
        Private ReadOnly m_Plane As plane

        Public Sub New(beam As StraightBeam, atEnd As eBeamEnd, cut As plane)
            m_AtEnd = atEnd : Role = beam.Role
            m_Plane = New plane
            m_Plane.CreateFromPointAndNormal(cut.Point, cut.Normal)
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.BeamShortening
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "BeamShortening " & RoleName() & " " & EndName(m_AtEnd) & " " & m_Plane.ToString()
        End Function

        Friend Shared Function EndName(e As eBeamEnd) As String
            Return If(e = eBeamEnd.eBeamStartPt, "start", If(e = eBeamEnd.eBeamEndPt, "end", "-"))
        End Function
    End Class

    Partial Public Class BeamMultiContourNotch
        Inherits AstObject
        Private ReadOnly m_Beam As StraightBeam
        Private ReadOnly m_AtEnd As eBeamEnd
        Private ReadOnly m_Vertices As List(Of Point3d)

        Public Sub New(beam As StraightBeam, role As Role, atEnd As eBeamEnd, contour As AugPolygon3d)
            m_Beam = beam : Me.Role = role : m_AtEnd = atEnd
            m_Vertices = contour.Vertices.Select(Function(p) p.Copy()).ToList()
        End Sub

        Protected Overrides ReadOnly Property Kind As eClassType
            Get
                Return eClassType.BEAM_MULTI_CONTOUR_NOTCH_CLASS
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "BeamMultiContourNotch " & RoleName() & " " & If(m_Beam.Role Is Nothing, "-", m_Beam.Role.Name) & "@" & BeamShortening.EndName(m_AtEnd) & " " & Pts(m_Vertices)
        End Function
    End Class

End Namespace
