' Lays out and draws a magic-square exercise: a grid sized from the value set, a caption label
' below it with caller-given text, and a key label beside the caption showing the magic number.
' Callers build the grid with CreateStructure, fill and style it with RefreshStructureFormat,
' measure it with CalculateDimensions, then place it with the SetLocation and AdjustLocation
' methods. Each of those placement methods moves the grid and both labels together. The value set
' supplies the cell text, the hint flags and the answer.
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items

Public Class MagicSquaresExercise
    Inherits Exercise

    Private MyFlexTable As New FlexTable
    Private MagicNumberLabel As New XLabel
    ''' <summary>
    ''' Key label holding the magic number; it takes the key color and is drawn only when the key is
    ''' shown.
    ''' </summary>
    Private AnswerLabel As New XLabel

    Friend Property ValueSet As MagicSquaresValueSet
    Public Sub New(valueSet As MagicSquaresValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' A size outside the two listed cases leaves the grid unbuilt.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Select Case ValueSet.SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                MyFlexTable.Build(3, 3)
                Exit Select
            Case MagicSquaresSizeEnumeration.FourXFour
                MyFlexTable.Build(4, 4)
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Run this after CreateStructure, since it writes numbers into cells by position and expects
    ''' Numbers to hold as many entries as the grid has cells. The labels are measured here, so this
    ''' must also run before CalculateDimensions.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, cellSize As Integer, magicNumberLabelText As String)
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        Me.Color = color
        For i As Integer = 0 To ValueSet.Numbers.Count - 1
            MyFlexTable.Cells(i).Text = CStr(ValueSet.Numbers(i).Value)
        Next
        ApplyHints()

        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)

        MagicNumberLabel.Text = magicNumberLabelText
        MagicNumberLabel.Font = font
        MagicNumberLabel.CalculateDimensions()
        MagicNumberLabel.Color = color
        MagicNumberLabel.Alignment = StringAlignment.Near

        AnswerLabel.Text = CStr(ValueSet.MagicNumber)
        AnswerLabel.Font = font
        AnswerLabel.CalculateDimensions()
        AnswerLabel.Color = keyColor
        AnswerLabel.Alignment = StringAlignment.Near
    End Sub

    ''' <summary>
    ''' Walks the grid column by column with rows inside, so Numbers(index) lands at row index Mod
    ''' rows and column index \ rows; on a 3×3 grid, Numbers(3) sets row 0, column 1. Hint numbers
    ''' are flagged as non-answers and every other number as an answer.
    ''' </summary>
    Private Sub ApplyHints()
        Dim index As Integer
        Dim i, j As Integer
        For j = 0 To MyFlexTable.Columns.Count - 1
            For i = 0 To MyFlexTable.Rows.Count - 1
                If ValueSet.Numbers(index).IsHint = True Then
                    MyFlexTable.Rows(i).Cells(j).Answer = False
                Else
                    MyFlexTable.Rows(i).Cells(j).Answer = True
                End If
                index += 1
            Next
        Next
    End Sub


    ''' <summary>
    ''' Width is the larger of the two labels side by side and the grid; for example, labels 60 and
    ''' 20 wide beside a 120-wide grid give 120. Height adds the grid, a 2-unit gap and the label
    ''' row, and the outer width adds the numbering area on the left.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Dim width As Integer

        width = MagicNumberLabel.Width + AnswerLabel.Width
        If width < MyFlexTable.Width Then
            width = MyFlexTable.Width
        End If
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
        InnerHeight = MyFlexTable.Height + 2 + MagicNumberLabel.Height
    End Sub


    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        MyFlexTable.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        MagicNumberLabel.Left = left + ExerciseNumberingAreaWidth
        AnswerLabel.Left = left + ExerciseNumberingAreaWidth + MagicNumberLabel.Width
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        MyFlexTable.SetLocationTop(Me.Top)
        ' The labels sit below the grid with the same 2-unit gap that CalculateDimensions counts.
        MagicNumberLabel.Top = top + MyFlexTable.Height + 2
        AnswerLabel.Top = top + MyFlexTable.Height + 2
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        MyFlexTable.RefreshKeyColor(keyColor)
        AnswerLabel.Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Nothing
    End Function


    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        MyFlexTable.AdjustLocationLeft(leftAdjustment)
        MagicNumberLabel.Left += leftAdjustment
        AnswerLabel.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        MyFlexTable.AdjustLocationTop(topAdjustment)
        MagicNumberLabel.Top += topAdjustment
        AnswerLabel.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' Copies the value set and every drawn part, so moving or restyling the copy leaves the
    ''' original's layout alone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedCopy As MagicSquaresExercise = CType(MyBase.MemberwiseClone, MagicSquaresExercise)
        clonedCopy.ValueSet = CType(ValueSet.Clone, MagicSquaresValueSet)
        clonedCopy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        clonedCopy.MyFlexTable = CType(MyFlexTable.Clone, FlexTable)
        clonedCopy.MagicNumberLabel = CType(MagicNumberLabel.Clone, XLabel)
        clonedCopy.AnswerLabel = CType(AnswerLabel.Clone, XLabel)
        Return clonedCopy
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        MagicNumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' The magic number is printed only when the key is drawn, while the caption label always
        ' appears.
        If drawKey Then
            AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class
