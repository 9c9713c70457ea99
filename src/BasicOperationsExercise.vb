' Lays out and draws a two-number arithmetic exercise, either stacked in columns (vertical) or
' written in one row (horizontal), with one of the two numbers or the answer shown as a blank.
' CreateStructure builds keyed labels, plus a divider line in the vertical layout.
' RefreshStructureFormat then fills their text and sizes from the NumberGroup. CalculateDimensions
' derives the exercise size, SetLocationLeft and SetLocationTop place each part, and Draw renders
' them. The calls must run in that order: the vertical placement reads InnerWidth, and sizing
' reads label widths measured during RefreshStructureFormat.
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Common

Public MustInherit Class BasicOperationsExercise
    Inherits Items.Exercise

#Region "Instance Members"
    ''' <summary>
    ''' Holds the text colour from the last RefreshStructureFormat call. Draw passes it to
    ''' DrawHiddenValue so blanks match the text. It is only assigned inside the label loop, so it
    ''' keeps its default while there are no labels.
    ''' </summary>
    Private m_lineColor As Color
    Private _hiddenValue As Integer
    ''' <summary>
    ''' Passed straight to DrawHiddenValue, except in two vertical cases where style 0 is drawn as
    ''' style 2.
    ''' </summary>
    Private _hiddenValueStyle As Integer
    ''' <summary>
    ''' Only read by the horizontal placement, where True stretches the hidden answer's region to
    ''' the right edge of the column.
    ''' </summary>
    Private _hiddenValueIsAnswerOnly As Boolean
    ''' <summary>
    ''' Values 0 to 3 choose the operand symbol. Value 3 sends drawing to DrawDivision and skips
    ''' widening the answer column.
    ''' </summary>
    Private _operation As Integer
    ''' <summary>
    ''' Source of every displayed number: Numbers(0) is value1, Numbers(1) is value2 and Solution is
    ''' the answer.
    ''' </summary>
    Private _numberGroup As NumberGroup
    ''' <summary>
    ''' Labels and lines are looked up by key ("value1", "value2", "operand", "equals", "answer",
    ''' "divider") and are rebuilt on each CreateStructure call.
    ''' </summary>
    Private _lines As XLineCollection = New XLineCollection
    Private _labels As XLabelCollection = New XLabelCollection

#End Region

#Region "Properties"

    ''' <summary>
    ''' 0=value1, 1= value2, 2=answer blank
    ''' </summary>
    ''' <value>hidden value like 0, 1 or 2</value>
    ''' <returns>hidden value like 0, 1 or 2</returns>
    Public Property HiddenValue() As Integer
        Get
            Return _hiddenValue
        End Get
        Set(value As Integer)
            _hiddenValue = value
        End Set
    End Property

    ''' <summary>
    ''' 0=blank, 1=box, 2=underline
    ''' </summary>
    Public Property HiddenValueStyle() As Integer
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As Integer)
            _hiddenValueStyle = value
        End Set
    End Property

    Public Property HiddenValueIsAnswerOnly() As Boolean
        Get
            Return _hiddenValueIsAnswerOnly
        End Get
        Set(ByVal value As Boolean)
            _hiddenValueIsAnswerOnly = value
        End Set
    End Property

    Public Property Operation() As Integer
        Get
            Return _operation
        End Get
        Set(ByVal value As Integer)
            _operation = value
        End Set
    End Property

    ''' <summary>
    ''' There is no setter; the group is assigned only by the constructor or AddNumberGroup, and one
    ''' must be present before RefreshStructureFormat runs.
    ''' </summary>
    Public ReadOnly Property NumberGroup() As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property

    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property

#End Region

#Region "Constructors"

    Protected Sub New()
    End Sub

    Protected Sub New(numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

#End Region

#Region "Non-public methods"

    ''' <summary>
    ''' Replaces the group only; label text still shows the old numbers until RefreshStructureFormat
    ''' runs again.
    ''' </summary>
    Public Sub AddNumberGroup(numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    ''' <summary>
    ''' Orientation is stored before building because every later sizing, placing and drawing step
    ''' branches on it. Both collections are cleared first so repeated calls do not add a second
    ''' label under the same key.
    ''' </summary>
    Public Overrides Sub CreateStructure(orientation As OrientationEnumeration)
        Me.Orientation = orientation
        Labels.Clear()
        Lines.Clear()
        If (Me.Orientation = OrientationEnumeration.Vertical) Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub


    ''' <summary>
    ''' All three numbers are right-aligned so their digits line up in columns. There is no equals
    ''' label here, and the operand shares the value2 row. The divider is the only line any
    ''' structure creates.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim value1Label As New XLabel
        value1Label.Alignment = StringAlignment.Far
        Labels.Add(value1Label, "value1")

        Dim value2Label As New XLabel
        value2Label.Alignment = StringAlignment.Far
        Labels.Add(value2Label, "value2")

        Dim answerLabel As New XLabel
        answerLabel.Alignment = StringAlignment.Far
        Labels.Add(answerLabel, "answer")

        Dim operandLabel As New XLabel
        Labels.Add(operandLabel, "operand")

        Dim aDividerLine As New XLine
        Lines.Add(aDividerLine, "divider")
    End Sub

    ''' <summary>
    ''' Insertion order matters: CalculateInnerWidthHorizontal walks labels by position and treats
    ''' the last one as the answer. HiddenValue is read here, so it must be set before
    ''' CreateStructure for the alignments to match.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim value1Label As New XLabel
        'if there's no hidden value, need better alignment for text in xls usage
        If HiddenValue = 0 Then
            value1Label.Alignment = StringAlignment.Center
        Else
            value1Label.Alignment = StringAlignment.Near
        End If
        Labels.Add(value1Label, "value1")

        Dim operandLabel As New XLabel
        operandLabel.Alignment = StringAlignment.Near
        Labels.Add(operandLabel, "operand")

        Dim value2Label As New XLabel
        'if there's no hidden value, need better alignment for text in xls usage
        If HiddenValue = 1 Then
            value2Label.Alignment = StringAlignment.Center
        Else
            value2Label.Alignment = StringAlignment.Near
        End If
        Labels.Add(value2Label, "value2")

        Dim equalsLabel As New XLabel
        equalsLabel.Alignment = StringAlignment.Near
        Labels.Add(equalsLabel, "equals")

        Dim answerLabel As New XLabel
        answerLabel.Alignment = StringAlignment.Near
        ' Marks the answer label so AdjustLocationLeft also shifts its hidden-region bounds.
        answerLabel.HiddenValue = 2
        Labels.Add(answerLabel, "answer")
    End Sub

    ''' <summary>
    ''' Each label gets the font and colours, then its text is chosen by key, then its own size is
    ''' measured. A key not listed keeps its current text.
    ''' </summary>
    Public Overridable Overloads Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        For Each label As XLabel In Labels
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            m_lineColor = color

            Select Case label.Key
                Case "value1"
                    label.Text = NumberGroup.Numbers(0).FormattedValue
                Case "value2"
                    label.Text = NumberGroup.Numbers(1).FormattedValue
                Case "operand"
                    Select Case Operation
                        Case 0
                            label.Text = My.Resources.SymbolAddition
                        Case 1
                            label.Text = My.Resources.SymbolSubtraction
                        Case 2
                            label.Text = My.Resources.SymbolMultiplication
                        Case 3
                            ' Division takes its symbol from a shared utility instead of a
                            ' resource string.
                            label.Text = Utilities.GetHorizontalDivisionFormat()
                    End Select
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = NumberGroup.Solution.FormattedValue
                Case Else

            End Select
            label.CalculateDimensions()
        Next

        ' Only the vertical structure adds a divider, so this guard stops a horizontal exercise
        ' from looking up a key that does not exist.
        If (Lines.Count > 0) Then
            Lines("divider").Color = color
        End If
    End Sub

    ''' <summary>
    ''' Only the two numbers and the answer can carry an answer line; the operand and equals labels
    ''' are left unchanged.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "value1", "value2", "answer"
                    label.AnswerLineOptions = answerLineOptions
                Case Else
            End Select
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each aLabel As XLabel In _labels
            aLabel.KeyColor = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Both branches read label sizes, so RefreshStructureFormat must have measured the labels
    ''' first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Width is the wider value plus the operand column. Example: value1 30, value2 24 and operand
    ''' 10 give 40. If the answer is hidden as a plain blank and is 28 wide, it is widened to 40 so
    ''' the blank spans the column.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim minimumWidth As Integer = 0
        If Labels("value1").Width > Labels("value2").Width Then
            minimumWidth = Labels("value1").Width
        Else
            minimumWidth = Labels("value2").Width
        End If
        minimumWidth = minimumWidth + Labels("operand").Width

        'if applicable, make answer column at least as wide as the value columns
        If Operation <> 3 Then 'room for answers in long division doesn't work
            If HiddenValue = 2 Then
                If HiddenValueStyle = 0 Then
                    If Labels("answer").Width < minimumWidth Then
                        Labels("answer").Width = minimumWidth
                    End If
                End If
            End If
        End If

        InnerWidth = minimumWidth
        ' The outer width adds the area reserved for the exercise number to the left of the
        ' content.
        OuterWidth = minimumWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim minimumWidthSansAnswer As Integer
        ' Every label before the answer (the last label) is summed, with a 2-unit gap after
        ' each. Example: widths 20, 10, 20, 10 and answer 30 give 68; InnerWidth is then 68 +
        ' 2 + 30 = 100.
        For i = 0 To Labels.Count - 2
            ' Labels are read by index, so this depends on the creation order value1, operand,
            ' value2, equals, answer.
            Dim tempLabel As XLabel = Labels(i)
            Dim tempWidth As Integer = tempLabel.Width
            minimumWidthSansAnswer = minimumWidthSansAnswer + tempWidth
            minimumWidthSansAnswer = minimumWidthSansAnswer + 2
        Next
        InnerWidthSansAnswer = minimumWidthSansAnswer
        ' The same 2-unit gap is placed before the answer that SetLocationLeftHorizontal leaves.
        InnerWidth = minimumWidthSansAnswer + 2 + Labels("answer").Width
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Height stacks the three rows plus 2 units above the answer, where the divider is drawn.
    ''' Example: rows of 12 give 38.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim minimumHeight As Integer = Labels("value1").Height + Labels("value2").Height
        minimumHeight = minimumHeight + (Labels("answer").Height + 2)
        InnerHeight = minimumHeight
    End Sub

    ''' <summary>
    ''' All labels share one row, so the answer label's height alone is used as the row height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim minimumHeight As Integer = 0
        minimumHeight = Labels("answer").Height
        InnerHeight = minimumHeight
    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' The base placement runs first. The vertical branch reads InnerWidth, so CalculateDimensions
    ''' must already have run.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If (Orientation = OrientationEnumeration.Vertical) Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' The operand sits at the left edge after the numbering area, and the three numbers end at the
    ''' right edge of the inner width. Example: left 100, numbering 20, InnerWidth 40 and value1
    ''' width 30 put value1 at 130, ending at 160; the divider spans 120 to 160.
    ''' </summary>
    Private Sub SetLocationLeftVertical(left As Integer)
        'set operand
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        'set answer
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width
        'set value1
        Labels("value1").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("value1").Width
        'set value2
        Labels("value2").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("value2").Width

        'set divider line
        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    ''' <summary>
    ''' Labels are placed left to right with a 2-unit gap after each, matching the widths summed in
    ''' CalculateInnerWidthHorizontal.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(left As Integer, columnWidth As Integer)
        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth
        'set value1
        Labels("value1").Left = currentLeft
        currentLeft = currentLeft + (Labels("value1").Width + 2)
        'set operand
        Labels("operand").Left = currentLeft
        currentLeft = currentLeft + (Labels("operand").Width + 2)
        'set value2
        Labels("value2").Left = currentLeft
        currentLeft = currentLeft + (Labels("value2").Width + 2)
        'set equals
        Labels("equals").Left = currentLeft
        currentLeft = currentLeft + (Labels("equals").Width + 2)
        'set answer
        If (HiddenValue = 2) Then
            ' The hidden answer region starts at the answer label. It ends either at the column's
            ' right edge (left plus columnWidth) or at the answer width plus 2.
            Labels("answer").Left = currentLeft
            Labels("answer").HiddenValueX1 = currentLeft
            If (HiddenValueIsAnswerOnly = True) Then
                Labels("answer").HiddenValueX2 = left + columnWidth
            Else
                Labels("answer").HiddenValueX2 = currentLeft + Labels("answer").Width + 2
            End If
        Else
            Labels("answer").Left = currentLeft
        End If
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' value1 takes the first row and value2 and the operand share the second. The answer starts 2
    ''' units lower, and the divider sits 1 unit above it, inside that gap. Example: top 50 with
    ''' rows of 12 puts value2 at 62, the answer at 76 and the divider at 75.
    ''' </summary>
    Private Sub SetLocationTopVertical(top As Integer)
        Dim currentTop As Integer = top
        'set value1
        Labels("value1").Top = currentTop
        currentTop = currentTop + Labels("value1").Height
        'set value2
        Labels("value2").Top = currentTop
        'set operand at same level as value 2
        Labels("operand").Top = currentTop
        currentTop = currentTop + (Labels("value2").Height + 2)
        'set answer
        Labels("answer").Top = currentTop

        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
    End Sub

    Private Sub SetLocationTopHorizontal(top As Integer)
        'does a simple equalization of tops
        For Each aLabel As XLabel In Labels
            aLabel.Top = top
        Next
    End Sub

#End Region

    Public Function AcquireHiddenValue() As Integer
        Return HiddenValue
    End Function

    ''' <summary>
    ''' Starts from 0, so an empty collection, or one with no positive widths, returns 0.
    ''' </summary>
    Public Function WidestLabel() As Integer
        Dim widest As Integer
        For Each aLabel As XLabel In Labels
            If aLabel.Width > widest Then
                widest = aLabel.Width
            End If
        Next
        Return widest
    End Function

    ''' <summary>
    ''' These three setters reach labels by key, and both structures create these keys, so they work
    ''' in either orientation.
    ''' </summary>
    Public Sub SetAnswerLabelWidth(width As Integer)
        _labels("answer").Width = width
    End Sub

    Public Sub SetValue1LabelWidth(width As Integer)
        _labels("value1").Width = width
    End Sub

    Public Sub SetValue2LabelWidth(width As Integer)
        _labels("value2").Width = width
    End Sub

    ''' <summary>
    ''' Hidden-region bounds are absolute positions set apart from Left, so labels marked with
    ''' hidden value 2 need them shifted too or the blank would stay behind.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each aLabel As XLabel In Labels
            aLabel.Left = aLabel.Left + leftAdjustment
            If (aLabel.HiddenValue = 2) Then
                aLabel.HiddenValueX1 = aLabel.HiddenValueX1 + leftAdjustment
                aLabel.HiddenValueX2 = aLabel.HiddenValueX2 + leftAdjustment
            End If
        Next
        For Each myLine As XLine In Lines
            myLine.X1 = myLine.X1 + leftAdjustment
            myLine.X2 = myLine.X2 + leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Only vertical positions change; hidden-region bounds are horizontal only and are left as
    ''' they are.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each aLabel As XLabel In Labels
            aLabel.Top = aLabel.Top + topAdjustment
        Next
        For Each aLine As XLine In Lines
            aLine.Y1 = aLine.Y1 + topAdjustment
            aLine.Y2 = aLine.Y2 + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The exercise number is drawn first, then the labels, then visible lines, so the divider is
    ''' drawn over the labels. An Operation outside 0 to 3 draws no labels but still draws the
    ''' number and lines.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Select Case Operation
            Case 0, 1, 2
                DrawNonDivision(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Case 3
                DrawDivision(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Select
        For Each myLine As XLine In Lines
            If (myLine.Visible = True) Then
                myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' HiddenValue is mapped to a label key. The matching label is drawn as a blank and every other
    ''' label is drawn normally. A HiddenValue outside 0 to 2 matches no key, so every label is
    ''' drawn normally.
    ''' </summary>
    Private Sub DrawNonDivision(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Dim hiddenValueString As String = String.Empty
        Select Case HiddenValue
            Case 0
                hiddenValueString = "value1"
            Case 1
                hiddenValueString = "value2"
            Case 2
                hiddenValueString = "answer"
        End Select
        For Each aLabel As XLabel In _labels
            If aLabel.Key = hiddenValueString Then
                ' In the vertical layout, a hidden value2 that is set to style 0 is drawn with
                ' style 2 instead.
                If Orientation = OrientationEnumeration.Vertical And hiddenValueString = "value2" And HiddenValueStyle = 0 Then
                    aLabel.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, 2, drawKey, m_lineColor, toPrinter)
                Else
                    aLabel.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, HiddenValueStyle, drawKey, m_lineColor, toPrinter)
                End If
            Else
                aLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same mapping as DrawNonDivision, but here the style-0 override to style 2 applies to a
    ''' hidden answer in the vertical layout.
    ''' </summary>
    Private Sub DrawDivision(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Dim hiddenValueString As String = String.Empty
        Select Case HiddenValue
            Case 0
                hiddenValueString = "value1"
            Case 1
                hiddenValueString = "value2"
            Case 2
                hiddenValueString = "answer"
        End Select
        For Each aLabel As XLabel In _labels
            If aLabel.Key = hiddenValueString Then
                If Orientation = OrientationEnumeration.Vertical And hiddenValueString = "answer" And HiddenValueStyle = 0 Then
                    'special processing to simulate pencil and paper long division
                    'this function only works for vertical longdivision; in horizontal long division, the carried values are quite long and there is no top/bottom to concern ourselves with
                    aLabel.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, 2, drawKey, m_lineColor, toPrinter)
                Else
                    aLabel.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, HiddenValueStyle, drawKey, m_lineColor, toPrinter)
                End If
            Else
                aLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the text of whichever part is hidden; any HiddenValue other than 0 or 1 returns the
    ''' solution.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Select Case HiddenValue
            Case 0
                Return NumberGroup.Numbers(0).FormattedValue
            Case 1
                Return NumberGroup.Numbers(1).FormattedValue
            Case 2
                Return NumberGroup.Solution.FormattedValue
            Case Else
                Return NumberGroup.Solution.FormattedValue
        End Select
    End Function

    ''' <summary>
    ''' A null writer is returned unchanged with nothing written. Otherwise one number element is
    ''' written for each number. Each element repeats the group's Operation, not this exercise's
    ''' Operation property, and values use the invariant culture so the output does not depend on
    ''' the machine's locale.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("exercise")

            For i As Integer = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")

                writer.WriteAttributeString("value", NumberGroup.Numbers(i).GeneratedValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(i).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("operation", CStr(NumberGroup.Operation))
                writer.WriteAttributeString("numberType", CStr(NumberGroup.Numbers(i).NumberType))

                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Fills an instance supplied by the caller. Its labels, lines, number group and exercise
    ''' number are replaced with clones of this exercise's; the other settings on the supplied
    ''' instance are left as they are.
    ''' </summary>
    Public Overloads Function Clone(clonedExercise As BasicOperationsExercise) As BasicOperationsExercise
        If clonedExercise Is Nothing Then
            Throw New ArgumentNullException("clonedExercise")
        End If
        clonedExercise._labels = DirectCast(_labels.Clone(), XLabelCollection)
        clonedExercise._lines = DirectCast(_lines.Clone(), XLineCollection)
        clonedExercise._numberGroup = DirectCast(NumberGroup.Clone(), NumberGroup)
        clonedExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
        Return clonedExercise
    End Function

End Class
