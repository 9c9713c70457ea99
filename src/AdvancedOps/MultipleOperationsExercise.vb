' Wraps a multiple-operations expression together with one answer line, and passes measuring,
' positioning, solving, drawing and XML output on to the expression. Layout runs
' CalculateDimensions first, then SetLocationLeft and SetLocationTop, because the answer line's
' endpoints are read back from the expression only after it has been placed. The Adjust methods
' then move the expression and the line together by the same amount. Edit rebuilds the expression
' from an editor dialog, and Clone gives the copy its own expression, lines and number label.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace AdvancedOps
Public Class MultipleOperationsExercise
    Inherits Exercise
    ''' <summary>
    ''' Holds the single line keyed "answerLine", which the location setters index directly, so that
    ''' key must exist.
    ''' </summary>
    Private _lines As New XLineCollection
    Private _expression As MultipleOperationsExpression

    Public Property Expression As MultipleOperationsExpression
        Get
            Return _expression
        End Get
        Set(value As MultipleOperationsExpression)
            _expression = value
        End Set
    End Property

    Public Sub New(expression As MultipleOperationsExpression)
        _expression = expression
        _lines.Clear()
        Dim line As New XLine
        ' Adding the line here guarantees that the "answerLine" lookups in SetLocationLeft and
        ' SetLocationTop find an entry.
        _lines.Add(line, "answerLine")
    End Sub

    Public Overrides Sub CreateStructure()

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _expression.AcquireSolutionWidth()
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        For Each line As XLine In _lines
            ' Only the keyed answer line takes these options; any other line in the collection
            ' keeps its settings.
            If line.Key = "answerLine" Then
                line.Visible = answerLineOptions.MyAnswerLineVisibility
                line.Color = answerLineOptions.MyAnswerLineColor
                line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                line.Width = answerLineOptions.MyAnswerLineWidth
            End If
        Next
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        _expression.Refresh(font, color, keyColor)
        ' Every line gets the plain color, overriding any answer-line color set earlier by
        ' SetAnswerLineOptions.
        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        _expression.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub CalculateDimensions()
        InnerWidth = _expression.CalculateWidth()
        ' The outer width adds the numbering area, so an expression 120 wide with a 30-wide area
        ' gives 150.
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
        InnerHeight = _expression.CalculateHeight()
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' With left 100 and a 30-wide numbering area, the expression starts at 133. It must be
        ' placed before AcquireSolutionLeft is read, so the line begins under the solution and
        ' runs to the column's right edge at left + columnWidth.
        _expression.SetLocationLeft(left + ExerciseNumberingAreaWidth + 3)
        Dim answerLineX1 As Integer = _expression.AcquireSolutionLeft()
        _lines("answerLine").X1 = answerLineX1
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        _expression.SetLocationTop(top)
        ' The bottom is read after the expression is placed, which keeps the horizontal line under
        ' the solution.
        Dim answerLineY As Integer = _expression.AcquireSolutionBottom()
        _lines("answerLine").Y1 = answerLineY
        _lines("answerLine").Y2 = answerLineY
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _expression.AdjustLocationLeft(leftAdjustment)
        For Each line As XLine In _lines
            ' Both ends shift by the same amount, so the line keeps its length.
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _expression.AdjustLocationTop(topAdjustment)
        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub CalculateSolution()
        _expression.CalculateSolution()
    End Sub

    Public Overrides Sub Draw(graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each myLine As XLine In _lines
            If myLine.Visible Then myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        ' A missing writer returns Nothing without writing anything.
        If writer Is Nothing Then Return Nothing
        writer.WriteStartElement("Exercise")

        ' The expression's elements nest inside the Exercise element, and the writer it returns is
        ' the one that gets closed.
        writer = _expression.WriteXml(writer)

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _expression.Solution
    End Function

    Public Overrides Function Edit() As Boolean
        Using editor As New MultipleOperationsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text

        ' Take each of the parse components and update the text
        For Each parseComponent As ParseComponent In _expression.ParseComponents
            Select Case parseComponent.ParseType
                ' Exponent components get their caret back, so a value of 2 shows as "^2", while
                ' other values are appended unchanged.
                Case AdvancedOpsComponentTypeEnumeration.Exponent
                    editor.TextBox1.Text &= "^"
                    editor.TextBox1.Text &= parseComponent.Value
                Case Else
                    editor.TextBox1.Text &= parseComponent.Value
            End Select
        Next

        Dim myDialog As DialogResult = editor.ShowDialog()
        ' On OK, the components are added, processed and turned into a display value in that
        ' order, and True tells the caller the exercise changed. On cancel, the expression is left
        ' untouched. The Using block disposes the editor on both paths.
        If myDialog = DialogResult.OK Then
            ' Update the exercise
            _expression.AddParseComponents(editor.ParseComponents)
            _expression.Process()
            _expression.SetDisplayValue()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim multipleOpExercise As MultipleOperationsExercise
        ' MemberwiseClone leaves reference fields shared, so the expression, lines and number
        ' label are replaced with their own clones to keep edits to the copy off the original.
        multipleOpExercise = CType(MemberwiseClone(), MultipleOperationsExercise)
        multipleOpExercise._expression = CType(_expression.Clone(), MultipleOperationsExpression)
        multipleOpExercise._lines = CType(_lines.Clone(), XLineCollection)
        multipleOpExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return multipleOpExercise
    End Function
End Class
End Namespace
