Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath.Utilities
Imports System.Math
Imports System.Collections.Generic

Namespace NumberLines

    ''' <summary>
    ''' Holds the settings for one fraction number line and the points built from them. Points is
    ''' derived from the settings; SetPoints and PlacementPointIndexes are what is saved.
    ''' </summary>
    Public Class NumberLinesFractionsValueSet
        Implements ICloneable
        Private _denominator As Integer
        ''' <summary>
        ''' The number of displayed points on the number line.
        ''' </summary>
        ''' <remarks>There are NumberOfPlacementPoints + NumberOfDisplayedPoints on the
        ''' number line.  A number line with denominator of 2, containing numbers 0 through
        ''' 2, has 3 displayed points; thus NumberOfDisplayedPoints = 3.</remarks>
        Private _numberOfDisplayedPoints As Integer
        ''' <summary>
        ''' The number of placement points (answer points) on the number line.
        ''' </summary>
        ''' <remarks>The answer to this exercise is obtained by placing the NumberOfPlacementPoints onto
        ''' the number line in proper position.  The number of placement points on the number line may vary
        ''' in each page of exercises.</remarks>
        Private _numberOfPlacementPoints As Integer
        ''' <summary>
        ''' The whole-number value of the first point. Later points count up from it by 1 /
        ''' Denominator.
        ''' </summary>
        Private _startPoint As Integer

        ''' <summary>
        ''' The way that displayed point labels are displayed (FirstLast, Random2, Random3, Random4).
        ''' </summary>
        ''' <remarks>FirstLast = the first and last points on the number line are displayed.  Random2, Random3, or
        ''' Random4 means 2 (3, or 4) randomy generated points on the number line are displayed.</remarks>
        Private _displayedPointValues As DisplayedValuesEnumeration

        ''' <summary>
        ''' A collection of NumberLinePoints containing all points on the number line.
        ''' </summary>
        ''' <remarks>Each item in the collection represents one point on the number line.</remarks>
        Private _points As TCollection(Of NumberLinePoint) = New TCollection(Of NumberLinePoint)

        ''' <summary>
        ''' A collection of NumberLinePoints containing only the displayed points (those displayed
        ''' with their value, and those displayed with a dot only).
        ''' </summary>
        ''' <remarks>Each item in the collection represents one point on the number line.</remarks>
        Private _setPoints As TCollection(Of NumberLinePoint) = New TCollection(Of NumberLinePoint)

        ''' <summary>
        ''' A string listing the (0-based) indexes of the placement points in the Points collection.
        ''' So if the Points collection contains 3 answer points (those with IsAnswerPoint = True)
        ''' located at Points(2), Points(5), and Points(9), this string is "2|5|9".
        ''' </summary>
        ''' <remarks>Contains placement point indexes in random order.</remarks>
        Private _placementPointIndexes As String = String.Empty

        Public Property Denominator() As Integer
            Get
                Return _denominator
            End Get
            Set(ByVal value As Integer)
                _denominator = value
            End Set
        End Property

        Public Property NumberOfDisplayedPoints() As Integer
            Get
                Return _numberOfDisplayedPoints
            End Get
            Set(ByVal value As Integer)
                _numberOfDisplayedPoints = value
            End Set
        End Property

        Public Property NumberOfPlacementPoints() As Integer
            Get
                Return _numberOfPlacementPoints
            End Get
            Set(ByVal value As Integer)
                _numberOfPlacementPoints = value
            End Set
        End Property

        Public Property StartPoint() As Integer
            Get
                Return _startPoint
            End Get
            Set(ByVal value As Integer)
                _startPoint = value
            End Set
        End Property

        Public Property DisplayedPointValues() As DisplayedValuesEnumeration
            Get
                Return _displayedPointValues
            End Get
            Set(ByVal value As DisplayedValuesEnumeration)
                _displayedPointValues = value
            End Set
        End Property

        Public Property Points() As TCollection(Of NumberLinePoint)
            Get
                Return _points
            End Get
            Set(ByVal value As TCollection(Of NumberLinePoint))
                _points = value
            End Set
        End Property

        Public Property SetPoints() As TCollection(Of NumberLinePoint)
            Get
                Return _setPoints
            End Get
            Set(ByVal value As TCollection(Of NumberLinePoint))
                _setPoints = value
            End Set
        End Property

        Public Property PlacementPointIndexes() As String
            Get
                Return _placementPointIndexes
            End Get
            Set(ByVal value As String)
                _placementPointIndexes = value
            End Set
        End Property


        ''' <summary>
        ''' Create all points (both displayed points and placement points) on the number line.
        ''' </summary>
        Public Sub CreatePoints()
            'Create all points (both displayed points and placement points) on the number line.

            'Determine increment in number line value between number line points.
            Dim displayedPointIncrement As Decimal
            ' Denominator 3 keeps 9 places so that three steps of 0.333333333 add up to
            ' 0.999999999, which rounds to 1.000 at three places. At 3 places, three steps would
            ' give 0.999. Other denominators use 3 places. For example, 1/4 is exactly 0.25, but
            ' 1/6 becomes 0.167, so six steps reach 1.002.
            If Denominator = 3 Then
                ' 1 / Denominator is Double division. A Denominator of 0 gives Infinity, and New
                ' Decimal then throws OverflowException.
                displayedPointIncrement = CDec(Decimal.Round(New Decimal(1 / Denominator), 9)) 'Truncate a repeating decimal.
            Else
                displayedPointIncrement = CDec(Decimal.Round(New Decimal(1 / Denominator), 3)) 'Truncate a repeating decimal.
            End If


            Dim denom As Decimal = CDec(Me.Denominator)
            ' The loop below runs 0 To numberOfTotalPoints inclusive, so there is one more point
            ' than this count. For example, denominator 2 with 3 displayed points gives 4, which
            ' is 5 points: 0, 0.5, 1, 1.5, 2 when StartPoint is 0.
            Dim numberOfTotalPoints As Integer = (Me.NumberOfDisplayedPoints - 1) * Me.Denominator

            'Create array of virtual points on the number line, with no values displayed.
            Dim numberLinePoints As TCollection(Of NumberLinePoint) = New TCollection(Of NumberLinePoint)
            Dim numberLinePoint As NumberLinePoint = Nothing
            Dim currentValue As Decimal = CDec(Me.StartPoint)
            Dim position As Integer
            For i As Integer = 0 To numberOfTotalPoints
                numberLinePoint = New NumberLinePoint
                numberLinePoint.Value = CDec(Me.StartPoint) + CDec(i) / denom
                numberLinePoint.Value = Decimal.Round(numberLinePoint.Value, 3) 'Truncate a repeating decimal.

                ' Position starts at 0 and rises by one per point, so it always equals the point's
                ' index in Points. CreatePointsAfterOpen relies on this to match saved SetPoints
                ' back to Points.
                numberLinePoint.Position = position
                numberLinePoints.Add(numberLinePoint)

                position += 1
                currentValue = currentValue + displayedPointIncrement
            Next

            'Turn on IsDisplayedPoint flag in the other set of points at designated "displayed" locations on the number line.
            Dim displayedLocationValue As Decimal
            For i As Integer = 0 To numberLinePoints.Count - 1
                ' displayedLocationValue starts at 0, so index 0 is always marked, then every
                ' Denominator-th index after it. For example, denominator 4 marks indexes 0, 4 and
                ' 8, which are the whole numbers.
                If CDec(i) = displayedLocationValue Then
                    numberLinePoints(i).IsDisplayedPoint = True
                    ' Each value is computed from its index, so whole-number points are already
                    ' exact. Rounding to whole places only drops the trailing decimal zeros.
                    numberLinePoints(i).Value = Decimal.Round(numberLinePoints(i).Value, 0) 'Truncate accumulated error
                    displayedLocationValue = displayedLocationValue + denom
                End If
            Next

            'Get a list of point indexes to the points to be displayed with whole number values.
            Dim displayedPointIndexes As ArrayList = GetDisplayedValuesArray(Me.DisplayedPointValues, Me.NumberOfDisplayedPoints, denom)

            Dim index As Integer
            Dim answerPointCount As Integer
            'Turn on IsDisplayedPointLabel on points to be displayed with whole number values.
            For i As Integer = 0 To displayedPointIndexes.Count - 1
                index = CInt(displayedPointIndexes(i))
                numberLinePoints(index).IsDisplayedPointLabel = True
            Next

            ' Every point without a label is a candidate, including whole-number points that show
            ' only a dot. Any of these can become an answer point.
            Dim placementPointIndexes As ArrayList = New ArrayList
            For i As Integer = 0 To numberLinePoints.Count - 1
                If Not numberLinePoints(i).IsDisplayedPointLabel Then
                    placementPointIndexes.Add(i)
                End If
            Next

            'Reorder these "placement point" indexes randomly.
            placementPointIndexes = RandomizeIntegerArray(placementPointIndexes, Me.NumberOfPlacementPoints)

            'Turn on IsAnswerPoint flag at these points.
            For i As Integer = 0 To placementPointIndexes.Count - 1
                'Get the index of the next point to be chosen as a "placement point".
                index = CInt(placementPointIndexes(i))
                numberLinePoint = numberLinePoints(index)
                numberLinePoint.IsAnswerPoint = True
                answerPointCount += 1
                ' Marking stops once NumberOfPlacementPoints answers are set. If there are fewer
                ' candidates, fewer answer points are marked.
                If answerPointCount = Me.NumberOfPlacementPoints Then
                    Exit For
                End If
            Next

            'Clear the SetPoints collection.
            Me.SetPoints.Clear()
            'These are points that are either the answers to the points on the number line, OR points that are
            'displayed with their values.
            For i As Integer = 0 To numberLinePoints.Count - 1
                numberLinePoint = numberLinePoints(i)
                If numberLinePoint.IsAnswerPoint OrElse numberLinePoint.IsDisplayedPoint OrElse
                numberLinePoint.IsDisplayedPointLabel Then
                    ' Clones are stored, so later changes to Points do not alter SetPoints.
                    ' NumberLinePoint holds only value fields, so a memberwise copy is complete.
                    Me.SetPoints.Add(CType(numberLinePoint.Clone, NumberLinePoint))
                End If
            Next

            'Get placement point indexes as a string.
            'Get a valid index to all answer points.
            Dim answerPointIndexes As ArrayList = New ArrayList
            Dim placementPointIndexesString As String = String.Empty
            For i As Integer = 0 To numberLinePoints.Count - 1
                If numberLinePoints(i).IsAnswerPoint Then
                    answerPointIndexes.Add(i)
                End If
            Next

            Dim answerIndexString As String = String.Empty
            ' Answer indexes are gathered in ascending order and then reordered here. The joined
            ' string has no trailing separator, for example "9|2|5". It is empty when there are no
            ' answer points.
            Dim answerPointIndexesIndexes As ArrayList = GetRandomIndexArray(answerPointIndexes.Count, answerPointIndexes.Count)
            For i As Integer = 0 To answerPointIndexesIndexes.Count - 1
                answerIndexString &= CStr(answerPointIndexes(CInt(answerPointIndexesIndexes(i))))
                If i < answerPointIndexesIndexes.Count - 1 Then
                    answerIndexString &= "|"
                End If
            Next
            ' Points and PlacementPointIndexes are replaced together only at the end. Any caller
            ' holding the old Points collection keeps the old points.
            Me.Points = numberLinePoints
            Me.PlacementPointIndexes = answerIndexString
        End Sub


        ''' <summary>
        ''' Rebuilds Points after ReadXml. It needs Denominator, NumberOfDisplayedPoints, StartPoint
        ''' and SetPoints to be loaded first. Values are recomputed from those settings, and only
        ''' the three flags are taken from SetPoints. PlacementPointIndexes is left as it was read.
        ''' </summary>
        Public Sub CreatePointsAfterOpen()
            'Create all points (both displayed points and placement points) on the number line.

            'Determine increment in number line value between number line points.
            Dim displayedPointIncrement As Decimal
            If Denominator = 3 Then
                displayedPointIncrement = CDec(Decimal.Round(New Decimal(1 / Denominator), 9)) 'Truncate a repeating decimal.
            Else
                displayedPointIncrement = CDec(Decimal.Round(New Decimal(1 / Denominator), 3)) 'Truncate a repeating decimal.
            End If


            Dim denom As Decimal = CDec(Me.Denominator)
            Dim numberOfTotalPoints As Integer = (Me.NumberOfDisplayedPoints - 1) * Me.Denominator

            'Create array of virtual points on the number line, with no values displayed.
            Dim numberLinePoints As TCollection(Of NumberLinePoint) = New TCollection(Of NumberLinePoint)
            Dim numberLinePoint As NumberLinePoint = Nothing
            Dim currentValue As Decimal = CDec(Me.StartPoint)
            Dim position As Integer
            For i As Integer = 0 To numberOfTotalPoints
                numberLinePoint = New NumberLinePoint
                numberLinePoint.Value = CDec(Me.StartPoint) + CDec(i) / denom
                numberLinePoint.Value = Decimal.Round(numberLinePoint.Value, 3) 'Truncate a repeating decimal.

                numberLinePoint.Position = position
                numberLinePoints.Add(numberLinePoint)

                position += 1
                currentValue = currentValue + displayedPointIncrement
            Next

            'Fill in the changed numberLinePoints from the setPoints collection.
            'Turn on only the "changed" properties.
            'Use the point's Position as the index, to locate points in each collection.
            For setPointIndex As Integer = 0 To SetPoints.Count - 1
                'Find matching index in numberLinePoints collection.
                For numberLinePointIndex As Integer = 0 To numberLinePoints.Count - 1
                    ' Matching is by Position, not by collection order. A point with no saved
                    ' match keeps all flags False. A saved Position beyond the rebuilt range is
                    ' ignored.
                    If numberLinePoints(numberLinePointIndex).Position = SetPoints(setPointIndex).Position Then
                        numberLinePoints(numberLinePointIndex).IsAnswerPoint = SetPoints(setPointIndex).IsAnswerPoint
                        numberLinePoints(numberLinePointIndex).IsDisplayedPoint = SetPoints(setPointIndex).IsDisplayedPoint
                        numberLinePoints(numberLinePointIndex).IsDisplayedPointLabel = SetPoints(setPointIndex).IsDisplayedPointLabel
                        Exit For
                    End If
                Next
            Next

            'Set Points collection to this collection.
            Me.Points = numberLinePoints
        End Sub

        ''' <summary>
        ''' Returns indexes of whole-number points, not values. FirstLast adds 0 as an Integer while
        ''' the other items are Decimal, so callers convert each item with CInt. Random3 and Random4
        ''' return fewer indexes when there are not enough displayed points.
        ''' </summary>
        Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration, ByVal numberOfDisplayedPoints As Integer, _
        ByVal displayedPointIncrement As Decimal) As ArrayList
            Dim points As ArrayList = New ArrayList
            Dim randomIndexes As ArrayList = GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)
            Select Case displayedValues
                Case DisplayedValuesEnumeration.FirstLast
                    points.Add(0)
                    ' For example, 4 displayed points with denominator 3 gives (4 - 1) * 3 = 9,
                    ' which is the last index.
                    points.Add(CType(numberOfDisplayedPoints - 1, Decimal) * displayedPointIncrement)
                Case DisplayedValuesEnumeration.Random2
                    points.Add(CDec(CInt(randomIndexes(0))) * displayedPointIncrement)
                    points.Add(CDec(CInt(randomIndexes(1))) * displayedPointIncrement)
                Case DisplayedValuesEnumeration.Random3
                    points.Add(CDec(CInt(randomIndexes(0))) * displayedPointIncrement)
                    points.Add(CDec(CInt(randomIndexes(1))) * displayedPointIncrement)
                    If numberOfDisplayedPoints > 2 Then
                        points.Add(CDec(CInt(randomIndexes(2))) * displayedPointIncrement)
                    End If
                Case DisplayedValuesEnumeration.Random4
                    points.Add(CDec(CInt(randomIndexes(0))) * displayedPointIncrement)
                    points.Add(CDec(CInt(randomIndexes(1))) * displayedPointIncrement)
                    If numberOfDisplayedPoints > 2 Then
                        points.Add(CDec(CInt(randomIndexes(2))) * displayedPointIncrement)
                    End If
                    If numberOfDisplayedPoints > 3 Then
                        points.Add(CDec(CInt(randomIndexes(3))) * displayedPointIncrement)
                    End If
            End Select
            Return points
        End Function

        ''' <summary>
        ''' The values of integers in random order. Every value is kept, so count (the answers
        ''' wanted) only bounds how many the caller takes.
        ''' </summary>
        Private Shared Function RandomizeIntegerArray(ByVal integers As ArrayList, ByVal count As Integer) As ArrayList
            Dim randomized As New ArrayList
            For Each index As Integer In GetRandomIndexArray(integers.Count, integers.Count)
                randomized.Add(integers(index))
            Next
            Return randomized
        End Function

        ''' <summary>
        ''' Only the settings and SetPoints are saved, never Points. Points must be rebuilt with
        ''' CreatePointsAfterOpen after reading. DisplayedPointValues is written as its integer
        ''' value, so renumbering that enumeration changes the meaning of saved files.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("numberOfDisplayedPoints", CStr(Me.NumberOfDisplayedPoints))
                writer.WriteAttributeString("numberOfPlacementPoints", CStr(Me.NumberOfPlacementPoints))
                writer.WriteAttributeString("startPoint", CStr(Me.StartPoint))
                writer.WriteAttributeString("displayedPointValues", CStr(CInt(Me.DisplayedPointValues)))
                writer.WriteAttributeString("denominator", CStr(Me.Denominator))
                writer.WriteAttributeString("placementPointIndexes", PlacementPointIndexes)

                Me.SetPoints.WriteXml(writer, "SetPoints")
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
            If myIterator IsNot Nothing Then
                ' MoveToFirstAttribute already stands on the first attribute, so it is handled
                ' here before the loop advances with MoveToNextAttribute. Names are compared in
                ' lower case, so attribute case does not matter. Unknown attributes are skipped,
                ' and missing ones leave the current value unchanged. A non-numeric value makes
                ' CInt throw.
                myIterator.Current.MoveToFirstAttribute()
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "numberOfDisplayedPoints".ToLowerInvariant
                        Me.NumberOfDisplayedPoints = CInt(myIterator.Current.Value)
                    Case "numberOfPlacementPoints".ToLowerInvariant
                        Me.NumberOfPlacementPoints = CInt(myIterator.Current.Value)
                    Case "startPoint".ToLowerInvariant
                        Me.StartPoint = CInt(myIterator.Current.Value)
                    Case "displayedPointValues".ToLowerInvariant
                        Me.DisplayedPointValues = CType(CInt(myIterator.Current.Value), DisplayedValuesEnumeration)
                    Case "denominator".ToLowerInvariant
                        Me.Denominator = CInt(myIterator.Current.Value)
                    Case "placementPointIndexes".ToLowerInvariant
                        Me.PlacementPointIndexes = myIterator.Current.Value
                End Select

                While myIterator.Current.MoveToNextAttribute()
                    Select Case myIterator.Current.Name.ToLowerInvariant
                        Case "numberOfDisplayedPoints".ToLowerInvariant
                            Me.NumberOfDisplayedPoints = CInt(myIterator.Current.Value)
                        Case "numberOfPlacementPoints".ToLowerInvariant
                            Me.NumberOfPlacementPoints = CInt(myIterator.Current.Value)
                        Case "startPoint".ToLowerInvariant
                            Me.StartPoint = CInt(myIterator.Current.Value)
                        Case "displayedPointValues".ToLowerInvariant
                            Me.DisplayedPointValues = CType(CInt(myIterator.Current.Value), DisplayedValuesEnumeration)
                        Case "denominator".ToLowerInvariant
                            Me.Denominator = CInt(myIterator.Current.Value)
                        Case "placementPointIndexes".ToLowerInvariant
                            Me.PlacementPointIndexes = myIterator.Current.Value
                    End Select
                End While

                ' This returns from the attribute to the valueSet element so SetPoints is read
                ' from its children.
                myIterator.Current.MoveToParent()
                Me.SetPoints.ReadXml(myIterator, "SetPoints", "NumberLines.NumberLinePoint")
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone alone would leave both value sets referring to the same two
            ' collections. The next lines replace them with the collections' clones.
            Dim newVS As NumberLinesFractionsValueSet = CType(Me.MemberwiseClone, NumberLinesFractionsValueSet)
            newVS.Points = CType(Me.Points.Clone, TCollection(Of NumberLinePoint))
            newVS.SetPoints = CType(Me.SetPoints.Clone, TCollection(Of NumberLinePoint))
            Return newVS
        End Function
    End Class


    ''' <summary>
    ''' One point on the number line. Its three flags decide whether it is stored in SetPoints and
    ''' how it is shown.
    ''' </summary>
    Public Class NumberLinePoint
        Implements IWriteRead, ICloneable
        Private _position As Integer
        Private _value As Decimal

        ''' <summary>
        ''' The point is displayed on the number line.
        ''' </summary>
        Private _isDisplayedPoint As Boolean


        ''' <summary>
        ''' The point displayed shows it's value.
        ''' </summary>
        ''' <remarks>This happens when Me.DisplayedValuesEnumeration is FirstLast, or the point's
        ''' index reflects a randomly chosen displayed point when the DisplayedValuesEnumeration
        ''' is RandomX.</remarks>
        Private _isDisplayedPointLabel As Boolean

        ''' <summary>
        ''' Shows if the point on the number line is an answer point: Try to enter the correct value
        ''' in this position.
        ''' </summary>
        Private _isAnswerPoint As Boolean

        ''' <summary>
        ''' This equals the point's index in the full Points collection. It is the key used to
        ''' restore saved flags.
        ''' </summary>
        <Browsable(True)> _
        Public Property Position() As Integer
            Get
                Return _position
            End Get
            Set(ByVal value As Integer)
                _position = value
            End Set
        End Property

        <Browsable(True)> _
        Public Property Value() As Decimal
            Get
                Return _value
            End Get
            Set(ByVal value As Decimal)
                _value = value
            End Set
        End Property

        <Browsable(True)> _
        Public Property IsDisplayedPoint() As Boolean
            Get
                Return _isDisplayedPoint
            End Get
            Set(ByVal value As Boolean)
                _isDisplayedPoint = value
            End Set
        End Property

        <Browsable(True)> _
        Public Property IsDisplayedPointLabel() As Boolean
            Get
                Return _isDisplayedPointLabel
            End Get
            Set(ByVal value As Boolean)
                _isDisplayedPointLabel = value
            End Set
        End Property

        <Browsable(True)> _
        Public Property IsAnswerPoint() As Boolean
            Get
                Return _isAnswerPoint
            End Get
            Set(ByVal value As Boolean)
                _isAnswerPoint = value
            End Set
        End Property

        Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator IsNot Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me)
            End If
        End Sub

        Public Function WriteXml(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
            If myWriter IsNot Nothing Then
                myWriter = XmlUtilities.WriteProperties(myWriter, Me, "NumberLinePoint")
            End If
            Return myWriter
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Every field is a value type, so this copy shares nothing with the original.
            Return Me.MemberwiseClone
        End Function
    End Class
End Namespace
