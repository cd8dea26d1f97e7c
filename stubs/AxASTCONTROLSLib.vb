' Stand-in for the CAD host's ActiveX controls: plain Windows Forms controls, not ActiveX.
Imports System.ComponentModel
Imports DSCODBCCOMLib

Namespace AxASTCONTROLSLib

    ' What the designer sets on every wrapper: OcxState (the ActiveX state; kept, never read) and
    ' BeginInit/EndInit. Text is the caption, shown by the derived class's Caption control.
    Partial Public Class AxAstHostControl
        Inherits UserControl
        Implements ISupportInitialize

        Protected Caption As Control

        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Overrides Property Text As String
            Get
                Return If(Caption Is Nothing, MyBase.Text, Caption.Text)
            End Get
            Set(value As String)
                If Caption Is Nothing Then MyBase.Text = value Else Caption.Text = value
            End Set
        End Property
    End Class

    ' The page's bitmap.
    Partial Public Class AxAstControls
        Inherits AxAstHostControl
    End Class

    Partial Public Class AxAstStaticDBTextControl
        Inherits AxAstHostControl

        Public Sub New()
            Caption = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
            Controls.Add(Caption)
        End Sub
    End Class

    Partial Public Class AxAstCheckBoxControl
        Inherits AxAstHostControl

        Public Event ClickEvent(sender As Object, e As EventArgs)
        Private ReadOnly m_Box As New CheckBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            Caption = m_Box
            Controls.Add(m_Box)
            AddHandler m_Box.Click, Sub(s, e) RaiseEvent ClickEvent(Me, e)
        End Sub

        Public Property Value As Boolean
            Get
                Return m_Box.Checked
            End Get
            Set(value As Boolean)
                m_Box.Checked = value
            End Set
        End Property
    End Class

    ' A caption and a number (mm). ValueChanged comes whenever DoubleValue changes, also when set by code.
    Partial Public Class AxAstUnitControl
        Inherits AxAstHostControl

        Public Event ValueChanged(sender As Object, e As EventArgs)
        Private ReadOnly m_Edit As New TextBox With {.Dock = DockStyle.Fill, .Text = "0"}
        Private m_Value As Double

        Public Sub New()
            Caption = New Label With {.Dock = DockStyle.Left, .Width = 150, .TextAlign = ContentAlignment.MiddleLeft}
            Controls.Add(m_Edit)
            Controls.Add(Caption)
            AddHandler m_Edit.Validated, Sub() TakeEdit()
            AddHandler m_Edit.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then TakeEdit()
        End Sub

        Public Property DoubleValue As Double
            Get
                Return m_Value
            End Get
            Set(value As Double)
                m_Edit.Text = value.ToString()
                If value = m_Value Then Exit Property
                m_Value = value
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' An entry that is not a number gives the old value back.
        Private Sub TakeEdit()
            Dim v As Double
            DoubleValue = If(Double.TryParse(m_Edit.Text, v), v, m_Value)
        End Sub
    End Class

    ' A drop-down list of the rows of table tableName: column 0 the key (stringKey), column 1 the text shown.
    ' SelChange comes when the user picks a row.
    Partial Public Class AxAstComboTableControl
        Inherits AxAstHostControl

        Public Event SelChange(sender As Object, e As EventArgs)
        Private ReadOnly m_List As New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly m_Keys As New List(Of String)
        Private m_TableName As String

        Public Sub New()
            Controls.Add(m_List)
            AddHandler m_List.SelectionChangeCommitted, Sub(s, e) RaiseEvent SelChange(Me, e)
        End Sub

        Public Property tableName As String
            Get
                Return m_TableName
            End Get
            Set(value As String)
                Dim key = stringKey
                m_TableName = value
                m_Keys.Clear()
                m_List.Items.Clear()
                Dim table As New OdbcTable()
                table.SetCurrent(value)
                For Each row In table.Rows
                    m_Keys.Add(row(0))
                    m_List.Items.Add(row(1))
                Next
                stringKey = key
            End Set
        End Property

        ' "" when no row is chosen; a key that is not in the table chooses none.
        Public Property stringKey As String
            Get
                Return If(m_List.SelectedIndex < 0, "", m_Keys(m_List.SelectedIndex))
            End Get
            Set(value As String)
                m_List.SelectedIndex = m_Keys.IndexOf(value)
            End Set
        End Property
    End Class

End Namespace
