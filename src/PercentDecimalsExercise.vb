' Lays out, colors and draws one percent-and-decimal exercise: a percent shown as a fraction
' display with a "%" label, an equals label, a decimal label and an answer line. A shared
' PercentDecimalsValueSet supplies the values, and its PercentToDecimal flag picks the direction.
' In that direction the decimal is the key; otherwise the fraction display and "%" are the key,
' get keyColor and are drawn only when drawKey is set. The labels keyed "decimal", "equals" and
' "percent" and the line "answerLine" exist only after CreateStructure, so formatting, geometry,
' answer-line options and drawing depend on it running first. Geometry runs as
' CalculateDimensions, then SetLocationLeft and SetLocationTop, and the Adjust methods shift every
' part afterward.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Properties.Common

Public Class PercentDecimalsExercise
    Inherits Exercise

    ''' <summary>
    ''' The constructor replaces this default instance with the value set it is given.
    ''' </summary>
    Friend Property ValueSet As New PercentDecimalsValueSet

    '
    ' Exercise-wide variables
    '

    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Holds the three parts of ValueSet.Percent, copied in by UpdateValues, and has its own
    ''' dimensions, position and colors.
    ''' </summary>
    Private m_fractionDisplay As New XFractionLabel


    '
    ' Constructor
    '

    Public Sub New(ByVal valueSet As PercentDecimalsValueSet)
        ' A Nothing valueSet fails on the next line when Percent is read.
        Me.ValueSet = valueSet
        ' Only the fraction display is filled here; the label text is set later by
        ' RefreshStructureFormat.
        UpdateValues(valueSet.Percent)
    End Sub


    '
    ' Exercise specific methods
    '

    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure be called again without adding duplicate keys.
        m_lines.Clear()
        m_labels.Clear()

        '   '  create labels  '   '
        Dim label As New XLabel
        m_labels.Add(label, "decimal")
        label = New XLabel
        m_labels.Add(label, "equals")
        label = New XLabel
        m_labels.Add(label, "percent")

        '   '  create lines  '   '
        Dim line As New XLine
        m_lines.Add(line, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, _
            ByVal reducedFont As Font, _
            ByVal color As Color, _
            ByVal keyColor As Color)
        ' AcquireDecimalSolution rounds DecimalValue to MaxDecimalPlaces with Decimal.Round's
        ' default to-even rule, then formats it for the current culture. For example, a percent of
        ' 12 1/2 gives DecimalValue 0.125, which prints as 0.12 at two places.
        m_labels("decimal").Text = ValueSet.AcquireDecimalSolution
        m_labels("decimal").Font = font
        m_labels("decimal").Alignment = StringAlignment.Near
        m_labels("equals").Text = My.Resources.SymbolEquivalent
        m_labels("equals").Font = font
        m_labels("equals").Alignment = StringAlignment.Center
        m_labels("equals").Color = color
        m_labels("percent").Text = "%"
        m_labels("percent").Font = font
        m_labels("percent").Alignment = StringAlignment.Near

        ' Only the key side receives keyColor. When going percent to decimal, the fraction display
        ' keeps the normal color and the decimal is the key; otherwise the fraction display and
        ' "%" are the key.
        If ValueSet.PercentToDecimal Then
            m_fractionDisplay.Update(font, reducedFont, color, keyColor)
            m_labels("percent").Color = color
            m_labels("decimal").Color = keyColor
        Else
            m_fractionDisplay.Update(font, reducedFont, keyColor, keyColor)
            m_labels("percent").Color = keyColor
            m_labels("decimal").Color = color
        End If
        ' This also sets the answer line's color, so whichever of this and SetAnswerLineOptions
        ' runs last decides that color.
        For Each line As XLine In m_lines
            line.Color = color
        Next
    End Sub

    Public Sub UpdateValues(fraction As Fractions.Fraction)
        ' A Nothing fraction raises ArgumentNullException here, including when it comes from the
        ' constructor.
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        Dim numerator As Integer = fraction.Numerator
        Dim denominator As Integer = fraction.Denominator
        Dim cardinalNumber As Integer = fraction.CardinalNumber

        m_fractionDisplay.SetValues(numerator, denominator, cardinalNumber)
    End Sub

    '   '  Geometry  '   '
    Public Overrides Sub CalculateDimensions()
        'calculate individual label dimensions
        m_fractionDisplay.CalculateDimensions()

        'size out each label
        For Each label As XLabel In m_labels
            ' Each label must be measured before the width and height sums read its Width.
            label.CalculateDimensions()
        Next

        'set width
        CalculateInnerWidthHorizontal()

        'set height
        CalculateInnerHeightHorizontal()
    End Sub
    ''' <summary>
    ''' Sums the parts in a single left-to-right order with 2-pixel pads. For example, fraction 40,
    ''' "%" 10, equals 12, decimal 30 and a numbering area of 20 give an inner width of 98 and an
    ''' outer width of 118.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim w As Integer

        'pad
        w += 2

        'fraction
        w += m_fractionDisplay.Width

        'pad
        w += 2

        'percent sign 
        w += m_labels("percent").Width

        'equals sign
        w += m_labels("equals").Width

        'pad
        w += 2

        'decimal value
        w += m_labels("decimal").Width

        'set inner width (which only contains the exercise contents)
        Me.InnerWidth = w

        'set outer width (which contains any cell padding or exercise numbers)
        Me.OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Only the fraction display sets the height, so the single-line labels are taken to be no
    ''' taller than it.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = m_fractionDisplay.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, _
                                           ByVal columnWidth As Integer)
        'set my left
        MyBase.SetLocationLeft(left, columnWidth)

        'set location-left for sub elements
        Dim incrementedLeft As Integer = left

        'shift this exercise to the right by the area index number
        incrementedLeft += Me.ExerciseNumberingAreaWidth

        'pad
        incrementedLeft += 2

        'set left of fraction and text
        If ValueSet.PercentToDecimal Then
            ' Both layout helpers start after the numbering area and one 2-pixel pad.
            SetLocationLeftFractionToDecimal(incrementedLeft, columnWidth)
        Else
            SetLocationLeftDecimalToFraction(incrementedLeft, columnWidth)
        End If

    End Sub
    Private Sub SetLocationLeftFractionToDecimal(ByVal incrementedLeft As Integer, _
                                                 ByVal columnWidth As Integer)
        m_fractionDisplay.SetHorizontalLeft(incrementedLeft)
        ' Subtracting 2 pulls "%" back into the fraction display's trailing space. With the
        ' fraction at 122 and width 40, "%" sits at 160, equals at 172 and the decimal at 186,
        ' given widths of 10 and 12.
        incrementedLeft += m_fractionDisplay.Width - 2
        m_labels("percent").Left = incrementedLeft
        incrementedLeft += m_labels("percent").Width + 2 'pad
        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2 'pad
        m_labels("decimal").Left = incrementedLeft
        m_lines("answerLine").X1 = incrementedLeft
        ' Left is the inherited member here, not a parameter, so the answer line runs from the
        ' decimal's left edge to the column's right edge.
        m_lines("answerLine").X2 = Left + columnWidth
    End Sub
    Private Sub SetLocationLeftDecimalToFraction(ByVal incrementedLeft As Integer, _
                                                 ByVal columnWidth As Integer)
        'note:  Don't forget to add 2 pad between each item (number or sign)

        'decimal
        m_labels("decimal").Left = incrementedLeft
        ' Each step adds the previous item's width plus the 2-pixel pad.
        incrementedLeft += m_labels("decimal").Width + 2

        'equals
        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2

        'numerator
        m_fractionDisplay.SetHorizontalLeft(incrementedLeft)
        ' In this direction the answer line starts under the fraction, which is the key.
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Left + columnWidth
        ' Uses the same 2-pixel pull-back as the other direction, so "%" tucks against the
        ' fraction.
        incrementedLeft += m_fractionDisplay.Width - 2

        'percent
        m_labels("percent").Left = incrementedLeft
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        'set my top
        MyBase.SetLocationTop(top)

        'set top of fractions
        m_fractionDisplay.SetLocationTop(top)

        'set top of labels
        Dim iTop As Integer = top + m_fractionDisplay.Height \ 2 - m_labels("equals").Height \ 2
        ' Centers the labels vertically on the fraction display using integer halves. For example,
        ' top 50, fraction height 40 and label height 15 give 50 + 20 - 7 = 63.
        m_labels("equals").Top = iTop
        m_labels("percent").Top = iTop
        m_labels("decimal").Top = iTop

        'answer line
        m_lines("answerLine").Y1 = m_fractionDisplay.Top + m_fractionDisplay.Height
        ' Y1 and Y2 are equal, so the answer line is horizontal along the fraction display's
        ' bottom edge.
        m_lines("answerLine").Y2 = m_fractionDisplay.Top + m_fractionDisplay.Height
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_fractionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            ' Every part moves by the same amount so the spacing set by SetLocationLeft is kept.
            label.Left += leftAdjustment
        Next
        For Each line As XLine In m_lines
            ' Both endpoints shift so the line keeps its length.
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_fractionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        ' Visibility, color, dash style and width all come from the options object, and the color
        ' can be overwritten by RefreshStructureFormat.
        m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub


    '
    ' Draw
    '

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Recolors only the key items, which are the same items RefreshStructureFormat gives
        ' keyColor for the current direction.
        If ValueSet.PercentToDecimal Then
            m_labels("decimal").Color = keyColor
        Else
            m_fractionDisplay.SetColor(keyColor)
            m_labels("percent").Color = keyColor
        End If
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single, _
                              ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean, _
                              ByVal toPrinter As Boolean)
        'exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'fraction
        If ValueSet.PercentToDecimal Then
            ' The question side is always drawn; the key side appears only when drawKey is true.
            m_fractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then
                m_labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Else
            m_labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then
                m_fractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End If

        'equals sign
        If True Then m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'percent sign
        If ValueSet.PercentToDecimal Then
            m_labels("percent").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Else
            If drawKey Then
                m_labels("percent").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End If

        'answer-line
        For Each line As XLine In m_lines
            ' The answer line is drawn whether or not the key is shown; its Visible setting is
            ' applied through SetAnswerLineOptions.
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        ' Returns the rounded decimal text when going percent to decimal, otherwise the percent
        ' fraction's text followed by "%".
        Return ValueSet.AcquireFormattedSolution
    End Function

    '   '  Editor  '  '
    Public Overrides Function Edit() As Boolean
        'Load up editor
        Using editor As New PercentDecimalsEditor
        ' Disposal of the dialog is handled by Using, on both the OK and cancel paths.
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.Setup(ValueSet.Percent)

        'Edit generator options
        If editor.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Order matters: store the edited percent, recompute DecimalValue as Percent times
            ' 0.01, then push the new parts into the fraction display.
            ValueSet.Percent = editor.AcquireEditedValues
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet.Percent)
            Return True
        Else
            'cancel or close button was clicked - do nothing
            Return False
        End If
        End Using
    End Function


    '
    ' Serialization
    '

    Public Overrides Function Clone() As Object
        'perform shallow copy
        Dim newCopy As PercentDecimalsExercise = DirectCast(Me.MemberwiseClone(), PercentDecimalsExercise)

        'convert shallow copy of references to deep copy references
        newCopy.ValueSet = DirectCast(ValueSet.Clone(), PercentDecimalsValueSet)
        ' MemberwiseClone copies only references, so each mutable part is replaced with its own
        ' clone so the copy can be laid out and recolored independently.
        newCopy.m_fractionDisplay = DirectCast(m_fractionDisplay.Clone(), XFractionLabel)
        newCopy.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
        newCopy.m_lines = DirectCast(m_lines.Clone(), XLineCollection)
        newCopy.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)

        Return newCopy
    End Function

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Not yet implemented
        Return Nothing

    End Function

End Class
