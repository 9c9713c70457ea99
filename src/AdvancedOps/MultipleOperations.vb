' Builds a set of arithmetic exercises from text patterns, turning each pattern into random
' numbers, exponents and operator tokens that a MultipleOperationsExpression then evaluates. The
' constructor loads the patterns from the settings file, or uses the defaults when that fails.
' GenerateNewData fills Expressions, CreateExercises wraps each expression in an on-screen
' exercise in the same order, and LoadExpressionsDisplay pushes the current formatting options
' into them. Options shown in the property grid either trigger a full regeneration or only a
' reprocess of the existing expressions. The settings, the patterns and the exercises are saved to
' and restored from XML.
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items

Namespace AdvancedOps

  ''' <summary>
  ''' Keeps two parallel collections: Expressions holds the generated data, and the base Items holds
  ''' one exercise per expression at the same index, so both must be rebuilt together.
  ''' </summary>
  Public Class MultipleOperations
    Inherits DocData.ExerciseSet

#Region " Properties "

    ''' <summary>
    ''' One expression per exercise; cleared and refilled by GenerateNewData, and appended to by
    ''' ReadExercises when a document is opened.
    ''' </summary>
    Private _expressions As New TCollection(Of MultipleOperationsExpression)
    Public ReadOnly Property Expressions() As TCollection(Of MultipleOperationsExpression)
      Get
        Return _expressions
      End Get
    End Property

    ''' <summary>
    ''' Set by LoadPatternsCollection when constructed, replaced by ReadPatternsCollection on open,
    ''' and replaced outright by the patterns editor's collection when that dialog is accepted.
    ''' </summary>
    Private _patterns As New TCollection(Of PatternItem)
    Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
      Get
        Return _patterns
      End Get
    End Property

    ''' <summary>
    ''' Upper bound of the random operands, inclusive: GenerateNewData draws with Next(low, high +
    ''' 1), so the default range 1 to 9 can yield 9.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh() As Integer
      Get
        Return _rangeHigh
      End Get
      Set(ByVal highValue As Integer)
        _rangeHigh = highValue
      End Set
    End Property

    ''' <summary>
    ''' Lower bound of the random operands; GenerateNewData passes it through CheckMinValue together
    ''' with RangeHigh before drawing any numbers.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow() As Integer
      Get
        Return _rangeLow
      End Get
      Set(ByVal lowValue As Integer)
        _rangeLow = lowValue
      End Set
    End Property

    ''' <summary>
    ''' Kept as text and parsed by GetDecimalPlaces when data is generated; the values it yields set
    ''' how many decimal places each "d" operand gets.
    ''' </summary>
    Private _decimalPlaces As String = CStr(0)
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DecimalPlaces() As String
      Get
        Return _decimalPlaces
      End Get
      Set(ByVal value As String)
        _decimalPlaces = value
      End Set
    End Property

    ''' <summary>
    ''' Only the first character is used, parsed with CInt, so "3 decimals" gives 3; this relies on
    ''' every listed choice starting with a single digit from 1 to 6.
    ''' </summary>
    Private _maxDecimalPlaces As String = "3 decimals"
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"1 decimal", "2 decimals", "3 decimals", "4 decimals", "5 decimals", "6 decimals"})>
    Public Property MaxDecimalPlaces() As String
      Get
        Return _maxDecimalPlaces
      End Get
      Set(ByVal value As String)
        _maxDecimalPlaces = value
      End Set
    End Property

    ''' <summary>
    ''' Kept as text and parsed by GetExponents when data is generated; the values it yields are
    ''' used for each "e" in a pattern.
    ''' </summary>
    Private _exponents As String = CStr(2)
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorExponents), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Exponents() As String
      Get
        Return _exponents
      End Get
      Set(ByVal value As String)
        _exponents = value
      End Set
    End Property

    ''' <summary>
    ''' The setter throws away whatever is assigned and always stores an empty string; the property
    ''' only anchors the edit button in the grid, and the patterns themselves live in Patterns.
    ''' </summary>
    Private _editPatterns As String = String.Empty
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property EditPatterns() As String
      Get
        Return _editPatterns
      End Get
      Set(ByVal value As String)
        value = String.Empty
        _editPatterns = value
      End Set
    End Property

    ''' <summary>
    ''' Converted with BooleanToInteger into each expression's MultiplicationFormat, both when
    ''' expressions are created and on every display refresh.
    ''' </summary>
    Private _useDotForMultiplication As Boolean
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"x_", "⋅"})>
    Public Property UseDotForMultiplication() As Boolean
      Get
        Return _useDotForMultiplication
      End Get
      Set(ByVal value As Boolean)
        _useDotForMultiplication = value
      End Set
    End Property

#End Region

#Region " Interface "

    ''' <summary>
    ''' Inserts this set's options between the base class's initial and final properties. The Tag on
    ''' each entry decides what a change triggers: ExerciseSetGenerate entries (range, decimals,
    ''' exponents) draw new numbers, while ExerciseSetUpdate entries (rounding, dot) keep the
    ''' numbers and only reprocess or redisplay them.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

      Dim propEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
      Dim propEnumEnd As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

      propEnumerator = MyBase.GetInitialProperties(propGrid)

      propEnumEnd = propGrid.AppendProperty(propEnumerator, 12, "Edit Patterns", Me, "EditPatterns", String.Empty)
      With propEnumEnd.Property
        .Feel = propGrid.GetRegisteredFeel("editbutton")
        .ImageIndex = 0
        'NOTE: intentionally not setting this property AlreadyCreated because this property shows the EditorBox and is used to edit the patterns collection which is not saved in the object's own properties
        .Tag = PropertyTagEnumeration.Refresh
        .Comment = "Opens the patterns editor."
      End With

      ' Built from the same bounds as the validators on RangeHigh and RangeLow, and formatted with
      ' the current culture so the hint matches how numbers appear to the user.
      Dim valueRange As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)

      propEnumEnd = propGrid.AppendProperty(propEnumerator, 1, "Range High", Me, "RangeHigh", String.Empty)
      propEnumEnd.Property.Comment = "Sets the high end of the value range. Valid values: " & valueRange
      propEnumEnd.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnumEnd = propGrid.AppendProperty(propEnumerator, 1, "Range Low", Me, "RangeLow", String.Empty)
      propEnumEnd.Property.Comment = "Sets the low end of the value range. Valid values: " & valueRange
      propEnumEnd.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      propEnumEnd = propGrid.AppendProperty(propEnumerator, 8001, "Decimals", Me, "DecimalPlaces", String.Empty)
      propEnumEnd.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      propEnumEnd.Property.Comment = "Sets the number of decimal places in the decimal values."

      ' Tagged for update only, so changing the rounding reprocesses the existing answers through
      ' ExerciseSetUpdate instead of drawing new operands.
      propEnumEnd = propGrid.AppendProperty(propEnumerator, 1, "Round Fractional Answers", Me, "MaxDecimalPlaces", String.Empty)
      propEnumEnd.Property.Feel = propGrid.GetRegisteredFeel("list")
      propEnumEnd.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      propEnumEnd.Property.Comment = "Sets the number of decimal places to round fractional answers to."

      propEnumEnd = propGrid.AppendProperty(propEnumerator, 1, "Exponents", Me, "Exponents", String.Empty)
      propEnumEnd.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      propEnumEnd.Property.Comment = "Sets the number of exponents."

      ' Shown as a checkbox; tagged for update because the dot only changes how the expression is
      ' displayed.
      propEnumEnd = propGrid.AppendProperty(propEnumerator, 2, "Use Dot for Multiplication", Me, "UseDotForMultiplication", String.Empty)
      propEnumEnd.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      propEnumEnd.Property.Value.Look = New PropertyCheckboxLook()
      propEnumEnd.Property.Comment = "Determines whether the dot operator is used to denote multiplication rather than the multiplication sign."
      propEnumEnd.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

      MyBase.GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName must be set before GetSetReferenceIsActive is called, because that call looks up
    ''' the set by this name; the patterns are loaded last.
    ''' </summary>
    Public Sub New()
      ElementName = "AdvancedOps.MultipleOperations"

      Name = "Multiple Operations"
      IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)

      Instructions.Text = "Find the solution."
      HasAnswerBank = True
      HasOrderableAnswerBank = True

      LoadPatternsCollection()
    End Sub

    ''' <summary>
    ''' Falls back to GetDefaultPatterns whenever the patterns file path comes back empty, the
    ''' document cannot be loaded, the file is not a MultipleOperationsPatterns data file, or no
    ''' pattern could be read from it.
    ''' </summary>
    Private Sub LoadPatternsCollection()
      Dim patternsFilePath As String = MultipleOperationsUtilities.VerifyFilePath(My.Forms.FormWorkspace.AppSettings.MyFilePaths.MultipleOpsPatternsFilePath)
      If patternsFilePath = String.Empty Then
        _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        Return
      End If

      Dim xmlDoc As New Xml.XmlDocument
      xmlDoc = MultipleOperationsUtilities.GetXmlDocument(patternsFilePath)
      If xmlDoc Is Nothing Then
        _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        Return
      End If

      Dim xpNav As Xml.XPath.XPathNavigator = xmlDoc.CreateNavigator
      If XmlUtilities.DataFileTypeIsMatch(xpNav, "MultipleOperationsPatterns") = False Then
        _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        Return
      End If

      Dim xpIter As Xml.XPath.XPathNodeIterator

      Dim newPattern As PatternItem

      ' Takes the first Patterns element in the namespace and then walks its element children, one
      ' per pattern.
      xpIter = xpNav.SelectDescendants("Patterns", "http://www.zallalor.com", True)
      xpIter.MoveNext()
      xpIter = xpIter.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

      If xpIter.Count > 0 Then
        While xpIter.MoveNext()

          Try

            newPattern = New PatternItem
            ' Attributes are read by position, not by name: the first is taken as the active flag
            ' and the second as the pattern text, the same order WritePatternsCollection writes
            ' them in.
            xpIter.Current.MoveToFirstAttribute()
            ' CType throws InvalidCastException when the attribute text is not a Boolean, such as
            ' when the element has no attributes; the catch below skips that entry and the loop
            ' moves on.
            newPattern.Active = CType(xpIter.Current.Value(), Boolean)
            xpIter.Current.MoveToNextAttribute()
            newPattern.Value = xpIter.Current.Value
            Patterns.Add(newPattern)

          Catch ex As InvalidCastException
            'do nothing here (no attribute data)
          End Try

          ' Moves the navigator back from its attribute to the element, so the enclosing
          ' iterator's next MoveNext carries on from the element.
          xpIter.Current.MoveToParent()

        End While
      End If

      If Patterns.Count = 0 Then _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      CreateExercises()
      LoadExpressionsDisplay()
      MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
      ProcessExpressions()
      LoadExpressionsDisplay()
      MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
      CreateExercises()
      LoadExpressionsDisplay()
      RefreshStructure()
      MyBase.SetupAfterOpen(width)
    End Sub

#End Region

#Region " Tasks "

    ''' <summary>
    ''' For every exercise it picks a random active pattern, then expands that pattern character by
    ''' character into parse components. The whole pattern is redrawn until the new component values
    ''' differ from every earlier expression. After 1001 attempts a duplicate is kept and counted.
    ''' Each accepted expression is processed at once.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
      'first, determine the structural bounds of the set.

      Dim lowValue, highValue As Integer
      lowValue = Me.RangeLow
      highValue = Me.RangeHigh
      lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

      'begin populating patterns collection by loading active pattern values into an array.
      '  this array will be the source of pattern choices for each expression generation.
      'populate exercises with a specific pattern by randomly choosing from active pattern
      '  values and assigning that value to the exercises pattern property.
      'traverse each exercise pattern character by character
      '  determine whether character represents a number or operator.
      '  if is a number, assign a random value and save as a parse component.
      '  if is a special character (operator or delimiter), save as a parse component.
      'call the method that processes the exercise parse components.

      Dim patternCount As Integer
      Dim activePatterns As New ArrayList
      Dim mocExercise As MultipleOperationsExpression

      For Each pattern As PatternItem In Me.Patterns
        If pattern.Active Then activePatterns.Add(pattern.Value)
      Next

      ' With no active pattern the set still generates, using a simple addition of two integers.
      If activePatterns.Count = 0 Then activePatterns.Add("n + n")

      Me.Expressions.Clear()

      For exerciseIntStart As Integer = 0 To (NumberOfExercises - 1)
        'create the exercise and assign its properties

        mocExercise = New MultipleOperationsExpression
        mocExercise.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))

        ' Next(count) returns 0 to count - 1, so every active pattern is equally likely; with
        ' three active patterns the index is 0, 1 or 2.
        patternCount = MyRandom.Next(activePatterns.Count)
        mocExercise.Pattern = CStr(activePatterns(patternCount))
        mocExercise.MultiplicationFormat = Utilities.BooleanToInteger(Me.UseDotForMultiplication)

        Me.Expressions.Add(mocExercise)
      Next

      ' Both arrays are read through GetDecimalCounter while the patterns are expanded, so each
      ' "d" and "e" draws its value from them, not from the random generator directly.
      Dim exponentValues() As Integer = MyMath.Utilities.GetExponents(Me.Exponents, 100)
      Dim decimals() As Integer = MyMath.Utilities.GetDecimalPlaces(Me.DecimalPlaces, 100)

      Dim component As ParseComponent
      Dim patternChar As String = String.Empty
      Dim randValue As Integer
      Dim randValueDecimalFormattedRemoveLeadingZero As String = String.Empty
      Dim randValueExponent As String = String.Empty
      Dim decimalCount As Integer
      Dim duplicate As Boolean

      ' Reset here because DuplicateCount only counts duplicates from this generation run.
      Me.DuplicateCount = 0

      For patternIntStart As Integer = 0 To Me.Expressions.Count - 1
        mocExercise = Me.Expressions.Item(patternIntStart)

        ' Runs 0 to 1000, which is 1001 attempts; the last attempt, tries = 1000, accepts the
        ' expression even if it is a duplicate.
        For tries As Integer = 0 To 1000
          ' For example, pattern "n + n" with range 1 to 9 could give the components "4", "+",
          ' "7"; spaces and "=" produce nothing, and any character not listed below is skipped
          ' silently as well.
          For stringCount As Integer = 0 To mocExercise.Pattern.Length - 1
            patternChar = mocExercise.Pattern.Substring(stringCount, 1)

            Select Case patternChar
              Case "n"
                ' Both ends of the range are included, as the upper bound passed to Next is
                ' highValue + 1.
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, CStr(MyRandom.Next(lowValue, highValue + 1)))
                mocExercise.ParseComponents.Add(component)

              Case "d"
                randValue = MyRandom.Next(lowValue, highValue + 1)
                decimalCount = decimals(MyMath.Utilities.GetDecimalCounter())
                ' Turns the random integer into a decimal string with decimalCount places; this
                ' string, not randValue, is what the component stores.
                randValueDecimalFormattedRemoveLeadingZero = MyMath.Utilities.GetDecimalValue(randValue, decimalCount)
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, randValueDecimalFormattedRemoveLeadingZero)
                mocExercise.ParseComponents.Add(component)

              Case "e"
                randValueExponent = CStr(exponentValues(MyMath.Utilities.GetDecimalCounter()))
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, randValueExponent)
                mocExercise.ParseComponents.Add(component)

              Case "^"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.ExpSymbol, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case "("
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case ")"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case "["
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case "]"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case "*"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case "/"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case "+"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case "-"
                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, patternChar)
                mocExercise.ParseComponents.Add(component)

              Case " ", "="
                'do nothing

            End Select
          Next

          'check for duplicate
          'if exists, then try again
          'if hasn't found a duplicate by attempt 1000,
          '  then accept as unique and generate MOC data

          For exerciseIntDupCheck As Integer = 0 To patternIntStart - 1

            If mocExercise.ParseComponents.Count = Expressions.Item(exerciseIntDupCheck).ParseComponents.Count Then
              duplicate = True

              For i As Integer = 0 To mocExercise.ParseComponents.Count - 1
                If mocExercise.ParseComponents.Item(i).Value <> Expressions.Item(exerciseIntDupCheck).ParseComponents.Item(i).Value Then
                  duplicate = False
                End If
              Next

              ' One matching earlier expression is enough, so the search stops with duplicate
              ' still True.
              If duplicate Then Exit For

            Else
              duplicate = False
            End If
          Next

          If duplicate = False Then
            'unique exercise: generate the MOC data and save to the exercise set
            mocExercise.Process()

            Exit For

          Else
            ' On the last attempt the duplicate is accepted and processed anyway, and it is
            ' counted so the set can flag it.
            If tries = 1000 Then
              mocExercise.Process()
              Me.DuplicateCount += 1
            Else
              ' Components are appended on each pass, so they must be cleared before the next
              ' attempt, or the new components would stack onto the rejected ones.
              mocExercise.ParseComponents.Clear()
            End If
          End If

        Next
      Next

      ' ShowDuplicates is only ever set here, never cleared.
      If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Keeps every operand and re-evaluates each expression with the current rounding, so an update
    ''' changes the answers but not the questions.
    ''' </summary>
    Private Sub ProcessExpressions()
      For Each expr As MultipleOperationsExpression In Me.Expressions
        expr.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
        expr.Process()
      Next
    End Sub

    ''' <summary>
    ''' Rebuilds the on-screen exercises from Expressions. ExerciseIndex is the position in both
    ''' collections, starting at 0, and EditItem uses it to find the answer bank entry.
    ''' </summary>
    Private Sub CreateExercises()
      'empty the exercise-screen collection
      MyBase.Items.Clear()

      'go through the data collection and add a new exercise per data

      Dim newExercise As MultipleOperationsExercise
      Dim count As Integer

      For Each expr As MultipleOperationsExpression In Me.Expressions
        newExercise = New MultipleOperationsExercise(expr)
        newExercise.ExerciseIndex = count
        MyBase.Items.Add(newExercise)

        count += 1
      Next

    End Sub

    Public Overrides Sub Refresh()
      MyBase.Refresh()
      RefreshStructure()
    End Sub

    ''' <summary>
    ''' Pushes the rounding and multiplication format into every expression before it builds its
    ''' display text. The second loop then reattaches the expressions to the exercises by position,
    ''' which relies on Items having been built in the same order as Expressions.
    ''' </summary>
    Private Sub LoadExpressionsDisplay()
      For Each expr As MultipleOperationsExpression In Me.Expressions
        expr.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
        expr.MultiplicationFormat = Utilities.BooleanToInteger(Me.UseDotForMultiplication)
        expr.SetDisplayValue()
      Next

      Dim intCount As Integer

      For Each mopExercise As MultipleOperationsExercise In MyBase.Items
        mopExercise.Expression = Me.Expressions(intCount)

        intCount += 1
      Next
    End Sub

    ''' <summary>
    ''' Applies fonts and colors first, then sets the answer lines, and calculates each exercise's
    ''' dimensions last, so that the sizes are worked out after those settings are applied.
    ''' </summary>
    Private Sub RefreshStructure()
      For Each ex As MultipleOperationsExercise In MyBase.Items
        ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
        ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
      Next

      SetAnswerLines()

      For Each ex As MultipleOperationsExercise In MyBase.Items
        ex.CalculateDimensions()
      Next
    End Sub

    ''' <summary>
    ''' Gives every answer line the width of the widest answer label, so all lines match; labels of
    ''' 40, 55 and 30 give every exercise a width of 55. With no items the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
      Dim answerExercise As Exercise
      Dim width As Integer
      Dim maxWidth As Integer

      For Each answerExercise In MyBase.Items
        width = answerExercise.AcquireAnswerLabelWidth()

        If width > maxWidth Then maxWidth = width
      Next

      For Each answerExercise In MyBase.Items
        answerExercise.AnswerLineWidth = maxWidth
        answerExercise.SetAnswerLineOptions(Appearance.AnswerLines)
      Next
    End Sub

#End Region

#Region " IO "

    ''' <summary>
    ''' Writes the settings, then the patterns, then the base class's data, then one child per
    ''' exercise, all inside a single element named after ElementName; ReadElement finds the
    ''' Patterns and Exercises parts again by element name.
    ''' </summary>
    Public Overrides Function WriteElement(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = WritePatternsCollection(writer)

      writer = MyBase.WriteElement(writer)

      'write the data and then the exercises

      writer.WriteStartElement("Exercises", "http://www.zallalor.com")
      Dim ex As MultipleOperationsExercise
      For Each currentItem As Item In MyBase.Items
        ex = CType(currentItem, MultipleOperationsExercise)
        writer = ex.WriteXml(writer)
      Next
      writer.WriteEndElement() 'Exercises

      writer.WriteEndElement() 'Me.ElementName

      Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and the base options; the patterns and the exercises are not part of
    ''' the options.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteOptions(writer)

      Return writer
    End Function

    ''' <summary>
    ''' Restores the settings, then the patterns, then the expressions; nothing is read when the
    ''' iterator is Nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing = False Then

        XmlUtilities.ReadProperties(iterator, Me, "General")

        Dim xpIterPatterns As Xml.XPath.XPathNodeIterator

        xpIterPatterns = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        ReadPatternsCollection(xpIterPatterns)

        Dim xpIterExercises As Xml.XPath.XPathNodeIterator

        xpIterExercises = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ReadExercises(xpIterExercises)

        MyBase.ReadElement(iterator)

      End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing = False Then
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
      End If
    End Sub

    ''' <summary>
    ''' Writes active before value on each Pattern element, because both readers take the attributes
    ''' by position in that order.
    ''' </summary>
    Private Function WritePatternsCollection(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
      Dim mopItem As PatternItem

      writer.WriteStartElement("Patterns", "http://www.zallalor.com")

      For Each mopItem In Me.Patterns
        writer.WriteStartElement("Pattern")
        writer.WriteAttributeString("active", CStr(mopItem.Active))
        writer.WriteAttributeString("value", mopItem.Value)
        writer.WriteEndElement()
      Next

      writer.WriteEndElement()

      Return writer

    End Function

    ''' <summary>
    ''' Clears the patterns loaded when the set was constructed, so the saved document's patterns
    ''' replace them instead of adding to them.
    ''' </summary>
    Private Sub ReadPatternsCollection(ByVal iteratorPatterns As Xml.XPath.XPathNodeIterator)
      If iteratorPatterns Is Nothing Then Return

      Patterns.Clear()

      Dim mopPatternItem As PatternItem

      iteratorPatterns.MoveNext()
      iteratorPatterns = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

      If iteratorPatterns.Count > 0 Then

        Dim xpi As Xml.XPath.XPathNodeIterator

        While iteratorPatterns.MoveNext()

          mopPatternItem = New PatternItem

          xpi = iteratorPatterns.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
          ' As in LoadPatternsCollection, the first attribute is taken as the active flag and the
          ' second as the pattern text.
          xpi.Current.MoveToFirstAttribute()
          mopPatternItem.Active = CType(xpi.Current.Value, Boolean)
          xpi.Current.MoveToNextAttribute()
          mopPatternItem.Value = xpi.Current.Value

          Patterns.Add(mopPatternItem)

        End While
      End If

    End Sub

    ''' <summary>
    ''' Each exercise element may hold several child elements, and each one becomes its own
    ''' expression, read in document order. The rounding is set before ReadXml so the expression has
    ''' it while it is read. Expressions is not cleared here, so the read expressions are added
    ''' after any already present.
    ''' </summary>
    Private Sub ReadExercises(ByVal iteratorExercises As Xml.XPath.XPathNodeIterator)
      iteratorExercises.MoveNext()
      iteratorExercises = iteratorExercises.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

      If iteratorExercises.Count > 0 Then

        Dim expressionIterator As Xml.XPath.XPathNodeIterator
        Dim expression As MultipleOperationsExpression

        While iteratorExercises.MoveNext()

          expressionIterator = iteratorExercises.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

          While expressionIterator.MoveNext
            expression = New MultipleOperationsExpression
            expression.MaxDecimalPlaces = CInt(Me.MaxDecimalPlaces.Substring(0, 1))
            expression.ReadXml(expressionIterator)
            Expressions.Add(expression)
          End While

        End While
      End If
    End Sub

#End Region

#Region " Editor "

    ''' <summary>
    ''' Returns True only when the item is a MultipleOperationsExercise and its editor reports a
    ''' change. The answer bank entry at the exercise's index is then replaced with the edited
    ''' expression's new solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
      If item Is Nothing = False Then
        If item.ItemType = ItemTypeEnumeration.Exercise Then
          Dim mopExercise As MultipleOperationsExercise = TryCast(item, MultipleOperationsExercise)
          If mopExercise Is Nothing = False Then
            If mopExercise.Edit() Then
              AnswerBank.ChangeAnswerBank(mopExercise.ExerciseIndex, mopExercise.Expression.Solution)
              Return True
            End If
          End If
        End If
      End If

      Return False
    End Function

    ''' <summary>
    ''' The dialog gets the current patterns and settings. Only the patterns are taken back on OK,
    ''' and the set is then fully regenerated with them, so every exercise gets new numbers.
    ''' Cancelling leaves everything unchanged and returns False.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
      Using dialog As New PatternsEditor
        dialog.Patterns = Me.Patterns
        dialog.RangeHigh = Me.RangeHigh
        dialog.RangeLow = Me.RangeLow
        dialog.DecimalPlaces = Me.DecimalPlaces
        dialog.Exponents = Me.Exponents
        dialog.MaxDecimalPlaces = Me.MaxDecimalPlaces

        Dim result As DialogResult = dialog.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
          Me._patterns = dialog.Patterns
          Me.ExerciseSetGenerate()
          Return True
        End If
      End Using

      Return False
    End Function

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing this set's expression and pattern collections,
    ''' so both are replaced with clones of their own before the result is passed to the Clone
    ''' overload that takes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim mop As MultipleOperations = CType(Me.MemberwiseClone, MultipleOperations)
      mop._expressions = CType(Expressions.Clone, TCollection(Of MultipleOperationsExpression))
      mop._patterns = CType(Patterns.Clone, TCollection(Of PatternItem))
      mop = CType(Clone(mop), MultipleOperations)
      Return mop
    End Function

#End Region

  End Class

End Namespace
