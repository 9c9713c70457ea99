Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace NumberLines
''' <summary>
''' This holds the ticks, labels and blanks for one integer number line. The order of use is Build,
''' Refresh, Setup, SetLocationLeft and SetLocationTop, then Draw.
''' </summary>
Public Class NumberLinesIntegersNumberLine
    Implements ICloneable

#Region "Instance Data"

    Private m_numberOfAllPoints As Integer

    Private m_displayedPointLabels As XLabelCollection = New XLabelCollection()
    Private m_answerPointLabels As XLabelCollection = New XLabelCollection()
    Private m_placementPointsLabel As XLabel = New XLabel()

    Private m_displayedPointLines As XLineCollection = New XLineCollection()
    Private m_answerPointLines As XLineCollection = New XLineCollection()
    Private m_answerLines As XLineCollection = New XLineCollection()

    Private m_showPlacementPoints As Boolean

    Private m_topIndent As Integer = 4
    Private m_pointSpacing As Single
    Private m_pointsIndent As Integer = 20
    Private m_displayedPointLineLength As Integer = 18
    Private m_answerPointLineLength As Integer = 12
    Private m_verticalSpacing1 As Integer = 12
    Private m_verticalSpacing2 As Integer = 2
    Private m_lineWidth As Integer = 1
    Private m_lineTop As Single
    Private m_lineColor As Color = Color.Black
    Private m_answerLabelWidth As Integer

    Private m_placementPointsTextHeight As Integer
    Private m_pointsTextHeight As Integer

#End Region

#Region "Construction and Destruction"

    Public Sub New()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' All collections are cleared and rebuilt from myPoints, so calling this again replaces the
    ''' previous line. Each answer point yields one tick, one label and one blank, all in point
    ''' order. Refresh, Setup and the SetLocation calls must follow before drawing.
    ''' </summary>
    Public Sub Build(ByVal myPoints As TCollection(Of NumberLinePoint), ByVal placementPoints As String)

        'This sub looks at the collection of All Points and determines which points will need what visible artifacts.

        Dim myLine As XLine
        Dim myLabel As XLabel
        Dim i As Integer

        m_placementPointsLabel.Text = placementPoints

        m_numberOfAllPoints = myPoints.Count

        'Points

        'Displayed Point Lines
        m_displayedPointLines.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints.Item(i).IsDisplayedPoint Then
                myLine = New XLine
                myLine.Tag1 = myPoints.Item(i).Position
                m_displayedPointLines.Add(myLine)
            End If
        Next i

        'Answer Point Lines
        m_answerPointLines.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints.Item(i).IsAnswerPoint Then
                myLine = New XLine
                myLine.Tag1 = myPoints.Item(i).Position
                If myPoints.Item(i).IsDisplayedPoint Then
                    ' Tag2 records whether an answer point is also a displayed point. Refresh
                    ' reads 0 as displayed, so the tick keeps the line colour. A value of 1 makes
                    ' the tick take the key colour unless placement points are shown.
                    myLine.Tag2 = 0
                Else
                    myLine.Tag2 = 1
                End If
                m_answerPointLines.Add(myLine)
            End If
        Next i

        'Point Labels

        'Displayed Point Labels
        m_displayedPointLabels.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints.Item(i).IsDisplayedPointLabel Then
                myLabel = New XLabel
                myLabel.IsAnswer = False
                ' "n0" gives no decimals and uses the current culture's group separator, so 1234
                ' shows as "1,234" in en-US.
                myLabel.Text = myPoints.Item(i).Value.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                myLabel.Tag2 = myPoints.Item(i).Position
                m_displayedPointLabels.Add(myLabel)
            End If
        Next

        'Answer Point Labels
        m_answerPointLabels.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints.Item(i).IsAnswerPoint Then
                myLabel = New XLabel
                myLabel.IsAnswer = True
                myLabel.Text = myPoints.Item(i).Value.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                myLabel.Tag2 = myPoints.Item(i).Position
                m_answerPointLabels.Add(myLabel)
            End If
        Next

        'Answer Lines
        m_answerLines.Clear()
        For i = 0 To myPoints.Count - 1
            If myPoints.Item(i).IsAnswerPoint Then
                myLine = New XLine
                m_answerLines.Add(myLine)
            End If
        Next

    End Sub

    ''' <summary>
    ''' This returns multiples of displayedPointIncrement. FirstLast with 5 points and an increment
    ''' of 2 gives 0 and 8. Every case except FirstLast reads indexes 0 and 1 without a check, so at
    ''' least two points are needed. Only the third and fourth picks check the count.
    ''' </summary>
    Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration, ByVal numberOfDisplayedPoints As Integer, ByVal displayedPointIncrement As Integer) As ArrayList

        'This function returns an array list of integers that reflect index numbers

        Dim myArrayList As New ArrayList
        Dim myRandomIndexArray As ArrayList

        myRandomIndexArray = MyMath.Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)

        Select Case displayedValues
            Case DisplayedValuesEnumeration.FirstLast
                myArrayList.Add(0)
                myArrayList.Add((numberOfDisplayedPoints - 1) * displayedPointIncrement)

            Case DisplayedValuesEnumeration.Random2
                myArrayList.Add(CInt(myRandomIndexArray.Item(0)) * displayedPointIncrement)
                myArrayList.Add(CInt(myRandomIndexArray.Item(1)) * displayedPointIncrement)

            Case DisplayedValuesEnumeration.Random3
                myArrayList.Add(CInt(myRandomIndexArray.Item(0)) * displayedPointIncrement)
                myArrayList.Add(CInt(myRandomIndexArray.Item(1)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then myArrayList.Add(CInt(myRandomIndexArray.Item(2)) * displayedPointIncrement)

            Case DisplayedValuesEnumeration.Random4
                myArrayList.Add(CInt(myRandomIndexArray.Item(0)) * displayedPointIncrement)
                myArrayList.Add(CInt(myRandomIndexArray.Item(1)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then myArrayList.Add(CInt(myRandomIndexArray.Item(2)) * displayedPointIncrement)
                If numberOfDisplayedPoints > 3 Then myArrayList.Add(CInt(myRandomIndexArray.Item(3)) * displayedPointIncrement)

        End Select

        Return myArrayList

    End Function

    Public Sub Refresh(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, ByVal showPlacementPoints As Boolean, ByVal lineColor As Color, ByVal lineWidth As Integer, ByVal lineFont As Font, ByVal lineFontColor As Color)

        'The Refresh routine refines the instance data and recalculates and assigns
        'values to the visual object properties that are independant of the objects'
        'position on the page.  By calling this routine when changes are made to the
        'properties of the page that may have an impact on the objects on the page
        'the Build routine is insulated from the details of maintaining the user
        'interface integrity.  This routine also moves through the collections
        'assigning values to properties that are vital to drawing the objects for
        'output whether on screen, on the printer or to picture.  These properties
        'are necessary for the object's draw routine and for the Properties Grid.

        m_showPlacementPoints = showPlacementPoints
        m_lineWidth = lineWidth
        m_lineColor = lineColor

        'Determine the height of a typical point label and store it so it can be used.
        m_placementPointsTextHeight = Utilities.GetSingleLineStringHeight("0", myFont)
        m_pointsTextHeight = Utilities.GetSingleLineStringHeight("0", lineFont)

        'Displayed Point Lines
        For Each myLine As XLine In m_displayedPointLines
            myLine.Color = lineColor
            myLine.Width = lineWidth
        Next

        'Answer Point Lines
        For Each myLine As XLine In m_answerPointLines
            If myLine.Tag2 = 0 Then 'if it is a displayed point
                myLine.Color = lineColor
            Else 'if it is not a displayed point
                If showPlacementPoints Then
                    myLine.Color = lineColor
                Else
                    myLine.Color = keyColor
                End If
            End If
            myLine.Width = lineWidth
        Next

        'Displayed Point Labels
        For Each myLabel As XLabel In m_displayedPointLabels
            ' Each label gets its own Font built from lineFont rather than a reference to it.
            myLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            myLabel.Color = lineFontColor
            myLabel.CalculateWidth()
            myLabel.Height = m_pointsTextHeight
        Next

        'Answer Point Labels
        m_answerLabelWidth = 0
        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Font = New Font(lineFont.FontFamily, lineFont.Size, lineFont.Style)
            myLabel.Color = keyColor
            myLabel.CalculateWidth()
            myLabel.Height = m_pointsTextHeight
            If myLabel.Width > m_answerLabelWidth Then
                m_answerLabelWidth = myLabel.Width
            End If
        Next

        'Placement Points Label
        m_placementPointsLabel.Font = New Font(myFont.FontFamily, myFont.Size, myFont.Style)
        m_placementPointsLabel.Height = m_placementPointsTextHeight
        m_placementPointsLabel.Color = myColor
        m_placementPointsLabel.Visible = True

        ' This total must match the stack built in SetLocationTop: placement label, spacing,
        ' displayed labels, ticks, spacing, then answer labels. For example, text heights of 15
        ' and 14 give 15 + 12 + 14 + 18 + 2 + 14 = 75.
        Height = m_placementPointsTextHeight + m_verticalSpacing1 + m_pointsTextHeight + m_displayedPointLineLength + m_verticalSpacing2 + m_pointsTextHeight

    End Sub

    ''' <summary>
    ''' The spacing comes from the count stored by Build, so Build must run before this.
    ''' SetLocationLeft must run after it because it reads m_pointSpacing. For example, a width of
    ''' 540 with 11 points gives (540 - 40) / 10 = 50 per step, so the first tick sits at Left + 20
    ''' and the last at Left + 520.
    ''' </summary>
    Public Sub Setup(ByVal width As Integer)

        'Width of line that contains all points
        Me.Width = width

        'Spacing between points
        m_pointSpacing = CSng((width - (m_pointsIndent * 2)) / (m_numberOfAllPoints - 1))

    End Sub

    Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

        For Each myLine As XLine In m_answerLines
            myLine.Color = answerLineOptions.MyAnswerLineColor
            myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            myLine.Visible = answerLineOptions.MyAnswerLineVisibility
            myLine.Width = answerLineOptions.MyAnswerLineWidth
        Next

    End Sub

    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)

        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Color = keyColor
        Next
        For Each myLine As XLine In m_answerPointLines
            If myLine.Tag2 <> 0 AndAlso Not m_showPlacementPoints Then myLine.Color = keyColor
        Next

    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)

        'The SetLocationLeft routine is responsible for shifting the left edge of the object
        'to the indicated position.  It is commonly used when the object is newly created.
        'It is also useful for maintaining alignment with their peer objects when the SetAlignment
        'method is called.  In this way the underlying objects are shifted left or right with
        'respect to each other.

        Me.Left = left

        m_placementPointsLabel.Left = left

        Dim myLeft As Single = left + m_pointsIndent
        Dim myX As Single

        For Each myLine As XLine In m_displayedPointLines
            ' Tag1 holds the point's Position, counted in spacing steps from the first tick.
            myX = myLeft + m_pointSpacing * myLine.Tag1
            myLine.X1 = myX
            myLine.X2 = myX
        Next

        For Each myLine As XLine In m_answerPointLines
            myX = myLeft + m_pointSpacing * myLine.Tag1
            myLine.X1 = myX
            myLine.X2 = myX
        Next

        'Set location of point labels
        For Each myLabel As XLabel In m_displayedPointLabels
            myX = CInt(myLeft + m_pointSpacing * myLabel.Tag2)
            ' The label is centred on its tick and then moved one pixel right. For example, a tick
            ' at x 120 with a label Width of 20 gives 120 - 10 + 1 = 111.
            myLabel.Left = CInt(myX - myLabel.Width / 2) + 1
        Next

        'Set location of answer point labels
        For Each myLabel As XLabel In m_answerPointLabels
            myX = CInt(myLeft + m_pointSpacing * myLabel.Tag2)
            myLabel.Left = CInt(myX - myLabel.Width / 2) + 1
        Next

        'Set location of answer lines
        For i As Integer = 0 To m_answerLines.Count - 1
            ' Each blank is centred under its answer label and is as wide as the widest answer
            ' label, so every blank on the line has the same length. For example, a label at Left
            ' 100 with Width 20, with a widest label of 30, gives a centre of 110 and a blank from
            ' 95 to 125. This pairs m_answerLines(i) with m_answerPointLabels(i) by index. That
            ' works because Build creates both from the same IsAnswerPoint test in the same order.
            ' Refresh must run first so the widths are set.
            m_answerLines(i).X1 = m_answerPointLabels(i).Left + m_answerPointLabels(i).Width \ 2 - m_answerLabelWidth \ 2
            m_answerLines(i).X2 = m_answerPointLabels(i).Left + m_answerPointLabels(i).Width \ 2 + m_answerLabelWidth \ 2
        Next

    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)

        Dim myTop As Integer
        Dim lineAdjustment As Integer

        Me.Top = top

        myTop = top
        m_placementPointsLabel.Top = myTop
        myTop = CInt(myTop + m_placementPointsTextHeight)
        myTop = CInt(myTop + m_verticalSpacing1)

        'Set top for each displayed point label
        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Top = myTop
        Next

        'Set location of top of points, displayed point lines, and answer point lines
        ' if displayed point lines and answer point lines are of different lengths
        ' then align them so they are visually centered
        myTop = (CInt(myTop + m_pointsTextHeight))

        ' The main line is placed so its centre falls at the middle of the displayed ticks. For
        ' example, myTop 50 with tick length 18 and line width 1 gives 50 + 9 - 0.5 = 58.5.
        ' AdjustLocationTop must shift this value too, because Draw reads it directly.
        m_lineTop = CSng(myTop + CInt(m_displayedPointLineLength * 0.5) - m_lineWidth / 2)

        For Each myLine As XLine In m_displayedPointLines
            myLine.Y1 = myTop
            myLine.Y2 = CInt(myTop + m_displayedPointLineLength)
        Next

        ' This centres the shorter answer ticks inside the displayed ticks. With lengths of 18 and
        ' 12 the offset is 3, so answer ticks run from myTop + 3 to myTop + 15.
        lineAdjustment = CInt((m_displayedPointLineLength - m_answerPointLineLength) * 0.5)
        For Each myLine As XLine In m_answerPointLines
            myLine.Y1 = CInt(myTop + lineAdjustment)
            myLine.Y2 = CInt(myTop + m_answerPointLineLength + lineAdjustment)
        Next

        'Set top for each answer point label
        For Each myLabel As XLabel In m_answerPointLabels
            ' Answer labels sit below the ticks, while displayed labels sit above them.
            myLabel.Top = CInt(myTop + m_displayedPointLineLength + m_verticalSpacing2)
        Next

        'Set Y cord values for answer lines
        For i As Integer = 0 To m_answerLines.Count - 1
            ' The blank sits on the bottom edge of its answer label, so it underlines where the
            ' answer is written. This needs the label heights from Refresh.
            m_answerLines(i).Y1 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
            m_answerLines(i).Y2 = m_answerPointLabels(i).Top + m_answerPointLabels(i).Height
        Next

    End Sub

    ''' <summary>
    ''' This shifts everything by a delta instead of recomputing from the spacing, so Setup does not
    ''' need to run again during a drag. The main line's x comes from Left in Draw, so only Left has
    ''' to move for it.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        'The AdjustLocationLeft routine is called to shift the object from its current
        'position by the amount specified.  In this way the objects may be moved
        'singly or in unison without the need to identify the desired target position.
        'In other words, the development of the user interface for dragging objects
        'with the mose is facilitated.

        Left = Left + leftAdjustment

        m_placementPointsLabel.Left += leftAdjustment

        For Each myLine As XLine In m_displayedPointLines
            myLine.AdjustLocationLeft(leftAdjustment)
        Next

        For Each myLine As XLine In m_answerPointLines
            myLine.AdjustLocationLeft(leftAdjustment)
        Next

        'Set location of point labels
        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Left += leftAdjustment
        Next

        'Set location of answer point labels
        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Left += leftAdjustment
        Next

        'Set location of answer lines
        For Each myLine As XLine In m_answerLines
            myLine.AdjustLocationLeft(leftAdjustment)
        Next

    End Sub

    ''' <summary>
    ''' m_lineTop has to move along with the parts because Draw places the main line from it.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        'The AdjustLocationTop routine is called to shift the object vertically from
        'its current position by the amount specified.  In this way the height of this
        'object may change without effecting the placement of the objects above it or
        'the spacing between it and the objects to follow.  This is a key component
        'of building a generic architecture for maintaining vertical padding.

        Top = Top + topAdjustment

        m_lineTop += topAdjustment

        m_placementPointsLabel.Top += topAdjustment

        'Set location of displayed point lines
        For Each myLine As XLine In m_displayedPointLines
            myLine.AdjustLocationTop(topAdjustment)
        Next

        'Set location of answer point lines
        For Each myLine As XLine In m_answerPointLines
            myLine.AdjustLocationTop(topAdjustment)
        Next

        'Set top for each displayed point label
        For Each myLabel As XLabel In m_displayedPointLabels
            myLabel.Top += topAdjustment
        Next

        'Set top for each answer point label
        For Each myLabel As XLabel In m_answerPointLabels
            myLabel.Top += topAdjustment
        Next

        'Set Y cord values for answer lines
        For Each myLine As XLine In m_answerLines
            myLine.AdjustLocationTop(topAdjustment)
        Next

    End Sub

    Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        If myGraphics Is Nothing Then
            Throw New System.ArgumentNullException("graphics")
        End If

        If myStringFormat Is Nothing Then
            Throw New System.ArgumentNullException("stringFormat")
        End If

        Dim myPen As Pen = Nothing
        Dim myStartX As Single
        Dim myEndX As Single
        Dim myStartY As Single
        Dim myEndY As Single
        Dim myCap As Drawing2D.AdjustableArrowCap = Nothing
        Dim scaledLineWidth As Single
        Dim halfLineWidth As Integer

        Try

            scaledLineWidth = m_lineWidth * zoom
            ' CInt rounds halves to even, so width 1 gives 0 and width 3 gives 2.
            halfLineWidth = CInt(m_lineWidth / 2)

            myStartX = Left * zoom - offsetLeft
            myEndX = (Left + Width) * zoom - offsetLeft
            myStartY = (m_lineTop + halfLineWidth) * zoom - offsetTop
            myEndY = (m_lineTop + halfLineWidth) * zoom - offsetTop

            ' The same cap is used at both ends, so the line has arrow heads at each end. The pen
            ' and cap are disposed in Finally even if drawing throws.
            myPen = New Pen(m_lineColor, scaledLineWidth)
            myCap = NumberLineUtilities.GetAdjustableArrowHeadCap(m_lineWidth, toPrinter, zoom)
            myPen.CustomEndCap = myCap
            myPen.CustomStartCap = myCap

            ' Anti-aliasing is on only for the main line and its arrow heads. It is set back to
            ' None so the ticks and labels that follow are drawn without smoothing.
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            myGraphics.DrawLine(myPen, myStartX, myStartY, myEndX, myEndY)
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None

            'Draw displayed points lines
            For Each myLine As XLine In m_displayedPointLines
                myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next

            'Draw answer points lines
            'If the Show Placement Points option is checked
            'they are always displayed. 
            'If the Show Key option is checked
            'they are diplayed.

            If drawKey OrElse m_showPlacementPoints Then
                For Each myLine As XLine In m_answerPointLines
                    myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

            'Placement Points Label
            m_placementPointsLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'Displayed Point Labels
            For Each myLabel As XLabel In m_displayedPointLabels
                myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            'Answer Point Labels
            'Draw only if the Show Key option is checked
            If drawKey Then
                For Each myLabel As XLabel In m_answerPointLabels
                    myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
            End If

            'Answer Lines
            ' if the Show Placement Points option is checked
            If m_showPlacementPoints Then
                For Each myLine As XLine In m_answerLines
                    myLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
            End If

        Finally
            If (Not myPen Is Nothing) Then
                myPen.Dispose()
            End If
            If (Not myCap Is Nothing) Then
                myCap.Dispose()
            End If
        End Try

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone

        ' MemberwiseClone copies the value fields. The label and the collections are then replaced
        ' with clones so the copy does not share the original's references.
        Dim myClone As NumberLinesIntegersNumberLine = CType(Me.MemberwiseClone, NumberLinesIntegersNumberLine)

        'Placement Points Label
        myClone.m_placementPointsLabel = CType(Me.m_placementPointsLabel.Clone, XLabel)

        'Lines
        myClone.m_displayedPointLines = CType(Me.m_displayedPointLines.Clone, XLineCollection)
        myClone.m_answerPointLines = CType(Me.m_answerPointLines.Clone, XLineCollection)

        'Labels
        myClone.m_displayedPointLabels = CType(Me.m_displayedPointLabels.Clone, XLabelCollection)
        myClone.m_answerPointLabels = CType(Me.m_answerPointLabels.Clone, XLabelCollection)
        myClone.m_answerLines = CType(Me.m_answerLines.Clone, XLineCollection)

        Return myClone

    End Function

#End Region

#Region "Properties"

#Region "Visual Properties"

    'Visual Properties:  Width, Height, Left, Top

    Public Property Width() As Integer
    Public Property Height() As Integer
    Public Property Left() As Integer
    Public Property Top() As Integer

#End Region


#End Region

End Class
End Namespace
