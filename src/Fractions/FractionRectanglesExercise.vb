Imports ZallaLor.MathResourceStudio6.Fractions
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components

Namespace Fractions
''' <summary>Represents a fraction rectangles exercise.</summary>
Public Class FractionRectanglesExercise
    Inherits Items.Exercise 'inherits base as required for superclass

#Region "Members"

    'label options are not passed
    'In code, they are accessed by their names

    Private m_labels As New XLabelCollection()
    Private m_lines As New XLineCollection()
    Private m_fractionLabel As New XFractionLabel()
    Private m_rectangle As New FractionRectangle()
#End Region

#Region "Properties"
    Friend Property ValueSet As New FractionRectanglesValueSet()
#End Region

#Region "Constructors"
    Public Sub New(ByVal valueSet As FractionRectanglesValueSet)
        Me.ValueSet = valueSet
        ' ReducedFraction must already be set (CalculateSolution) or this throws
        ' ArgumentNullException.
        UpdateValues(valueSet.ReducedFraction)
    End Sub
#End Region

    Public Overrides Sub CreateStructure()
        'set up math objects; 
        'many of these settings are place holders only 
        'they will be set later in a call to Refresh
        m_lines.Clear()
        ' Cleared first so a repeat call starts from empty. "equals" and "answerLine" are the keys
        ' every other method looks up.
        m_labels.Clear()

        Dim equals As New XLabel()
        m_labels.Add(equals, "equals")

        Dim answerLine As New XLine()
        m_lines.Add(answerLine, "answerLine")
    End Sub

    Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal shadingColor As Color)
        'activities may share lines or text

        Select Case ValueSet.Task
            Case FractionRectanglesTaskEnumeration.IdentifyFraction
                ' Here the label is the answer, so both of its colours are the key colour.
                m_fractionLabel.Update(font, reducedFont, keyColor, keyColor)
                ' The rectangle is built from the unreduced Fraction while the label shows
                ' ReducedFraction. With LowestTerms, 4/6 gives six parts beside 2/3.
                m_rectangle.Create(ValueSet.Fraction, False, shadingColor, font.Size)
            Case FractionRectanglesTaskEnumeration.ShadeFraction
                m_fractionLabel.Update(font, reducedFont, color, keyColor)
                m_rectangle.Create(ValueSet.Fraction, True, keyColor, font.Size)
        End Select

        m_labels("equals").Text = My.Resources.SymbolEquivalent '= (equivalent)
        m_labels("equals").Font = font
        m_labels("equals").Alignment = StringAlignment.Center
        m_labels("equals").Color = color

        For Each line As Components.XLine In m_lines
            line.Color = color
        Next
    End Sub

    Sub UpdateValues(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        'acquire values of fraction
        Dim numerator As Integer = fraction.Numerator
        Dim denominator As Integer = fraction.Denominator
        Dim cardinalNumber As Integer = fraction.CardinalNumber
        m_fractionLabel.SetValues(numerator, denominator, cardinalNumber)
    End Sub

    Public Overrides Sub CalculateDimensions()
        'calculate component dimensions 1st
        m_fractionLabel.CalculateDimensions()
        For Each label As XLabel In m_labels
            label.CalculateDimensions()
        Next
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim total As Integer = 0
        ' The three 2-unit gaps match the steps in SetLocationLeft. Change both together. Example:
        ' fraction 20, equals 10, rectangle 80 gives 116.
        total += 2
        total += m_fractionLabel.Width
        total += 2
        total += m_labels("equals").Width
        total += 2
        total += m_rectangle.Width
        InnerWidth = total
        OuterWidth = total + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        'rectangle always higher than fraction
        'if number higher - example 17/5
        If m_fractionLabel.Height > m_rectangle.Height Then 'may be equal
            InnerHeight = m_fractionLabel.Height
        Else
            InnerHeight = m_rectangle.Height
        End If
    End Sub

    'set the exercise component (not the exercise) horizontal location (left) 
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        'call base class
        MyBase.SetLocationLeft(left, columnWidth)

        'adjust for exercise number (proprty of base class)
        Dim incrementedLeft As Integer = left
        'increment margin and exercise # right
        incrementedLeft += ExerciseNumberingAreaWidth
        ' Together with the numbering width this puts the first component where
        ' CalculateInnerWidthHorizontal expects it.
        incrementedLeft += 2 '2 is arbitrary "extra" spacing                

        Select Case ValueSet.Task
            'depending on the activity the fraction and answer line will be placed in different positions
            Case FractionRectanglesTaskEnumeration.IdentifyFraction
                SetLocationLeftIdentifyFraction(incrementedLeft, columnWidth)
            Case FractionRectanglesTaskEnumeration.ShadeFraction
                SetLocationLeftShadeFraction(incrementedLeft, columnWidth)
        End Select

    End Sub

    Private Sub SetLocationLeftShadeFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        'increment fraction left
        m_fractionLabel.SetHorizontalLeft(incrementedLeft)
        'increment answer line right
        incrementedLeft += m_fractionLabel.Width + 2 'example 7/9
        'increment equals left
        m_labels("equals").Left = incrementedLeft
        'increment answer line right
        incrementedLeft += m_labels("equals").Width + 2 '=
        'increment rectangle left
        m_rectangle.SetLocationLeft(incrementedLeft)
        'increment answer line
        m_lines("answerLine").X1 = incrementedLeft
        ' Left is the exercise's property here, not incrementedLeft, so the line ends at the
        ' column's right edge. Draw renders lines only for IdentifyFraction, so this line is
        ' placed but not drawn.
        m_lines("answerLine").X2 = Left + columnWidth 'to right side of the column
    End Sub

    Private Sub SetLocationLeftIdentifyFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        'increment rectangle left
        m_rectangle.SetLocationLeft(incrementedLeft)
        'increment answer line right
        incrementedLeft += m_rectangle.Width + 2 '=
        'increment equals left
        m_labels("equals").Left = incrementedLeft   'to compensate for partial width spaces
        'increment answer line right
        incrementedLeft += m_labels("equals").Width + 2 '=
        'increment fraction left
        m_fractionLabel.SetHorizontalLeft(incrementedLeft)
        'increment answer line left
        m_lines("answerLine").X1 = incrementedLeft
        ' Left is the exercise's property, not incrementedLeft.
        m_lines("answerLine").X2 = Left + columnWidth 'to right side

    End Sub

    'set the exercise component (not the exercise) vertical location (top) 
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_fractionLabel.SetLocationTop(top)

        'example 3/4, the equals is placed in the center of the fraction
        Dim equalsTop As Integer = top + m_fractionLabel.Height \ 2 - m_labels("equals").Height \ 2
        m_labels("equals").Top = equalsTop
        m_rectangle.SetLocationTop(top)
        ' Reads Top after SetLocationTop above, so the line sits at the bottom of the fraction.
        m_lines("answerLine").Y1 = m_fractionLabel.Top + m_fractionLabel.Height
        m_lines("answerLine").Y2 = m_fractionLabel.Top + m_fractionLabel.Height

    End Sub

    'adjust the exercise component (not the exercise) horizontal location 
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Every component must be shifted here and in AdjustLocationTop, or it drifts from the
        ' rest after an adjustment.
        m_rectangle.AdjustLocationLeft(leftAdjustment)
        m_fractionLabel.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    'adjust the exercise component (not the exercise) verticle location 
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        m_rectangle.AdjustLocationTop(topAdjustment)
        m_fractionLabel.AdjustLocationTop(topAdjustment)
        'update the external positions of all objects        
        For Each label As Components.XLabel In m_labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next


    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        'options passed by caller
        m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Only the part drawn in the key colour by RefreshStructureFormat changes: the label for
    ''' IdentifyFraction, the rectangle for ShadeFraction.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Select Case ValueSet.Task
            Case FractionRectanglesTaskEnumeration.IdentifyFraction
                m_fractionLabel.SetColor(keyColor)
            Case FractionRectanglesTaskEnumeration.ShadeFraction
                m_rectangle.SetKeyColor(keyColor)
        End Select

    End Sub

    'render the activity (add the math components to the scene)
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Select Case ValueSet.Task
            Case FractionRectanglesTaskEnumeration.IdentifyFraction
                m_rectangle.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)
                ' The fraction is the answer in this task, so it appears only in the key. The
                ' answer line is always drawn for writing it.
                If drawKey = True Then m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                For Each line As XLine In m_lines
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                Next
            Case FractionRectanglesTaskEnumeration.ShadeFraction
                m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                m_rectangle.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)
        End Select

        ' Drawn for both tasks.
        m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution()
    End Function

    Public Overrides Function Edit() As Boolean
        'create a new exercise editor
        Using editor As FractionRectanglesEditor = New FractionRectanglesEditor()
        'set the title of the editor form to the exercise number
        editor.GroupBox1.Text = ExerciseNumber.Text
        'set up the editor by passing the values
        editor.Setup(ValueSet.Fraction)
        'show the editor (modal)
        Dim result As DialogResult = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            'if user presses ok, update the values of the activity
            'update value set from editor
            ValueSet.Fraction = editor.AcquireEditedValues
            ' Must run before UpdateValues so ReducedFraction reflects the new fraction. The
            ' rectangle is not rebuilt here.
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet.ReducedFraction) 'update math objects
            ' True only when OK was pressed and the values were replaced.
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        'shallow clone
        Dim e As FractionRectanglesExercise = CType(MemberwiseClone(), FractionRectanglesExercise)
        'deep cloning of members
        e.ValueSet = CType(ValueSet.Clone(), FractionRectanglesValueSet)
        e.m_rectangle = CType(m_rectangle.Clone(), FractionRectangle)
        e.m_fractionLabel = CType(m_fractionLabel.Clone(), XFractionLabel)
        e.m_labels = CType(m_labels.Clone(), XLabelCollection)
        e.m_lines = CType(m_lines.Clone(), XLineCollection)
        e.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return e
    End Function

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
