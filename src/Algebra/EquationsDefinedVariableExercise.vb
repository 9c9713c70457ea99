' Wraps one equation expression as a worksheet exercise and hands nearly every job to it: answer
' sizing, formatting refreshes, layout, drawing, XML output and solution text. The exercise adds
' only its number area and padding around the expression. Each placement or shift is applied to
' both the base exercise and the expression, so the number and the equation stay aligned. Cloning
' copies the expression and the exercise number as well, so a copy can be moved without moving the
' original.
Imports ZallaLor.MathResourceStudio6.Items

Namespace Algebra
    Public Class EquationsDefinedVariableExercise
        Inherits Exercise

        Property Expression As EquationsDefinedVariableExpression

        Sub New(expression As EquationsDefinedVariableExpression)
            Me.Expression = expression
        End Sub

        ''' <summary>
        ''' The exercise builds no structure of its own; all content comes from the expression given
        ''' to the constructor.
        ''' </summary>
        Overrides Sub CreateStructure()
        End Sub

        Overrides Function AcquireAnswerLabelWidth() As Integer
            Return Expression.AcquireAnswerWidth()
        End Function

        Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            Expression.SetAnswerLineOptions(answerLineOptions)
        End Sub

#Region "Refresh Operations"
        Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
            Expression.Refresh(font, color, keyColor)
        End Sub

        Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Expression.RefreshKeyColor(keyColor)
        End Sub
#End Region

#Region "Position Methods"
        Overrides Sub CalculateDimensions()
            ' The expression width gets 4 units of padding on each side; for example, an
            ' expression 100 wide gives InnerWidth 108, and a numbering area 30 wide makes
            ' OuterWidth 138.
            InnerWidth = Expression.CalculateWidth() + 4 + 4
            OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
            InnerHeight = Expression.CalculateHeight()
        End Sub

        Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The numbering area width and the same 4-unit padding are passed so the expression
            ' starts where the widths in CalculateDimensions assume it does.
            Expression.SetLocationLeft(left, ExerciseNumberingAreaWidth, 4, columnWidth)
        End Sub

        Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            Expression.SetLocationTop(top)
        End Sub

        Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Expression.AdjustLocationLeft(leftAdjustment)
        End Sub

        Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Expression.AdjustLocationTop(topAdjustment)
        End Sub
#End Region

#Region "Draw Methods"
        Overrides Sub Draw(graphics As Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ' The number and the expression are drawn with the same offsets and zoom, so they
            ' scale and shift together.
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub
#End Region

#Region "WriteXML Methods"
        Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            ' A null writer is returned unchanged, with nothing written.
            If (Not writer Is Nothing) Then
                writer.WriteStartElement("Exercise")
                ' The expression writes its own content inside the Exercise element, and the
                ' writer it returns is the one used to close that element.
                writer = Expression.WriteXml(writer)
                writer.WriteEndElement()
            End If
            Return writer
        End Function
#End Region

        Overrides Function AcquireFormattedSolution() As String
            Dim formattedSolution = String.Empty
            ' An empty answer is reported as "None" instead of the expression's solution text.
            If Expression.Answer = String.Empty Then
                formattedSolution = "None"
            Else
                formattedSolution = Expression.Solution
            End If
            Return formattedSolution
        End Function

        Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

#Region "Clone Method"
        Overrides Function Clone() As Object
            ' MemberwiseClone copies only references, so the expression and exercise number are
            ' replaced with their own clones to keep the copy independent.
            Dim myClone As EquationsDefinedVariableExercise = MemberwiseClone()
            myClone.Expression = Expression.Clone
            myClone.ExerciseNumber = ExerciseNumber.Clone
            Return myClone
        End Function
#End Region
    End Class

End Namespace
