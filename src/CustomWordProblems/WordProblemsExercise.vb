' Lays out and draws one word-problem exercise: the question text, the answer text beneath it and
' an optional answer line, with the exercise number in a strip to the left. CreateStructure must
' run first, because every other method looks up the two labels by the keys "problem" and
' "solution". RefreshStructureFormat copies the text from the value set into the labels and
' measures them. CalculateDimensions or ReCalculateDimensions then sizes the exercise from those
' labels, and SetLocationLeft and SetLocationTop place the labels and the line. Draw shows the
' answer label only when the key is being drawn.
Namespace CustomWordProblems
Public Class WordProblemsExercise
    Inherits ZallaLor.MathResourceStudio6.Items.Exercise
#Region "Private Variables"
    ''' <summary>
    ''' Holds the two labels added by CreateStructure, addressed by key; the loops for formatting,
    ''' shifting and drawing act on both.
    ''' </summary>
    Private m_labels As New ZallaLor.MathResourceStudio6.Components.XLabelCollection
    Private m_answerLine As New ZallaLor.MathResourceStudio6.Components.XLine
    ''' <summary>
    ''' The default instance is replaced by the constructor argument, which supplies the question,
    ''' answer and solution strings.
    ''' </summary>
    Private m_valueSet As New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemsValueSet
#End Region
#Region "Constructors"
    Public Sub New(ByVal valueSet As ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemsValueSet)
        m_valueSet = valueSet
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Clearing first means a repeated call leaves exactly two labels rather than adding duplicates
    ''' under the same keys.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        Dim lbl As ZallaLor.MathResourceStudio6.Components.XLabel
        lbl = New ZallaLor.MathResourceStudio6.Components.XLabel
        lbl.Alignment = StringAlignment.Near
        m_labels.Add(lbl, "solution")

        lbl = New ZallaLor.MathResourceStudio6.Components.XLabel
        lbl.Alignment = StringAlignment.Near
        m_labels.Add(lbl, "problem")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        ' With no font supplied, a 12-point sans-serif font is used so the labels can still be
        ' measured.
        If font Is Nothing Then font = ZallaLor.MathResourceStudio6.FontUtilities.GetFullStyleSansSerifFont(12.0!)

        Me.Color = color

        ' The text is assigned before the loop so that CalculateDimensions inside the loop
        ' measures the current strings.
        m_labels("solution").Text = m_valueSet.AnswerText
        m_labels("problem").Text = m_valueSet.QuestionText
        For Each lbl As ZallaLor.MathResourceStudio6.Components.XLabel In m_labels
            lbl.Font = font
            lbl.CalculateDimensions()
            lbl.Color = color
        Next
        ' The loop gives every label the normal colour, so the answer label is recoloured
        ' afterwards to show in the key colour.
        m_labels("solution").Color = keyColor

        m_answerLine.Color = color

    End Sub

    ''' <summary>
    ''' The width comes from the problem label alone. The height stacks the problem label, a
    ''' 10-pixel gap, the answer label and, when the line is visible, the answer line's width
    ''' setting.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        'reset the width of the problem label to get the true height
        'to ensure that we aren't using the elongated height from
        'the earlier (if any) reCalculate
        m_labels("problem").Width = newWidth - MyBase.ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

        'now do it again for the new dimension
        m_labels("problem").Width = newWidth - MyBase.ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim myWidth As Integer = m_labels("problem").Width
        InnerWidth = myWidth
        OuterWidth = myWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = m_labels("problem").Height
        ' This 10-pixel gap matches the offset that SetLocationTop puts between the problem and
        ' answer labels.
        InnerHeight += 10
        InnerHeight += m_labels("solution").Height
        If m_answerLine.Visible Then InnerHeight += m_answerLine.Width
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Both labels share one left edge, placed just past the numbering area.
        Dim x As Integer = left + MyBase.ExerciseNumberingAreaWidth
        m_labels("problem").Left = x
        m_labels("solution").Left = x

        m_answerLine.X1 = m_labels("solution").Left
        ' The line runs from the answer label's left edge to the end of the column, less the
        ' numbering area. For example, left 20, numbering 30 and column 300 give X1 = 50 and X2 =
        ' 320.
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - MyBase.ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_labels("problem").Top = top

        ' The answer label sits 10 pixels below the problem label. The line gets equal Y values,
        ' so it is horizontal along the answer label's bottom edge.
        m_labels("solution").Top = top + m_labels("problem").Height + 10
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels("solution").Color = keyColor
    End Sub

    ''' <summary>
    ''' No editor exists for this exercise, so the method shows a message and returns False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        ZallaLor.MathResourceStudio6.MyMath.Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' Returns the stored solution string as it is; no number formatting is applied here.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.SolutionValue
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As ZallaLor.MathResourceStudio6.Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' The base position, each label and both line ends move by the same amount, so the layout
    ''' inside the exercise is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each lbl As ZallaLor.MathResourceStudio6.Components.XLabel In m_labels
            lbl.Left = lbl.Left + leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each lbl As ZallaLor.MathResourceStudio6.Components.XLabel In m_labels
            lbl.Top = lbl.Top + topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies only references. The value set, labels, answer line and exercise
    ''' number are then replaced with the results of their own Clone calls.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemsExercise
        myClone = MyBase.MemberwiseClone
        myClone.m_valueSet = m_valueSet.Clone
        myClone.m_labels = m_labels.Clone
        myClone.m_answerLine = m_answerLine.Clone
        myClone.ExerciseNumber = ExerciseNumber.Clone

        Return myClone
    End Function

    Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' The number is drawn first, then the labels. The answer label is skipped unless drawKey
        ' is set. The answer line is drawn whenever it is visible, whatever drawKey is.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each lbl As ZallaLor.MathResourceStudio6.Components.XLabel In m_labels
            If lbl.Key = "solution" Then
                If drawKey Then lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
