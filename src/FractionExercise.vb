''' <summary>
''' Lays out and draws a two-operand fraction exercise with its solution, either stacked vertically
''' or in one horizontal row. CreateStructure rebuilds the keyed operand, equals and line components
''' for the chosen orientation. CalculateDimensions then measures the three fraction labels and
''' sizes the exercise. SetLocationLeft and SetLocationTop position every part, and
''' AdjustLocationLeft/Top shift them afterwards. The sizing steps read the keyed labels and the
''' positioning steps read InnerWidth and the measured sizes, so the calls must run in that order;
''' WriteXml serialises the values in FractionValueGroup rather than the labels.
''' </summary>
Public MustInherit Class FractionExercise
    Inherits Items.Exercise

#Region "Members"

#Region "Updating Properties"

    ''' <summary>
    ''' Keyed by the names given to Add ("divider", "answerLine"); CreateStructure clears and
    ''' refills it, so which keys exist depends on the current orientation.
    ''' </summary>
    Private _lines As New Components.XLineCollection
    ''' <summary>
    ''' Holds "operand" in both orientations and "equals" only in the horizontal one; the layout
    ''' methods look these up by key.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _fraction1 As New Components.XFractionLabel
    Private _fraction2 As New Components.XFractionLabel
    Private _solution As New Components.XFractionLabel
    ''' <summary>
    ''' Starts as Nothing; WriteXml and Clone both dereference it, so it must be assigned before
    ''' either is called.
    ''' </summary>
    Private _fractionValueGroup As Fractions.FractionGroup

#End Region

#Region "Structure Properties"

    ''' <summary>
    ''' Both answer-format flags start as True.
    ''' </summary>
    Private _answerInLowestTerms As Boolean = True
    Private _answerAsMixedNumber As Boolean = True
    ''' <summary>
    ''' Fixed depth added to Solution.Top to place the answer line, so the line sits at the same
    ''' offset whatever height the solution currently has.
    ''' </summary>
    Private _maxSolutionHeight As Integer

#End Region

#End Region

#Region "Properties"

#Region "Updating Properties"

    Public ReadOnly Property Lines() As Components.XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As Components.XLabelCollection
        Get
            Return _labels
        End Get
    End Property

#End Region

#Region "Structure Properties"

    Public Property Fraction1() As Components.XFractionLabel
        Get
            Return _fraction1
        End Get
        Set(ByVal value As Components.XFractionLabel)
            _fraction1 = value
        End Set
    End Property

    Public Property Fraction2() As Components.XFractionLabel
        Get
            Return _fraction2
        End Get
        Set(ByVal value As Components.XFractionLabel)
            _fraction2 = value
        End Set
    End Property

    Public Property Solution() As Components.XFractionLabel
        Get
            Return _solution
        End Get
        Set(ByVal value As Components.XFractionLabel)
            _solution = value
        End Set
    End Property

    Public Property FractionValueGroup() As Fractions.FractionGroup
        Get
            Return _fractionValueGroup
        End Get
        Set(ByVal value As Fractions.FractionGroup)
            _fractionValueGroup = value
        End Set
    End Property

    Public Property AnswerInLowestTerms() As Boolean
        Get
            Return _answerInLowestTerms
        End Get
        Set(ByVal value As Boolean)
            _answerInLowestTerms = value
        End Set
    End Property

    Public Property AnswerAsMixedNumber() As Boolean
        Get
            Return _answerAsMixedNumber
        End Get
        Set(ByVal value As Boolean)
            _answerAsMixedNumber = value
        End Set
    End Property

    Public Property MaxSolutionHeight() As Integer
        Get
            Return _maxSolutionHeight
        End Get
        Set(ByVal value As Integer)
            _maxSolutionHeight = value
        End Set
    End Property

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Copies the first two fractions of the group into Fraction1 and Fraction2, so the group needs
    ''' at least two entries; neither FractionValueGroup nor Solution is changed here.
    ''' </summary>
    Public Sub UpdateValues(ByVal fractionValueGroup As Fractions.FractionGroup)
        Fraction1.SetValues(fractionValueGroup.Fractions(0))
        Fraction2.SetValues(fractionValueGroup.Fractions(1))
    End Sub

    ''' <summary>
    ''' Labels and lines are cleared before rebuilding so that switching orientation does not leave
    ''' a stale "divider" or "equals" behind.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            Me.CreateNewStructureVertical()
        Else
            Me.CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Vertical form: operand symbol to the left, a divider under the second fraction and an answer
    ''' line under the solution; no "equals" label is created.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        'OPERAND
        Dim label As New Components.XLabel
        Me.Labels.Add(label, "operand")

        'DIVIDER LINE
        Dim divLine As New Components.XLine
        Me.Lines.Add(divLine, "divider")

        divLine = New Components.XLine
        Me.Lines.Add(divLine, "answerLine")
    End Sub

    ''' <summary>
    ''' Horizontal form: operand and "equals" symbols between the fractions and one answer line
    ''' after the solution; no "divider" line exists, so code that reads it must only run in the
    ''' vertical orientation.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        'OPERAND
        Dim label As New Components.XLabel
        Me.Labels.Add(label, "operand")

        label = New Components.XLabel
        Me.Labels.Add(label, "equals")

        'LINE
        Dim ansLine As New Components.XLine
        Me.Lines.Add(ansLine, "answerLine")
    End Sub

    ''' <summary>
    ''' Child sizes are measured first because the orientation-specific width and height steps read
    ''' their Width and Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Me.Fraction1.CalculateDimensions()
        Me.Fraction2.CalculateDimensions()
        Me.Solution.CalculateDimensions()

        For Each lcc As Components.XLabel In Me.Labels
            lcc.CalculateDimensions()
        Next

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        ' Taking the widest whole-number part and the widest fraction part across all three labels
        ' lets the fraction columns line up even when only one label has a whole number.
        Dim width As Integer = Me.AcquireMaxWholeNumberWidth + Me.AcquireMaxFractionWidth
        width += Me.Labels("operand").Width
        width += Me.OperandSpacer
        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Sums the row left to right with a 2-unit gap on each side of both symbols; these gaps must
    ''' match those added in SetLocationLeftHorizontal. Example: fractions 20 and 20, operand 8,
    ''' equals 8 and solution 30 give 20+2+8+2+20+2+8+2+30 = 94.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer
        width += Me.Fraction1.Width
        width += 2
        width += Me.Labels("operand").Width
        width += 2
        width += Me.Fraction2.Width
        width += 2
        width += Me.Labels("equals").Width
        width += 2
        width += Me.Solution.Width
        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The three fraction labels are stacked with no gap, so the height is their sum; the operand
    ''' sits beside them and adds nothing.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0
        height += Me.Fraction1.Height
        height += Me.Fraction2.Height
        height += Me.Solution.Height

        Me.InnerHeight = height
    End Sub

    ''' <summary>
    ''' Only the solution's height is used; the two operand fractions are not compared against it.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = Me.Solution.Height
    End Sub

    ''' <summary>
    ''' The base class positions its shared parts before the orientation-specific pass places the
    ''' fractions, symbols and lines.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim newLeft As Integer = left

        'EXERCISE NUMBERING AREA WIDTH
        newLeft += Me.ExerciseNumberingAreaWidth

        'SYMBOL
        Me.Labels("operand").Left = newLeft

        'Solution Horizontal Alignment should be center of fraction
        Dim fractionLeft As Integer = newLeft + Me.Labels("operand").Width + Me.OperandSpacer + _
            Me.AcquireMaxWholeNumberWidth()
        ' Integer division rounds the half-width down. Example: left 10, numbering width 20,
        ' operand width 8, OperandSpacer 4 and widest whole number 6 give fractionLeft 48; a
        ' widest fraction width of 15 puts the center at 48 + 7 = 55.
        Dim horizontalAnswerCenter As Integer = fractionLeft + (Me.AcquireMaxFractionWidth \ 2)

        'SET FRACTION LEFTS
        Me.Fraction1.SetVerticalLeft(fractionLeft, horizontalAnswerCenter)
        Me.Fraction2.SetVerticalLeft(fractionLeft, horizontalAnswerCenter)
        Me.Solution.SetVerticalLeft(fractionLeft, horizontalAnswerCenter)

        'DIVIDER LINE
        Me.Lines("divider").X1 = newLeft
        ' Both lines span the full InnerWidth starting after the numbering area, so
        ' CalculateDimensions must have run first.
        Me.Lines("divider").X2 = newLeft + Me.InnerWidth

        'ANSWER LINE
        Me.Lines("answerLine").X1 = newLeft
        Me.Lines("answerLine").X2 = newLeft + Me.InnerWidth
    End Sub

    ''' <summary>
    ''' Walks newLeft across the row, placing each part, then stepping past its width plus a 2-unit
    ''' gap, mirroring CalculateInnerWidthHorizontal.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim newLeft As Integer = left

        'EXERCISE NUMBERING AREA WIDTH
        newLeft += Me.ExerciseNumberingAreaWidth

        'FRACTION 1
        Me.Fraction1.SetHorizontalLeft(newLeft)
        newLeft += Me.Fraction1.Width

        newLeft += 2 'REFINE SPACING BEFORE DRAWING OPERATOR

        'OPERAND
        Me.Labels("operand").Left = newLeft
        newLeft += Me.Labels("operand").Width

        newLeft += 2 'REFINE SPACING BEFORE DRAWING FRACTION 2

        'FRACTION 2
        Me.Fraction2.SetHorizontalLeft(newLeft)
        newLeft += Me.Fraction2.Width

        newLeft += 2 'REFINE SPACING BEFORE DRAWING EQUALS

        'EQUALS
        Me.Labels("equals").Left = newLeft
        newLeft += Me.Labels("equals").Width

        newLeft += 2 'REFINE SPACING BEFORE DRAWING SOLUTION

        'SOLUTION  
        Me.Solution.SetHorizontalLeft(newLeft)

        'ANSWER LINE
        Me.Lines("answerLine").X1 = newLeft
        ' The answer line runs from the solution's left edge to the right edge of the column, not
        ' just across the solution's width.
        Me.Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' Fraction1 goes first, Fraction2 directly below it, then the solution directly below
    ''' Fraction2; each top depends on the one before, and the operand is finally centered on
    ''' Fraction2's own divider line, so Fraction2 must be placed before that is read.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        'FRACTION 1 TOP
        Me.Fraction1.SetLocationTop(top)

        'FRACTION 2 TOP
        Me.Fraction2.SetLocationTop(Me.Fraction1.Top + Me.Fraction1.Height)

        'DIVIDER LINE 
        Me.Lines("divider").Y1 = Me.Fraction2.Top + Me.Fraction2.Height
        ' Equal Y values make the divider horizontal at the bottom of Fraction2, which is also the
        ' solution's top.
        Me.Lines("divider").Y2 = Me.Fraction2.Top + Me.Fraction2.Height

        'SOLUTION TOP
        Me.Solution.SetLocationTop(Me.Fraction2.Top + Me.Fraction2.Height)

        'ANSWER LINE
        Me.Lines("answerLine").Y1 = Me.Solution.Top + Me.MaxSolutionHeight
        ' Y1 and Y2 are equal, so the answer line is horizontal at MaxSolutionHeight below the
        ' solution's top.
        Me.Lines("answerLine").Y2 = Me.Solution.Top + Me.MaxSolutionHeight

        'OPERAND TOP
        Me.Labels("operand").Top = CInt(Me.Fraction2.DividerLine.Y1 - (Me.Labels("operand").Height \ 2))
    End Sub

    ''' <summary>
    ''' All three fractions share the row's top.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Me.Fraction1.SetLocationTop(top)
        Me.Fraction2.SetLocationTop(top)

        'SOLUTION TOP
        Me.Solution.SetLocationTop(top)

        'AFTER SOLUTION TOP IS KNOWN, DEFINE OPERATOR  -- CONSISTENT VERTICAL CENTER 
        'SHOULD BE THAT OF THE SOLUTION UNLESS IT IS UNDEFINED
        Dim operandTop As Integer = top + (Me.Solution.Height \ 2) - (Me.Labels("operand").Height \ 2)
        ' Centers the symbols on the solution's midline. Example: top 100, solution height 30 and
        ' operand height 10 give 100 + 15 - 5 = 110; "equals" reuses that top, so both symbols
        ' share one top even if their heights differ.
        Me.Labels("operand").Top = operandTop
        Me.Labels("equals").Top = operandTop


        'ANSWER LINE
        Me.Lines("answerLine").Y1 = Me.Solution.Top + Me.MaxSolutionHeight
        ' Same horizontal line placement as the vertical form, MaxSolutionHeight below
        ' Solution.Top.
        Me.Lines("answerLine").Y2 = Me.Solution.Top + Me.MaxSolutionHeight
    End Sub

    ''' <summary>
    ''' Shifts every part by the same delta after layout; both X endpoints of each line move, so
    ''' line lengths are kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.Fraction1.AdjustLocationLeft(leftAdjustment)
        Me.Fraction2.AdjustLocationLeft(leftAdjustment)
        Me.Solution.AdjustLocationLeft(leftAdjustment)

        For Each lbl As Components.XLabel In Me.Labels
            lbl.Left += leftAdjustment
        Next

        For Each myLine As Components.XLine In Me.Lines
            myLine.X1 += leftAdjustment
            myLine.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart: both Y endpoints move, so horizontal lines stay horizontal.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Me.Fraction1.AdjustLocationTop(topAdjustment)
        Me.Fraction2.AdjustLocationTop(topAdjustment)
        Me.Solution.AdjustLocationTop(topAdjustment)

        For Each lbl As Components.XLabel In Me.Labels
            lbl.Top += topAdjustment
        Next

        For Each myLine As Components.XLine In Me.Lines
            myLine.Y1 += topAdjustment
            myLine.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Returns the largest of the three whole-number widths; ties fail the strict first test and
    ''' fall through but still yield the maximum. Example: 5, 5 and 3 returns width2, which is 5.
    ''' </summary>
    Public Function AcquireMaxWholeNumberWidth() As Integer
        Dim width1 As Integer = Me.Fraction1.CardinalNumber.Width
        Dim width2 As Integer = Me.Fraction2.CardinalNumber.Width
        Dim width3 As Integer = Me.Solution.CardinalNumber.Width
        If width1 > width2 And width1 > width3 Then
            Return width1
        ElseIf width2 >= width3 Then
            Return width2
        Else
            Return width3
        End If
    End Function

    ''' <summary>
    ''' Returns the largest fraction-part width of the three labels, preferring the earlier label on
    ''' a tie.
    ''' </summary>
    Public Function AcquireMaxFractionWidth() As Integer
        Dim width1 As Integer = Me.Fraction1.MaxFractionWidth()
        Dim width2 As Integer = Me.Fraction2.MaxFractionWidth()
        Dim width3 As Integer = Me.Solution.MaxFractionWidth()
        If width1 >= width2 AndAlso width1 >= width3 Then
            Return width1
        ElseIf width2 >= width1 AndAlso width2 >= width3 Then
            Return width2
        Else
            Return width3
        End If
    End Function

    ''' <summary>
    ''' Answers are shown through the Solution fraction label rather than a keyed "answer" label, so
    ''' this reports no answer-label width.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    Public Function AcquireSolutionHeight() As Integer
        Return Me.Solution.Height
    End Function

    ''' <summary>
    ''' Only the "answerLine" entry is styled; the vertical "divider" keeps its own settings.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        Me.Lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        Me.Lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        Me.Lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        Me.Lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Only the solution takes the key color, as it is the part drawn only with the key.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Solution.SetColor(keyColor)
    End Sub

    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

    ''' <summary>
    ''' The numbering, both operand fractions, the symbols and every line are drawn on each call;
    ''' the solution only when drawKey is True.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'EXERCISE NUMBER (IF DRAW EXERCISE NUMBER IS TRUE)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Me.Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If drawKey Then
            Me.Solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

        For Each lcc As Components.XLabel In Me.Labels
            lcc.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        'LINES
        For Each myLine As Components.XLine In Me.Lines
            myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.Solution.ToString
    End Function

    ''' <summary>
    ''' Returns a Nothing writer unchanged without writing; otherwise emits one "exercise" element
    ''' holding each fraction of FractionValueGroup in order, carrying forward whatever writer each
    ''' fraction's WriteXml returns.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Return writer

        'WRITE CONTENTS
        writer.WriteStartElement("exercise")

        'FILL IN FRACTION INFO HERE
        For i As Integer = 0 To Me.FractionValueGroup.Fractions.Count - 1
            writer = Me.FractionValueGroup.Fractions(i).WriteXml(writer)
        Next

        'END EXERCISE OPENING TAG
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Fills a caller-supplied instance, so a subclass can create its own concrete type and pass it
    ''' in; throws ArgumentNullException when it is Nothing. Only the collections, value group,
    ''' three fraction labels and exercise number are replaced with clones; other fields of
    ''' clonedExercise, such as the answer flags and MaxSolutionHeight, keep the values they already
    ''' hold.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As FractionExercise) As FractionExercise
        Dim retValExercise As FractionExercise = clonedExercise
        If retValExercise Is Nothing Then Throw New ArgumentNullException("clonedExercise")
        retValExercise._labels = CType(Me._labels.Clone, Components.XLabelCollection)
        retValExercise._lines = CType(Me._lines.Clone, Components.XLineCollection)
        retValExercise.FractionValueGroup = CType(Me.FractionValueGroup.Clone, Fractions.FractionGroup)
        retValExercise.Fraction1 = CType(Me.Fraction1.Clone, Components.XFractionLabel)
        retValExercise.Fraction2 = CType(Me.Fraction2.Clone, Components.XFractionLabel)
        retValExercise.Solution = CType(Me.Solution.Clone, Components.XFractionLabel)
        retValExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
        Return retValExercise
    End Function


#End Region

End Class
