Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace NumberLines
''' <summary>
''' One integer number line: every integer from StartPoint is a point, every
''' DisplayedPointIncrement-th point is a displayed (ticked) point, some of those show their value,
''' and NumberOfPlacementPoints of the unlabelled points are the answers to place.
''' </summary>
Public Class NumberLinesIntegersValueSet
    Implements ICloneable

    ''' <summary>
    ''' Together with DisplayedPointIncrement this sets the length of the line. For example, 5
    ''' displayed points at increment 3 give (5 - 1) * 3 + 1 = 13 points.
    ''' </summary>
    Public Property NumberOfDisplayedPoints As Integer
    Public Property NumberOfPlacementPoints As Integer
    Public Property DisplayedPointIncrement As Integer = 1
    Public Property StartPoint As Long
    ''' <summary>
    ''' FirstLast labels the two end points. Any other member labels as many random displayed points
    ''' as its numeric value plus one, capped at NumberOfDisplayedPoints.
    ''' </summary>
    Public Property DisplayedPointValues As DisplayedValuesEnumeration
    ''' <summary>
    ''' The whole line, rebuilt by CreatePoints or CreatePointsAfterOpen. It is not written by
    ''' WriteXml.
    ''' </summary>
    Public Property Points As New TCollection(Of NumberLinePoint)
    Public Property SetPoints As New TCollection(Of NumberLinePoint)
    ''' <summary>
    ''' The answer values, joined by five spaces.
    ''' </summary>
    Public Property PlacementPoints As String = String.Empty

    ''' <summary>
    ''' All points of the line, in order, without flags: (NumberOfDisplayedPoints - 1) *
    ''' DisplayedPointIncrement + 1 of them.
    ''' </summary>
    Private Function CreateAllPoints() As TCollection(Of NumberLinePoint)
        Dim allPoints As New TCollection(Of NumberLinePoint)
        For i As Integer = 0 To (NumberOfDisplayedPoints - 1) * DisplayedPointIncrement
            ' Position equals the index in the collection. CreatePointsAfterOpen relies on this
            ' when it matches saved points back by Position.
            allPoints.Add(New NumberLinePoint With {.Value = StartPoint + i, .Position = i})
        Next
        Return allPoints
    End Function

    Public Sub CreatePoints()
        Dim allPoints As TCollection(Of NumberLinePoint) = CreateAllPoints()
        ' The loop starts at 0 and the point count minus one is a multiple of the increment, so
        ' both ends are displayed. With 13 points at increment 3, points 0, 3, 6, 9 and 12 are
        ' ticked.
        For i As Integer = 0 To allPoints.Count - 1 Step DisplayedPointIncrement
            allPoints(i).IsDisplayedPoint = True
        Next

        'Displayed points that show their value.
        Dim displayIndexes As ArrayList = Utilities.GetRandomIndexArray(NumberOfDisplayedPoints, NumberOfDisplayedPoints)
        Dim labelCount As Integer
        Select Case DisplayedPointValues
            Case DisplayedValuesEnumeration.FirstLast
                allPoints(0).IsDisplayedPointLabel = True
                allPoints(allPoints.Count - 1).IsDisplayedPointLabel = True
            Case Else
                ' A member whose value is 2 gives 3 labels, or fewer if the line has fewer
                ' displayed points.
                labelCount = Math.Min(NumberOfDisplayedPoints, CInt(DisplayedPointValues) + 1)
                For i As Integer = 0 To labelCount - 1
                    ' The entry is read as the ordinal of a displayed point, and multiplying by
                    ' the increment turns it into a point index. Ordinal 2 at increment 3 is point
                    ' 6.
                    allPoints(CInt(displayIndexes(i)) * DisplayedPointIncrement).IsDisplayedPointLabel = True
                Next
        End Select

        'Answer points: unlabelled points in random order, kept apart by the giveaway step (5% of
        'the line per displayed point, as on the decimal lines).
        Dim candidates As New ArrayList
        ' Indexes into allPoints are collected, not the points themselves. Undisplayed points
        ' between ticks are candidates too.
        For i As Integer = 0 To allPoints.Count - 1
            If Not allPoints(i).IsDisplayedPointLabel Then candidates.Add(i)
        Next
        Dim randomOrder As ArrayList = Utilities.GetRandomIndexArray(candidates.Count, candidates.Count)
        ' With 10 displayed points at increment 2 the step is 1.0, so any two distinct values
        ' qualify. With 20 at increment 5 it is 5, so answers must differ by at least 5.
        Dim giveawayStep As Decimal = NumberOfDisplayedPoints * 0.05D * DisplayedPointIncrement
        Dim answers As New List(Of NumberLinePoint)
        For i As Integer = 0 To randomOrder.Count - 1
            ' The search can also end with fewer answers than asked for, if the candidates run out
            ' or too many are too close.
            If answers.Count = NumberOfPlacementPoints Then Exit For
            Dim candidate As NumberLinePoint = allPoints(CInt(candidates(CInt(randomOrder(i)))))
            Dim isTooClose As Boolean = False
            For Each answer As NumberLinePoint In answers
                If Math.Abs(candidate.Value - answer.Value) < giveawayStep Then
                    isTooClose = True
                    Exit For
                End If
            Next
            If Not isTooClose Then
                ' The candidate is the object held in allPoints, so the flag is set on the line
                ' itself.
                candidate.IsAnswerPoint = True
                answers.Add(candidate)
            End If
        Next

        'Only flagged points are saved; CreatePointsAfterOpen rebuilds the others.
        SetPoints.Clear()
        For Each point As NumberLinePoint In allPoints
            If point.IsAnswerPoint OrElse point.IsDisplayedPoint OrElse point.IsDisplayedPointLabel Then
                ' Clones keep SetPoints apart from the objects in Points.
                SetPoints.Add(CType(point.Clone, NumberLinePoint))
            End If
        Next

        'The values to place, in random order, five spaces apart.
        Dim values As New List(Of String)
        Dim answerOrder As ArrayList = Utilities.GetRandomIndexArray(answers.Count, answers.Count)
        For i As Integer = 0 To answerOrder.Count - 1
            ' "n0" in the current culture adds group separators and drops decimals: 1234 gives
            ' "1,234" in en-US.
            values.Add(answers(CInt(answerOrder(i))).Value.ToString("n0", CultureInfo.CurrentCulture))
        Next
        PlacementPoints = String.Join("     ", values)
        ' Points is replaced only after every flag and the saved set are complete.
        Points = allPoints
    End Sub

    ''' <summary>
    ''' Rebuilds Points from the settings and the saved SetPoints, matched by Position.
    ''' </summary>
    Public Sub CreatePointsAfterOpen()
        Dim allPoints As TCollection(Of NumberLinePoint) = CreateAllPoints()
        For Each setPoint As NumberLinePoint In SetPoints
            ' Saved points outside the rebuilt line are skipped. This happens when the settings
            ' give fewer points than the saved positions reach.
            If setPoint.Position >= 0 AndAlso setPoint.Position < allPoints.Count Then
                allPoints(setPoint.Position).IsAnswerPoint = setPoint.IsAnswerPoint
                allPoints(setPoint.Position).IsDisplayedPoint = setPoint.IsDisplayedPoint
                allPoints(setPoint.Position).IsDisplayedPointLabel = setPoint.IsDisplayedPointLabel
            End If
        Next
        Points = allPoints
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numberOfDisplayedPoints", CStr(NumberOfDisplayedPoints))
            writer.WriteAttributeString("numberOfPlacementPoints", CStr(NumberOfPlacementPoints))
            writer.WriteAttributeString("displayedPointIncrement", CStr(DisplayedPointIncrement))
            ' The invariant culture here matches the Long.Parse in ReadXml, so the value reads
            ' back the same in any culture.
            writer.WriteAttributeString("startPoint", StartPoint.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("displayedPointValues", CStr(CInt(DisplayedPointValues)))
            writer.WriteAttributeString("placementPoints", PlacementPoints)
            ' Only the flagged points are stored. Points comes back through CreatePointsAfterOpen.
            SetPoints.WriteXml(writer, "SetPoints")
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator's current node is the valueSet element.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As Xml.XPath.XPathNodeIterator)
        If myIterator Is Nothing Then Exit Sub
        ' Only the settings and SetPoints are read. Points stays as it was until
        ' CreatePointsAfterOpen is called.
        Dim node As Xml.XPath.XPathNavigator = myIterator.Current
        NumberOfDisplayedPoints = CInt(node.GetAttribute("numberOfDisplayedPoints", String.Empty))
        NumberOfPlacementPoints = CInt(node.GetAttribute("numberOfPlacementPoints", String.Empty))
        DisplayedPointIncrement = CInt(node.GetAttribute("displayedPointIncrement", String.Empty))
        StartPoint = Long.Parse(node.GetAttribute("startPoint", String.Empty), CultureInfo.InvariantCulture)
        DisplayedPointValues = CType(CInt(node.GetAttribute("displayedPointValues", String.Empty)), DisplayedValuesEnumeration)
        PlacementPoints = node.GetAttribute("placementPoints", String.Empty)
        SetPoints.ReadXml(myIterator, "SetPoints", "NumberLines.NumberLinePoint")
    End Sub

    ''' <summary>
    ''' The copy gets its own point collections.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim returnValue As NumberLinesIntegersValueSet = CType(MemberwiseClone(), NumberLinesIntegersValueSet)
        ' Both collections are replaced, so adding or removing points on the copy leaves the
        ' original's collections unchanged.
        returnValue.Points = CType(Points.Clone, TCollection(Of NumberLinePoint))
        returnValue.SetPoints = CType(SetPoints.Clone, TCollection(Of NumberLinePoint))
        Return returnValue
    End Function

End Class
End Namespace
