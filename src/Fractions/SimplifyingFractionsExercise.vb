Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports System.Xml
Imports System.Drawing.Drawing2D

Namespace Fractions
  ''' <summary>
  ''' This is a horizontal exercise laid out as fraction, "=", then the reduced answer over an
  ''' answer line.
  ''' </summary>
  Public Class SimplifyingFractionsExercise
    Inherits Exercise

#Region "Data Members"

    Private _labels As XLabelCollection = New XLabelCollection()
    Private _lines As XLineCollection = New XLineCollection()

    ''' <summary>
    ''' This variable object stores all information regarding the fraction to simplify
    ''' The question is:  How would you simplify this into lowest terms?
    ''' </summary>
    Private _fractionDisplay As XFractionLabel = New XFractionLabel()

    ''' <summary>
    ''' This variable object stores all information regarding the simplified fraction
    ''' This is also how this solution is displayed on screen
    ''' </summary>
    Private _solution As XFractionLabel = New XFractionLabel()

    ''' <summary>
    ''' This is the source value. FractionDisplay is filled from it by UpdateValues and Solution by
    ''' CalculateSolution. It stays Nothing after the parameterless constructor until it is
    ''' assigned.
    ''' </summary>
    Private _fraction As Fraction

#End Region

#Region "Properties"

    Public Property FractionDisplay() As XFractionLabel
      Get
        Return _fractionDisplay
      End Get
      Set(ByVal value As XFractionLabel)
        _fractionDisplay = value
      End Set
    End Property

    Public Property Solution() As XFractionLabel
      Get
        Return _solution
      End Get
      Set(ByVal value As XFractionLabel)
        _solution = value
      End Set
    End Property

    Public Property Fraction() As Fraction
      Get
        Return _fraction
      End Get
      Set(ByVal value As Fraction)
        _fraction = value
      End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal fraction As Fraction)
      MyBase.New()

      Me.Fraction = fraction

      ' Only the question is filled here. Solution stays unset until CalculateSolution is called.
      UpdateValues(fraction)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Used to create the individual components of this exercise through code.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateStructure()

      'This resets the composition of this exercise
      _lines.Clear()
      ' Clearing first lets CreateStructure run again without adding a second "equals" label or
      ' "answerLine".
      _labels.Clear()

      'Create 1 XLabel
      'We will need this to create an "=".
      Dim label As New XLabel()

      'Add it to the collection of XLabels
      _labels.Add(label, "equals")

      'Create 1 XLine.
      Dim line As New XLine()

      'Add it to the collection of XLines.
      _lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Responsible for adjusting the format elements (font, font color, and key color) of each individual component in the exercise structure.
    ''' </summary>
    ''' <param name="font"></param>
    ''' <param name="reducedFont"></param>
    ''' <param name="color"></param>
    ''' <param name="keyColor"></param>
    ''' <remarks></remarks>
    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
      FractionDisplay.Update(font, reducedFont, color, keyColor)
      ' keyColor is passed as both colors, so the whole answer is drawn in the key color.
      Solution.Update(font, reducedFont, keyColor, keyColor)

      ' The "equals" key exists only after CreateStructure has run.
      _labels("equals").Text = My.Resources.SymbolEquivalent
      _labels("equals").Font = font
      _labels("equals").Color = color
      _labels("equals").Alignment = StringAlignment.Center

      For Each line As XLine In _lines
        line.Color = color
      Next
    End Sub

    ''' <summary>
    ''' Computes the solution of the current exercise.  
    ''' </summary>
    ''' <remarks>
    '''   '''The solution should be a string and that is because a string is needed to represent if the solution is in improper, proper, or mixed form.
    ''' </remarks>
    Public Overrides Sub CalculateSolution()
      ' Normalize works on a clone so that Fraction keeps the unreduced value that pupils see.
      ' Fraction must be set first, or this line fails.
      Dim simplified As Fraction = DirectCast(Me.Fraction.Clone(), Fraction)
      simplified.Normalize(True)
      Me.Solution.SetValues(simplified.Numerator, simplified.Denominator, simplified.CardinalNumber)
    End Sub

    Public Sub UpdateValues(ByVal fraction As Fraction)
      ' A null fraction is rejected here, before FractionDisplay is touched.
      If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

      Dim numerator As Integer = fraction.Numerator
      Dim denominator As Integer = fraction.Denominator
      Dim cardinalNumber As Integer = fraction.CardinalNumber

      FractionDisplay.SetValues(numerator, denominator, cardinalNumber)
    End Sub

    ''' <summary>
    ''' Determines the width of the rectangle that represents the solution.
    ''' If the exercise is in vertical format then the width will be determined by the width of the widest component of the solution.
    ''' If the exercise is in horizontal format then addition operations will be used to compute the width.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateDimensions()
      FractionDisplay.CalculateDimensions()
      Solution.CalculateDimensions()
      For Each label As XLabel In _labels
        label.CalculateDimensions()
      Next

      CalculateInnerWidthHorizontal()
      CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Determines the width of the rectangle based on addition.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerWidthHorizontal()
      Dim width As Integer

      width += FractionDisplay.Width
      ' This 2-pixel gap and the one below must match the gaps in SetLocationLeft. Otherwise the
      ' parts would overrun the computed width.
      width += 2
      width += _labels("equals").Width
      width += 2
      ' For example, a fraction 40 wide, "=" 10 wide and a solution 30 wide give 40 + 2 + 10 + 2 +
      ' 30 = 84.
      width += Solution.Width

      InnerWidth = width
      ' The outer width adds the numbering area that SetLocationLeft skips before placing the
      ' fraction.
      OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Set the height of this exercise.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerHeightHorizontal()
      ' The height comes from FractionDisplay alone. The solution shares its top, and "=" is
      ' centered inside it.
      InnerHeight = FractionDisplay.Height
    End Sub

    ''' <summary>
    ''' Adjusts the coordinates of the left edge of this exercise.
    ''' Ensures that the structure of this exercise is organized from left to right.
    ''' </summary>
    ''' <param name="left"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
      MyBase.SetLocationLeft(left, columnWidth)

      Dim nextLeft As Integer = left
      ' The fraction starts after the exercise numbering area.
      nextLeft += ExerciseNumberingAreaWidth

      'Set the left location of the fraction display
      FractionDisplay.SetHorizontalLeft(nextLeft)

      'Set the left location of the "=" symbol
      nextLeft += FractionDisplay.Width + 2
      _labels("equals").Left = nextLeft

      nextLeft += _labels("equals").Width + 2
      Solution.SetHorizontalLeft(nextLeft)

      'Set the beginning and end points of the line.
      _lines("answerLine").X1 = nextLeft
      ' The answer line runs from the solution's left edge to the right edge of the column.
      _lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Adjusts the y-coordinates of all structures of this exercise
    ''' </summary>
    ''' <param name="top">Accepts the y-coordinate of the top of the exercise</param>
    ''' <remarks>
    '''   Note that all y-coordinates increase going down and decrease going up
    '''   
    '''   '   The top of the exercise is the y-coordinate that is "highest" on the screen; the one to the most negative
    ''' </remarks>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
      MyBase.SetLocationTop(top)

      FractionDisplay.SetLocationTop(top)
      Solution.SetLocationTop(top)

      Dim equalsTop As Integer
      ' This centers "=" vertically on the fraction using integer division. For example, a height
      ' of 40 and a label height of 15 give top + 20 - 7 = top + 13.
      equalsTop = top + FractionDisplay.Height \ 2 - _labels("equals").Height \ 2
      _labels("equals").Top = equalsTop

      ' The line sits 1 pixel below the solution's bottom edge. Solution.Height must already be
      ' set by CalculateDimensions before this runs.
      _lines("answerLine").Y1 = Solution.Top + Solution.Height + 1
      _lines("answerLine").Y2 = Solution.Top + Solution.Height + 1
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
      MyBase.AdjustLocationLeft(leftAdjustment)

      'Adjust Fraction Location
      FractionDisplay.AdjustLocationLeft(leftAdjustment)

      'Adjust Solution Location
      Solution.AdjustLocationLeft(leftAdjustment)

      'Adjust labels
      For Each label In _labels
        label.Left = label.Left + leftAdjustment
      Next

      'Adjust lines.
      For Each line As XLine In _lines
        ' Both endpoints move by the same amount, so the line keeps its length.
        line.X1 += leftAdjustment
        line.X2 += leftAdjustment
      Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
      MyBase.AdjustLocationTop(topAdjustment)

      'Adjust Fraction Location
      FractionDisplay.AdjustLocationTop(topAdjustment)

      'Adjust Solution Location
      Solution.AdjustLocationTop(topAdjustment)

      'Adjust labels
      For Each label In _labels
        label.Top = label.Top + topAdjustment
      Next

      'Adjust lines.
      For Each line As XLine In _lines
        line.Y1 += topAdjustment
        line.Y2 += topAdjustment
      Next
    End Sub

    ''' <summary>
    '''   Used to determine the largest width of all cardinal numbers in the fraction or its solution.
    ''' </summary>
    Public Function AcquireMaxWholeNumberWidth() As Integer
      Dim FractionDisplayWidth As Integer
      Dim solutionWidth As Integer

      FractionDisplayWidth = FractionDisplay.CardinalNumber.Width
      solutionWidth = Solution.CardinalNumber.Width

      If FractionDisplayWidth > solutionWidth Then
        Return FractionDisplayWidth
      Else
        Return solutionWidth
      End If
    End Function

    ''' <summary>
    '''   Used to determine the largest width of all fractions in the fraction or its solution.
    ''' </summary>
    Public Function AcquireMaxFractionWidth() As Integer
      Dim FractionDisplayWidth As Integer
      Dim solutionWidth As Integer

      FractionDisplayWidth = FractionDisplay.MaxFractionWidth()
      solutionWidth = Solution.MaxFractionWidth()

      If FractionDisplayWidth >= solutionWidth Then
        Return FractionDisplayWidth
      Else
        Return solutionWidth
      End If
    End Function

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
      ' This exercise has no answer label, so it reports no width for one.
      Return 0
    End Function

    ''' <summary>
    ''' Changes the properties of the answerline key based on the passed AnswerLineProperty
    ''' </summary>
    ''' <param name="answerLineOptions">An instance of AnswerLineProperty.  The desired defaults</param>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
      _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
      _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
      _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
      _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Only the solution is recolored. The equals label and the answer line keep their colors.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
      Solution.SetColor(keyColor)
    End Sub

    ''' <summary>
    ''' Draw the current exercise.  
    ''' </summary>
    ''' <param name="graphics">The graphics of the current page in the worksheet.</param>
    ''' <remarks></remarks>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
      ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      ' Only the solution depends on drawKey. The equals label and the answer line are drawn on
      ' both the pupil sheet and the key.
      If drawKey Then
        Solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      End If
      For Each label As XLabel In _labels
        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      Next

      For Each line As XLine In _lines
        line.Draw(graphics, offsetLeft, offsetTop, zoom)
      Next
    End Sub

    ''' <summary>
    ''' Prepares the solution of this exercise for display on the Key Form
    ''' </summary>
    ''' <returns>A plain text representation of the exercise.</returns>
    ''' <remarks></remarks>
    Public Overrides Function AcquireFormattedSolution() As String
      Return Solution.ToString()
    End Function

    ''' <summary>
    ''' Adds the required tags for the current exercise into the overall XMl Writer of the current exercise.  
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter object where data will be stored.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
      ' A null writer is returned as is, and nothing is written.
      If writer IsNot Nothing Then
        'open exercise tag
        writer.WriteStartElement("exercise")

        'Add info to the primary XmlTextWriter
        writer = Me.Fraction.WriteXml(writer)

        'close exercise tag
        writer.WriteEndElement()
      End If
      Return writer
    End Function

    Public Overrides Function Edit() As Boolean
      Using frm As New SimplifyingFractionsEditor()
      frm.GroupBox1.Text = Me.ExerciseNumber.Text

      'Now we need to pass current values
      frm.Setup(Me.Fraction)

      'Now show the dialog and handle data.
      Dim dr As DialogResult
      dr = frm.ShowDialog()
      If dr = DialogResult.OK Then
        'Get values
        Me.Fraction = frm.AcquireEditedValues()

        'Now we need to redraw the rectangle
        UpdateValues(Me.Fraction)

        CalculateSolution()

        ' This returns True on OK even when the values were not changed.
        Return True 'Document MAY have been modified
      Else
        Return False
      End If
      End Using

    End Function

    Public Overrides Function Clone() As Object
      ' MemberwiseClone shares every reference. Each reference member is therefore replaced below
      ' so the copy does not share the fraction, labels, lines or number with the original.
      Dim target As SimplifyingFractionsExercise = DirectCast(MemberwiseClone(), SimplifyingFractionsExercise)

      ' This fails if Fraction is Nothing.
      target.Fraction = DirectCast(Me.Fraction.Clone(), Fraction)

      target.FractionDisplay = DirectCast(Me.FractionDisplay.Clone(), Components.XFractionLabel)
      target.Solution = DirectCast(Me.Solution.Clone(), Components.XFractionLabel)

      target._labels = DirectCast(_labels.Clone(), XLabelCollection)
      target._lines = DirectCast(_lines.Clone(), XLineCollection)

      target.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)

      Return target
    End Function

#End Region

  End Class

End Namespace
