' A borderless, centred, read-only text box that fills its table cell in red on white. It records
' the column, row and cell index it was created for, so code can tell which cell the box belongs
' to.
Imports ZallaLor.MathResourceStudio6.MyExtensions

Public Class TableDrillTextBox
    Inherits TextBox

    Private _column As Integer
    '====================================================================================================
    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal Value As Integer)
            _column = Value
        End Set
    End Property

    Private _row As Integer
    '====================================================================================================
    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal Value As Integer)
            _row = Value
        End Set
    End Property

    Private _cell As Integer
    '====================================================================================================
    Public Property Cell() As Integer
        Get
            Return _cell
        End Get
        Set(ByVal Value As Integer)
            _cell = Value
        End Set
    End Property

    '====================================================================================================
    Public Sub New(ByVal column As Integer, ByVal row As Integer, ByVal cell As Integer)
        MyBase.New()

        ' The 4-pixel top margin moves the text down inside the cell. The other sides have no
        ' margin.
        Dim cellMargin As New System.Windows.Forms.Padding(0, 4, 0, 0)

        Dock = DockStyle.Fill
        Me.Margin = cellMargin
        TextAlign = HorizontalAlignment.Center
        BorderStyle = BorderStyle.None
        ' MaxLength limits only what a user types to three characters; text set from code is not
        ' cut.
        MaxLength = 3
        BackColor = Color.White
        ForeColor = Color.Red
        ' Read-only and left out of the tab order, so the user can neither type into it nor tab to
        ' it.
        Me.ReadOnly = True
        TabStop = False

        Me.Column = column
        Me.Row = row
        Me.Cell = cell

    End Sub

End Class
