' Builds a number line split into tenths, hundredths or thousandths between whole-number ticks,
' then picks which ticks are labelled and which points must be placed. CreatePoints makes a fresh
' random layout and fills Points, SetPoints and the two answer strings. WriteXml saves the
' settings, PlacementPoints and only the flagged SetPoints. ReadXml restores them, and
' CreatePointsAfterOpen must run after it to rebuild the full Points list from those settings.
' OrderedPlacementPoints is not saved, so it stays empty after a reload.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Namespace NumberLines
Public Class NumberLinesDecimalsValueSet
    Implements ICloneable
    ''' <summary>
    ''' Number of whole-number ticks; the line spans NumberOfDisplayedPoints - 1 units, so 3 ticks
    ''' from StartPoint 0 cover 0 to 2.
    ''' </summary>
    Public Property NumberOfDisplayedPoints As Integer
    Public Property NumberOfPlacementPoints As Integer
    ''' <summary>
    ''' Held as Long, but ReadXml parses it with CInt, so a saved value must fit in an Integer.
    ''' </summary>
    Public Property StartPoint As Long
    Public Property DisplayedPointValues As DisplayedValuesEnumeration
    ''' <summary>
    ''' Every point on the line, one per step, with Position equal to its index; replaced as a whole
    ''' by CreatePoints and CreatePointsAfterOpen.
    ''' </summary>
    Public Property Points As New TCollection(Of NumberLinePoint)
    ''' <summary>
    ''' Only the points carrying a tick, label or answer flag; this subset is what gets saved and
    ''' later mapped back onto Points by Position.
    ''' </summary>
    Public Property SetPoints As New TCollection(Of NumberLinePoint)
    ''' <summary>
    ''' Answer values in random order joined by five spaces; OrderedPlacementPoints holds the same
    ''' values in line order, each followed by one space.
    ''' </summary>
    Public Property PlacementPoints As String = String.Empty
    Public Property OrderedPlacementPoints As String = String.Empty
    ''' <summary>
    ''' Expected to be 1, 2 or 3; any other value gives zero steps per unit, so only the single
    ''' start point is created.
    ''' </summary>
    Public Property DecimalPlace As Integer
    Public Sub CreatePoints()
        ' 0.1 ^ DecimalPlace is computed as a Double and converted to Decimal, e.g. 0.01 for
        ' DecimalPlace 2.
        Dim tenthIncrement As Decimal = 0.1 ^ DecimalPlace
        Dim numberOfPoints As Integer
        Select Case DecimalPlace
            Case 1
                numberOfPoints = 10
            Case 2
                numberOfPoints = 100
            Case 3
                numberOfPoints = 1000
        End Select
        ' Number of steps, not points; the loop below runs inclusively, so 3 ticks at one decimal
        ' place give 20 steps and 21 points.
        Dim numberOfNumberLinePoints As Integer = (NumberOfDisplayedPoints - 1) * numberOfPoints

        Dim allPoints = New TCollection(Of NumberLinePoint)
        Dim aPoint As NumberLinePoint = Nothing
        Dim nextValue As Decimal = StartPoint
        Dim nextPosition As Integer
        ' Values advance by repeated Decimal addition, so the point at index i holds StartPoint +
        ' i * tenthIncrement.
        For i = 0 To numberOfNumberLinePoints
            aPoint = New NumberLinePoint
            aPoint.Value = nextValue
            aPoint.Position = nextPosition
            allPoints.Add(aPoint)
            nextValue = nextValue + tenthIncrement
            nextPosition += 1
        Next
        '' Set displayed points.
        Dim displayedPointPosition As Decimal = 0
        ' Marks every numberOfPoints-th index as a tick, e.g. indexes 0, 10 and 20 for tenths over
        ' two units.
        For i = 0 To allPoints.Count - 1
            If i = displayedPointPosition Then
                allPoints(i).IsDisplayedPoint = True
                displayedPointPosition += numberOfPoints
            End If
        Next

        '' Set DisplayedValuePointPositions
        Dim displayedValuePoints As ArrayList = GetDisplayedValuesArray(DisplayedPointValues, NumberOfDisplayedPoints, numberOfPoints)
        ' The returned values are indexes into allPoints, already multiplied by numberOfPoints, so
        ' each label lands on a tick.
        Dim displayedPointPositionIndex As Integer
        For i = 0 To displayedValuePoints.Count - 1
            displayedPointPositionIndex = CInt(displayedValuePoints(i))
            allPoints(displayedPointPositionIndex).IsDisplayedPointLabel = True
        Next
        '' Get non-displayed points list.
        Dim nonDisplayedPointIndexes As New ArrayList
        ' Unlabelled ticks stay in this list, so a tick without a label can still be chosen as an
        ' answer point.
        For i = 0 To allPoints.Count - 1
            If allPoints(i).IsDisplayedPointLabel = False Then
                nonDisplayedPointIndexes.Add(i)
            End If
        Next
        '' Create an array with random index values.
        Dim indexRandomOrder As ArrayList = Utilities.GetRandomIndexArray(nonDisplayedPointIndexes.Count, nonDisplayedPointIndexes.Count)
        '' Set giveawayStepValue
        Dim giveawayStepValue As Decimal = NumberOfDisplayedPoints * 0.05
        Dim nonDisplayedIndex As Integer
        Dim pointIndex As Integer
        Dim answerPoint As NumberLinePoint
        Dim answerPointCount As Integer
        Dim isTooClose As Boolean
        Dim setsOfAnswerPoints As New TCollection(Of NumberLinePoint)
        ' giveawayStepValue is 0.05 per tick, e.g. 0.15 for 3 ticks. Candidates are visited in
        ' random order, and a candidate is rejected if its value lies strictly within that
        ' distance of an answer already chosen. With tenths, neighbours 0.1 apart are rejected but
        ' points 0.2 apart are allowed.
        For i = 0 To indexRandomOrder.Count - 1
            nonDisplayedIndex = CInt(indexRandomOrder(i))
            pointIndex = CInt(nonDisplayedPointIndexes(nonDisplayedIndex))
            answerPoint = allPoints(pointIndex)
            '' Skip if answer point is within giveaway step of other answer points.
            isTooClose = False
            For j = 0 To setsOfAnswerPoints.Count - 1
                ' Comparisons use values rather than positions, so the spacing rule does not
                ' depend on DecimalPlace.
                If answerPoint.Value > (setsOfAnswerPoints(j).Value - giveawayStepValue) AndAlso answerPoint.Value < (setsOfAnswerPoints(j).Value + giveawayStepValue) Then
                    isTooClose = True
                    Exit For
                End If
            Next
            '' If all set points are out of bounds of answer point then add answer point to set of answer points.
            If isTooClose = False Then
                answerPoint.IsAnswerPoint = True
                answerPointCount += 1
                setsOfAnswerPoints.Add(CType(answerPoint.Clone, NumberLinePoint))
                '' If we have the number of answer points then exit loop.
                If answerPointCount = NumberOfPlacementPoints Then
                    Exit For
                End If
            End If
        Next
        ' Clones are stored so later changes to Points do not change the saved flags.
        SetPoints.Clear()
        For i = 0 To allPoints.Count - 1
            If allPoints(i).IsAnswerPoint OrElse allPoints(i).IsDisplayedPoint OrElse allPoints(i).IsDisplayedPointLabel Then
                SetPoints.Add(CType(allPoints(i).Clone, NumberLinePoint))
            End If
        Next

        '' Create Answer Values Array
        Dim pointValues As New ArrayList
        ' G29 drops trailing zeros, so 1.50 becomes "1.5"; the decimal separator follows the
        ' current culture.
        Dim pointString As String = String.Empty
        Dim placementPointString As String = String.Empty
        Dim orderedPlacementPointString As String = String.Empty
        For i = 0 To allPoints.Count - 1
            If allPoints(i).IsAnswerPoint Then
                pointString = allPoints(i).Value.ToString("G29", System.Globalization.CultureInfo.CurrentCulture)
                orderedPlacementPointString &= pointString & " "
                pointValues.Add(pointString)
            End If
        Next
        '' Create a randomized list of placementPoints
        Dim pointStringRandomIndexes As ArrayList = Utilities.GetRandomIndexArray(pointValues.Count, pointValues.Count)
        ' A second random ordering shuffles the answers so PlacementPoints does not reveal their
        ' order along the line.
        For i = 0 To pointStringRandomIndexes.Count - 1
            placementPointString &= CStr(pointValues(CInt(pointStringRandomIndexes(i))))
            If i < pointStringRandomIndexes.Count - 1 Then
                placementPointString &= "     "
            End If
        Next
        ' Replaces the Points reference rather than filling the existing collection, so a clone
        ' that shares the old Points keeps the old list.
        Points = allPoints
        PlacementPoints = placementPointString
        OrderedPlacementPoints = orderedPlacementPointString
    End Sub
    ''' <summary>
    ''' Rebuilds the same grid as CreatePoints from StartPoint, DecimalPlace and
    ''' NumberOfDisplayedPoints, so these must already be read. Flags are then copied only to points
    ''' whose Position matches a saved point; all other points keep their default flags. Nothing
    ''' random runs here, and PlacementPoints is left as read.
    ''' </summary>
    Public Sub CreatePointsAfterOpen()
        Dim tenthIncrement As Decimal = 0.1 ^ DecimalPlace
        Dim numberOfPoints As Integer
        Select Case DecimalPlace
            Case 1
                numberOfPoints = 10
            Case 2
                numberOfPoints = 100
            Case 3
                numberOfPoints = 1000
        End Select

        Dim numberOfNumberLinePoints As Integer = (NumberOfDisplayedPoints - 1) * numberOfPoints
        Dim allPoints = New TCollection(Of NumberLinePoint)
        Dim aPoint As NumberLinePoint = Nothing
        Dim nextValue As Decimal = StartPoint
        Dim nextPosition As Integer
        For i = 0 To numberOfNumberLinePoints
            aPoint = New NumberLinePoint
            aPoint.Value = nextValue
            aPoint.Position = nextPosition
            allPoints.Add(aPoint)
            nextValue += tenthIncrement
            nextPosition += 1
        Next
        '' Copy setPointNumberLinePoint properties to allPoints
        For i = 0 To SetPoints.Count - 1
            For j = 0 To allPoints.Count - 1
                If allPoints(j).Position = SetPoints(i).Position Then
                    allPoints(j).IsAnswerPoint = SetPoints(i).IsAnswerPoint
                    allPoints(j).IsDisplayedPoint = SetPoints(i).IsDisplayedPoint
                    allPoints(j).IsDisplayedPointLabel = SetPoints(i).IsDisplayedPointLabel
                    Exit For
                End If
            Next
        Next
        Points = allPoints
    End Sub
    ''' <summary>
    ''' Returns allPoints indexes for labelled ticks. Each index is a tick number times
    ''' displayedPointIncrement, e.g. tick 2 with increment 10 gives index 20. The ticks come from
    ''' Utilities.GetRandomIndexArray. Any enumeration value not handled here returns an empty list,
    ''' so no labels are set.
    ''' </summary>
    Private Function GetDisplayedValuesArray(displayedValues As DisplayedValuesEnumeration, numberOfDisplayedPoints As Integer, displayedPointIncrement As Decimal) As ArrayList
        Dim returnArray As New ArrayList
        Dim displayIndexes As ArrayList = Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)
        Select Case displayedValues
            ' First and last ticks only, e.g. indexes 0 and 20 for 3 ticks in tenths.
            Case DisplayedValuesEnumeration.FirstLast
                returnArray.Add(0)
                returnArray.Add(CDec(numberOfDisplayedPoints - 1) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random2
                ' Reads the first two random entries with no count check, so Random2 and above
                ' need at least two ticks; Random3 and Random4 add further ticks only when enough
                ' exist.
                returnArray.Add(CDec(CInt(displayIndexes(0))) * displayedPointIncrement)
                returnArray.Add(CDec(CInt(displayIndexes(1))) * displayedPointIncrement)
            Case DisplayedValuesEnumeration.Random3
                returnArray.Add(CDec(CInt(displayIndexes(0))) * displayedPointIncrement)
                returnArray.Add(CDec(CInt(displayIndexes(1))) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then
                    returnArray.Add(CDec(CInt(displayIndexes(2))) * displayedPointIncrement)
                End If
            Case DisplayedValuesEnumeration.Random4
                returnArray.Add(CDec(CInt(displayIndexes(0))) * displayedPointIncrement)
                returnArray.Add(CDec(CInt(displayIndexes(1))) * displayedPointIncrement)
                If numberOfDisplayedPoints > 2 Then
                    returnArray.Add(CDec(CInt(displayIndexes(2))) * displayedPointIncrement)
                End If
                If numberOfDisplayedPoints > 3 Then
                    returnArray.Add(CDec(CInt(displayIndexes(3))) * displayedPointIncrement)
                End If
        End Select
        Return returnArray
    End Function
    ''' <summary>
    ''' Does nothing when writer is Nothing and returns the same writer either way. Points and
    ''' OrderedPlacementPoints are not written, because Points is rebuilt from these attributes and
    ''' SetPoints.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numberOfDisplayedPoints", CStr(NumberOfDisplayedPoints))
            writer.WriteAttributeString("numberOfPlacementPoints", CStr(NumberOfPlacementPoints))
            writer.WriteAttributeString("startPoint", CStr(StartPoint))
            writer.WriteAttributeString("displayedPointValues", CStr(CInt(DisplayedPointValues)))
            writer.WriteAttributeString("placementPoints", PlacementPoints)
            writer.WriteAttributeString("decimalPlace", CStr(DecimalPlace))
            SetPoints.WriteXml(writer, "SetPoints")
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Expects Current to be on the valueSet element. Attribute names are matched
    ''' case-insensitively, and unknown attributes are skipped. Each attribute is handled the same
    ''' way, whether it is the first or one reached by MoveToNextAttribute.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As Xml.XPath.XPathNodeIterator)
        If myIterator IsNot Nothing Then
            myIterator.Current.MoveToFirstAttribute()
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case "numberOfDisplayedPoints".ToLowerInvariant
                    NumberOfDisplayedPoints = CInt(myIterator.Current.Value)
                Case "numberOfPlacementPoints".ToLowerInvariant
                    NumberOfPlacementPoints = CInt(myIterator.Current.Value)
                Case "startPoint".ToLowerInvariant
                    StartPoint = CInt(myIterator.Current.Value)
                Case "displayedPointValues".ToLowerInvariant
                    DisplayedPointValues = CType(CInt(myIterator.Current.Value), DisplayedValuesEnumeration)
                Case "placementPoints".ToLowerInvariant
                    PlacementPoints = myIterator.Current.Value
                Case "decimalPlace".ToLowerInvariant
                    DecimalPlace = CInt(myIterator.Current.Value)

            End Select

            While myIterator.Current.MoveToNextAttribute
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "numberOfDisplayedPoints".ToLowerInvariant
                        NumberOfDisplayedPoints = CInt(myIterator.Current.Value)
                    Case "numberOfPlacementPoints".ToLowerInvariant
                        NumberOfPlacementPoints = CInt(myIterator.Current.Value)
                    Case "startPoint".ToLowerInvariant
                        StartPoint = CInt(myIterator.Current.Value)
                    Case "displayedPointValues".ToLowerInvariant
                        DisplayedPointValues = CType(CInt(myIterator.Current.Value), DisplayedValuesEnumeration)
                    Case "placementPoints".ToLowerInvariant
                        PlacementPoints = myIterator.Current.Value
                    Case "decimalPlace".ToLowerInvariant
                        DecimalPlace = CInt(myIterator.Current.Value)
                End Select
            End While
            ' Returns from the attribute axis to the element so SetPoints.ReadXml can look for its
            ' child element.
            myIterator.Current.MoveToParent()
            SetPoints.ReadXml(myIterator, "SetPoints", "NumberLines.NumberLinePoint")
        End If
    End Sub
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone is shallow, so the copy shares the Points collection with this instance;
        ' SetPoints gets its own copies of the points.
        Dim returnValue As NumberLinesDecimalsValueSet = CType(MemberwiseClone(), NumberLinesDecimalsValueSet)
        ' MoveToNextAttribute left the copy pointing at this instance's SetPoints, so adding
        ' clones without a new collection would duplicate entries in the original.
        returnValue.SetPoints = New TCollection(Of NumberLinePoint)
        For i = 0 To SetPoints.Count - 1
            returnValue.SetPoints.Add(CType(SetPoints(i).Clone, NumberLinePoint))
        Next
        Return returnValue
    End Function
End Class
End Namespace
