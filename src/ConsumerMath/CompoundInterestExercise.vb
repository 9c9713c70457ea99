' Lays out and paints one compound-interest word problem with its answer key and an optional
' answer line beneath it, taking both texts from a CompoundInterestValueSet. The expected call
' order is CreateStructure to add the two labels keyed "problem" and "solution", then
' RefreshStructureFormat to copy the texts and apply font and colours, then CalculateDimensions or
' ReCalculateDimensions to size them, then SetLocationLeft and SetLocationTop, and finally Draw.
' Every sizing and positioning step looks labels up by those two keys, so those steps depend on
' CreateStructure having run first. The solution label is painted only when the key is requested.
Option Strict On
Option Explicit On
Imports System.Drawing
Imports System.Xml

Namespace ConsumerMath
Public Class CompoundInterestExercise
    Inherits Items.Exercise

#Region "Fields - Private"

    Private m_labels As New Components.XLabelCollection
    Private m_answerLine As New Components.XLine
    ''' <summary>
    ''' Replaced by the constructor argument, so the value set in use is the caller's instance.
    ''' </summary>
    Private m_valueSet As New CompoundInterestValueSet

#End Region

#Region "Constructors & Initializers"

    Public Sub New(valueSet As CompoundInterestValueSet)
        m_valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clearing first lets this run again without adding second copies of the keyed labels.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Dim label As Components.XLabel

        m_labels.Clear()

        'solution
        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "solution")

        'problem
        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "problem")
    End Sub

    ''' <summary>
    ''' A missing font falls back to a 12-point sans-serif font. The texts are copied from the value
    ''' set here, so CreateQuestion or ReadXml must already have filled them.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, keyColor As Color)
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color

        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        ' Each label is measured after its font is set, so the widths and heights reflect the new
        ' font.
        For Each label As Components.XLabel In m_labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        ' Runs after the loop, which gave every label the normal colour, so the answer keeps the
        ' key colour.
        m_labels("solution").Color = keyColor

        m_answerLine.Color = color

    End Sub

#End Region

#Region "Public Methods - CalculateDimensions"

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Declared Shadows rather than Overrides, so a call through a base-class reference does not
    ''' reach this version. With newWidth 500 and a numbering area of 30, the problem text wraps to
    ''' 470 and its height is measured again.
    ''' </summary>
    Public Shadows Sub ReCalculateDimensions(newWidth As Integer)
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim maxWidth As Integer

        maxWidth = m_labels("problem").Width
        InnerWidth = maxWidth
        OuterWidth = maxWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The stacked height is problem height, a 10-unit gap, solution height and, if shown, the
    ''' answer line's pen width. For example, 40 + 10 + 20 + 2 gives 72. The gap must match the 10
    ''' used in SetLocationTop.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = m_labels("problem").Height
        InnerHeight += 10
        InnerHeight += m_labels("solution").Height

        If m_answerLine.Visible Then InnerHeight += m_answerLine.Width
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

#End Region

#Region "Public Methods - SetLocation"

    ''' <summary>
    ''' Both labels start just right of the numbering area. The answer line starts there too and
    ''' ends at left + columnWidth, the column's right edge, because the numbering width is added
    ''' and then subtracted. With left 100, column 300 and numbering 30, the line runs from 130 to
    ''' 400.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim realignedLeft As Integer
        realignedLeft = left + ExerciseNumberingAreaWidth

        m_labels("problem").Left = realignedLeft
        m_labels("solution").Left = realignedLeft

        m_answerLine.X1 = m_labels("solution").Left
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The solution top is computed from the problem label's height, so that height must already be
    ''' calculated. The answer line is horizontal along the solution label's bottom edge.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        m_labels("problem").Top = top
        m_labels("solution").Top = top + m_labels("problem").Height + 10

        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

#End Region

#Region "Public Methods - ApplyChangesToTree"

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_labels("solution").Color = keyColor
    End Sub

#End Region

#Region "Public Methods - Edit"

    ''' <summary>
    ''' No editor exists for this exercise, so this only shows a message and returns False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

#End Region

#Region "Public Methods - Generic"

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

#End Region

#Region "Public Methods - SetAnswerLineOptions"

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

#End Region

#Region "Public Methods - Adjust Location"

    ''' <summary>
    ''' Labels and answer line move by the same amount, so their positions relative to each other
    ''' are kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim label As Components.XLabel
        For Each label In m_labels
            label.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Dim label As Components.XLabel
        For Each label In m_labels
            label.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

#End Region

#Region "Public Methods - Clone"

    ''' <summary>
    ''' The value set, labels, answer line and exercise number are cloned after the memberwise copy,
    ''' so the copy does not share them with the original and moving or recolouring one leaves the
    ''' other unchanged.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As CompoundInterestExercise
        myClone = CType(MyBase.MemberwiseClone, CompoundInterestExercise)

        myClone.m_valueSet = CType(m_valueSet.Clone, CompoundInterestValueSet)
        myClone.m_labels = CType(m_labels.Clone, Components.XLabelCollection)
        myClone.m_answerLine = CType(m_answerLine.Clone, Components.XLine)
        myClone.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)

        Return myClone
    End Function

#End Region

#Region "Public Methods - Draw"

    ''' <summary>
    ''' The exercise number is drawn first and the answer line last, and the answer line is drawn
    ''' with no string format.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each label As Components.XLabel In m_labels
            If label.Key = "solution" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

#End Region

#Region "Public Methods - WriteXml"

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
