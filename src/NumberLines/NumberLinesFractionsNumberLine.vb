' Lays out and paints one fraction number line: a horizontal line with arrowheads, tick marks,
' decimal labels under chosen ticks, fraction answer labels with underlines, and a row of fraction
' labels for placement above it. Build turns the NumberLinePoint list into uncoloured, unplaced
' lines and labels. Refresh applies fonts and colours and measures text to set Height. Setup fixes
' Width and the tick spacing. SetLocationLeft and SetLocationTop give final coordinates, and the
' Adjust methods shift them afterwards. Calls must follow that order, because each step reads the
' counts, sizes and spacing stored by the one before it.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Fractions
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace NumberLines
   Public Class NumberLinesFractionsNumberLine
      Implements ICloneable

#Region "Page Parameters"
      ''' <summary>
      ''' Count of every point, including ones with no tick; Setup divides the usable width into
      ''' this many minus one gaps.
      ''' </summary>
      Private m_numberOfAllPoints As Integer
#End Region

#Region "Control"
#Region "Collections"
      Private m_displayedPointLabels As New XLabelCollection
      ''' <summary>
      ''' Kept index-aligned with m_answerLines: both are filled by the same IsAnswerPoint filter in
      ''' the same order, and SetLocationLeft pairs them by index.
      ''' </summary>
      Private m_answerPointLabels As New TCollection(Of XFractionLabel)
      Private m_placementPointLabels As New TCollection(Of XFractionLabel)


      Private m_displayedPointLines As New XLineCollection
      Private m_answerPointLines As New XLineCollection
      ''' <summary>
      ''' One underline per answer point, sized in SetLocationLeft to the widest answer label and
      ''' drawn only when placement points are shown.
      ''' </summary>
      Private m_answerLines As New XLineCollection
#End Region

      Private m_showPlacementPoints As Boolean
      Private m_pointSpacing As Single
      ''' <summary>
      ''' Horizontal margin, in pixels, left at each end of the line before the first and after the
      ''' last point.
      ''' </summary>
      Private m_pointsIndent As Integer = 20
      ''' <summary>
      ''' Answer ticks, at 12, are centred inside this 18-pixel span, so they appear 3 pixels
      ''' shorter at each end.
      ''' </summary>
      Private m_displayedPointLineLength As Integer = 18
      Private m_answerPointLineLength As Integer = 12
      Private m_verticalSpacing1 As Integer = 12
      Private m_verticalSpacing2 As Integer = 0
      Private m_lineWidth As Integer = 1
      ''' <summary>
      ''' Y of the main horizontal line, worked out in SetLocationTop and read by Draw; it is kept
      ''' separately because the line is not one of the XLine collections.
      ''' </summary>
      Private m_lineTop As Single
      Private m_lineColor As Color = Color.Black

      ''' <summary>
      ''' Height of the reduced fraction font, used to drop labels whose numerator is "#" so they
      ''' line up with real fractions.
      ''' </summary>
      Private m_fractionFontHeight As Single
      Private m_placementPointsTextHeight As Integer
      Private m_pointsTextHeight As Integer
      Private m_fractionalPointsTextHeight As Integer
      Private m_answerLabelsHeight As Integer
      ''' <summary>
      ''' Widest answer label; every answer underline is made this long so that all underlines
      ''' match.
      ''' </summary>
      Private m_answerLabelsWidth As Integer

      Public Property Width As Integer
      Public Property Height As Integer
      Public Property Left As Integer
      Public Property Top As Integer
#End Region


      Sub New()
      End Sub

      ''' <summary>
      ''' Each element of myPlacementPointIndexes, split on "|", must convert with CInt to a valid
      ''' index into myPoints, so an empty string or a bad entry throws. Tick lines keep the point's
      ''' Position in Tag1 and labels keep it in Tag2; SetLocationLeft multiplies it by the spacing.
      ''' Geometry, fonts and colours are left for the later calls.
      ''' </summary>
      Public Sub Build(ByVal myPoints As TCollection(Of NumberLinePoint), ByVal myPlacementPointIndexes As String, ByVal denominator As Integer)
         m_numberOfAllPoints = myPoints.Count

         m_displayedPointLines.Clear()
         Dim myLine As XLine
         For my_index = 0 To myPoints.Count - 1
            If myPoints(my_index).IsDisplayedPoint Then
               myLine = New XLine
               myLine.Tag1 = myPoints(my_index).Position
               m_displayedPointLines.Add(myLine)
            End If
         Next

         m_answerPointLines.Clear()
         For my_index = 0 To myPoints.Count - 1
            If myPoints(my_index).IsAnswerPoint Then
               myLine = New XLine
               myLine.Tag1 = myPoints(my_index).Position
               ' Tag2 on an answer tick records whether a displayed tick shares its spot: 0 means
               ' it does and is always drawn in the line colour, and 1 means it marks a point that
               ' exists only as an answer.
               If myPoints(my_index).IsDisplayedPoint Then
                  myLine.Tag2 = 0
               Else
                  myLine.Tag2 = 1
               End If
               m_answerPointLines.Add(myLine)
            End If
         Next

         m_displayedPointLabels.Clear()
         Dim myDisplayedPointLabel As XLabel
         For my_index = 0 To myPoints.Count - 1
            If myPoints(my_index).IsDisplayedPointLabel Then
               myDisplayedPointLabel = New XLabel
               myDisplayedPointLabel.IsAnswer = False
               ' "G29" prints the value with no trailing zeros in the current culture's format.
               myDisplayedPointLabel.Text = myPoints(my_index).Value.ToString("G29", System.Globalization.CultureInfo.CurrentCulture)
               myDisplayedPointLabel.Tag2 = myPoints(my_index).Position
               m_displayedPointLabels.Add(myDisplayedPointLabel)
            End If
         Next


         Dim separator As Char = CChar("|")
         Dim elements As String() = myPlacementPointIndexes.Split(separator)

         Dim myFraction As Fraction
         Dim myFractionLabel As XFractionLabel

         Dim myPointIndex As Integer
         m_placementPointLabels.Clear()
         ' Placement labels follow the order of the index string rather than their position on the
         ' line, so SetLocationLeft lays them out in that order.
         For i = 0 To elements.Length - 1
            myPointIndex = CInt(elements(i))

            ' A denominator of 3 switches the Fraction constructor's flag; every other denominator
            ' uses the other mode. The same rule is repeated for the answer labels below.
            If denominator = 3 Then
               myFraction = New Fraction(myPoints(myPointIndex).Value, True)
            Else
               myFraction = New Fraction(myPoints(myPointIndex).Value, False)
            End If

            myFraction.ToLowestTerms()

            myFractionLabel = New XFractionLabel
            myFractionLabel.SetValues(myFraction)

            m_placementPointLabels.Add(myFractionLabel)
         Next

         m_answerPointLabels.Clear()
         For i = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
               If denominator = 3 Then
                  myFraction = New Fraction(myPoints(i).Value, True)
               Else
                  myFraction = New Fraction(myPoints(i).Value, False)
               End If
               myFraction.ToLowestTerms()

               myFractionLabel = New XFractionLabel
               myFractionLabel.SetValues(myFraction)
               ' IsKey marks these as answer-key labels; Draw paints them only when drawKey is
               ' set.
               myFractionLabel.IsKey = True
               myFractionLabel.Tag2 = myPoints(i).Position

               m_answerPointLabels.Add(myFractionLabel)
            End If
         Next

         m_answerLines.Clear()
         ' One answer line is added per answer point with no coordinates yet, keeping the count
         ' equal to m_answerPointLabels.
         For i = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
               myLine = New XLine
               m_answerLines.Add(myLine)
            End If
         Next
      End Sub

      ''' <summary>
      ''' Builds display values as index times increment. For example, FirstLast with 5 points and
      ''' an increment of 2 gives 0 and 8. The random cases take the first entries of the list from
      ''' GetRandomIndexArray. Random3 and Random4 add their extra entries only when enough points
      ''' exist, and enum values not listed return an empty list.
      ''' </summary>
      Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration, ByVal numberOfDisplayedPoints As Integer, ByVal displayedPointIncrement As Integer) As ArrayList
         Dim myArray As New ArrayList

         Dim myIndexArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)

         Select Case displayedValues
            Case DisplayedValuesEnumeration.FirstLast
               myArray.Add(0)
               myArray.Add((numberOfDisplayedPoints - 1) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random2
               myArray.Add(CInt(myIndexArray(0)) * displayedPointIncrement)
               myArray.Add(CInt(myIndexArray(1)) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random3
               myArray.Add(CInt(myIndexArray(0)) * displayedPointIncrement)
               myArray.Add(CInt(myIndexArray(1)) * displayedPointIncrement)
               If numberOfDisplayedPoints > 2 Then
                  myArray.Add(CInt(myIndexArray(2)) * displayedPointIncrement)
               End If
            Case DisplayedValuesEnumeration.Random4
               myArray.Add(CInt(myIndexArray(0)) * displayedPointIncrement)
               myArray.Add(CInt(myIndexArray(1)) * displayedPointIncrement)
               If numberOfDisplayedPoints > 2 Then
                  myArray.Add(CInt(myIndexArray(2)) * displayedPointIncrement)
               End If
               If numberOfDisplayedPoints > 3 Then
                  myArray.Add(CInt(myIndexArray(3)) * displayedPointIncrement)
               End If
         End Select

         Return myArray
      End Function

      ''' <summary>
      ''' Must run after Build and before SetLocationLeft and SetLocationTop, because both rely on
      ''' the label widths, label heights and maximum sizes measured here.
      ''' </summary>
      Public Sub Refresh(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, ByVal showPlacementPoints As Boolean, ByVal lineColor As Color, ByVal lineWidth As Integer,
                         ByVal lineFont As Font, ByVal lineFontColor As Color)
         m_showPlacementPoints = showPlacementPoints
         m_lineWidth = lineWidth
         m_lineColor = lineColor

         m_placementPointsTextHeight = Utilities.GetSingleLineStringHeight("0", myFont)

         m_pointsTextHeight = Utilities.GetSingleLineStringHeight("0", lineFont)

         For Each myLine In m_displayedPointLines
            myLine.Color = lineColor
            myLine.Width = lineWidth
         Next

         ' An answer-only tick takes the key colour while placement points are hidden, so it shows
         ' only as part of the key; with placement points shown it looks like any other tick.
         ' ApplyKeyColorChange repeats this rule.
         For Each myLine As XLine In m_answerPointLines
            If myLine.Tag2 = 0 Then
               myLine.Color = lineColor
            Else
               If showPlacementPoints Then
                  myLine.Color = lineColor
               Else
                  myLine.Color = keyColor
               End If
            End If
            myLine.Width = lineWidth
         Next

         Dim myFractionFont As Font
         myFractionFont = Nothing
         ' Numerators and denominators use a font 1.5 points smaller than the line font, and its
         ' height is kept for the "#" offset in SetLocationTop.
         myFractionFont = New Font(lineFont.FontFamily, CSng(lineFont.Size - 1.5), lineFont.Style)
         m_fractionFontHeight = myFractionFont.Height

         For Each myLabel In m_displayedPointLabels
            myLabel.Font = lineFont
            myLabel.Color = lineFontColor
            myLabel.CalculateWidth()
            ' A label with no measured width is given a width of 1.
            If myLabel.Width = 0 Then myLabel.Width = 1
            myLabel.Height = m_pointsTextHeight
         Next

         m_answerLabelsHeight = 0
         m_answerLabelsWidth = 0
         For Each myLabel In m_answerPointLabels
            myLabel.Update(lineFont, myFractionFont, lineFontColor, keyColor)
            myLabel.CalculateDimensions()
            If myLabel.Width = 0 Then myLabel.Width = 1
            If myLabel.Height > m_answerLabelsHeight Then
               m_answerLabelsHeight = myLabel.Height
            End If
            If myLabel.Width > m_answerLabelsWidth Then
               m_answerLabelsWidth = myLabel.Width
            End If
         Next

         myFractionFont = New Font(myFont.FontFamily, CSng(myFont.Size - 1.5), myFont.Style)

         ' The height measured from "0" above is replaced by the tallest placement label, so with
         ' no placement labels this row has a height of 0.
         m_placementPointsTextHeight = 0
         For Each myLabel In m_placementPointLabels
            myLabel.Update(myFont, myFractionFont, myColor, myColor)
            myLabel.CalculateDimensions()
            If myLabel.Height > m_placementPointsTextHeight Then
               m_placementPointsTextHeight = myLabel.Height
            End If
         Next

         ' Total height stacks the rows top to bottom. For example, placement row 20 + 12 + tick
         ' labels 14 + ticks 18 + 0 + answers 30 gives 94.
         Height = m_placementPointsTextHeight + m_verticalSpacing1 + m_pointsTextHeight + m_displayedPointLineLength + m_verticalSpacing2 + m_answerLabelsHeight
      End Sub

      Public Sub Setup(ByVal width As Integer)
         Me.Width = width

         ' Spacing between adjacent points. For example, a width of 440 with 11 points gives (440
         ' − 40) / 10 = 40. At least two points are needed for a finite result.
         m_pointSpacing = CSng((width - (m_pointsIndent * 2)) / (m_numberOfAllPoints - 1))
      End Sub

      ''' <summary>
      ''' Copies colour, dash style, visibility and width to every answer underline; it does not
      ''' position them.
      ''' </summary>
      Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
         For Each myLine In m_answerLines
            myLine.Color = answerLineOptions.MyAnswerLineColor
            myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            myLine.Visible = answerLineOptions.MyAnswerLineVisibility
            myLine.Width = answerLineOptions.MyAnswerLineWidth
         Next
      End Sub

      ''' <summary>
      ''' Updates the answer labels and the answer-only ticks to a new key colour without redoing
      ''' any layout, following the same rule as Refresh.
      ''' </summary>
      Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
         For Each myLabel In m_answerPointLabels
            myLabel.SetColor(keyColor)
         Next
         For Each myLine As XLine In m_answerPointLines
            If myLine.Tag2 <> 0 AndAlso Not m_showPlacementPoints Then myLine.Color = keyColor
         Next
      End Sub

      Public Sub SetLocationLeft(ByVal left As Integer)
         Me.Left = left

         ' Ticks start at Left plus the indent. For example, with left 100 the point at Position 3
         ' with spacing 40 sits at 120 + 120 = 240.
         Dim myStartingLeft As Single = left + m_pointsIndent
         Dim myLeft As Single
         Dim myNextLeft As Single = myStartingLeft


         ' Placement labels are not tied to ticks. The first is centred on the starting x, and
         ' each later centre moves right by the previous label's width plus 30. For example, a
         ' label of width 20 at start 120 gets left 111, and the next centre is at 170.
         For Each myLabel In m_placementPointLabels
            myLeft = myNextLeft
            myLabel.SetHorizontalLeft(CInt(myLeft - (myLabel.Width / 2)) + 1)
            myNextLeft += myLabel.Width + 30
         Next

         For Each myLine In m_displayedPointLines
            myLeft = myStartingLeft + m_pointSpacing * myLine.Tag1
            myLine.X1 = myLeft
            myLine.X2 = myLeft
         Next

         For Each myLine As XLine In m_answerPointLines
            myLeft = myStartingLeft + m_pointSpacing * myLine.Tag1
            myLine.X1 = myLeft
            myLine.X2 = myLeft
         Next


         For Each myLabel In m_displayedPointLabels
            myLeft = CInt(myStartingLeft + m_pointSpacing * myLabel.Tag2)
            ' Each label is centred on its tick by subtracting half its width; the + 1 adds a
            ' one-pixel nudge to the right.
            myLabel.Left = CInt(myLeft - (myLabel.Width / 2)) + 1
         Next

         For Each myLabel In m_answerPointLabels
            myLeft = CInt(myStartingLeft + m_pointSpacing * myLabel.Tag2)
            myLabel.SetHorizontalLeft(CInt(myLeft - (myLabel.Width / 2)) + 1)
         Next

         ' Each underline is centred under its paired answer label and spans m_answerLabelsWidth.
         ' Integer division means a width of 25 gives half-widths of 12.
         For my_index = 0 To m_answerLines.Count - 1
            m_answerLines(my_index).X1 = m_answerPointLabels(my_index).Left + (m_answerPointLabels(my_index).Width \ 2) - (m_answerLabelsWidth \ 2)
            m_answerLines(my_index).X2 = m_answerPointLabels(my_index).Left + (m_answerPointLabels(my_index).Width \ 2) + (m_answerLabelsWidth \ 2)
         Next
      End Sub

      ''' <summary>
      ''' Stacks the rows downward from top. With top 0 and the example heights from Refresh: tick
      ''' labels at 32, ticks from 46 to 64, main line at 54.5, answer ticks from 49 to 61, answer
      ''' labels at 64, and underlines at 64 plus the tallest answer label.
      ''' </summary>
      Public Sub SetLocationTop(ByVal top As Integer)
         Me.Top = top

         Dim myTop As Integer

         For Each myLabel In m_placementPointLabels
            ' A "#" numerator marks a label drawn differently from a full fraction, so it is
            ' lowered by half the fraction font height to sit level with stacked fractions.
            If myLabel.Numerator.Text = "#" Then
               myLabel.SetLocationTop(top + CInt(m_fractionFontHeight / 2) - 1)
            Else
               myLabel.SetLocationTop(top)
            End If
         Next

         myTop = top + m_placementPointsTextHeight + m_verticalSpacing1
         For Each myLabel In m_displayedPointLabels
            myLabel.Top = myTop
         Next

         myTop += m_pointsTextHeight

         ' Puts the main line through the middle of the 18-pixel ticks, less half the pen width so
         ' that the stroke is centred.
         m_lineTop = CSng(myTop + CInt(m_displayedPointLineLength * 0.5) - (m_lineWidth / 2))
         For Each myLine In m_displayedPointLines
            myLine.Y1 = myTop
            myLine.Y2 = myTop + m_displayedPointLineLength
         Next

         Dim lengthDifference As Integer
         lengthDifference = CInt((m_displayedPointLineLength - m_answerPointLineLength) * 0.5)
         For Each myLine In m_answerPointLines
            myLine.Y1 = myTop + lengthDifference
            myLine.Y2 = myTop + m_answerPointLineLength + lengthDifference
         Next
         ' Answer labels start under the full tick length, whatever the answer tick length.
         myTop += m_displayedPointLineLength + m_verticalSpacing2

         For Each myLabel In m_answerPointLabels
            If myLabel.Numerator.Text = "#" Then
               myLabel.SetLocationTop(myTop + CInt(m_fractionFontHeight / 2))
            Else
               myLabel.SetLocationTop(myTop)
            End If
         Next

         For my_index = 0 To m_answerLines.Count - 1
            ' Underlines sit at the bottom of the tallest answer label, so all of them line up in
            ' one row.
            m_answerLines(my_index).Y1 = myTop + m_answerLabelsHeight
            m_answerLines(my_index).Y2 = myTop + m_answerLabelsHeight
         Next
      End Sub

      ''' <summary>
      ''' Shifts everything placed by SetLocationLeft. The main line needs no separate update
      ''' because Draw takes its ends from Left and Width.
      ''' </summary>
      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
         Me.Left += leftAdjustment

         For Each myLabel In m_placementPointLabels
            myLabel.AdjustLocationLeft(leftAdjustment)
         Next
         For Each myLine In m_displayedPointLines
            myLine.AdjustLocationLeft(leftAdjustment)
         Next
         For Each myLine As XLine In m_answerPointLines
            myLine.AdjustLocationLeft(leftAdjustment)
         Next

         Dim myPreviousLabel As XLabel
         ' XLabel is shifted through its Left property instead of an AdjustLocationLeft call;
         ' myPreviousLabel is the same object, so this simply adds the adjustment.
         For Each myLabel As XLabel In m_displayedPointLabels
            myPreviousLabel = myLabel
            myLabel.Left = myPreviousLabel.Left + leftAdjustment
         Next
         For Each myLabel In m_answerPointLabels
            myLabel.AdjustLocationLeft(leftAdjustment)
         Next

         For Each myLine In m_answerLines
            myLine.AdjustLocationLeft(leftAdjustment)
         Next
      End Sub

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
         Me.Top += topAdjustment

         ' m_lineTop is not part of any collection, so it must be shifted here or the main line
         ' would stay behind the ticks.
         m_lineTop += topAdjustment
         For Each myLabel In m_placementPointLabels
            myLabel.AdjustLocationTop(topAdjustment)
         Next
         For Each myLine In m_displayedPointLines
            myLine.AdjustLocationTop(topAdjustment)
         Next
         For Each myLine As XLine In m_answerPointLines
            myLine.AdjustLocationTop(topAdjustment)
         Next

         Dim myPreviousLabel As XLabel
         For Each myLabel As XLabel In m_displayedPointLabels
            myPreviousLabel = myLabel
            myLabel.Top = myPreviousLabel.Top + topAdjustment
         Next
         For Each myLabel In m_answerPointLabels
            myLabel.AdjustLocationTop(topAdjustment)
         Next
         For Each myLine In m_answerLines
            myLine.AdjustLocationTop(topAdjustment)
         Next
      End Sub

      ''' <summary>
      ''' Scales stored coordinates by zoom and subtracts the offsets. The pen and arrow cap are
      ''' created on each call and released in Finally even if drawing throws.
      ''' </summary>
      Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean,
                      ByVal toPrinter As Boolean)
         If (myGraphics Is Nothing) Then
            Throw New ArgumentNullException("graphics")
         End If

         If (myStringFormat Is Nothing) Then
            Throw New ArgumentNullException("stringFormat")
         End If

         Dim myPen As Pen
         myPen = Nothing

         Dim adjustedLeft, adjustedRight, adjustedY1, adjustedY2 As Single
         Dim adjustedLineWidth As Single
         Dim adjustedLineWidthWhole As Integer

         Dim myCap As AdjustableArrowCap
         myCap = Nothing

         Try
            adjustedLineWidth = m_lineWidth * zoom
            ' CInt rounds half to even, so a line width of 1 adds 0 and a width of 3 adds 2 to the
            ' main line's y.
            adjustedLineWidthWhole = CInt(m_lineWidth / 2)

            adjustedLeft = (Left * zoom) - offsetLeft
            adjustedRight = ((Left + Width) * zoom) - offsetLeft
            adjustedY1 = ((m_lineTop + adjustedLineWidthWhole) * zoom) - offsetTop
            adjustedY2 = ((m_lineTop + adjustedLineWidthWhole) * zoom) - offsetTop

            myPen = New Pen(m_lineColor, adjustedLineWidth)
            ' The same cap object is used for both ends, giving arrowheads at both ends of the
            ' line.
            myCap = NumberLineUtilities.GetAdjustableArrowHeadCap(m_lineWidth, toPrinter, zoom)
            myPen.CustomEndCap = myCap
            myPen.CustomStartCap = myCap

            ' Anti-aliasing is turned on only for the arrowed main line and then reset, so ticks
            ' and underlines are drawn without smoothing.
            myGraphics.SmoothingMode = SmoothingMode.AntiAlias
            myGraphics.DrawLine(myPen, adjustedLeft, adjustedY1, adjustedRight, adjustedY2)
            myGraphics.SmoothingMode = SmoothingMode.None

            For Each myLine In m_displayedPointLines
               myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next

            ' Answer ticks appear on the key, or on the worksheet when placement points are shown;
            ' in that mode Refresh has given answer-only ticks the line colour.
            If drawKey OrElse m_showPlacementPoints Then
               For Each myLine As XLine In m_answerPointLines
                  myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
               Next
            End If

            For Each myLabel In m_placementPointLabels
               myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            For Each myLabel In m_displayedPointLabels
               myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            If drawKey Then
               For Each myLabel In m_answerPointLabels
                  myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
               Next
            End If

            ' Underlines depend only on placement points being shown, not on drawKey, so they also
            ' appear on the student copy.
            If m_showPlacementPoints Then
               For Each myLine In m_answerLines
                  myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
               Next
            End If
         Finally
            If (myPen IsNot Nothing) Then
               myPen.Dispose()
               myPen = Nothing
            End If

            If (myCap IsNot Nothing) Then
               myCap.Dispose()
               myCap = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' MemberwiseClone copies every field, including the sizes and positions. The six collection
      ''' fields are then replaced with each collection's own Clone result instead of sharing this
      ''' instance's references.
      ''' </summary>
      Public Function Clone() As Object Implements ICloneable.Clone
         Dim myNumberLinesFractionsNumberLine As NumberLinesFractionsNumberLine = CType(MyBase.MemberwiseClone(), NumberLinesFractionsNumberLine)

         myNumberLinesFractionsNumberLine.m_placementPointLabels = CType(Me.m_placementPointLabels.Clone, TCollection(Of XFractionLabel))
         myNumberLinesFractionsNumberLine.m_displayedPointLines = CType(Me.m_displayedPointLines.Clone, XLineCollection)
         myNumberLinesFractionsNumberLine.m_answerPointLines = CType(Me.m_answerPointLines.Clone, XLineCollection)
         myNumberLinesFractionsNumberLine.m_displayedPointLabels = CType(Me.m_displayedPointLabels.Clone, XLabelCollection)
         myNumberLinesFractionsNumberLine.m_answerPointLabels = CType(Me.m_answerPointLabels.Clone, TCollection(Of XFractionLabel))
         myNumberLinesFractionsNumberLine.m_answerLines = CType(Me.m_answerLines.Clone, XLineCollection)

         Return myNumberLinesFractionsNumberLine
      End Function
   End Class
End Namespace
