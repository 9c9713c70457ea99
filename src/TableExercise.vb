' Serves as the base for exercises shown as a table: a FlexTable does the layout and drawing, so
' position changes, key colour and dimensions are passed on to it after the base class handles the
' exercise number. A ValuesTable and the last applied Hints are kept alongside it for subclasses.
' A table exercise has no answer label, answer line or computed solution here: the answer label
' width is 0, the answer line and solution methods do nothing, and the formatted solution is
' empty.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MySystem
Imports ZallaLor.MathResourceStudio6.MyTypes
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common

Public MustInherit Class TableExercise
    Inherits Exercise

#Region " Member Variables "

    Private _myValuesTable As New ValuesTable
    Private _myFlexTable As New FlexTable
    ''' <summary>
    ''' Stays Nothing until ApplyHints or the setter assigns it.
    ''' </summary>
    Private _hintsCollection As Hints

#End Region

#Region " Methods - I Interface "

    Public MustOverride Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer)

#End Region

#Region " Destructor "

#End Region

#Region " Properties "

    Public Property MyValuesTable() As ValuesTable
        Get
            Return _myValuesTable
        End Get
        Set(ByVal value As ValuesTable)
            _myValuesTable = value
        End Set
    End Property

    Public Property MyFlexTable() As FlexTable
        Get
            Return _myFlexTable
        End Get
        Set(ByVal value As FlexTable)
            _myFlexTable = value
        End Set
    End Property

    Public Property MyHintsCollection() As Hints
        Get
            Return _hintsCollection
        End Get
        Set(ByVal value As Hints)
            _hintsCollection = value
        End Set
    End Property

#End Region

#Region " Contstructors "

    Protected Sub New()
        MyBase.New()
    End Sub


#End Region

#Region " Overrides "

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' Returning 0 means a table exercise never widens the answer lines when widths are
        ' compared across a set.
        Return 0
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)

    End Sub

    Public Overrides Sub CalculateSolution()

    End Sub

    Public Overrides Sub CalculateDimensions()
        Me.InnerHeight = Me.MyFlexTable.Height
        Me.InnerWidth = Me.MyFlexTable.Width
        ' The numbering area sits to the left of the table, so it adds to the outer width only: a
        ' 200-wide table with a 30-wide numbering area gives an OuterWidth of 230.
        Me.OuterWidth = Me.MyFlexTable.Width + Me.ExerciseNumberingAreaWidth
    End Sub

    Public Sub ApplyHints(ByVal hintsCollection As Hints)
        Me.MyHintsCollection = hintsCollection
        ' Exercises whose Name is "CountingTable" use the counting variant of the hint logic; all
        ' others use ApplyHints.
        If Me.Name = "CountingTable" Then
            Me.MyFlexTable.ApplyCountingHints(hintsCollection)
        Else
            Me.MyFlexTable.ApplyHints(hintsCollection)
        End If
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.MyFlexTable.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts right after the numbering area.
        Me.MyFlexTable.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' The base call runs first so that Me.Top already holds the new value passed to the table.
        Me.MyFlexTable.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.MyFlexTable.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.MyFlexTable.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function
#End Region

End Class
