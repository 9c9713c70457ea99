' Wraps one equations expression as a worksheet exercise, handing almost every job to that
' expression. Sizing, positioning, key-colour changes, answer-line settings, drawing and XML
' output all pass straight through to Expression. The inherited exercise-number label shares the
' same position updates and offsets. Typically CalculateDimensions gives the sizes, the
' SetLocation calls place the exercise, and Draw renders it.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace Algebra

    Public Class EquationsIExercise
        Inherits Exercise

#Region "   Public Objects, Properties, & Methods"
        Public Property Expression As EquationsExpression

        Public Sub New(expression As EquationsExpression)
            MyBase.New()
            Me.Expression = expression
        End Sub


        Public Overrides Sub CreateStructure()
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return Expression.AcquireAnswerWidth()
        End Function

        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
            Expression.SetAnswerLineOptions(answerLineOptions)
        End Sub

        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
            Expression.Refresh(font, color, keyColor)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Expression.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Sub CalculateDimensions()
            ' Adds 4 on each side of the expression's width. For example, an expression 100 wide
            ' gives InnerWidth 108, and OuterWidth is 108 plus the numbering area.
            InnerWidth = Expression.CalculateWidth() + 4 + 4
            OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
            InnerHeight = Expression.CalculateHeight()
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The expression gets the numbering-area width and a constant 4, the same constant
            ' used per side in CalculateDimensions.
            Expression.SetLocationLeft(left, ExerciseNumberingAreaWidth, 4, columnWidth)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            ' The base position and the expression move together, so the number label and the
            ' expression stay aligned; the adjust methods below follow the same pairing.
            MyBase.SetLocationTop(top)
            Expression.SetLocationTop(top)
        End Sub

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Expression.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Expression.AdjustLocationTop(topAdjustment)
        End Sub


        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ' The number label is drawn before the expression, with identical offsets, zoom and
            ' key or printer flags.
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub


        Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            ' A missing writer is handed back unchanged and nothing is written.
            If writer Is Nothing Then Return writer

            'exercise segment
            writer.WriteStartElement("Exercise")
            ' The expression writes its own content inside the Exercise element, and the writer it
            ' returns is used to close that element.
            writer = Expression.WriteXml(writer)
            writer.WriteEndElement()

            Return writer
        End Function


        Public Overrides Function AcquireFormattedSolution() As String
            Dim solution As String = String.Empty
            ' An empty answer is reported as "None" rather than as a blank solution.
            If Expression.Answer = String.Empty Then
                solution = "None"
            Else
                solution = Expression.Answer
            End If
            Return solution
        End Function


        Public Overrides Function Edit() As Boolean
            ' The message is shown and False is returned, so callers see that no edit took place.
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies only references, so Expression and ExerciseNumber are
            ' replaced with their own clones and the copy shares neither with the original.
            Dim cloned As EquationsIExercise = CType(MemberwiseClone(), EquationsIExercise)
            cloned.Expression = CType(Expression.Clone, EquationsExpression)
            cloned.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
            Return cloned
        End Function
#End Region    'Public Objects, Properties, and Methods

    End Class

End Namespace
