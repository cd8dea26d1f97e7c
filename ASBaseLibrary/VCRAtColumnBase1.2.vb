Imports System.Runtime.InteropServices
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

    ' Picks the column, the rails left and right of it and, where the wall has them, the eaves beams
    ' left and right; the joint keeps them as its inputs in that order.
    Public Overrides Sub Query(pAstUI As AstUI)
        MyBase.Query(pAstUI)
        m_SupportingColumn = pAstUI.PickObject("Select the supporting column")
        m_LeftSideRails = BottomToTop(pAstUI.PickObjects("Select the side rails left of the column"))
        m_RightSideRails = BottomToTop(pAstUI.PickObjects("Select the side rails right of the column"))
        m_LeftEavesBeam = PickEavesBeam(pAstUI, "Select the eaves beam left of the column")
        m_RightEavesBeam = PickEavesBeam(pAstUI, "Select the eaves beam right of the column")
        Dim inputs As AstObjectsArr = ThisJoint.CreateObjectsArray()
        inputs.Add(m_SupportingColumn)
        For Each rail In m_LeftSideRails.Cast(Of Object).Concat(m_RightSideRails.Cast(Of Object))
            inputs.Add(rail)
        Next
        If m_LeftEavesBeam IsNot Nothing Then inputs.Add(m_LeftEavesBeam)
        If m_RightEavesBeam IsNot Nothing Then inputs.Add(m_RightEavesBeam)
        ThisJoint.InputObjects = inputs
    End Sub

    ' A wall without an eaves beam cancels its pick.
    Private Shared Function PickEavesBeam(pAstUI As AstUI, prompt As String) As StraightBeam
        Try
            Return pAstUI.PickObject(prompt)
        Catch ex As COMException When ex.ErrorCode = ASErrorCodes.SelectionCancelCode
            Return Nothing
        End Try
    End Function

    ' The rails in the order of their height up the column.
    Private Function BottomToTop(rails As AstObjectsArr) As AstObjectsArr
        Dim up As Vector3d = m_SupportingColumn.EndPoint.Subtract(m_SupportingColumn.StartPoint)
        Dim sorted As AstObjectsArr = ThisJoint.CreateObjectsArray()
        For Each rail In rails.Cast(Of StraightBeam).OrderBy(Function(r) Dot(GeometryHelpers.CrossSectionCentre(r).Subtract(m_SupportingColumn.StartPoint), up))
            sorted.Add(rail)
        Next
        Return sorted
    End Function

    ' Works out the rail data and the system CS: X along the rails from the left ones to the right
    ' ones, Y up the column, Z = X x Y; the origin on the bottom rail's axis (its mid-depth) at the
    ' column's axis.
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        Dim isLeft As Boolean = m_LeftSideRails.Count > 0
        Dim rail As StraightBeam = If(isLeft, m_LeftSideRails(0), m_RightSideRails(0))
        m_RailData = RailSectionData.FromBeam(rail)
        m_EavesBraceData = New EavesBrace
        ' The eaves beam's bolts go through the middle of its flange.
        If IsEavesBeam Then m_EavesBraceData.EavesBeamGaugeLine3 = If(m_LeftEavesBeam, m_RightEavesBeam).getProfType().getGeometricalData(eProfCommonData.PCD_Width) / 2.0#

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

        m_SystemCS = New CS3d
        m_SystemCS.Origin = origin
        m_SystemCS.XAxis = xDir
        m_SystemCS.YAxis = zDir.CrossProduct(xDir)
        m_SystemCS.ZAxis = zDir
    End Sub

    Private Shared Function Dot(a As Vector3d, b As Vector3d) As Double
        Return a.x * b.x + a.y * b.y + a.z * b.z
    End Function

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
