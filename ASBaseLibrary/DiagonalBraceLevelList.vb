' A drop-down list of bays, each with a check box. Levels is the comma list of the checked bays,
' 1-based, ascending and comma-terminated ("1,3,"), as the rules write it. ChangeCompleted comes when
' the list closes with other levels than it opened with.
Partial Public Class DiagonalBraceLevelList
    Inherits UserControl

    Public Event ChangeCompleted()

    ' The header shows the levels when closed; a click on it opens or closes the list.
    Private ReadOnly m_Header As New TextBox With {.Dock = DockStyle.Top, .Height = 21, .ReadOnly = True}
    Private ReadOnly m_List As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .Visible = False}
    Private m_Bays As String() = {}
    Private m_ListVisible As Boolean
    Private m_OpenLevels As String
    Private m_DropHeight As Integer

    Public Sub New()
        Controls.Add(m_List)
        Controls.Add(m_Header)
        AddHandler m_Header.Click, Sub() ListVisible = Not ListVisible
        AddHandler Me.Leave, Sub() ListVisible = False
    End Sub

    Public Property Levels As String
        Get
            Dim text As String = ""
            For Each i As Integer In m_List.CheckedIndices
                text &= CStr(i + 1) & ","
            Next
            Return text
        End Get
        Set(value As String)
            m_Bays = If(value, "").Split(","c)
            For i As Integer = 0 To m_List.Items.Count - 1
                m_List.SetItemChecked(i, m_Bays.Contains(CStr(i + 1)))
            Next
            m_Header.Text = Levels.TrimEnd(","c)
        End Set
    End Property

    ' Shown, the control grows to the height it was given, over the controls below; hidden, only the header shows.
    Public Property ListVisible As Boolean
        Get
            Return m_ListVisible
        End Get
        Set(value As Boolean)
            If value = m_ListVisible Then Exit Property
            m_ListVisible = value
            m_List.Visible = value
            MyBase.SetBoundsCore(Left, Top, Width, If(value, m_DropHeight, m_Header.Height), BoundsSpecified.Height)
            If value Then
                m_OpenLevels = Levels
                BringToFront()
            Else
                m_Header.Text = Levels.TrimEnd(","c)
                If Levels <> m_OpenLevels Then RaiseEvent ChangeCompleted()
            End If
        End Set
    End Property

    ' A bay added after Levels was set is checked when Levels names it.
    Public Sub AddItems(text As String)
        m_List.Items.Add(text, m_Bays.Contains(CStr(m_List.Items.Count + 1)))
        m_Header.Text = Levels.TrimEnd(","c)
    End Sub

    Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
        If (specified And BoundsSpecified.Height) <> 0 Then m_DropHeight = height
        If Not m_ListVisible AndAlso m_Header IsNot Nothing Then height = m_Header.Height
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub
End Class
