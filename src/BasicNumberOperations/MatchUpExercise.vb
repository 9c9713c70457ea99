' Builds and lays out a matching exercise: each OperationValues entry in a MatchUpValueSet yields
' one MatchQuestion and one MatchAnswer. Questions are stacked down the left side of a bordered
' box, and answers sit in a right-hand column, each level with the question chosen by its
' MatchIndex. In key mode, lines join question i to answer i. Callers create the structure,
' refresh the format, calculate dimensions, and then set left and top, because placement reads the
' widths, heights and spacing those earlier calls store. MatchUpValueSet holds the shared values,
' assigns the scrambled match letters and indexes, and reads and writes the values as XML.
Imports System.Drawing.Drawing2D
Imports System.Xml.XPath

Namespace BasicNumberOperations

    Public Class MatchUpExercise
        Inherits Items.Exercise


#Region "Members"
        ''' <summary>
        ''' Replaced by the constructor argument; both item lists are built from this set's
        ''' collection, so they stay the same length and share index order.
        ''' </summary>
        Private m_valueSet As New MatchUpValueSet

#Region "Structural Members"
        Private m_matchQuestions As New MyCollections.TCollection(Of MatchQuestion)
        Private m_matchAnswers As New MyCollections.TCollection(Of MatchAnswer)
#End Region

#Region "Format Members"
        Private m_matchUpWidth As Integer
        Private m_matchingOptions As MatchingEnumeration
        ''' <summary>
        ''' Outline of the exercise's bounding box, in unzoomed layout units; Draw scales and
        ''' offsets it.
        ''' </summary>
        Private m_border As Rectangle
        ''' <summary>
        ''' Inset of the items from the border on the top, the left and the right; also added twice
        ''' to the border height.
        ''' </summary>
        Private m_padding As Integer = 4
        ''' <summary>
        ''' Vertical gap after each question; RefreshStructureFormat overwrites this default.
        ''' </summary>
        Private m_matchItemSpacing As Integer = 8
#End Region

#End Region

#Region "Methods"

#Region "Constructors"
        Public Sub New(ByVal valueSet As MatchUpValueSet)
            m_valueSet = valueSet
        End Sub
#End Region

#Region "Base Override"
        ''' <summary>
        ''' Clears and rebuilds both lists, so repeated calls never duplicate items; question i and
        ''' answer i come from the same OperationValues.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            Dim matchQuestion As MatchQuestion
            Dim valueSet As OperationValues

            m_matchQuestions.Clear()
            For Each valueSet In m_valueSet.OperationValuesCollection
                matchQuestion = New MatchQuestion(valueSet)
                matchQuestion.CreateStructure()
                m_matchQuestions.Add(matchQuestion)
            Next

            Dim matchAnswer As MatchAnswer

            m_matchAnswers.Clear()
            For Each valueSet In m_valueSet.OperationValuesCollection
                matchAnswer = New MatchAnswer(valueSet)
                matchAnswer.CreateStructure()
                m_matchAnswers.Add(matchAnswer)
            Next
        End Sub

        ''' <summary>
        ''' Stores the layout settings that CalculateDimensions and SetLocationLeft and
        ''' SetLocationTop read later, so it must run before them. Answers take no key color here.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, matchUpWidth As Integer, matchingOptions As MatchingEnumeration, matchItemSpacing As Integer)
            Me.KeyColor = keyColor
            m_matchUpWidth = matchUpWidth
            m_matchingOptions = matchingOptions
            m_matchItemSpacing = matchItemSpacing

            For Each question As MatchQuestion In m_matchQuestions
                question.MatchingOptions = matchingOptions
                question.RefreshStructureFormat(font, color, keyColor)
            Next

            For Each answer As MatchAnswer In m_matchAnswers
                answer.MatchingOptions = matchingOptions
                answer.RefreshStructureFormat(font, color)
            Next
        End Sub

        ''' <summary>
        ''' Children are measured first because the height sum and the later placement use their
        ''' Width and Height.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            For Each question As MatchQuestion In m_matchQuestions
                question.CalculateDimensions()
            Next
            For Each answer As MatchAnswer In m_matchAnswers
                answer.CalculateDimensions()
            Next

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            Me.InnerWidth = m_matchUpWidth
            Me.OuterWidth = m_matchUpWidth
            ' The border starts to the right of the numbering area plus a 4-unit gap. For example,
            ' a width of 400 and a numbering width of 30 give a border width of 366.
            m_border.Width = m_matchUpWidth - (Me.ExerciseNumberingAreaWidth + 4)
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            Dim height As Integer
            For Each question As MatchQuestion In m_matchQuestions
                ' Spacing is also added after the last question. For example, three questions 20
                ' high with spacing 8 give 84, and the border height is 84 + 4 * 2 = 92.
                height += question.Height + m_matchItemSpacing
            Next

            m_border.Height = height + (m_padding * 2)
            Me.InnerHeight = height
        End Sub

        ''' <summary>
        ''' Questions line up one padding inside the border's left edge. Answers share one left
        ''' edge, chosen so the widest answer ends one padding before the exercise's right edge.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            m_border.X = left + Me.ExerciseNumberingAreaWidth + 4

            Dim questionLeft As Integer = left + Me.ExerciseNumberingAreaWidth + 4 + m_padding
            Dim longestQuestion As Integer
            Dim longestAnswer As Integer
            For Each question As MatchQuestion In m_matchQuestions
                ' Widest question, used only to form the column width passed to each question.
                If question.Width > longestQuestion Then longestQuestion = question.Width
            Next

            Dim questionWidth As Integer = questionLeft + longestQuestion
            For Each question As MatchQuestion In m_matchQuestions
                question.SetLocationLeft(questionLeft, questionWidth)
            Next

            For Each answer As MatchAnswer In m_matchAnswers
                If answer.Width > longestAnswer Then longestAnswer = answer.Width
            Next

            ' Right-aligns the answer column. For example, with left 50, width 400, a widest
            ' answer of 60 and padding 4, every answer starts at 50 + 400 - 60 - 4 = 386.
            questionLeft = left + m_matchUpWidth - longestAnswer - m_padding
            questionWidth = left + m_matchUpWidth - m_padding 'one m_padding from right edge
            For Each answer As MatchAnswer In m_matchAnswers
                answer.SetLocationLeft(questionLeft)
            Next
        End Sub

        ''' <summary>
        ''' Questions must be placed first, because each answer copies the Top of a question that
        ''' was positioned in this same call.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            m_border.Y = top

            Dim questionTop As Integer = top + m_padding
            Dim index As Integer
            For Each question As MatchQuestion In m_matchQuestions
                question.SetLocationTop(questionTop)
                questionTop += question.Height + m_matchItemSpacing
            Next

            questionTop = top + m_padding
            For i As Integer = 0 To m_matchAnswers.Count - 1
                'find y location for matching letter
                index = m_valueSet.OperationValuesCollection(i).MatchIndex
                ' MatchIndex must be a valid index into the question list, or this lookup fails;
                ' it puts answer i on the row of question MatchIndex.
                m_matchAnswers(i).SetLocationTop(m_matchQuestions(index).Top)
            Next
        End Sub

        ''' <summary>
        ''' Stores the color for DrawLines and passes it to every child item.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Me.KeyColor = keyColor
            For Each matchQ As MatchQuestion In m_matchQuestions
                matchQ.RefreshKeyColor(keyColor)
            Next
            For Each matchA As MatchAnswer In m_matchAnswers
                matchA.RefreshKeyColor(keyColor)
            Next
        End Sub

        ''' <summary>
        ''' Reports that no editor exists, and returns False to signal that nothing changed.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        ''' <summary>
        ''' Only questions receive answer-line settings; answers are left unchanged.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            For Each matchQuestion As MatchQuestion In m_matchQuestions
                matchQuestion.SetAnswerLineOptions(answerLineOptions)
            Next
        End Sub

        ''' <summary>
        ''' Moves the base, every child and the border by the same amount, so calculated layout is
        ''' kept without redoing it.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each item As MatchQuestion In m_matchQuestions
                item.AdjustLocationLeft(leftAdjustment)
            Next

            For Each item As MatchAnswer In m_matchAnswers
                item.AdjustLocationLeft(leftAdjustment)
            Next

            m_border.X += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each item As MatchQuestion In m_matchQuestions
                item.AdjustLocationTop(topAdjustment)
            Next

            For Each item As MatchAnswer In m_matchAnswers
                item.AdjustLocationTop(topAdjustment)
            Next

            m_border.Y += topAdjustment
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the value fields, including the Rectangle structure, but would
        ''' share the reference fields. Those are replaced with copies so the clone's items can be
        ''' changed separately.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim matchUp As MatchUpExercise = DirectCast(Me.MemberwiseClone(), MatchUpExercise)
            matchUp.m_valueSet = DirectCast(m_valueSet.Clone(), MatchUpValueSet)

            Dim questions As New MyCollections.TCollection(Of MatchQuestion)
            For Each question As MatchQuestion In m_matchQuestions
                questions.Add(DirectCast(question.Clone(), MatchQuestion))
            Next
            matchUp.m_matchQuestions = questions

            Dim answers As New MyCollections.TCollection(Of MatchAnswer)
            For Each answer As MatchAnswer In m_matchAnswers
                answers.Add(DirectCast(answer.Clone(), MatchAnswer))
            Next
            matchUp.m_matchAnswers = answers

            matchUp.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), Components.XLabel)

            Return matchUp
        End Function

#End Region

#Region "Drawing"
        ''' <summary>
        ''' Draw order sets the stacking: items first, then the key lines, then the border on top.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each q As MatchQuestion In m_matchQuestions
                q.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            For Each a As MatchAnswer In m_matchAnswers
                a.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            ' Key lines appear only when a key is requested and the matching option is nonzero.
            If drawKey And m_matchingOptions <> 0 Then
                DrawLines(graphics, offsetLeft, offsetTop, zoom)
            End If

            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        Private Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))

            Dim pen As New Pen(Color.Black, 1 * zoom)

            ' The offset is subtracted after zooming, so offsets are in screen units and not
            ' layout units.
            Dim left As Integer = CInt(m_border.X * zoom - offsetLeft)
            Dim top As Integer = CInt(m_border.Y * zoom - offsetTop)
            Dim width As Integer = CInt(m_border.Width * zoom)
            Dim height As Integer = CInt(m_border.Height * zoom)
            graphics.DrawRectangle(pen, left, top, width, height)

            pen.Dispose()
        End Sub

        Private Sub DrawLines(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))

            Dim pen As New Pen(Me.KeyColor, 1 * zoom)
            Dim left As Integer
            Dim right As Integer
            Dim top As Integer
            Dim bottom As Integer

            ' Pairs items by list position, which relies on both lists being built from the same
            ' collection in the same order.
            For i As Integer = 0 To m_matchQuestions.Count - 1

                'draws lines from the connection point of the question to the connection point of the answer
                left = CInt(m_matchQuestions(i).ConnectionPoint.X * zoom) - offsetLeft
                top = CInt(m_matchQuestions(i).ConnectionPoint.Y * zoom) - offsetTop
                right = CInt(m_matchAnswers(i).ConnectionPoint.X * zoom) - offsetLeft
                bottom = CInt(m_matchAnswers(i).ConnectionPoint.Y * zoom) - offsetTop

                graphics.DrawLine(pen, left, top, right, bottom)
            Next

            pen.Dispose()
        End Sub
#End Region

#Region "IO"
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            'Does not write values, values written by parent ValueSet
            Return Nothing
        End Function
#End Region

#End Region
    End Class

    ''' <summary>
    ''' Owns the OperationValues shared by a MatchUpExercise and saves and loads them under a
    ''' valueSet element.
    ''' </summary>
    Public Class MatchUpValueSet
        Implements ICloneable, IWriteRead

#Region "Members"
        Private _operationValuesCollection As New MyCollections.TCollection(Of OperationValues)
#End Region

#Region "Properties"
        Public ReadOnly Property OperationValuesCollection() As MyCollections.TCollection(Of OperationValues)
            Get
                Return _operationValuesCollection
            End Get
        End Property
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Stores the given collection object itself rather than its items, so later changes
        ''' through either reference affect both.
        ''' </summary>
        Public Sub AddOperationValuesCollection(ByVal collection As MyCollections.TCollection(Of OperationValues))
            _operationValuesCollection = collection
        End Sub

        ''' <summary>
        ''' Two independent scrambles are used: one chooses each entry's displayed letter and the
        ''' other chooses the question row it is matched to.
        ''' </summary>
        Public Sub SetMatchingIndexes()
            Dim letterList As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.OperationValuesCollection.Count)
            Dim numberList As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.OperationValuesCollection.Count)

            Dim index As Integer
            For Each valueSet As OperationValues In Me.OperationValuesCollection
                ' The scrambled value is offset by one before conversion, and the result is
                ' upper-cased using the current culture.
                valueSet.MatchLetter = MyMath.Utilities.GetLetterForNumber(letterList(index) + 1).ToUpper(System.Globalization.CultureInfo.CurrentCulture)
                valueSet.MatchIndex = numberList(index)
                index += 1
            Next
        End Sub

        ''' <summary>
        ''' Also numbers entries from 1 in collection order.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim index As Integer = 1
            For Each values As OperationValues In Me.OperationValuesCollection
                values.CalculateSolution()
                values.Index = index
                index += 1
            Next
        End Sub
#End Region

#Region "IO"
        ''' <summary>
        ''' Writes valueSet, then operationValuesCollection, and lets each entry write its own
        ''' element inside. ReadXml expects this nesting. A null writer writes nothing and returns
        ''' Nothing.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")

                writer.WriteStartElement("operationValuesCollection")

                For Each values As OperationValues In Me.OperationValuesCollection
                    writer = values.WriteXml(writer)
                Next

                writer.WriteEndElement()

                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Expects the iterator to be on the valueSet element; its first child element is treated
        ''' as the collection. Entries are appended, so reading into a set that already has values
        ''' keeps the old ones.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator IsNot Nothing Then
                iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                iterator.MoveNext()

                Dim iterator2 As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                If iterator2.Count > 0 Then
                    Dim values As OperationValues
                    Dim iterator3 As XPathNodeIterator
                    Do While iterator2.MoveNext
                        values = New OperationValues
                        ' Each entry reads from its own child elements, not from the entry element
                        ' itself.
                        iterator3 = iterator2.Current.SelectChildren(XPathNodeType.Element)
                        values.ReadXml(iterator3)
                        Me.OperationValuesCollection.Add(values)
                    Loop
                End If
            End If
        End Sub
#End Region

#Region "ICloneable Implementation"
        ''' <summary>
        ''' The copy receives its own collection object, so adding or removing entries does not
        ''' affect the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MatchUpValueSet = DirectCast(Me.MemberwiseClone(), MatchUpValueSet)
            copy._operationValuesCollection = DirectCast(_operationValuesCollection.Clone(), MyCollections.TCollection(Of OperationValues))
            Return copy
        End Function
#End Region

    End Class
End Namespace
