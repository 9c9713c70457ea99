' Holds one exercise answer as a numbered, drawable label in an answer bank. The constructor or
' Open copies the exercise's formatted and decimal solutions and adds a label. SetDisplayValue
' then joins a numbering prefix to the formatted answer and writes the result into the first
' label. Only Labels(0) is updated, measured and moved, but Draw paints every label in the
' collection. Nothing is written out or edited here: WriteXml returns the writer untouched and
' Edit returns False.
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Items

    Public Class AnswerBankItem
        Inherits Item

#Region " Member Variables "

        ''' <summary>
        ''' This item owns the label collection, and Clone replaces it so that a copy never shares
        ''' it with the original.
        ''' </summary>
        Private _labels As New XLabelCollection
#End Region

#Region " Properties "

        Public ReadOnly Property Labels As XLabelCollection
            Get
                Return _labels
            End Get
        End Property

        Public Property FormattedValue As String = String.Empty

        Public Property DecimalValue As Decimal

        Public Property DisplayValue As String = String.Empty

        ''' <summary>
        ''' Holds a NumberingStyle value as an Integer. SetDisplayValue switches on it, and any
        ''' value outside the four handled cases leaves the prefix empty.
        ''' </summary>
        Public Property Numbering As Integer = NumberingStyle.Upper_Case_Letter

        Public Property ItemNumber As Integer

        Public Property ExerciseIndex As Integer

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Creates an item with no label, which is why every label access below first checks Count.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ItemType = ItemTypeEnumeration.AnswerBank
        End Sub

        ''' <summary>
        ''' The solutions come from the exercise's overridable Acquire methods, which in the base
        ''' Exercise return an empty string and zero. DisplayValue stays empty until RefreshFormat
        ''' or ChangeAnswer runs.
        ''' </summary>
        Public Sub New(exercise As Exercise, ByVal itemNumber As Integer)
            MyBase.New()
            If exercise Is Nothing Then
                Throw New ArgumentNullException("exercise")
            End If
            ItemType = ItemTypeEnumeration.AnswerBank
            Me.ExerciseIndex = exercise.Index
            Me.ItemNumber = itemNumber
            Me.FormattedValue = exercise.AcquireFormattedSolution
            Me.DecimalValue = exercise.AcquireDecimalSolution
            Dim label As New XLabel
            Labels.Add(label)
        End Sub

        ''' <summary>
        ''' Unlike the constructor, Open leaves ItemType and ExerciseIndex unchanged and appends a
        ''' further label on each call. Only the first label ever receives text.
        ''' </summary>
        Public Sub Open(exercise As Exercise, ByVal itemNumber As Integer)
            If exercise Is Nothing Then
                Throw New ArgumentNullException("exercise")
            End If
            Me.ItemNumber = itemNumber
            Me.FormattedValue = exercise.AcquireFormattedSolution
            Me.DecimalValue = exercise.AcquireDecimalSolution
            Dim label As New XLabel
            Labels.Add(label)
        End Sub
#End Region

#Region " Methods "

        ''' <summary>
        ''' Builds the prefix from Numbering and ItemNumber, then copies the combined text into the
        ''' first label. For example, Period style with ItemNumber 3 and FormattedValue "12" gives
        ''' "3.  12", with two spaces after the period.
        ''' </summary>
        Private Sub SetDisplayValue()
            Dim numberingText As String = String.Empty
            Select Case Numbering
                Case NumberingStyle.None
                    numberingText = String.Empty
                Case NumberingStyle.Period
                    numberingText = ItemNumber & ".  "
                Case NumberingStyle.Lower_Case_Letter
                    numberingText = GetLetterForNumber(ItemNumber).ToLower(CultureInfo.CurrentCulture) & ".  "
                Case NumberingStyle.Upper_Case_Letter
                    numberingText = GetLetterForNumber(ItemNumber).ToUpper(CultureInfo.CurrentCulture) & ".  "
            End Select
            DisplayValue = numberingText & FormattedValue
            If Labels.Count > 0 Then
                Labels(0).Text = DisplayValue
            End If
        End Sub

        ''' <summary>
        ''' The order matters. The numbering is stored and the text rebuilt before the label takes
        ''' the new font and color, and dimensions are computed last so they reflect both the new
        ''' text and the new font.
        ''' </summary>
        Public Sub RefreshFormat(ByVal font As Font, ByVal color As Color, ByVal newNumbering As Integer)
            Numbering = newNumbering
            SetDisplayValue()
            If Labels.Count > 0 Then
                Labels(0).RefreshFormat(font, color)
                Labels(0).CalculateDimensions()
            End If
        End Sub


        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            If Labels.Count > 0 Then
                Labels(0).Color = newColor
            End If
        End Sub

        ''' <summary>
        ''' With no label the function falls through and returns 0, the Integer default.
        ''' </summary>
        Public Overrides Function CalculateHeight() As Integer
            If Labels.Count > 0 Then
                Return Labels(0).CalculateHeight
            End If
        End Function


        ''' <summary>
        ''' Updates the label text only; the label is not remeasured here, because RefreshFormat
        ''' does that.
        ''' </summary>
        Public Sub ChangeAnswer(ByVal newFormattedValue As String)
            FormattedValue = newFormattedValue
            SetDisplayValue()
        End Sub


        Public Overloads Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)

            For Each label As XLabel In Labels
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End Sub


        Public Overrides Function Edit() As Boolean
            Return False
        End Function

#End Region

#Region " MustOverride Implementations "

        ''' <summary>
        ''' columnWidth is not used; the item and its first label share the same left edge.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            If Labels.Count > 0 Then
                Labels(0).Left = left
            End If
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            If Labels.Count > 0 Then
                Labels(0).Left += leftAdjustment
            End If
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            If Labels.Count > 0 Then
                Labels(0).Top = top
            End If
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            If Labels.Count > 0 Then
                Labels(0).Top += topAdjustment
            End If
        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return writer
        End Function

#End Region

#Region " Functions "

        ''' <summary>
        ''' MemberwiseClone copies every field, including the _labels reference. The collection is
        ''' therefore swapped for its own Clone result, so that label changes on the copy do not
        ''' reach the original.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim newAnswerBankObject As AnswerBankItem = CType(MemberwiseClone(), AnswerBankItem)
            newAnswerBankObject._labels = CType(Labels.Clone(), XLabelCollection)
            Return newAnswerBankObject

        End Function

#End Region

    End Class

End Namespace
