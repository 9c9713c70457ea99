' Lays out and draws a money word problem as a worksheet exercise, and builds that problem's
' wording and its answer. ShoppingProblemsValueSet holds the items, rates and name for one
' problem; CalculateSolution picks a template by ProblemIndex and fills ProblemText and
' ProblemSolution from totals computed by ShoppingUtilities. ShoppingProblemsExercise copies those
' two strings into a "solution" label and a "problem" label, sizes them, and places them in one
' row after the numbering area, with an answer line under the solution label. CreateStructure must
' run before RefreshStructureFormat, and the labels need text and font before dimensions and
' locations are computed.
Imports System.Xml.XPath

Namespace Money
    ''' <summary>
    ''' Worksheet exercise that shows one generated shopping word problem. The answer sits on the
    ''' left above an answer line, and the problem text sits to its right.
    ''' </summary>
    Public Class ShoppingProblemsExercise
        Inherits Items.Exercise
        ''' <summary>
        ''' Holds exactly two labels, keyed "solution" and "problem". Every other member looks them
        ''' up by these keys, so they exist only after CreateStructure has run.
        ''' </summary>
        Private m_labels As New Components.XLabelCollection
        Private m_answerLine As New Components.XLine
        ''' <summary>
        ''' The constructor replaces this instance with the caller's value set. The exercise then
        ''' shares that object and does not copy it, so later edits to the value set show up here.
        ''' </summary>
        Private m_valueSet As New ShoppingProblemsValueSet

        Public Sub New(ByVal valueSet As ShoppingProblemsValueSet)
            MyBase.New()

            m_valueSet = valueSet
        End Sub

        ''' <summary>
        ''' Rebuilds the two keyed labels from scratch and leaves their text empty. Clearing first
        ''' means that a repeated call does not try to add a second label under the same key.
        ''' RefreshStructureFormat fills in the text later.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            Me.m_labels.Clear()

            Dim xLabel As New Components.XLabel
            xLabel.Alignment = StringAlignment.Near
            m_labels.Add(xLabel, "solution")

            xLabel = New Components.XLabel()
            xLabel.Alignment = StringAlignment.Near
            m_labels.Add(xLabel, "problem")
        End Sub

        ''' <summary>
        ''' Copies the value set's current text into the labels and then measures each label with
        ''' the chosen font. The text is assigned before CalculateDimensions so that the measured
        ''' size matches what will be drawn. A Nothing font falls back to a 12-point sans-serif
        ''' font.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

            Me.Color = color

            m_labels("solution").Text = m_valueSet.ProblemSolution
            m_labels("problem").Text = m_valueSet.ProblemText

            For Each xLabel As Components.XLabel In m_labels
                xLabel.Font = font
                xLabel.CalculateDimensions()
                xLabel.Color = color
            Next

            ' Set after the loop on purpose, because the loop gives every label the normal color.
            ' The solution label must end up in the key color, so this line has to follow it.
            m_labels("solution").Color = keyColor

            m_answerLine.Color = color
        End Sub

        ''' <summary>
        ''' Width and height come only from the label sizes that were measured earlier.
        ''' RefreshStructureFormat, or a width change through ReCalculateDimensions, must therefore
        ''' come first, or stale sizes are used.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Fits the exercise to a given outer width. The problem label gets whatever width the
        ''' numbering area leaves, and it recomputes its height, which lets long text wrap. For
        ''' example, newWidth 400 with a 30-wide numbering area gives a problem label 370 wide.
        ''' </summary>
        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
            m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
            m_labels("problem").CalculateHeight()

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            ' Nothing converts to 0 for an Integer, so the sum starts at zero.
            Dim width As Integer = Nothing
            width += AnswerLineWidth
            ' This 4 must match the gap added in SetLocationLeft, or the measured width and the
            ' placed labels will disagree.
            width += 4 'space between the two labels
            width += m_labels("problem").Width
            ' For example, an answer line 60 wide and a problem label 300 wide give an
            ' InnerWidth of 364. OuterWidth then adds the numbering area on top of that.
            InnerWidth = width
            OuterWidth = width + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Only the problem label sets the height. The solution label and the answer line under it
        ''' are assumed to fit within that height.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            InnerHeight = m_labels("problem").Height
        End Sub

        ''' <summary>
        ''' Reports the measured width of the solution label. The numeric value of the solution
        ''' plays no part here.
        ''' </summary>
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels("solution").Width
        End Function

        ''' <summary>
        ''' Lays out the row left to right: numbering area, then the solution label, then a 4-unit
        ''' gap after AnswerLineWidth, then the problem label. For example, with left 10, a 30-wide
        ''' numbering area and AnswerLineWidth 60, the solution label starts at 40 and the problem
        ''' label at 104.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim labelLeft As Integer
            labelLeft = left + ExerciseNumberingAreaWidth

            m_labels("solution").Left = labelLeft
            labelLeft += (AnswerLineWidth + 4)
            m_labels("problem").Left = labelLeft

            ' The answer line runs from the solution label's left edge for AnswerLineWidth. Its
            ' length does not depend on the width of the answer text.
            m_answerLine.X1 = m_labels("solution").Left
            m_answerLine.X2 = m_labels("solution").Left + AnswerLineWidth
        End Sub

        ''' <summary>
        ''' The base call sets Me.Top first, and every label is then aligned to that value. The call
        ''' order matters, because the loop reads Me.Top.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            For Each xLabel As Components.XLabel In m_labels
                xLabel.Top = Me.Top
            Next

            ' Both ends share the same Y, so the line is horizontal and lies along the bottom edge
            ' of the solution label.
            m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
            m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
        End Sub

        ''' <summary>
        ''' Only recolors the solution label. The text and layout stay as they are, so no new
        ''' measuring is needed.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            m_labels("solution").Color = keyColor
        End Sub

        ''' <summary>
        ''' This exercise type has no editor. The user is shown a message, and False tells the
        ''' caller that nothing changed.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        ''' <summary>
        ''' Returns the stored answer string as it is, already formatted as currency by
        ''' CalculateSolution or as read from XML.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            Return m_valueSet.ProblemSolution
        End Function

        ''' <summary>
        ''' Copies visibility, color, dash style and pen width onto the answer line. Its position
        ''' stays as set by SetLocationLeft and SetLocationTop.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        ''' <summary>
        ''' Shifts the whole exercise sideways by the same amount. The labels and both ends of the
        ''' answer line move together, so the layout from SetLocationLeft keeps its spacing.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each componenet As Components.XLabel In m_labels
                componenet.Left += leftAdjustment
            Next

            m_answerLine.X1 += leftAdjustment
            m_answerLine.X2 += leftAdjustment
        End Sub

        ''' <summary>
        ''' Shifts the whole exercise up or down. The labels and both answer line ends move by the
        ''' same amount, so the line stays on the bottom edge of the solution label.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each componenet As Components.XLabel In m_labels
                componenet.Top += topAdjustment
            Next

            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies the fields shallowly. The lines below replace each reference
            ' field with its own clone, so that the copy and the original do not share labels, the
            ' answer line, the value set or the exercise number.
            Dim exercise As ShoppingProblemsExercise = MemberwiseClone()

            'copy problemValueSet properties
            exercise.m_valueSet = m_valueSet.Clone

            'deep-copy XLabels collection
            exercise.m_labels = m_labels.Clone

            'deep-copy answer line
            exercise.m_answerLine = m_answerLine.Clone

            exercise.ExerciseNumber = Me.ExerciseNumber.Clone

            Return exercise
        End Function


        ''' <summary>
        ''' Draws the exercise number, then the labels, then the answer line. The solution label is
        ''' drawn only when drawKey is set, so a student copy shows only the problem and the empty
        ''' answer line.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            For Each label As Components.XLabel In Me.m_labels
                If label.Key = "solution" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            If Me.m_answerLine.Visible Then Me.m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Used by the ShoppingProblemsExercise object. Property values determine the nature of the wordproblem.
    ''' </summary>
    Public Class ShoppingProblemsValueSet
        Implements ICloneable, IWriteRead

        ''' <summary>
        ''' Chooses the template in CalculateSolution. Values 1000 to 1013 each map to one template,
        ''' and any other value falls back to 1000.
        ''' </summary>
        Private _problemIndex As Integer
        Private _problemText As String = String.Empty
        Private _problemSolution As String = String.Empty
        Private _problemName As WordProblems.ProblemName
        ''' <summary>
        ''' Used by the tax templates 1005–1007 and 1011–1013. It is passed to
        ''' ShoppingUtilities.CalculateSalesTax and ToPercentString, so its scale follows what those
        ''' helpers expect.
        ''' </summary>
        Private _salesTaxRate As Decimal
        ''' <summary>
        ''' Used by the discount templates 1008–1013. Like the tax rate, it is interpreted by
        ''' ShoppingUtilities.CalculateDiscount and ToPercentString.
        ''' </summary>
        Private _discountRate As Decimal
        ''' <summary>
        ''' The priced items that every template describes and totals through ShoppingUtilities.
        ''' AddItems can replace the whole collection.
        ''' </summary>
        Private _items As New MyCollections.TCollection(Of ShoppingItem)
        Private _itemQuantity As Integer

#Region "PROPERTIES"
        Public Property ProblemIndex() As Integer
            Get
                Return _problemIndex
            End Get
            Set(ByVal value As Integer)
                _problemIndex = value
            End Set
        End Property

        Public Property ProblemText() As String
            Get
                Return _problemText
            End Get
            Set(ByVal value As String)
                _problemText = value
            End Set
        End Property

        Public Property ProblemSolution() As String
            Get
                Return _problemSolution
            End Get
            Set(ByVal value As String)
                _problemSolution = value
            End Set
        End Property

        Public Property ProblemName() As WordProblems.ProblemName
            Get
                Return _problemName
            End Get
            Set(ByVal value As WordProblems.ProblemName)
                _problemName = value
            End Set
        End Property

        Public Property SalesTaxRate() As Decimal
            Get
                Return _salesTaxRate
            End Get
            Set(ByVal value As Decimal)
                _salesTaxRate = value
            End Set
        End Property

        Public Property DiscountRate() As Decimal
            Get
                Return _discountRate
            End Get
            Set(ByVal value As Decimal)
                _discountRate = value
            End Set
        End Property

        Public ReadOnly Property Items() As MyCollections.TCollection(Of ShoppingItem)
            Get
                Return _items
            End Get
        End Property

        Public Property ItemQuantity() As Integer
            Get
                Return _itemQuantity
            End Get
            Set(ByVal value As Integer)
                _itemQuantity = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Replaces the collection reference instead of adding entries. Any items already held are
        ''' dropped, and later changes to the caller's collection show up here.
        ''' </summary>
        Public Sub AddItems(ByVal items As MyCollections.TCollection(Of ShoppingItem))
            Me._items = items
        End Sub

#Region "CREATE PROBLEM"
        ''' <summary>
        ''' Dispatches on ProblemIndex to one template, and that template overwrites ProblemText and
        ''' ProblemSolution. Several templates pick their wording at random, so two calls on the
        ''' same inputs can give different text with the same answer.
        ''' </summary>
        Public Sub CalculateSolution()
            Select Case ProblemIndex
                Case 1000
                    Problem1000()
                Case 1001
                    Problem1001()
                Case 1002
                    Problem1002()
                Case 1003
                    Problem1003()
                Case 1004
                    Problem1004()
                Case 1005
                    Problem1005()
                Case 1006
                    Problem1006()
                Case 1007
                    Problem1007()
                Case 1008
                    Problem1008()
                Case 1009
                    Problem1009()
                Case 1010
                    Problem1010()
                Case 1011
                    Problem1011()
                Case 1012
                    Problem1012()
                Case 1013
                    Problem1013()
                ' An unknown index, including the default 0, still produces a plain total-cost
                ' problem. It never leaves the text empty.
                Case Else
                    Problem1000()
            End Select
        End Sub

#End Region

#Region "XML SERIALIZE/DE-SERIALIZE"
        ''' <summary>
        ''' Writes only the index, the finished problem text and the answer. Items, name and rates
        ''' are not stored, so a reloaded problem keeps its wording but cannot be rebuilt by
        ''' CalculateSolution from the same inputs.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
            If writer Is Nothing Then Return Nothing

            writer.WriteStartElement("valueSet")
            ' InvariantCulture keeps the number readable by CInt in ReadXml, whatever culture the
            ' file is saved under.
            writer.WriteAttributeString("problemIndex", ProblemIndex.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("problemSolution", ProblemSolution)
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Reads the attributes by position rather than by name. The order must stay problemIndex,
        ''' problemText, problemSolution, as WriteXml writes them, or the values land in the wrong
        ''' properties.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator Is Nothing Then Return
            iterator.Current.MoveToFirstAttribute()              'move to "problemIndex"
            ProblemIndex = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()              'move to "problemText"
            ProblemText = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()              'move to "problemSolution"
            ProblemSolution = iterator.Current.Value
        End Sub
#End Region
#Region "CLONE HELPERS"
        ''' <summary>
        ''' A shallow copy: the strings, rates and name are copied by value or reference, but the
        ''' items collection is the same object in both copies. ShoppingProblemsExercise.Clone
        ''' depends on this for its value-set copy.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim valueSet As ShoppingProblemsValueSet = MemberwiseClone()

            Return valueSet
        End Function
#End Region

        ''' <summary>
        ''' The plain template with no person or sentence variant. It asks for the sum of the items'
        ''' costs, formatted as currency.
        ''' </summary>
        Private Sub Problem1000()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)

            ProblemText = "What is the total cost of " + shoppingItems + "?"
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCost)
        End Sub

        ''' <summary>
        ''' Builds the same total-cost question as 1000, but as an "If ... wanted to buy" clause.
        ''' The clause ends with one of three question endings that use the name's pronouns.
        ''' </summary>
        Private Sub Problem1001()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim totalItemsCostQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 3)
                Case 0
                    totalItemsCostQuestion = ", how much would it cost " & ProblemName.ObjectivePronoun & "?"
                Case 1
                    totalItemsCostQuestion = ", how much would " & ProblemName.SubjectivePronoun & " have to pay?"
                Case 2
                    totalItemsCostQuestion = ", how much money would " & ProblemName.SubjectivePronoun & " need?"
            End Select

            ProblemText = "If " + ProblemName.Name + " wanted to buy " + shoppingItems + totalItemsCostQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCost)
        End Sub

        ''' <summary>
        ''' Uses the same total and the same three question variants as 1001, but as a statement
        ''' followed by a separate question. This is why every ending starts with ". " and not ", ".
        ''' </summary>
        Private Sub Problem1002()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim totalItemsCostQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 3)
                Case 0
                    totalItemsCostQuestion = ". How much will it cost " & ProblemName.ObjectivePronoun & "?"
                Case 1
                    totalItemsCostQuestion = ". How much will " & ProblemName.SubjectivePronoun & " have to pay?"
                Case 2
                    totalItemsCostQuestion = ". How much money will " & ProblemName.SubjectivePronoun & " need?"
            End Select

            ProblemText = ProblemName.Name + " wants to buy " + shoppingItems + totalItemsCostQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCost)
        End Sub

        ''' <summary>
        ''' A change-making problem. ShoppingUtilities.CalculateAmountPaid derives the amount handed
        ''' over from the total, and the answer is what CalculateChange returns for that total and
        ''' payment. The payment appears in the question text, so the student sees it.
        ''' </summary>
        Private Sub Problem1003()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim amountPaid As Decimal = ShoppingUtilities.CalculateAmountPaid(totalItemsCost)
            Dim changeGiven As Decimal = ShoppingUtilities.CalculateChange(totalItemsCost, amountPaid)
            Dim changeGivenQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 4)
                Case 0
                    changeGivenQuestion = ", what will " & ProblemName.PossessivePronoun & " change be if " & ProblemName.SubjectivePronoun & " pays " & ShoppingUtilities.ToCurrencyString(amountPaid) & "?"
                Case 1
                    changeGivenQuestion = ", how much change will " & ProblemName.SubjectivePronoun & " get back from " & ShoppingUtilities.ToCurrencyString(amountPaid) & "?"
                Case 2
                    changeGivenQuestion = ", how much money will " & ProblemName.SubjectivePronoun & " get back if " & ProblemName.SubjectivePronoun & " pays " & ShoppingUtilities.ToCurrencyString(amountPaid) & "?"
                Case 3
                    changeGivenQuestion = ", and if " & ProblemName.SubjectivePronoun & " had " & ShoppingUtilities.ToCurrencyString(amountPaid) & ", how much money will " & ProblemName.SubjectivePronoun & " have left?"
            End Select


            ProblemText = "If " & ProblemName.Name + " buys " + shoppingItems + changeGivenQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(changeGiven)
        End Sub

        ''' <summary>
        ''' The same change calculation as 1003, written as a "purchases" statement followed by a
        ''' separate question sentence. This is why each ending here starts with ". ".
        ''' </summary>
        Private Sub Problem1004()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim amountPaid As Decimal = ShoppingUtilities.CalculateAmountPaid(totalItemsCost)
            Dim changeGiven As Decimal = ShoppingUtilities.CalculateChange(totalItemsCost, amountPaid)
            Dim changeGivenQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 4)
                Case 0
                    changeGivenQuestion = ". What will " & ProblemName.PossessivePronoun & " change be if " & ProblemName.SubjectivePronoun & " pays " & ShoppingUtilities.ToCurrencyString(amountPaid) & "?"
                Case 1
                    changeGivenQuestion = ". How much change will " & ProblemName.SubjectivePronoun & " get back from " & ShoppingUtilities.ToCurrencyString(amountPaid) & "?"
                Case 2
                    changeGivenQuestion = ". How much money will " & ProblemName.SubjectivePronoun & " get back if " & ProblemName.SubjectivePronoun & " pays " & ShoppingUtilities.ToCurrencyString(amountPaid) & "?"
                Case 3
                    changeGivenQuestion = ". If " & ProblemName.SubjectivePronoun & " had " & ShoppingUtilities.ToCurrencyString(amountPaid) & ", how much money will " & ProblemName.SubjectivePronoun & " have left?"
            End Select


            ProblemText = ProblemName.Name + " purchases " + shoppingItems + changeGivenQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(changeGiven)

        End Sub

        ''' <summary>
        ''' Adds sales tax to the total. CalculateSalesTax gives the tax amount on the full item
        ''' total, and the answer is total plus tax. For example, a 40.00 total with a tax amount of
        ''' 2.00 gives 42.00.
        ''' </summary>
        Private Sub Problem1005()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim salesTaxAmount As Decimal = ShoppingUtilities.CalculateSalesTax(SalesTaxRate, totalItemsCost)
            Dim totalItemsCostWithTax As Decimal = totalItemsCost + salesTaxAmount
            Dim salesTaxRateAsString As String = ShoppingUtilities.ToPercentString(SalesTaxRate)
            Dim salesTaxQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                Case 0
                    salesTaxQuestion = " if there is a " & salesTaxRateAsString & " sales tax?"
                Case 1
                    salesTaxQuestion = " if the sales tax is " & salesTaxRateAsString & "?"
            End Select

            ProblemText = "What is the total cost of " + shoppingItems + salesTaxQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithTax)
        End Sub

        ''' <summary>
        ''' The same taxed total as 1005, worded as an "If &lt;name&gt; wanted to buy" question. The
        ''' tax rate is shown as a percent string made by ToPercentString.
        ''' </summary>
        Private Sub Problem1006()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim salesTaxAmount As Decimal = ShoppingUtilities.CalculateSalesTax(SalesTaxRate, totalItemsCost)
            Dim totalItemsCostWithTax As Decimal = totalItemsCost + salesTaxAmount
            Dim salesTaxRateAsString As String = ShoppingUtilities.ToPercentString(SalesTaxRate)
            Dim totalItemsCostQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 3)
                Case 0
                    totalItemsCostQuestion = ", how much would it cost " & ProblemName.ObjectivePronoun & " if " & ProblemName.SubjectivePronoun & " also had to pay a " & salesTaxRateAsString & " sales tax?"
                Case 1
                    totalItemsCostQuestion = ", how much would " & ProblemName.SubjectivePronoun & " have to pay if there was a " & salesTaxRateAsString & " sales tax?"
                Case 2
                    totalItemsCostQuestion = ", how much money would " & ProblemName.SubjectivePronoun & " need if the sales tax was " & salesTaxRateAsString & "?"
            End Select

            ProblemText = "If " + ProblemName.Name + " wanted to buy " + shoppingItems + totalItemsCostQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithTax)
        End Sub

        ''' <summary>
        ''' The same taxed total as 1005 and 1006, written as a "purchases" statement followed by a
        ''' separate question.
        ''' </summary>
        Private Sub Problem1007()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim salesTaxAmount As Decimal = ShoppingUtilities.CalculateSalesTax(SalesTaxRate, totalItemsCost)
            Dim totalItemsCostWithTax As Decimal = totalItemsCost + salesTaxAmount
            Dim salesTaxRateAsString As String = ShoppingUtilities.ToPercentString(SalesTaxRate)
            Dim totalItemsCostQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 3)
                Case 0
                    totalItemsCostQuestion = ". How much would it cost " & ProblemName.ObjectivePronoun & " if " & ProblemName.SubjectivePronoun & " also had to pay a " & salesTaxRateAsString & " sales tax?"
                Case 1
                    totalItemsCostQuestion = ". How much would " & ProblemName.SubjectivePronoun & " have to pay if there was a " & salesTaxRateAsString & " sales tax?"
                Case 2
                    totalItemsCostQuestion = ". How much money would " & ProblemName.SubjectivePronoun & " need if the sales tax was " & salesTaxRateAsString & "?"
            End Select

            ProblemText = ProblemName.Name + " purchases " + shoppingItems + totalItemsCostQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithTax)
        End Sub

        ''' <summary>
        ''' Subtracts a discount from the total. CalculateDiscount gives the amount off the full
        ''' item total. For example, a 50.00 total with a 5.00 discount gives an answer of 45.00.
        ''' </summary>
        Private Sub Problem1008()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim discountAmount As Decimal = ShoppingUtilities.CalculateDiscount(DiscountRate, totalItemsCost)
            Dim totalItemsCostWithDiscount As Decimal = totalItemsCost - discountAmount
            Dim discountRateAsString As String = ShoppingUtilities.ToPercentString(DiscountRate)
            Dim discountQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                Case 0
                    discountQuestion = " if there is a " & discountRateAsString & " discount?"
                Case 1
                    discountQuestion = " if the items are on sale for " & discountRateAsString & " off the regular price?"
            End Select

            ProblemText = "What is the total cost of " + shoppingItems + discountQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithDiscount)
        End Sub

        ''' <summary>
        ''' The same discounted total as 1008, worded as an "If &lt;name&gt; wanted to buy" question
        ''' with three endings.
        ''' </summary>
        Private Sub Problem1009()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim discountAmount As Decimal = ShoppingUtilities.CalculateDiscount(DiscountRate, totalItemsCost)
            Dim totalItemsCostWithDiscount As Decimal = totalItemsCost - discountAmount
            Dim discountRateAsString As String = ShoppingUtilities.ToPercentString(DiscountRate)
            Dim totalItemsCostQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 3)
                Case 0
                    totalItemsCostQuestion = ", how much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateAsString & " discount?"
                Case 1
                    totalItemsCostQuestion = ", how much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateAsString & " off the regular price?"
                Case 2
                    totalItemsCostQuestion = ", how much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateAsString & "?"
            End Select

            ProblemText = "If " + ProblemName.Name + " wanted to buy " + shoppingItems + totalItemsCostQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithDiscount)
        End Sub

        ''' <summary>
        ''' The same discounted total as 1008 and 1009, written as a "purchases" statement followed
        ''' by a separate question.
        ''' </summary>
        Private Sub Problem1010()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim discountAmount As Decimal = ShoppingUtilities.CalculateDiscount(DiscountRate, totalItemsCost)
            Dim totalItemsCostWithDiscount As Decimal = totalItemsCost - discountAmount
            Dim discountRateAsString As String = ShoppingUtilities.ToPercentString(DiscountRate)
            Dim totalItemsCostQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 3)
                Case 0
                    totalItemsCostQuestion = ". How much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateAsString & " discount?"
                Case 1
                    totalItemsCostQuestion = ". How much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateAsString & " off the regular price?"
                Case 2
                    totalItemsCostQuestion = ". How much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateAsString & "?"
            End Select

            ProblemText = ProblemName.Name + " purchases " + shoppingItems + totalItemsCostQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithDiscount)
        End Sub

        ''' <summary>
        ''' Applies the discount first and then taxes the reduced amount. For example, a 100.00
        ''' total with a 10.00 discount leaves 90.00, and the tax is computed on 90.00, not 100.00.
        ''' Changing this order changes the answer even though the question text would stay the
        ''' same.
        ''' </summary>
        Private Sub Problem1011()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim discountAmount As Decimal = ShoppingUtilities.CalculateDiscount(DiscountRate, totalItemsCost)
            Dim totalItemsCostWithDiscount As Decimal = totalItemsCost - discountAmount
            ' Tax is based on the discounted subtotal, which is why it is computed only after the
            ' discount.
            Dim salesTaxAmount As Decimal = ShoppingUtilities.CalculateSalesTax(SalesTaxRate, totalItemsCostWithDiscount)
            Dim totalItemsCostWithDiscountAndTax As Decimal = totalItemsCostWithDiscount + salesTaxAmount
            Dim salesTaxRateAsString As String = ShoppingUtilities.ToPercentString(SalesTaxRate)
            Dim discountRateAsString As String = ShoppingUtilities.ToPercentString(DiscountRate)
            Dim salesTaxAndDiscountQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                Case 0
                    salesTaxAndDiscountQuestion = " if there is a " & discountRateAsString & " discount as well as a " & salesTaxRateAsString & " sales tax?"
                Case 1
                    salesTaxAndDiscountQuestion = " if the items are on sale for " & discountRateAsString & " off the regular price and there is a sales tax of " & salesTaxRateAsString & "?"
            End Select

            ProblemText = "What is the total cost of " + shoppingItems + salesTaxAndDiscountQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithDiscountAndTax)
        End Sub

        ''' <summary>
        ''' The same discount-then-tax answer as 1011, worded as an "If &lt;name&gt; wanted to buy"
        ''' question. The question text states both rates as percent strings.
        ''' </summary>
        Private Sub Problem1012()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim discountAmount As Decimal = ShoppingUtilities.CalculateDiscount(DiscountRate, totalItemsCost)
            Dim totalItemsCostWithDiscount As Decimal = totalItemsCost - discountAmount
            Dim salesTaxAmount As Decimal = ShoppingUtilities.CalculateSalesTax(SalesTaxRate, totalItemsCostWithDiscount)
            Dim totalItemsCostWithDiscountAndTax As Decimal = totalItemsCostWithDiscount + salesTaxAmount
            Dim salesTaxRateAsString As String = ShoppingUtilities.ToPercentString(SalesTaxRate)
            Dim discountRateAsString As String = ShoppingUtilities.ToPercentString(DiscountRate)
            Dim salesTaxAndDiscountQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                Case 0
                    salesTaxAndDiscountQuestion = ", how much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateAsString & " discount as well as a " & salesTaxRateAsString & " sales tax?"
                Case 1
                    salesTaxAndDiscountQuestion = ", how much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateAsString & " off the regular price and there was a sales tax of " & salesTaxRateAsString & "?"
                Case 2
                    salesTaxAndDiscountQuestion = ", how much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateAsString & " and there was also a " & salesTaxRateAsString & " sales tax?"
            End Select

            ProblemText = "If " + ProblemName.Name + " wanted to buy " + shoppingItems + salesTaxAndDiscountQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithDiscountAndTax)
        End Sub

        ''' <summary>
        ''' The same discount-then-tax answer as 1011 and 1012, written as a "purchases" statement
        ''' followed by a separate question.
        ''' </summary>
        Private Sub Problem1013()
            Dim shoppingItems As String = ShoppingUtilities.GetItemsString(Me.Items)
            Dim totalItemsCost As Decimal = ShoppingUtilities.CalculateTotalItemsCost(Me.Items)
            Dim discountAmount As Decimal = ShoppingUtilities.CalculateDiscount(DiscountRate, totalItemsCost)
            Dim totalItemsCostWithDiscount As Decimal = totalItemsCost - discountAmount
            Dim salesTaxAmount As Decimal = ShoppingUtilities.CalculateSalesTax(SalesTaxRate, totalItemsCostWithDiscount)
            Dim totalItemsCostWithDiscountAndTax As Decimal = totalItemsCostWithDiscount + salesTaxAmount
            Dim salesTaxRateAsString As String = ShoppingUtilities.ToPercentString(SalesTaxRate)
            Dim discountRateAsString As String = ShoppingUtilities.ToPercentString(DiscountRate)
            Dim salesTaxAndDiscountQuestion As String = String.Empty
            Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                Case 0
                    salesTaxAndDiscountQuestion = ". How much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateAsString & " discount as well as a " & salesTaxRateAsString & " sales tax?"
                Case 1
                    salesTaxAndDiscountQuestion = ". How much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateAsString & " off the regular price and there was a sales tax of " & salesTaxRateAsString & "?"
                Case 2
                    salesTaxAndDiscountQuestion = ". How much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateAsString & " and there was also a " & salesTaxRateAsString & " sales tax?"
            End Select

            ProblemText = ProblemName.Name + " purchases " + shoppingItems + salesTaxAndDiscountQuestion
            ProblemSolution = ShoppingUtilities.ToCurrencyString(totalItemsCostWithDiscountAndTax)
        End Sub

    End Class

End Namespace
