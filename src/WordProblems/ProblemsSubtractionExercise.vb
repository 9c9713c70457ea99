' Builds and lays out a subtraction word-problem exercise, and produces its question text and
' answer from templates. ProblemsSubtractionValueSet holds the numbers, names, objects and
' template. Its CreateQuestion calls GetSolution and GetProblemText in
' ProblemsSubtractionUtilities to fill ProblemText and Solution. ProblemsSubtractionExercise
' copies those two strings into keyed labels. It sizes them, positions them with an answer line,
' and draws them. ProblemName stores a name and gender, reads and writes them as XML, and derives
' pronouns from the gender on request.
Imports System.Drawing
Imports System.Text.RegularExpressions

Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties


Namespace WordProblems

''' <summary>
''' Exercise made of two keyed labels, "problem" above "solution", with an optional answer line
''' under the solution. CreateStructure must run before any other layout call, because every other
''' member looks the labels up by key.
''' </summary>
Public Class ProblemsSubtractionExercise
    Inherits Exercise

    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    ''' <summary>
    ''' Supplies the ProblemText and Solution strings. The constructor replaces this default
    ''' instance with the caller's value set.
    ''' </summary>
    Private m_valueSet As New ProblemsSubtractionValueSet

    Sub New(ByVal valueSet As ProblemsSubtractionValueSet)
        MyBase.New()
        m_valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clears first so repeated calls do not add duplicate keys. Labels are added "solution" then
    ''' "problem", and Draw walks them in that order.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "solution")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "problem")
    End Sub

    ''' <summary>
    ''' Must follow CreateStructure and the value set's CreateQuestion, since it copies ProblemText
    ''' and Solution into the labels before measuring them. A missing font falls back to a 12-point
    ''' sans-serif font. The loop gives every label the plain color. The solution label is then
    ''' recolored with keyColor afterwards, so the key stands out.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        m_labels.Item("solution").Text = m_valueSet.Solution
        m_labels.Item("problem").Text = m_valueSet.ProblemText
        For Each label As XLabel In m_labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next
        m_labels.Item("solution").Color = keyColor
        m_answerLine.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' newWidth covers the whole exercise including the numbering area. Only the problem label is
    ''' resized, and its height is recomputed for the new width. Example: newWidth 300 with a
    ''' 30-pixel numbering area gives a 270-wide problem label and an OuterWidth of 300.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        m_labels.Item("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels.Item("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim problemWidth As Integer = m_labels.Item("problem").Width
        Me.InnerWidth = problemWidth
        Me.OuterWidth = problemWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Stacks the problem height, a 10-pixel gap, the solution height and, when visible, the answer
    ''' line's thickness. Example: 40 + 10 + 20 + 2 = 72. The 10-pixel gap must match the one used
    ''' in SetLocationTop.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = m_labels.Item("problem").Height
        Me.InnerHeight += 10
        Me.InnerHeight += m_labels.Item("solution").Height
        If m_answerLine.Visible Then Me.InnerHeight += m_answerLine.Width
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels.Item("solution").Width
    End Function

    ''' <summary>
    ''' Both labels start just past the numbering area. X2 works out to left + columnWidth, so the
    ''' answer line runs to the column's right edge. Example: left 100, numbering 30, columnWidth
    ''' 300 gives X1 130 and X2 400.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim leftMargin As Integer = left + ExerciseNumberingAreaWidth
        m_labels.Item("problem").Left = leftMargin
        m_labels.Item("solution").Left = leftMargin
        m_answerLine.X1 = m_labels.Item("solution").Left
        m_answerLine.X2 = m_labels.Item("solution").Left + columnWidth - ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The solution label sits the same 10 pixels below the problem label that
    ''' CalculateInnerHeightHorizontal reserves. The answer line is horizontal, drawn at the bottom
    ''' edge of the solution label.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_labels.Item("problem").Top = top
        m_labels.Item("solution").Top = top + m_labels.Item("problem").Height + 10
        m_answerLine.Y1 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
        m_answerLine.Y2 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels.Item("solution").Color = keyColor
    End Sub

    ''' <summary>
    ''' No editor exists for this exercise type, so the user is told so and False is returned.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Moves every label and both ends of the answer line by the same amount, so the layout set by
    ''' SetLocationLeft keeps its shape.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the field references, so the value set, labels, answer line and
    ''' exercise number are each cloned again. Without this the copy would share and change the
    ''' original's objects.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim ps As ProblemsSubtractionExercise = CType(MyBase.MemberwiseClone, ProblemsSubtractionExercise)
        ps.m_valueSet = CType(Me.m_valueSet.Clone, ProblemsSubtractionValueSet)
        ps.m_labels = CType(Me.m_labels.Clone, XLabelCollection)
        ps.m_answerLine = CType(Me.m_answerLine.Clone, XLine)

        ps.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return ps
    End Function

    ''' <summary>
    ''' The solution label is drawn only when drawKey is set, so a student copy hides the answer.
    ''' The answer line is drawn whenever it is visible, whether or not the key is drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each label As XLabel In m_labels
            If label.Key = "solution" Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class


''' <summary>
''' Default templates and text-building helpers for subtraction problems. The &lt;min&gt;,
''' &lt;sub&gt; and &lt;dif&gt; placeholders take the three numbers, &lt;obj&gt; the object words,
''' and &lt;n1&gt;, &lt;n2&gt;, &lt;nm1&gt;, &lt;nm2&gt;, &lt;nf1&gt; and &lt;nf2&gt; the names.
''' </summary>
Friend Module ProblemsSubtractionUtilities

    ''' <summary>
    ''' Builds six active templates. Each one leaves exactly one of &lt;min&gt;, &lt;sub&gt; and
    ''' &lt;dif&gt; out of the text, and that missing placeholder is what GetSolution treats as the
    ''' answer. A clone of the collection is returned.
    ''' </summary>
    Public Function GetDefaultTemplates() As TCollection(Of BasicOpsProblemTemplate)
        Dim templates As New TCollection(Of BasicOpsProblemTemplate)

        Dim template As BasicOpsProblemTemplate
        template = New BasicOpsProblemTemplate
        template.Text = "<min> <obj> are in the basket. <sub> <obj> are taken out of the basket. How many <obj> are in the basket now?"
        template.Active = True
        templates.Add(template)

        template = New BasicOpsProblemTemplate
        template.Text = "<min> <obj> were in the basket. Some of the <obj> were removed from the basket. Now there are <dif> <obj>. How many <obj> were removed from the basket?"
        template.Active = True
        templates.Add(template)

        template = New BasicOpsProblemTemplate
        template.Text = "Some <obj> were in the basket. <sub> <obj> were taken from the basket. Now there are <dif> <obj>. How many <obj> were in the basket before some of the <obj> were taken?"
        template.Active = True
        templates.Add(template)

        template = New BasicOpsProblemTemplate
        template.Text = "<min> <obj> are in the basket. <sub> are red and the rest are green. How many <obj> are green?"
        template.Active = True
        templates.Add(template)

        template = New BasicOpsProblemTemplate
        template.Text = "<nm1> has <sub> <obj>. <nm2> has <min> <obj>. How many more <obj> does <nm2> have than <nm1>?"
        template.Active = True
        templates.Add(template)

        template = New BasicOpsProblemTemplate
        template.Text = "<nf1> has <dif> fewer <obj> than <nf2>. <nf2> has <min> <obj>. How many <obj> does <nf1> have?"
        template.Active = True
        templates.Add(template)

        Return CType(templates.Clone, TCollection(Of BasicOpsProblemTemplate))
    End Function

    ''' <summary>
    ''' Same text as the first default template, returned as a fresh clone.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As BasicOpsProblemTemplate
        Dim template As New BasicOpsProblemTemplate
        template.Text = "<min> <obj> are in the basket. <sub> <obj> are taken out of the basket. How many <obj> are in the basket now?"
        template.Active = True

        Return CType(template.Clone, BasicOpsProblemTemplate)
    End Function

    ''' <summary>
    ''' Replaces the number, object and name placeholders of a template with their values.
    ''' </summary>
    Public Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralobject As String, ByVal numberFormat As NumberFormatType) As String
        Dim number1 As String = String.Empty
        Dim number2 As String = String.Empty
        Dim numberR As String = String.Empty

        ' Picks words or numerals for each number separately. Example: 15 becomes a numeral under
        ' NumbersLessThanTenAsWords, but a word from SmallNumToWord under NumbersToTwentyAsWords.
        ' With AllNumbersAsWords, values from 21 upward use NumberToWords. A format not listed
        ' leaves all three strings empty.
        Select Case numberFormat
            Case NumberFormatType.AllNumbersAsNumerals
                number1 = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                number2 = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                numberR = MyMath.Utilities.NumberToCurrentCultureFormat(result)
            Case NumberFormatType.NumbersLessThanTenAsWords
                If value1 < 10 Then number1 = ProblemUtilities.SmallNumToWord(value1).Trim Else number1 = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                If value2 < 10 Then number2 = ProblemUtilities.SmallNumToWord(value2).Trim Else number2 = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                If result < 10 Then numberR = ProblemUtilities.SmallNumToWord(result).Trim Else numberR = MyMath.Utilities.NumberToCurrentCultureFormat(result)
            Case NumberFormatType.NumbersToTwentyAsWords
                If value1 < 21 Then number1 = ProblemUtilities.SmallNumToWord(value1).Trim Else number1 = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                If value2 < 21 Then number2 = ProblemUtilities.SmallNumToWord(value2).Trim Else number2 = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                If result < 21 Then numberR = ProblemUtilities.SmallNumToWord(result).Trim Else numberR = MyMath.Utilities.NumberToCurrentCultureFormat(result)
            Case NumberFormatType.AllNumbersAsWords
                If value1 < 21 Then number1 = ProblemUtilities.SmallNumToWord(value1).Trim Else number1 = ProblemUtilities.NumberToWords(value1).Trim
                If value2 < 21 Then number2 = ProblemUtilities.SmallNumToWord(value2).Trim Else number2 = ProblemUtilities.NumberToWords(value2).Trim
                If result < 21 Then numberR = ProblemUtilities.SmallNumToWord(result).Trim Else numberR = ProblemUtilities.NumberToWords(result).Trim
        End Select

        Dim problemText As String = String.Empty
        problemText = template
        ' The placeholders contain no regex metacharacters, so Regex.Replace acts as a plain text
        ' substitution here.
        problemText = Regex.Replace(problemText, "<min>", number1)
        problemText = Regex.Replace(problemText, "<sub>", number2)
        problemText = Regex.Replace(problemText, "<dif>", numberR)

        ' Numbers are substituted before InsertObjects runs, so it receives the text with numbers
        ' already in place, along with the number format.
        problemText = ProblemUtilities.InsertObjects(problemText, singularObject, pluralobject, numberFormat)

        problemText = Regex.Replace(problemText, "<n1>", name1)
        problemText = Regex.Replace(problemText, "<n2>", name2)

        problemText = Regex.Replace(problemText, "<nm1>", nameMale1)
        problemText = Regex.Replace(problemText, "<nm2>", nameMale2)
        problemText = Regex.Replace(problemText, "<nf1>", nameFemale1)
        problemText = Regex.Replace(problemText, "<nf2>", nameFemale2)

        ' Capitalization runs last, on the fully substituted text.
        problemText = StringUtilities.CapitalizeText(problemText)

        Return problemText
    End Function

    ''' <summary>
    ''' The answer is the value whose placeholder the template leaves out. A blank template gives an
    ''' empty string. A template with none of the three placeholders gives "?".
    ''' </summary>
    Public Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
        If template.Trim = String.Empty Then Return String.Empty

        If Not (template.Contains("<sub>") OrElse template.Contains("<min>") OrElse template.Contains("<dif>")) Then Return "?"

        Dim solution As String = String.Empty
        ' Select Case False runs the first Case whose condition is False, that is, the first
        ' missing placeholder. Its branch then requires the other two to be present, or the result
        ' is "?". Example: the template "<min> ... <sub> are red ... green?" lacks <dif>, so the
        ' answer is Result. If all three are present, no branch runs and an empty string is
        ' returned. Answers are always numerals, whatever the NumberFormat.
        Select Case False
            Case template.Contains("<min>")
                If Not template.Contains("<sub>") OrElse Not template.Contains("<dif>") Then Return "?"
                solution = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
            Case template.Contains("<sub>")
                If Not template.Contains("<min>") OrElse Not template.Contains("<dif>") Then Return "?"
                solution = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
            Case template.Contains("<dif>")
                If Not template.Contains("<sub>") OrElse Not template.Contains("<min>") Then Return "?"
                solution = MyMath.Utilities.NumberToCurrentCultureFormat(result)
        End Select
        Return solution
    End Function

End Module

''' <summary>
''' Holds the values of a specific instantiation of a SubtractionProblem
''' </summary>
''' <remarks></remarks>
Public Class ProblemsSubtractionValueSet
    Implements ICloneable, IWriteRead

    Public Property [ItemIndex] As Integer
    Public Property [Value1] As Integer
    Public Property [Value2] As Integer
    Public Property [Result] As Integer
    Public Property [ProblemText] As String = String.Empty
    Public Property [ProblemTemplate] As String = String.Empty
    Public Property [Solution] As String = String.Empty
    Public Property [SingularObject] As String = String.Empty
    Public Property [PluralObject] As String = String.Empty
    Public Property [Name1] As String = String.Empty
    Public Property [Name2] As String = String.Empty
    Public Property [NameMale1] As String = String.Empty
    Public Property [NameMale2] As String = String.Empty
    Public Property [NameFemale1] As String = String.Empty
    Public Property [NameFemale2] As String = String.Empty
    Public Property [NumberFormat] As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

    ''' <summary>
    ''' Value1, Value2, Result, the template, the names, the objects and NumberFormat must all be
    ''' set before this call. Solution and ProblemText are overwritten from them.
    ''' </summary>
    Public Sub CreateQuestion()
        Me.Solution = ProblemsSubtractionUtilities.GetSolution(Me.ProblemTemplate, Me.Value1, Me.Value2, Me.Result)
        Me.ProblemText = ProblemsSubtractionUtilities.GetProblemText(Me.Value1, Me.Value2, Me.Result, Me.ProblemTemplate, Me.Name1, Me.Name2, Me.NameMale1, Me.NameMale2, Me.NameFemale1, Me.NameFemale2, Me.SingularObject, Me.PluralObject, Me.NumberFormat)
    End Sub

    ''' <summary>
    ''' Writes only the generated problemText and solution strings as attributes of a "valueSet"
    ''' element, not the inputs that produced them.
    ''' </summary>
    Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
        If writer IsNot Nothing Then
            With writer
                .WriteStartElement("valueSet")

                'attributes that could be calculated by CreateQuestion:
                .WriteAttributeString("problemText", Me.ProblemText)
                .WriteAttributeString("solution", Me.Solution)

                .WriteEndElement()
            End With
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attribute names are compared in lower case, so "problemText" matches "problemtext" in any
    ''' casing. Other attributes on the current node are ignored.
    ''' </summary>
    Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then
            Dim attributeName As String

            myIterator.Current.MoveToFirstAttribute()
            attributeName = myIterator.Current.Name.ToLowerInvariant
            If attributeName = "problemText".ToLowerInvariant Then
                Me.ProblemText = myIterator.Current.Value
            ElseIf attributeName = "solution".ToLowerInvariant Then
                Me.Solution = myIterator.Current.Value

            End If

            While myIterator.Current.MoveToNextAttribute
                attributeName = myIterator.Current.Name.ToLowerInvariant
                If attributeName = "problemText".ToLowerInvariant Then
                    Me.ProblemText = myIterator.Current.Value
                ElseIf attributeName = "solution".ToLowerInvariant Then
                    Me.Solution = myIterator.Current.Value

                End If
            End While
        End If

        ' When neither string was stored, the values are read from the parent node's attributes
        ' instead, and the text is rebuilt by CreateQuestion.
        If Me.ProblemText.Trim = String.Empty AndAlso Me.Solution.Trim = String.Empty Then
            'the valueSet node held only attribute strings ("Value1", "ProblemTemplate"...), but none contained data ("<Value1></Value1>", "<ProblemTemplate>...</ProblemTemplate>")

            myIterator.Current.MoveToParent()

            If myIterator IsNot Nothing Then

                Dim attributeName As String

                'Valueset nodes should always have at least one attribute, the index
                myIterator.Current.MoveToFirstAttribute()
                ' The first parent attribute is taken as the index whatever its name. Matching by
                ' name then starts from the second attribute.
                Me.ItemIndex = MyMath.Utilities.IntegerStringToInvariantInteger(myIterator.Current.Value)
                While myIterator.Current.MoveToNextAttribute
                    attributeName = myIterator.Current.Name.ToLowerInvariant
                    If attributeName = "value1".ToLowerInvariant Then
                        ' Value1, Value2 and Result are converted with CInt, while the index goes
                        ' through IntegerStringToInvariantInteger.
                        Me.Value1 = CInt(myIterator.Current.Value)
                    ElseIf attributeName = "value2".ToLowerInvariant Then
                        Me.Value2 = CInt(myIterator.Current.Value)
                    ElseIf attributeName = "result".ToLowerInvariant Then
                        Me.Result = CInt(myIterator.Current.Value)
                    ElseIf attributeName = "problemtemplate".ToLowerInvariant Then
                        Me.ProblemTemplate = myIterator.Current.Value
                    ElseIf attributeName = "singularobject".ToLowerInvariant Then
                        Me.SingularObject = myIterator.Current.Value
                    ElseIf attributeName = "pluralobject".ToLowerInvariant Then
                        Me.PluralObject = myIterator.Current.Value
                    ElseIf attributeName = "name1".ToLowerInvariant Then
                        Me.Name1 = myIterator.Current.Value
                    ElseIf attributeName = "name2".ToLowerInvariant Then
                        Me.Name2 = myIterator.Current.Value
                    ElseIf attributeName = "numberformat".ToLowerInvariant Then
                        ' CType from a string to the enum converts through the enum's integer
                        ' type, so the attribute must hold the numeric value.
                        Me.NumberFormat = CType(myIterator.Current.Value, NumberFormatType)

                    End If
                End While
            End If
            CreateQuestion()
        End If

    End Sub

    ''' <summary>
    ''' Every field is a value type or an immutable string, so MemberwiseClone yields an independent
    ''' copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function
End Class

''' <summary>
''' A name with a gender and an active flag. The pronoun properties are filled only when SetPronouns
''' is called, and they are not written to or read from XML.
''' </summary>
Public Class ProblemName
    Implements ICloneable

    Public Property [Index] As Integer
    Public Property [Name] As String = String.Empty
    Public Property [Gender] As String = String.Empty
    Public Property [Active] As Boolean = True

    Public Property [ObjectivePronoun] As String
    Public Property [SubjectivePronoun] As String
    Public Property [PossessivePronoun] As String

    ''' <summary>
    ''' Gender is compared in lower case. Any value other than "female", including an empty one,
    ''' gets the male pronouns.
    ''' </summary>
    Public Sub SetPronouns()
        Select Case Me.Gender.ToLower(Globalization.CultureInfo.InvariantCulture)
            Case "female"
                Me.ObjectivePronoun = "her"
                Me.SubjectivePronoun = "she"
                Me.PossessivePronoun = "her"
            Case "male"
                Me.ObjectivePronoun = "him"
                Me.SubjectivePronoun = "he"
                Me.PossessivePronoun = "his"
            Case Else
                Me.ObjectivePronoun = "him"
                Me.SubjectivePronoun = "he"
                Me.PossessivePronoun = "his"
        End Select
    End Sub

    ''' <summary>
    ''' Writes a "shopper" element. Active is written through CStr, so it reads back through CBool
    ''' in SelectAttribute, and gender is stored in lower case.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            With writer
                .WriteStartElement("shopper")
                .WriteAttributeString("active", CStr(Me.Active))
                .WriteAttributeString("name", Me.Name)
                .WriteAttributeString("gender", Me.Gender.ToLower(Globalization.CultureInfo.InvariantCulture))
                .WriteEndElement()
            End With
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Visits every attribute of the current node in order and hands each to SelectAttribute. A
    ''' node without attributes leaves the defaults unchanged.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If myIterator IsNot Nothing Then
            If myIterator.Current.HasAttributes Then
                myIterator.Current.MoveToFirstAttribute()
                SelectAttribute(myIterator.Current.Name, myIterator.Current.Value)
                While myIterator.Current.MoveToNextAttribute
                    SelectAttribute(myIterator.Current.Name, myIterator.Current.Value)
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Names are matched case-insensitively, and unknown attributes are ignored. Gender is
    ''' lower-cased so SetPronouns and WriteXml see one consistent form.
    ''' </summary>
    Private Sub SelectAttribute(ByVal name As String, ByVal value As String)
        Select Case name.ToLowerInvariant
            Case "active"
                Me.Active = CBool(value)
            Case "name"
                Me.Name = value
            Case "gender"
                Me.Gender = value.ToLower(Globalization.CultureInfo.InvariantCulture)
        End Select

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function

End Class

End Namespace
