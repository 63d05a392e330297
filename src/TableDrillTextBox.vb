' Display-only grid cell for a table drill: a borderless, read-only text box that fills its layout
' cell and shows centred red text on white. It also records the column, row and cell indices
' passed to its constructor.
Imports System.Windows.Forms
Imports System.Drawing

Public Class TableDrillTextBox
    Inherits TextBox

    Public Property Column() As Int32
        Get
            Return _column
        End Get
        Set(ByVal Value As Int32)
            _column = Value
        End Set
    End Property
    Private _column As Int32

    Public Property Row() As Int32
        Get
            Return _row
        End Get
        Set(ByVal Value As Int32)
            _row = Value
        End Set
    End Property
    Private _row As Int32

    Public Property Cell() As Int32
        Get
            Return _cell
        End Get
        Set(ByVal Value As Int32)
            _cell = Value
        End Set
    End Property
    Private _cell As Int32

    Public Sub New(ByVal column As Int32, ByVal row As Int32, ByVal cell As Int32)
        MyBase.New()
        ' Four pixels of top margin push the text down within the docked cell. MaxLength caps user
        ' entry at three characters.
        Dim padding As New Padding(0, 4, 0, 0)
        MyBase.Dock = DockStyle.Fill
        MyBase.Margin = padding
        TextAlign = HorizontalAlignment.Center
        MyBase.BorderStyle = BorderStyle.None
        MyBase.MaxLength = 3
        MyBase.BackColor = Color.White
        MyBase.ForeColor = Color.Red
        MyBase.ReadOnly = True
        MyBase.TabStop = False
        Me.Column = column
        Me.Row = row
        Me.Cell = cell
    End Sub

End Class
