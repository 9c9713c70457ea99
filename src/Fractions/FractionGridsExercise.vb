' Lays out and draws one fraction-grid exercise: a grid, an equals sign, a fraction label, and an
' answer line under the label. The constructor loads the fraction into the label. CreateStructure
' then adds the keyed equals label and answer line, RefreshStructureFormat styles them and
' rebuilds the grid for the current task, CalculateDimensions measures, and the SetLocation
' methods place the parts left to right and top-aligned. The Adjust methods shift every part by
' one offset, and Draw paints them, with the task deciding whether the fraction label is drawn as
' the key or always.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items
Imports System.Drawing
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.Properties

Namespace Fractions
Public Class FractionGridsExercise
    Inherits Exercise

#Region " Private Variables "
    ''' <summary>
    ''' Holds the equals label under the key "equals"; other methods look it up by that key, so
    ''' CreateStructure must run before them.
    ''' </summary>
    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' Holds the answer line under the key "answerLine", looked up by key in the same way.
    ''' </summary>
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Shows the exercise's fraction; UpdateValues sets IsKey on it each time the values are
    ''' loaded.
    ''' </summary>
    Private m_fractionLabel As New XFractionLabel
    ''' <summary>
    ''' The drawn grid; it is rebuilt from ValueSet.Fraction on each RefreshStructureFormat call,
    ''' not when the fraction changes.
    ''' </summary>
    Private m_grid As New FractionGrid
#End Region

#Region ""
    ''' <summary>
    ''' Task and fraction for this exercise; the constructor replaces the default instance, and Edit
    ''' writes the edited fraction back into it.
    ''' </summary>
    Friend Property ValueSet() As New FractionGridsValueSet
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Loads the fraction into the label at once but builds no parts, so CreateStructure and
    ''' RefreshStructureFormat must follow before measuring, placing or drawing.
    ''' </summary>
    Public Sub New(exerciseValueSet As FractionGridsValueSet)
        ValueSet = exerciseValueSet

        ' Set values.
        UpdateValues(exerciseValueSet.Fraction)
    End Sub
#End Region

#Region " Create Structure "
    Public Overrides Sub CreateStructure()
        ' Clearing first lets the method be rerun without adding second items under the same keys.
        m_lines.Clear()
        m_labels.Clear()

        Dim lbl As XLabel, line As XLine

        lbl = New XLabel
        m_labels.Add(lbl, "equals")

        line = New XLine
        m_lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Styles the parts for the current task and rebuilds the grid at the font's size. For
    ''' FractionGrids the label is the answer, so both its colors are keyColor, and the grid is
    ''' built with False and shadingColor. For IdentifyFraction the label uses the ordinary color,
    ''' and the grid is built with True and keyColor.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, shadingColor As Color)

        Select Case ValueSet.Task
            Case FractionGridsTaskEnumeration.FractionGrids
                ' Free response question. Fraction is the KEY.
                m_fractionLabel.Update(font, reducedFont, keyColor, keyColor)
                m_grid.Create(ValueSet.Fraction, False, shadingColor, keyColor, font.Size)
            Case FractionGridsTaskEnumeration.IdentifyFraction
                ' Identify the fraction.
                m_fractionLabel.Update(font, reducedFont, color, keyColor)
                m_grid.Create(ValueSet.Fraction, True, keyColor, keyColor, font.Size)
        End Select

        ' Labels.
        m_labels("equals").Text = My.Resources.SymbolEquivalent
        m_labels("equals").Font = font
        m_labels("equals").Alignment = StringAlignment.Center
        m_labels("equals").Color = color

        ' Lines.
        For Each line As XLine In m_lines
            ' Every line takes the text color here; SetAnswerLineOptions later sets the answer
            ' line's own color, width and dash style.
            line.Color = color
        Next
    End Sub
#End Region

#Region " Basic "
    ''' <summary>
    ''' Called by the constructor and by Edit. Only the label changes; the grid keeps the old
    ''' fraction until the next RefreshStructureFormat.
    ''' </summary>
    Public Sub UpdateValues(fraction As Fraction)
        ' Verify parameters.
        If fraction Is Nothing Then Throw New System.ArgumentNullException("fraction")

        Dim n As Integer = fraction.Numerator
        Dim d As Integer = fraction.Denominator
        Dim c As Integer = fraction.CardinalNumber

        m_fractionLabel.SetValues(n, d, c)
        m_fractionLabel.IsKey = True
    End Sub

    ''' <summary>
    ''' The label and equals sign are measured before the width and height sums read their sizes;
    ''' the grid is not measured here, so its Width and Height are used as they stand.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        ' Calculate bounds for fraction label.
        m_fractionLabel.CalculateDimensions()

        ' Calculate bounds for labels.
        For Each lbl As XLabel In m_labels
            lbl.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Sums the three parts with a 2-unit gap before each. Example: label 30, equals 10 and grid 60
    ''' give 2+30+2+10+2+60 = 106 inner; with a 20-unit numbering area the outer width is 126.
    ''' SetLocationLeft places the parts in another order but uses the same widths and gaps.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer
        width += 2
        width += m_fractionLabel.Width
        width += 2
        width += m_labels("equals").Width
        width += 2
        width += m_grid.Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' On a tie the grid's height is used, and the equals sign's height is not considered. Example:
    ''' label 40 and grid 50 give 50.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        ' Height.
        ' The height is the greater of:
        '  1. The height of the Fraction Label (2 fractions) which is the problem.
        '  2. The height of the Fraction Circle box which is the answer grid.

        If m_fractionLabel.Height > m_grid.Height Then
            InnerHeight = m_fractionLabel.Height
        Else
            InnerHeight = m_grid.Height
        End If
    End Sub
#End Region

#Region " Set Location "
    ''' <summary>
    ''' The base call runs first. Parts start after the numbering area plus a 2-unit gap, so with
    ''' left 100 and a numbering width of 20 the grid starts at 122.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Increment.
        Dim incrementedLeft As Integer = left

        ' Exercise number.
        incrementedLeft += ExerciseNumberingAreaWidth

        incrementedLeft += 2
        SetLocationLeftIdentifyFraction(incrementedLeft, columnWidth)
    End Sub

    ''' <summary>
    ''' Places grid, equals sign and fraction label left to right, each step adding the part's width
    ''' plus 2. A grid 60 wide at 122 puts the equals sign at 184, and an equals sign 10 wide then
    ''' puts the label at 196.
    ''' </summary>
    Private Sub SetLocationLeftIdentifyFraction(incrementedLeft As Integer, columnWidth As Integer)
        ' Fraction circle.
        m_grid.SetLocationLeft(incrementedLeft)
        incrementedLeft += m_grid.Width + 2

        ' Labels.
        m_labels("equals").Left = incrementedLeft

        incrementedLeft += m_labels("equals").Width + 2

        ' Fraction label.
        m_fractionLabel.SetHorizontalLeft(incrementedLeft)

        ' Lines.
        m_lines("answerLine").X1 = incrementedLeft
        ' Left here is the exercise's own property, not a parameter, so the answer line runs from
        ' the label's left edge to the right edge of the column.
        m_lines("answerLine").X2 = Left + columnWidth
    End Sub

    ''' <summary>
    ''' Label and grid share the same top, the equals sign is centred on the label's height, and the
    ''' answer line lies along the label's bottom.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        ' Call base method.
        MyBase.SetLocationTop(top)

        ' Fraction label.
        m_fractionLabel.SetLocationTop(top)

        ' Labels.
        Dim y As Integer = top
        ' Uses integer halves: label height 40 and equals height 16 give top + 20 - 8 = top + 12.
        y += m_fractionLabel.Height \ 2 - m_labels("equals").Height \ 2
        m_labels("equals").Top = y

        ' Fraction circle.
        m_grid.SetLocationTop(top)

        ' Lines.
        m_lines("answerLine").Y1 = m_fractionLabel.Top + m_fractionLabel.Height
        m_lines("answerLine").Y2 = m_fractionLabel.Top + m_fractionLabel.Height
    End Sub
#End Region

#Region " Adjust Location "
    ''' <summary>
    ''' Shifts every part by the same amount so the layout from SetLocationLeft keeps its spacing;
    ''' both ends of each line move, so lines keep their length.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        ' Call base method.
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Fraction Circle.
        m_grid.AdjustLocationLeft(leftAdjustment)

        ' Fraction label.
        m_fractionLabel.AdjustLocationLeft(leftAdjustment)

        ' Labels.
        For Each lbl As XLabel In m_labels
            With lbl
                .Left += leftAdjustment
            End With
        Next

        ' Lines.
        For Each line As XLine In m_lines
            With line
                .X1 += leftAdjustment
                .X2 += leftAdjustment
            End With
        Next
    End Sub

    ''' <summary>
    ''' Works like the left adjustment, moving every part down by topAdjustment.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

        ' Call inherited method.
        MyBase.AdjustLocationTop(topAdjustment)

        ' Fraction circle.
        m_grid.AdjustLocationTop(topAdjustment)

        ' Fraction label.
        m_fractionLabel.AdjustLocationTop(topAdjustment)

        ' Labels.
        For Each lbl As XLabel In m_labels
            With lbl
                .Top += topAdjustment
            End With
        Next

        ' Lines.
        For Each line As XLine In m_lines
            With line
                .Y1 += topAdjustment
                .Y2 += topAdjustment
            End With
        Next
    End Sub
#End Region

#Region " Set others "
    ''' <summary>
    ''' Overrides the line color set in RefreshStructureFormat, so it must run after that call for
    ''' these options to show.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Changes the key color of the label and grid in place, without rebuilding the grid.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
        m_fractionLabel.KeyColor = keyColor
        m_grid.SetKeyColor(keyColor)
    End Sub
#End Region

#Region " Draw "
    ''' <summary>
    ''' Draws the numbering first, then the label. For FractionGrids the label is drawn only with
    ''' the key and is passed True; for IdentifyFraction it is always drawn and is passed False. The
    ''' grid gets drawKey itself, and the lines and equals sign are painted last, so they lie over
    ''' any part they overlap.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, _
                              zoom As Single, myStringFormat As Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' Only draw fraction label when KEY is to be drawn.
        Select Case ValueSet.Task
            Case FractionGridsTaskEnumeration.FractionGrids
                If drawKey Then m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, True, toPrinter)
            Case FractionGridsTaskEnumeration.IdentifyFraction
                ' Identify the fraction.
                m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
        End Select

        ' Always draw grid.
        m_grid.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)

        For Each line As XLine In m_lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
#End Region

#Region " Acquire "
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution
    End Function
#End Region

#Region " Edit "
    ''' <summary>
    ''' Shows the editor as a modal dialog, which Using disposes on both paths. Only OK writes the
    ''' edited fraction to the value set and the label, and the Boolean result reports whether a
    ''' change was accepted. The grid is not rebuilt here.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New FractionGridsEditor

            ' Setup the template.
            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.Setup(ValueSet.Fraction)

            If editor.ShowDialog = Windows.Forms.DialogResult.OK Then
                ValueSet.Fraction = editor.AcquireEditedValues()
                UpdateValues(ValueSet.Fraction)
                Return True
            Else
                Return False
            End If
        End Using
    End Function
#End Region

#Region " Clone "
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the value set and each drawn part are
        ' replaced with their own clones: moving or editing the copy leaves the original as it is.
        Dim exercise As FractionGridsExercise = MemberwiseClone()
        exercise.ValueSet = ValueSet.Clone
        exercise.m_grid = m_grid.Clone
        exercise.m_fractionLabel = m_fractionLabel.Clone
        exercise.m_labels = m_labels.Clone
        exercise.m_lines = m_lines.Clone
        exercise.ExerciseNumber = ExerciseNumber.Clone
        Return exercise
    End Function
#End Region

#Region " WriteXml "
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
