' Lays out and draws a decimal number line: a horizontal axis with arrowheads at both ends, tick
' marks at displayed and answer positions, value labels above and below the ticks, a
' placement-points caption on top and short lines under the answer labels. Build turns the point
' collection into lines and labels tagged with their positions. Refresh sets colors, fonts, text
' heights and the total Height. Setup fixes the width and the spacing between positions, and
' SetLocationLeft and SetLocationTop then turn positions into coordinates. The Adjust methods
' shift parts already placed, and Draw renders them, using the key flag and the placement-points
' setting to choose which answer parts appear.
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components.XShape
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Properties.Common


Namespace NumberLines

''' <summary>
''' Keeps each kind of drawn part in its own collection; the answer point lines, answer point labels
''' and bottom answer lines all come from the answer points, in the same order.
''' </summary>
Public Class NumberLinesDecimalsNumberLine
    Implements ICloneable

#Region "Field Declarations"

    ''' <summary>
    ''' Count of all points from the last Build, including points that are neither displayed nor
    ''' answers; Setup divides the width into this count minus one intervals.
    ''' </summary>
    Private m_numberOfAllPoints As Integer
    Private m_displayedPointLabels As New XLabelCollection
    Private m_answerPointLabels As New XLabelCollection
    Private m_placementPointsLabel As New XLabel
    Private m_displayedPointLines As New XLineCollection
    ''' <summary>
    ''' Answer ticks: Tag1 holds the position, and Tag2 is 0 when the point is also displayed and 1
    ''' otherwise, which decides the tick's color in Refresh and ApplyKeyColorChange.
    ''' </summary>
    Private m_answerPointLines As New XLineCollection
    ''' <summary>
    ''' Built one per answer point in the same order as m_answerPointLabels, so index i in both
    ''' collections refers to the same point.
    ''' </summary>
    Private m_answerLines As New XLineCollection     'these are the lines at the bottom to indicate the existence of placement points
    Private m_showPlacementPoints As Boolean

    Private m_topIndent As Integer = 4
    ''' <summary>
    ''' Horizontal distance between consecutive positions, set by Setup and multiplied by each
    ''' part's position in SetLocationLeft.
    ''' </summary>
    Private m_pointSpacing As Single
    ''' <summary>
    ''' Margin kept free at each end of the axis; SetLocationLeft adds it once and Setup subtracts
    ''' it twice.
    ''' </summary>
    Private m_pointsIndent As Integer = 20
    Private m_displayedPointLineLength As Integer = 18
    ''' <summary>
    ''' Answer ticks are shorter than displayed ticks and SetLocationTop centers them on the same
    ''' vertical span.
    ''' </summary>
    Private m_answerPointLineLength As Integer = 12
    Private m_verticalSpacing1 As Integer = 12
    Private m_verticalSpacing2 As Integer = 2
    Private m_placementPointsTextHeight As Integer
    Private m_pointsTextHeight As Integer
    Private m_lineWidth As Integer = 1
    ''' <summary>
    ''' SetLocationTop sets this to the middle of the displayed ticks less half the line width, and
    ''' AdjustLocationTop shifts it.
    ''' </summary>
    Private m_lineTop As Single              'y coordinate of top of horizontal line
    Private m_lineColor As Color = Color.Black
    ''' <summary>
    ''' Widest answer label less 10, set by Refresh; it is the length of every bottom answer line.
    ''' </summary>
    Private m_answerLabelWidth As Integer

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer

#End Region

#Region "Build"
    ''' <summary>
    ''' Clears and rebuilds all five part collections from myPoints, setting only text, positions
    ''' and tags; Refresh, Setup, SetLocationLeft and SetLocationTop must follow to style and place
    ''' them.
    ''' </summary>
    Public Sub Build(ByVal myPoints As TCollection(Of NumberLinePoint), ByVal placementPoints As String)
        m_placementPointsLabel.Text = placementPoints
        m_numberOfAllPoints = myPoints.Count

        Dim i As Integer
        Dim myLine As XLine
        Dim myLabel As XLabel

        'build the lines that represent the displayed points
        m_displayedPointLines.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsDisplayedPoint = True Then
                myLine = New XLine
                ' Tag1 is the point's position, counted in steps of m_pointSpacing from the left
                ' margin.
                myLine.Tag1 = myPoints(i).Position
                m_displayedPointLines.Add(myLine)
            End If
        Next i

        'build the lines that represent the answer points
        'Tag1 will be the "position" value, Tag2 will be 0 if it is for both the answer and the displayed lines
        '"1" otherwise
        m_answerPointLines.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint = True Then
                myLine = New XLine
                myLine.Tag1 = myPoints(i).Position
                If myPoints(i).IsDisplayedPoint Then
                    myLine.Tag2 = 0
                Else
                    myLine.Tag2 = 1
                End If
                m_answerPointLines.Add(myLine)
            End If
        Next i

        'build the displayed point labels
        m_displayedPointLabels.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsDisplayedPointLabel Then
                myLabel = New XLabel
                myLabel.IsAnswer = False
                ' The "G29" format drops trailing zeros and follows the current culture's decimal
                ' separator, so 2.50 prints as "2.5" where the separator is a point.
                myLabel.Text = myPoints(i).Value.ToString("G29", Globalization.CultureInfo.CurrentCulture)
                myLabel.Tag2 = myPoints(i).Position 'tag2 is the XLabel position
                m_displayedPointLabels.Add(myLabel)
            End If
        Next i

        'build the answer point labels
        m_answerPointLabels.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
                myLabel = New XLabel
                myLabel.IsAnswer = True
                myLabel.Text = myPoints(i).Value.ToString("G29", Globalization.CultureInfo.CurrentCulture)
                myLabel.Tag2 = myPoints(i).Position 'tag2 is the XLabel position
                m_answerPointLabels.Add(myLabel)
            End If
        Next i

        'build the answer lines
        m_answerLines.Clear()
        ' The bottom lines get no tags because SetLocationLeft and SetLocationTop place them from
        ' the answer label with the same index.
        For i = 0 To myPoints.Count - 1
            If myPoints(i).IsAnswerPoint Then
                myLine = New XLine
                m_answerLines.Add(myLine)
            End If
        Next i

    End Sub

#End Region

#Region "GetDisplayedValuesArray"

    ''' <summary>
    ''' Returns positions, as multiples of displayedPointIncrement, chosen by the enumeration:
    ''' FirstLast gives both ends, and the Random cases take the first entries of the list from
    ''' GetRandomIndexArray, each times the increment. Any other enumeration value gives an empty
    ''' list.
    ''' </summary>
    Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration, ByVal numberOfDisplayedPoints As Integer, ByVal displayedPointIncrement As Integer) As ArrayList
        Dim result As New ArrayList()
        Dim randomIndex As ArrayList = MyMath.Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)

        Select Case displayedValues
            Case DisplayedValuesEnumeration.FirstLast
                result.Add(0)
                ' With 5 displayed points and an increment of 2 this adds 0 and 8.
                result.Add((numberOfDisplayedPoints - 1) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random2
                ' Random2 reads two entries; Random3 and Random4 add a third or fourth entry only
                ' when numberOfDisplayedPoints is large enough to hold it.
                result.Add(CInt(randomIndex(0)) * displayedPointIncrement)
                result.Add(CInt(randomIndex(1)) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random3
                result.Add(CInt(randomIndex(0)) * displayedPointIncrement)
                result.Add(CInt(randomIndex(1)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then result.Add(CInt(randomIndex(2)) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random4
                result.Add(CInt(randomIndex(0)) * displayedPointIncrement)
                result.Add(CInt(randomIndex(1)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then result.Add(CInt(randomIndex(2)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 3 Then result.Add(CInt(randomIndex(3)) * displayedPointIncrement)
        End Select

        Return result
    End Function

#End Region

#Region "Refresh"

    ''' <summary>
    ''' Styles the parts made by Build and computes the text heights and answer label width that
    ''' SetLocationTop and SetLocationLeft use, so it must run after Build and before placement.
    ''' showPlacementPoints is kept for Draw and ApplyKeyColorChange.
    ''' </summary>
    Public Sub Refresh(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color,
                       ByVal showPlacementPoints As Boolean, ByVal lineColor As Color, ByVal lineWidth As Integer,
                       ByVal lineFont As Font, ByVal lineFontColor As Color)

        m_showPlacementPoints = showPlacementPoints
        m_lineWidth = lineWidth
        m_lineColor = lineColor

        ' The height of "0" serves as the single-line text height for each font.
        m_placementPointsTextHeight = Utilities.GetSingleLineStringHeight("0", myFont)
        m_pointsTextHeight = Utilities.GetSingleLineStringHeight("0", lineFont)

        'set line colors
        For Each myLine As XLine In m_displayedPointLines
            myLine.Color = lineColor
            myLine.Width = m_lineWidth
        Next
        For Each myLine As XLine In m_answerPointLines
            ' Answer ticks on displayed points keep the line color; the others take the line color
            ' when placement points are shown and the key color when they are not.
            If myLine.Tag2 = 0 Then
                myLine.Color = lineColor
            Else
                If showPlacementPoints Then
                    myLine.Color = lineColor
                Else
                    myLine.Color = keyColor
                End If
            End If
            myLine.Width = m_lineWidth

        Next

        'set label fonts
        For Each myLabel As XLabel In m_displayedPointLabels
            ' Each label gets its own Font built from the family, size and style of lineFont, and
            ' the text color is set apart from the font.
            myLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            myLabel.Color = lineFontColor
            myLabel.CalculateWidth()
            ' Width is kept at least 1 before it is halved for centering in SetLocationLeft.
            If myLabel.Width < 1 Then myLabel.Width = 1
            myLabel.Height = m_pointsTextHeight
        Next

        m_answerLabelWidth = 0
        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            myLabel.Color = keyColor
            myLabel.CalculateWidth()
            If myLabel.Width < 1 Then myLabel.Width = 1
            myLabel.Height = m_pointsTextHeight
            If myLabel.Width > m_answerLabelWidth Then
                m_answerLabelWidth = myLabel.Width
            End If
        Next
        ' If the widest answer label is 40 wide, each bottom answer line becomes 30 long.
        m_answerLabelWidth -= 10

        m_placementPointsLabel.Font = myFont
        m_placementPointsLabel.Height = m_placementPointsTextHeight
        m_placementPointsLabel.Color = myColor
        m_placementPointsLabel.Visible = True

        ' Sums the rows SetLocationTop stacks: caption, 12 gap, upper labels, 18 tick, 2 gap,
        ' lower labels; with heights 15 and 13 this gives 15 + 12 + 13 + 18 + 2 + 13 = 73.
        Height = m_placementPointsTextHeight + m_verticalSpacing1 + m_pointsTextHeight + m_displayedPointLineLength + m_verticalSpacing2 + m_pointsTextHeight

    End Sub

#End Region

#Region "Setup, Set Options, and Line-by-Line Shape Settings"

    ''' <summary>
    ''' Must run after Build, which sets the point count, and before SetLocationLeft; for a width of
    ''' 440 and 11 points the spacing is (440 - 40) / 10 = 40.
    ''' </summary>
    Public Sub Setup(ByVal width As Integer)
        Me.Width = width
        m_pointSpacing = (width - (m_pointsIndent * 2)) / (m_numberOfAllPoints - 1)
    End Sub

    ''' <summary>
    ''' Affects only the lines under the answer labels, which Draw shows only when placement points
    ''' are on.
    ''' </summary>
    Public Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        For Each myLine As XLine In m_answerLines
            myLine.Color = answerLineOptions.MyAnswerLineColor
            myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            myLine.Visible = answerLineOptions.MyAnswerLineVisibility
            myLine.Width = answerLineOptions.MyAnswerLineWidth
        Next

    End Sub


    ''' <summary>
    ''' Recolors answer parts without a full Refresh: every answer label takes the key color, and
    ''' answer ticks follow the same rule Refresh applies.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each myLabel In m_answerPointLabels
            myLabel.Color = keyColor
        Next
        For Each myLine As XLine In m_answerPointLines
            If myLine.Tag2 <> 0 AndAlso Not m_showPlacementPoints Then myLine.Color = keyColor
        Next
    End Sub
    ''' <summary>
    ''' Turns each part's position into an x coordinate and centers labels on their ticks; it needs
    ''' Setup's spacing and Refresh's label widths, so it runs after both.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Dim myDecimal, myWidth As Decimal

        Me.Left = left
        m_placementPointsLabel.Left = left

        Dim lineLeft As Double = left + m_pointsIndent
        For Each myLine As XLine In m_displayedPointLines
            ' With left 100, spacing 40 and position 3 the tick sits at 100 + 20 + 120 = 240.
            myDecimal = CDec(lineLeft + (m_pointSpacing * myLine.Tag1))
            myLine.X1 = Convert.ToSingle(myDecimal)
            myLine.X2 = Convert.ToSingle(myDecimal)
        Next

        For Each myLine As XLine In m_answerPointLines
            myDecimal = CDec(lineLeft + (m_pointSpacing * myLine.Tag1))
            myLine.X1 = Convert.ToSingle(myDecimal)
            myLine.X2 = Convert.ToSingle(myDecimal)
        Next

        For Each myLabel As XLabel In m_displayedPointLabels
            If myLabel.Width < 1 Then myLabel.Width = 1
            myDecimal = CDec(lineLeft + (m_pointSpacing * myLabel.Tag2))
            ' Half the width is rounded to one decimal; a label 25 wide centered at 240 gets
            ' CInt(240 - 12.5 + 1) = CInt(228.5), which rounds to even and gives 228.
            myWidth = CDec(Decimal.Round(CDec(myLabel.Width / 2), 1))
            myLabel.Left = CInt((myDecimal - myWidth) + 1)
        Next

        For Each myLabel As XLabel In m_answerPointLabels
            If myLabel.Width < 1 Then myLabel.Width = 1
            myDecimal = CDec(lineLeft + (m_pointSpacing * myLabel.Tag2))
            myWidth = CDec(Decimal.Round(CDec(myLabel.Width / 2), 1))
            myLabel.Left = CInt((myDecimal - myWidth) + 1)
        Next

        'set left for answer lines
        For i As Integer = 0 To m_answerLines.Count - 1
            ' Centers each bottom line under its paired answer label; a label at 228 that is 25
            ' wide has its center at 240, so a length of 30 spans 225 to 255.
            m_answerLines(i).X1 = m_answerPointLabels(i).Left + (m_answerPointLabels(i).Width \ 2) - (m_answerLabelWidth \ 2)
            m_answerLines(i).X2 = m_answerPointLabels(i).Left + (m_answerPointLabels(i).Width \ 2) + (m_answerLabelWidth \ 2)
        Next

    End Sub

    ''' <summary>
    ''' Stacks the rows downward from top in the order Refresh adds into Height; the bottom answer
    ''' lines read their paired labels, so those labels are placed first.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Dim lineTop As Integer
        Dim adjustment As Integer

        Me.Top = top

        lineTop = top

        'placement points label 
        m_placementPointsLabel.Top = lineTop
        ' The upper label row starts below the caption plus the 12 gap.
        lineTop += m_placementPointsTextHeight + m_verticalSpacing1

        'displayed point labels
        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Top = lineTop
        Next

        lineTop += m_pointsTextHeight
        ' For tick top 100 and line width 2 the axis top is 100 + 9 - 1 = 108, centering the axis
        ' stroke on the displayed ticks.
        m_lineTop = CSng(lineTop + CInt(m_displayedPointLineLength * 0.5) - (m_lineWidth / 2))

        'displayed point lines
        For Each myLine As XLine In m_displayedPointLines
            myLine.Y1 = lineTop
            myLine.Y2 = lineTop + m_displayedPointLineLength
        Next

        'get the difference in the displayed and answer lines
        adjustment = CInt((m_displayedPointLineLength - m_answerPointLineLength) * 0.5)

        'answer point lines
        For Each myLine As XLine In m_answerPointLines
            ' The shared adjustment of CInt(6 * 0.5) = 3 makes answer ticks start 3 lower and end
            ' 3 higher than the 18-long displayed ticks.
            myLine.Y1 = lineTop + adjustment
            myLine.Y2 = lineTop + m_answerPointLineLength + adjustment
        Next

        'answer point labels
        For Each myLabel As XLabel In m_answerPointLabels
            ' Answer labels go below the displayed ticks plus the 2 gap, so they sit under the
            ' axis.
            myLabel.Top = lineTop + m_displayedPointLineLength + m_verticalSpacing2
        Next

        'set top for answer lines
        For i As Integer = 0 To m_answerLines.Count - 1
            ' Y1 and Y2 are equal, so each bottom line is horizontal along the bottom edge of its
            ' paired label.
            m_answerLines(i).Y1 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
            m_answerLines(i).Y2 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
        Next
    End Sub

#End Region

#Region "AdjustLocationLeft, AdjustLocationTop"

    ''' <summary>
    ''' Moves every part already placed by the same amount instead of recomputing from positions;
    ''' Left also moves because Draw starts the axis from it.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment

        m_placementPointsLabel.Left += leftAdjustment

        For Each myLine As XLine In m_displayedPointLines
            myLine.AdjustLocationLeft(leftAdjustment)
        Next

        For Each myLine As XLine In m_answerPointLines
            myLine.AdjustLocationLeft(leftAdjustment)
        Next

        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Left += leftAdjustment
        Next

        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Left += leftAdjustment
        Next

        For Each myLine As XLine In m_answerLines
            myLine.AdjustLocationLeft(leftAdjustment)
        Next

    End Sub

    ''' <summary>
    ''' m_lineTop moves too because Draw places the axis from it directly rather than from any part.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment

        m_lineTop += topAdjustment

        m_placementPointsLabel.Top += topAdjustment

        For Each myLine As XLine In m_displayedPointLines
            myLine.AdjustLocationTop(topAdjustment)
        Next

        For Each myLine As XLine In m_answerPointLines
            myLine.AdjustLocationTop(topAdjustment)
        Next

        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Top += topAdjustment
        Next

        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Top += topAdjustment
        Next

        For Each myLine As XLine In m_answerLines
            myLine.AdjustLocationTop(topAdjustment)
        Next

    End Sub

#End Region

#Region "Draw"

    ''' <summary>
    ''' Scales each coordinate by zoom and then subtracts the offset; the caller's Graphics and
    ''' StringFormat are used but not disposed here.
    ''' </summary>
    Public Overloads Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
               ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' The exception names differ from the parameter names myGraphics and myStringFormat.
        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim myPen As Pen = Nothing
        Dim myX1, myY1, myX2, myY2 As Single
        Dim myArrowHeadCap As System.Drawing.Drawing2D.AdjustableArrowCap = Nothing
        Dim scaledLineWidth As Single
        Dim lineWidth2 As Integer

        Try
            'draw the horizontal line
            scaledLineWidth = m_lineWidth * zoom
            ' CInt rounds half to even, so a line width of 1 adds 0 and a width of 3 adds 2.
            lineWidth2 = CInt(m_lineWidth / 2)
            myX1 = (Me.Left * zoom) - offsetLeft
            myX2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
            myY1 = ((m_lineTop + lineWidth2) * zoom) - offsetTop
            myY2 = ((m_lineTop + lineWidth2) * zoom) - offsetTop
            myPen = New Pen(m_lineColor, scaledLineWidth)
            ' The same cap is used at both ends, giving arrowheads in both directions; pen and cap
            ' are disposed in the Finally block.
            myArrowHeadCap = NumberLineUtilities.GetAdjustableArrowHeadCap(m_lineWidth, toPrinter, zoom)
            myPen.CustomEndCap = myArrowHeadCap
            myPen.CustomStartCap = myArrowHeadCap
            ' Anti-aliasing is switched on only for the axis and set back to None before the ticks
            ' and labels are drawn.
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            myGraphics.DrawLine(myPen, myX1, myY1, myX2, myY2) 'draw the horizontal line
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None

            'draw the displayed point lines
            For Each myLine As XLine In m_displayedPointLines
                myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next

            'draw the answer lines
            If drawKey OrElse m_showPlacementPoints Then
                For Each myLine As XLine In m_answerPointLines
                    myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

            'placement points label 
            m_placementPointsLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'displayed point labels
            For Each myLabel As XLabel In m_displayedPointLabels
                myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            'answer point labels
            If drawKey Then
                For Each myLabel As XLabel In m_answerPointLabels
                    myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
            End If

            'answer lines at the bottom
            If m_showPlacementPoints Then
                For Each myLine As XLine In m_answerLines
                    myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If
        Finally
            If myPen IsNot Nothing Then myPen.Dispose()
            If myArrowHeadCap IsNot Nothing Then myArrowHeadCap.Dispose()
        End Try

    End Sub
#End Region

#Region "Clone"

    ''' <summary>
    ''' MemberwiseClone copies the numeric and color fields; the six part fields are then replaced
    ''' by the results of each part's own Clone instead of the references MemberwiseClone copied.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim result As NumberLinesDecimalsNumberLine

        result = MemberwiseClone()

        result.m_placementPointsLabel = CType(m_placementPointsLabel.Clone, XLabel)
        result.m_displayedPointLines = CType(m_displayedPointLines.Clone, XLineCollection)
        result.m_answerPointLines = CType(m_answerPointLines.Clone, XLineCollection)
        result.m_displayedPointLabels = CType(m_displayedPointLabels.Clone, XLabelCollection)
        result.m_answerPointLabels = CType(m_answerPointLabels.Clone, XLabelCollection)
        result.m_answerLines = CType(m_answerLines.Clone, XLineCollection)

        Return result

    End Function

#End Region

End Class

End Namespace
