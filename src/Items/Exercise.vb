' Abstract base for exercises in a layout: it stores font, color, width and numbering settings and
' owns the ExerciseNumber label that moves with the exercise. Derived classes supply the solution
' and the sizing through overridable hooks, which here do nothing or return defaults.
' AnswerBankItem reads the solution through AcquireFormattedSolution and AcquireDecimalSolution.
' RefreshExerciseNumber measures the number label, and SetLocationLeft uses that measured width,
' so the refresh must come before horizontal placement.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.Common


Namespace Items

    Public MustInherit Class Exercise
        Inherits Item

#Region " Constants "

        ''' <summary>
        ''' Named spacing amounts whose values match their names.
        ''' </summary>
        Public Const Spacing1 As Integer = 1
        Public Const Spacing2 As Integer = 2
        Public Const Spacing3 As Integer = 3
        Public Const Spacing4 As Integer = 4
        Public Const Spacing5 As Integer = 5
        Public Const Spacing6 As Integer = 6
        Public Const Spacing8 As Integer = 8
        Public Const Spacing10 As Integer = 10

#End Region

#Region " Properties "

        Public Property Name As String = String.Empty

        Public Property Orientation As OrientationEnumeration

        Public Property OuterWidth As Integer

        Public Property MaxWidth As Integer

        Public Property InnerWidth As Integer

        Public Property InnerLeft As Integer

        Public Property InnerWidthSansAnswer As Integer

        Public Property InnerHeight As Integer

        Public Property Right As Integer

        Public Property First As Boolean

        Public Property Font As Font

        Public Property Color As Color

        Public Property KeyColor As Color


        Public Property FormatStyle As ExerciseFormatStyleEnumeration
        ''' <summary>
        ''' New 11/27/08..Allows exercise numbers and letters to be numbers in circles, letters in circles, or inside parentheses
        ''' </summary>
        Public Property ExerciseNumber As New XLabel

        Public Property NumberingStyle As NumberingStyle = NumberingStyle.Period

        Public Property AnswerLineWidth As Integer

        Public Property AnswerLineVisible As Boolean

        Public Property ExerciseNumberingAreaWidth As Integer

        Public Property ExerciseNumberingWidth As Integer

        Public Property OperandSpacer As Integer = 2

        Public Property ExerciseIndex As Integer

        Public Property CurrencyAlignmentFactor As Integer

#End Region

#Region " Constructor "

        Protected Sub New()
            MyBase.New()
            ItemType = ItemTypeEnumeration.Exercise
        End Sub

#End Region

#Region " MustOverride .NET Implementations "
        Public MustOverride Sub ApplyKeyColorChange(ByVal keyColor As Color)

#End Region

#Region " Methods "

        Public Overridable Sub CalculateSolution()
        End Sub

        Public Overridable Sub CalculateDimensions()
        End Sub

        Public Overridable Sub ReCalculateDimensions(ByVal newWidth As Integer)
        End Sub

        ''' <summary>
        ''' The empty body returns 0, the Integer default. AcquireDecimalSolution below likewise
        ''' returns 0D unless it is overridden.
        ''' </summary>
        Public Overridable Function AcquireAnswerLabelWidth() As Integer
        End Function
        ''' <summary>
        ''' The base result is an empty string, which AnswerBankItem stores as its FormattedValue
        ''' when a derived exercise does not override this.
        ''' </summary>
        Public Overridable Function AcquireFormattedSolution() As String
            Return String.Empty
        End Function
        Public Overridable Function AcquireDecimalSolution() As Decimal
        End Function

        Public Overridable Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        End Sub

        ''' <summary>
        ''' Remeasures after the font is assigned so that Width matches the new font. The two
        ''' alignments center the text horizontally and vertically inside the label box.
        ''' </summary>
        Public Sub RefreshExerciseNumber(ByVal numberingFont As Font, ByVal numberingColor As Color)
            ExerciseNumber.Font = numberingFont
            ExerciseNumber.Color = numberingColor
            ExerciseNumber.CalculateDimensions()
            ExerciseNumber.Alignment = StringAlignment.Center
            ExerciseNumber.LineAlignment = StringAlignment.Center

        End Sub
#End Region

#Region " MustOverride Implementations "

        ''' <summary>
        ''' Right-aligns the number inside the numbering area. For example, Left 100,
        ''' ExerciseNumberingWidth 30 and a number Width of 12 place the number at 118, so its right
        ''' edge falls at 130. columnWidth is not used.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            ExerciseNumber.Left = left + ExerciseNumberingWidth - ExerciseNumber.Width
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ExerciseNumber.Top = Top
        End Sub

        ''' <summary>
        ''' The Adjust methods shift the exercise and its number by the same delta, which keeps the
        ''' number's offset within the exercise unchanged.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            ExerciseNumber.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            ExerciseNumber.Top += topAdjustment
        End Sub

#End Region

#Region " Functions "

        ''' <summary>
        ''' A Nothing number leaves both the text and the circle flag as they were. New text is not
        ''' remeasured until RefreshExerciseNumber runs.
        ''' </summary>
        Public Sub SetExerciseNumber(ByVal number As String, ByVal drawInCircle As Boolean)
            If number IsNot Nothing Then
                ExerciseNumber.Text = number
                ExerciseNumber.DrawInCircle = drawInCircle
            End If
        End Sub


#End Region

    End Class

End Namespace
