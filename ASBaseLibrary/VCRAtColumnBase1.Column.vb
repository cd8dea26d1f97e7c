Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

' The column a vertical-rail joint works on: the column, the side rails left and right of it (bottom to
' top), the eaves beams and the wall's coordinate system worked out from them.
Partial Public Class VCRAtColumnBase1
    Protected m_SupportingColumn As StraightBeam
    Protected m_LeftSideRails As AstObjectsArr
    Protected m_RightSideRails As AstObjectsArr
    Protected m_LeftEavesBeam As StraightBeam
    Protected m_RightEavesBeam As StraightBeam
    Protected m_StrutFixingBolts() As Bolt
    Protected m_RailData As RailSectionData
    Protected m_RailCount As Integer
    Protected m_SystemCS As CS3d
    Protected m_EavesBraceData As EavesBrace

    ' Set by Query, filed so that a loaded joint tells its inputs apart.
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("LeftRailCount", 0, ePersistency.Persistent, , , False, False)
            .Add("RightRailCount", 0, ePersistency.Persistent, , , False, False)
            .Add("IsLeftEavesBeam", False, ePersistency.Persistent, , , False, False)
            .Add("IsRightEavesBeam", False, ePersistency.Persistent, , , False, False)
        End With
    End Sub

    ' Picks the column, the rails left and right of it and, where the wall has them, the eaves beams
    ' left and right; the joint keeps them as its inputs in that order.
    Public Overrides Sub Query(pAstUI As AstUI)
        MyBase.Query(pAstUI)
        m_SupportingColumn = pAstUI.PickObject("Select the supporting column")
        ' The rails in the order of their height up the column.
        Dim up As Vector3d = m_SupportingColumn.EndPoint.Subtract(m_SupportingColumn.StartPoint)
        m_LeftSideRails = GeometryHelpers.SortedAlong(pAstUI.PickObjects("Select the side rails left of the column"), up)
        m_RightSideRails = GeometryHelpers.SortedAlong(pAstUI.PickObjects("Select the side rails right of the column"), up)
        m_LeftEavesBeam = GeneralHelpers.PickOrNothing(pAstUI, "Select the eaves beam left of the column")
        m_RightEavesBeam = GeneralHelpers.PickOrNothing(pAstUI, "Select the eaves beam right of the column")
        Dim inputs As AstObjectsArr = ThisJoint.CreateObjectsArray()
        inputs.Add(m_SupportingColumn)
        For Each rail In m_LeftSideRails.Cast(Of Object).Concat(m_RightSideRails.Cast(Of Object))
            inputs.Add(rail)
        Next
        If m_LeftEavesBeam IsNot Nothing Then inputs.Add(m_LeftEavesBeam)
        If m_RightEavesBeam IsNot Nothing Then inputs.Add(m_RightEavesBeam)
        ThisJoint.InputObjects = inputs
        Me("LeftRailCount").Value = m_LeftSideRails.Count
        Me("RightRailCount").Value = m_RightSideRails.Count
        Me("IsLeftEavesBeam").Value = m_LeftEavesBeam IsNot Nothing
        Me("IsRightEavesBeam").Value = m_RightEavesBeam IsNot Nothing
    End Sub

    ' A joint loaded without Query takes its picks back from its inputs, in Query's order; the bolts
    ' the joint adds follow them.
    Private Sub TakeInputs()
        Dim inputs = ThisJoint.InputObjects.OfType(Of StraightBeam).ToList()
        Dim nLeft As Integer = Me("LeftRailCount").Value, nRight As Integer = Me("RightRailCount").Value
        m_SupportingColumn = inputs(0)
        m_LeftSideRails = ThisJoint.CreateObjectsArray()
        m_RightSideRails = ThisJoint.CreateObjectsArray()
        For i = 1 To nLeft + nRight
            If i <= nLeft Then m_LeftSideRails.Add(inputs(i)) Else m_RightSideRails.Add(inputs(i))
        Next
        Dim n = nLeft + nRight + 1
        If Me("IsLeftEavesBeam").Value Then m_LeftEavesBeam = inputs(n) : n += 1
        If Me("IsRightEavesBeam").Value Then m_RightEavesBeam = inputs(n)
    End Sub

    ' Works out the rail data and the system CS: X along the rails from the left ones to the right
    ' ones, Y up the column, Z = X x Y; the origin on the bottom rail's axis (its mid-depth) at the
    ' column's axis.
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        If m_SupportingColumn Is Nothing Then TakeInputs()
        Dim isLeft As Boolean = m_LeftSideRails.Count > 0
        Dim rail As StraightBeam = If(isLeft, m_LeftSideRails(0), m_RightSideRails(0))
        m_RailData = RailSectionData.FromBeam(rail)
        m_EavesBraceData = New EavesBrace
        If IsEavesBeam Then m_EavesBraceData.SetGaugeLines(If(m_LeftEavesBeam, m_RightEavesBeam))

        Dim xDir As Vector3d = rail.EndPoint.Subtract(rail.StartPoint)
        xDir.Normalize()
        Dim origin As Point3d = GeometryHelpers.CrossSectionCentre(rail)
        Dim toColumn As Vector3d = GeometryHelpers.CrossSectionCentre(m_SupportingColumn).Subtract(origin)
        If (Dot(toColumn, xDir) < 0) = isLeft Then xDir.Multiply(-1)
        Dim zDir As Vector3d = xDir.CrossProduct(m_SupportingColumn.EndPoint.Subtract(m_SupportingColumn.StartPoint))
        zDir.Normalize()
        Dim along As New Vector3d
        along.setFrom(xDir)
        along.Multiply(Dot(toColumn, xDir))
        origin.Add(along)

        m_SystemCS = GeometryHelpers.MakeCS(origin, xDir, zDir.CrossProduct(xDir), zDir)
    End Sub

    Public ReadOnly Property NumberOfLeftRails As Integer
        Get
            Return m_LeftSideRails.Count
        End Get
    End Property

    Public ReadOnly Property NumberOfRightRails As Integer
        Get
            Return m_RightSideRails.Count
        End Get
    End Property

    Public ReadOnly Property IsEavesBeam As Boolean
        Get
            Return m_LeftEavesBeam IsNot Nothing OrElse m_RightEavesBeam IsNot Nothing
        End Get
    End Property
End Class
