Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' Base of every activity. A subclass fills Items with its exercises (GenerateNewData,
''' CreateExercises, CreateStructure) and then calls the base generate, update and open steps, which
''' keep the answer bank in step. The base lays the set out on a page: instructions, then the
''' exercises in rows, then the answer bank.
''' </summary>
Public MustInherit Class ExerciseSet
    Inherits Element

#Region "Constants"
    ''' <summary>Horizontal gap between the exercise number and the exercise, in 100ths of an inch.</summary>
    Private Const NumberingGap As Integer = 8
    ''' <summary>Vertical gap between the instructions, the exercises and the answer bank.</summary>
    Private Const BlockSpacing As Integer = 15
#End Region

#Region "Constructors"
    Protected Sub New()
        ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet
    End Sub
#End Region

#Region "Properties"
    ''' <summary>The program's one random source (FormWorkspace.MyRandom), as the activities call it.</summary>
    Protected Shared ReadOnly Property MyRandom As Random
        Get
            Return FormWorkspace.MyRandom
        End Get
    End Property

    ''' <summary>Gets or sets the instructions shown above the exercises.</summary>
    Public Property Instructions As New ExerciseSetInstructions

    Public Property Appearance As New Properties.Common.AppearanceProperties

    Public Property Numbering As New Properties.Common.NumberingProperties

    Public Property AnswerBank As New AnswerBank

    <Browsable(True), PropertyValueDisplayedAs("Horizontal", "Vertical")>
    Public Property Orientation As Enumerations.OrientationEnumeration = Enumerations.OrientationEnumeration.Vertical

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 200)>
    Public Property NumberOfExercises As Integer = 20

    ''' <summary>
    ''' "Auto" fits as many exercises in a row as the column width allows; a number fixes the count.
    ''' </summary>
    <Browsable(True)>
    Public Overridable Property ExercisesPerRow As String = "Auto"

    ''' <summary>Gets or sets whether the Exercises per Row row is offered in the property grid.</summary>
    Public Property HasExercisesPerRow As Boolean = True

    ''' <summary>Gets or sets whether the set keeps an answer bank of its solutions.</summary>
    Public Property HasAnswerBank As Boolean

    ''' <summary>Gets or sets whether the answer bank may be listed by value.</summary>
    Public Property HasOrderableAnswerBank As Boolean

    ''' <summary>Gets or sets whether the set warns when it could not avoid repeated exercises.</summary>
    Public Property HasDuplicateWarning As Boolean = True

    ''' <summary>Gets or sets the number of exercises the last generation had to repeat.</summary>
    Public Property DuplicateCount As Integer

    ''' <summary>Set by GenerateNewData when repeats were kept; the base generate step reports them once.</summary>
    Public Property ShowDuplicates As Boolean
#End Region

#Region "Property Grid"
    ''' <summary>
    ''' Starts the activity's category with the rows every activity shares and returns it, so the
    ''' activity can append its own rows.
    ''' </summary>
    Public Function GetInitialProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        Dim category As PropertyEnumerator = GetInitialProperties2(propGrid)
        Dim prop As PropertyEnumerator

        prop = propGrid.AppendProperty(category, 4, "Number of Exercises", Me, "NumberOfExercises", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of exercises. Range 1 to 200."

        If HasExercisesPerRow Then
            prop = propGrid.AppendProperty(category, 1, "Exercises per Row", Me, "ExercisesPerRow", "")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the number of exercises in each row. Auto fits as many as the column allows."
        End If
        Return category
    End Function

    ''' <summary>
    ''' Starts the activity's category with the instructions only, for activities whose exercise
    ''' count and row layout are fixed.
    ''' </summary>
    Public Function GetInitialProperties2(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, Name)
        category.Property.Tag = Enumerations.PropertyTagEnumeration.Category

        Dim prop As PropertyEnumerator = propGrid.AppendProperty(category, 1, "Instructions", Instructions, "Text", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the instructions shown above the exercises."
        Return category
    End Function

    ''' <summary>Appends the display categories every activity shares.</summary>
    Public Sub GetFinalProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Appearance.GetProperties(propGrid)
        Numbering.GetProperties(propGrid)
        Instructions.GetProperties(propGrid)
        If HasAnswerBank Then AnswerBank.GetProperties(propGrid, HasOrderableAnswerBank)
    End Sub
#End Region

#Region "Generate / Update"
    ''' <summary>Fills the set with new data; each activity supplies its own.</summary>
    Public Overridable Sub GenerateNewData()
    End Sub

    ''' <summary>
    ''' Runs after the activity has built its exercises: rebuilds the answer bank and reports kept
    ''' repeats once.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        UpdateAnswerBank()
        If ShowDuplicates Then
            If HasDuplicateWarning AndAlso Not BlockMessages Then
                Utilities.ShowInfoMessage(Name & ": " & CStr(DuplicateCount) & " exercise(s) had to be repeated, since the chosen ranges do not give enough different exercises.")
            End If
            ShowDuplicates = False
        End If
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        UpdateAnswerBank()
    End Sub

    ''' <summary>A lighter update that keeps the data and rebuilds only the layout.</summary>
    Public Overridable Sub ExerciseSetUpdateSecondary()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        UpdateAnswerBank()
    End Sub

    ''' <summary>Rebuilds the answer bank from the current exercises.</summary>
    Public Sub UpdateAnswerBank()
        If HasAnswerBank Then AnswerBank.Update(Items)
    End Sub

    Public Overrides Sub ShowAnswerBank()
        AnswerBank.Visible = True
    End Sub

    ''' <summary>Puts the exercises in a new random order; each activity supplies its own.</summary>
    Public Overridable Sub Shuffle()
    End Sub

    ''' <summary>Applies the numbering font and colour; the exercises themselves are refreshed by the activity.</summary>
    Public Overrides Sub Refresh()
        If HasAnswerBank Then AnswerBank.RefreshFormat()
    End Sub

    ''' <summary>
    ''' Numbers the exercises from firstNumber in the given style and sets the width of their
    ''' numbering column. Returns the number that follows the last exercise.
    ''' </summary>
    Friend Function SetExerciseNumbers(ByVal firstNumber As Integer, ByVal style As Enumerations.NumberingStyle, ByVal letters As Boolean) As Integer
        Dim number As Integer = firstNumber
        Dim widest As Integer
        For Each item As Items.Item In Items
            Dim exercise As Items.Exercise = TryCast(item, Items.Exercise)
            If exercise Is Nothing Then Continue For
            Dim text As String = CStr(number)
            If letters Then text = GetLetterForNumber(number)
            Select Case style
                Case Enumerations.NumberingStyle.None
                    text = String.Empty
                Case Enumerations.NumberingStyle.Period
                    text &= "."
                Case Enumerations.NumberingStyle.Parenthesis
                    text &= ")"
                Case Enumerations.NumberingStyle.Lower_Case_Letter
                    text = GetLetterForNumber(number).ToLower(Globalization.CultureInfo.CurrentCulture) & "."
                Case Enumerations.NumberingStyle.Upper_Case_Letter
                    text = GetLetterForNumber(number).ToUpper(Globalization.CultureInfo.CurrentCulture) & "."
            End Select
            exercise.NumberingStyle = style
            exercise.SetExerciseNumber(text, style = Enumerations.NumberingStyle.Circle)
            If text <> String.Empty Then
                Dim width As Integer = Utilities.GetStringWidth(text, Numbering.MyFont)
                ' A circled number needs room for the circle around the text.
                If style = Enumerations.NumberingStyle.Circle Then width += FontUtilities.GetFontHeight(Numbering.MyFont) \ 2
                If width > widest Then widest = width
            End If
            number += 1
        Next
        For Each item As Items.Item In Items
            Dim exercise As Items.Exercise = TryCast(item, Items.Exercise)
            If exercise Is Nothing Then Continue For
            exercise.ExerciseNumberingWidth = widest
            exercise.ExerciseNumberingAreaWidth = If(widest > 0, widest + NumberingGap, 0)
        Next
        Return number
    End Function

    ''' <summary>
    ''' Width by which numbers without a currency symbol are shifted so their digits line up under a
    ''' number whose symbol trails it (for example "12,50 €"). Cultures that put the symbol first
    ''' give 0.
    ''' </summary>
    Public Function AcquireCurrencyAlignmentFactor() As Integer
        Dim info As Globalization.NumberFormatInfo = Globalization.NumberFormatInfo.CurrentInfo
        Select Case info.CurrencyPositivePattern
            Case 1 ' n$
                Return Utilities.GetStringWidth(info.CurrencySymbol, Appearance.MyFont)
            Case 3 ' n $
                Return Utilities.GetStringWidth(" " & info.CurrencySymbol, Appearance.MyFont)
        End Select
        Return 0
    End Function
#End Region

#Region "Edit"
    ''' <summary>
    ''' Handles the font buttons of the Appearance (id 9), Numbering (id 8) and answer bank (id 11)
    ''' rows, and the activity's own edit buttons (ids 12 to 14: EditElement1 to 3).
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean
        Select Case CInt(propertyId)
            Case 9
                Dim newFont As Font = EditFont(Appearance.MyFont)
                If newFont Is Nothing Then Return False
                Appearance.MyFont = newFont
                Return True
            Case 8
                Dim newFont As Font = EditFont(Numbering.MyFont)
                If newFont Is Nothing Then Return False
                Numbering.MyFont = newFont
                Return True
            Case 11
                Dim newFont As Font = EditFont(AnswerBank.MyFont)
                If newFont Is Nothing Then Return False
                AnswerBank.MyFont = newFont
                Return True
            Case Enumerations.PropertyIdEnumeration.ButtonEditElement1
                Return EditElement1()
            Case Enumerations.PropertyIdEnumeration.ButtonEditElement2
                Return EditElement2()
            Case Enumerations.PropertyIdEnumeration.ButtonEditElement3
                Return EditElement3()
        End Select
        Return False
    End Function

    ''' <summary>Shows the font dialog; returns Nothing when it is cancelled.</summary>
    Private Shared Function EditFont(ByVal currentFont As Font) As Font
        Using dialog As New FormFontDialog
            dialog.HideColorOption = True
            dialog.MyFont = currentFont
            If dialog.ShowDialog() = DialogResult.OK Then Return dialog.MyFont
        End Using
        Return Nothing
    End Function

    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As Font)
        If newFont Is Nothing Then Return
        Select Case applyChangeTo
            Case Enumerations.FontChangeEnumeration.Exercises : Appearance.MyFont = newFont
            Case Enumerations.FontChangeEnumeration.Instructions : Instructions.MyFont = newFont
            Case Enumerations.FontChangeEnumeration.AnswerBanks : AnswerBank.MyFont = newFont
            Case Enumerations.FontChangeEnumeration.Numbering : Numbering.MyFont = newFont
        End Select
    End Sub

    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As Color)
        If newColor = Nothing Then Return
        Select Case applyChangeTo
            Case Enumerations.ColorChangeEnumeration.Exercises : Appearance.MyColor = newColor
            Case Enumerations.ColorChangeEnumeration.Instructions : Instructions.MyColor = newColor
            Case Enumerations.ColorChangeEnumeration.AnswerBanks : AnswerBank.MyColor = newColor
            Case Enumerations.ColorChangeEnumeration.Numbering : Numbering.MyColor = newColor
        End Select
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal newColor As Color)
        Appearance.MyKeyColor = newColor
        For Each item As Items.Item In Items
            Dim exercise As Items.Exercise = TryCast(item, Items.Exercise)
            If exercise IsNot Nothing Then exercise.ApplyKeyColorChange(newColor)
        Next
    End Sub
#End Region

#Region "Display"
    ''' <summary>
    ''' Lays the set out in the column: the instruction lines, then the exercises in rows (as many per
    ''' row as fit, or ExercisesPerRow), then the answer bank entries when it is visible.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        If column Is Nothing Then Throw New ArgumentNullException("column")
        Dim border As Integer = Appearance.Border.LineWidth
        Dim itemLeft As Integer = Appearance.Padding.Left + border
        Dim itemWidth As Integer = column.Width - itemLeft - Appearance.Padding.Right - border - (border * 2)
        If itemWidth < 1 Then itemWidth = 1

        Dim elm As New DisplayElement
        elm.DataElementIndex = Index
        elm.DataSectionIndex = column.SectionIndex
        elm.Width = column.Width
        elm.BackgroundColor = Appearance.MyBackgroundColor
        elm.Padding = Appearance.Padding
        elm.Border = Appearance.Border
        elm.AnswerBankBackgroundColor = AnswerBank.MyBackgroundColor
        elm.AnswerBankBorder = AnswerBank.Border
        elm.AnswerBankPadding = AnswerBank.Padding
        elm.IsActiveActivity = IsActiveActivity

        ' Instructions: one row per wrapped line.
        If Instructions.Text.Trim <> String.Empty Then
            Dim fontHeight As Integer = FontUtilities.GetFontHeight(Instructions.MyFont)
            For Each line As String In Utilities.GetTextLines(Instructions.Text, itemWidth, Instructions.MyFont)
                Dim row As New DisplayRow(itemWidth, itemLeft)
                Dim item As New Items.TextLineItem(line, Instructions.MyFont, Instructions.MyColor, itemWidth, Enumerations.AlignmentEnumeration.Left)
                item.ItemType = Enumerations.ItemTypeEnumeration.Instructions
                AddRowItem(row, item, column.SectionIndex, row.CurrentLeft, itemWidth, fontHeight)
                row.Height = fontHeight
                elm.Rows.Add(row)
                elm.Height += row.Height
            Next
            If Items.Count > 0 Then elm.Rows(elm.Rows.Count - 1).Height += BlockSpacing : elm.Height += BlockSpacing
        End If

        ' Exercises, in rows.
        Dim exercises As New List(Of Items.Item)
        For Each item As Items.Item In Items
            exercises.Add(item)
        Next
        Dim widest As Integer
        For Each item As Items.Item In exercises
            If AcquireItemWidth(item) > widest Then widest = AcquireItemWidth(item)
        Next
        Dim perRow As Integer = AcquireExercisesPerRow(itemWidth, widest)
        AdjustQuestionsToFitColumnWidth(itemWidth \ perRow, perRow)
        Dim cellWidth As Integer = itemWidth \ perRow
        Dim rowCount As Integer = CInt(Math.Ceiling(exercises.Count / perRow))
        Dim ordered As List(Of Items.Item) = OrderForNumbering(exercises, perRow, rowCount)
        For r As Integer = 0 To rowCount - 1
            Dim row As New DisplayRow(itemWidth, itemLeft)
            For c As Integer = 0 To perRow - 1
                Dim position As Integer = r * perRow + c
                If position >= ordered.Count Then Exit For
                Dim item As Items.Item = ordered(position)
                If item Is Nothing Then Continue For
                AddRowItem(row, item, column.SectionIndex, itemLeft + c * cellWidth, cellWidth, AcquireItemHeight(item))
                item.Width = AcquireItemWidth(item)
                item.ColumnNumber = c
            Next
            row.AcquireActualRowHeight()
            If r < rowCount - 1 Then row.Height += Appearance.RowSpacing
            elm.Rows.Add(row)
            elm.Height += row.Height
        Next

        ' Answer bank: the entries flow left to right in rows.
        If HasAnswerBank AndAlso AnswerBank.Visible AndAlso AnswerBank.Entries.Count > 0 Then
            AnswerBank.RefreshFormat()
            Dim bankLeft As Integer = itemLeft + AnswerBank.Border.LineWidth + AnswerBank.Padding.Left
            Dim bankWidth As Integer = itemWidth - (AnswerBank.Border.LineWidth * 2) - AnswerBank.Padding.Left - AnswerBank.Padding.Right
            Dim entryWidth As Integer = 1
            For Each entry As Items.Item In AnswerBank.Entries
                If entry.Width + BlockSpacing > entryWidth Then entryWidth = entry.Width + BlockSpacing
            Next
            Dim entriesPerRow As Integer = Math.Max(1, bankWidth \ entryWidth)
            If elm.Rows.Count > 0 Then elm.Rows(elm.Rows.Count - 1).Height += BlockSpacing : elm.Height += BlockSpacing
            Dim row As DisplayRow = Nothing
            Dim count As Integer
            For Each entry As Items.Item In AnswerBank.Entries
                If count Mod entriesPerRow = 0 Then
                    If row IsNot Nothing Then row.AcquireActualRowHeight() : elm.Rows.Add(row) : elm.Height += row.Height
                    row = New DisplayRow(bankWidth, bankLeft)
                End If
                AddRowItem(row, entry, column.SectionIndex, bankLeft + (count Mod entriesPerRow) * entryWidth, entryWidth, entry.Height)
                count += 1
            Next
            row.AcquireActualRowHeight()
            elm.Rows.Add(row)
            elm.Height += row.Height
        End If

        elm.Height += Appearance.Padding.Top + Appearance.Padding.Bottom + (border * 2)
        column.Height += elm.Height
        column.Elements.Add(elm)
    End Sub

    Private Sub AddRowItem(ByVal row As DisplayRow, ByVal item As Items.Item, ByVal sectionIndex As Integer, ByVal left As Integer, ByVal width As Integer, ByVal height As Integer)
        item.ElementIndex = Index
        item.SectionIndex = sectionIndex
        item.SetLocationLeft(left, width)
        item.SetLocationTop(row.CurrentTop)
        item.Height = height
        row.MyItems.Add(item)
    End Sub

    ''' <summary>Exercises report their size through OuterWidth and InnerHeight; other items through Width and Height.</summary>
    Private Shared Function AcquireItemWidth(ByVal item As Items.Item) As Integer
        Dim exercise As Items.Exercise = TryCast(item, Items.Exercise)
        If exercise IsNot Nothing AndAlso exercise.OuterWidth > 0 Then Return exercise.OuterWidth
        Return item.Width
    End Function

    Private Shared Function AcquireItemHeight(ByVal item As Items.Item) As Integer
        Dim exercise As Items.Exercise = TryCast(item, Items.Exercise)
        If exercise IsNot Nothing AndAlso exercise.InnerHeight > 0 Then Return exercise.InnerHeight
        Return item.Height
    End Function

    ''' <summary>
    ''' "Auto" (or any text that is not a positive number) fits as many exercises as the width allows,
    ''' at least one.
    ''' </summary>
    Private Function AcquireExercisesPerRow(ByVal width As Integer, ByVal widestExercise As Integer) As Integer
        Dim fixedCount As Integer
        If Integer.TryParse(ExercisesPerRow, fixedCount) AndAlso fixedCount > 0 Then Return fixedCount
        If widestExercise < 1 Then Return 1
        Return Math.Max(1, width \ (widestExercise + BlockSpacing))
    End Function

    ''' <summary>
    ''' Numbering by column fills the grid top to bottom, so the exercises are placed column by
    ''' column; by row they keep their order.
    ''' </summary>
    Private Function OrderForNumbering(ByVal exercises As List(Of Items.Item), ByVal perRow As Integer, ByVal rowCount As Integer) As List(Of Items.Item)
        If Numbering.Direction <> Enumerations.NumberingDirectionEnumeration.ByColumn OrElse rowCount < 2 Then Return exercises
        Dim ordered As New List(Of Items.Item)(New Items.Item(rowCount * perRow - 1) {})
        For i As Integer = 0 To exercises.Count - 1
            Dim c As Integer = i \ rowCount
            Dim r As Integer = i Mod rowCount
            ordered(r * perRow + c) = exercises(i)
        Next
        Return ordered
    End Function
#End Region

#Region "XML"
    ''' <summary>
    ''' Writes the shared display settings inside the activity's element: Appearance (with its answer
    ''' lines, border and padding), Numbering, Instructions and the answer bank options.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = WriteSharedProperties(writer)
        Return MyBase.WriteElement(writer)
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = WriteSharedProperties(writer)
        Return MyBase.WriteOptions(writer)
    End Function

    Private Function WriteSharedProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer = Appearance.WriteProperties(writer)
        writer = Numbering.WriteProperties(writer)
        writer = XmlUtilities.WriteProperties(writer, Instructions, "Instructions")
        writer = AnswerBank.WriteProperties(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return
        ReadSharedProperties(iterator)
        MyBase.ReadElement(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return
        ReadSharedProperties(iterator)
        MyBase.ReadOptions(iterator)
    End Sub

    Private Sub ReadSharedProperties(ByVal iterator As XPath.XPathNodeIterator)
        Appearance.ReadProperties(iterator)
        Numbering.ReadProperties(iterator)
        XmlUtilities.ReadProperties(iterator, Instructions, "Instructions")
        AnswerBank.ReadProperties(iterator)
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' Completes a clone made by the activity (usually from MemberwiseClone): the shared settings
    ''' get their own copies, then Element.Clone copies the items.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExerciseSet As ExerciseSet) As ExerciseSet
        If clonedExerciseSet Is Nothing Then Throw New ArgumentNullException(NameOf(clonedExerciseSet))
        clonedExerciseSet.Instructions = DirectCast(Instructions.Clone, ExerciseSetInstructions)
        clonedExerciseSet.Appearance = DirectCast(Appearance.Clone, Properties.Common.AppearanceProperties)
        clonedExerciseSet.Numbering = DirectCast(Numbering.Clone, Properties.Common.NumberingProperties)
        clonedExerciseSet.AnswerBank = DirectCast(AnswerBank.Clone, AnswerBank)
        Return DirectCast(MyBase.Clone(clonedExerciseSet), ExerciseSet)
    End Function
#End Region

End Class

''' <summary>
''' The instruction line of an exercise set. Its font and colour default to the document's
''' instruction settings.
''' </summary>
Public Class ExerciseSetInstructions
    Implements ICloneable

    <Browsable(True)>
    Public Property Text As String = String.Empty

    Private _editMyFont As String = String.Empty
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal value As String)
            If _editMyFont = value Then Return
            Dim newFont As Font = FontUtilities.GetFontFromPropertyString(value)
            If newFont IsNot Nothing Then
                _editMyFont = value
                _myFont = newFont
            ElseIf _myFont IsNot Nothing Then
                _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
            Else
                _editMyFont = String.Empty
            End If
        End Set
    End Property

    Private _myFont As Font
    <Browsable(True)>
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            _myFont = value
            If _myFont IsNot Nothing Then
                EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor)), ForceEditor()>
    Public Property MyColor As Color = Color.Black

    Public Sub New()
        MyFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontInstructions)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorInstructions
    End Sub

    Public Sub GetProperties(ByVal propGrid As PropertyGrid)
        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Instructions Display Options")
        catRoot.Property.Tag = Enumerations.PropertyTagEnumeration.Category
        Dim prop As PropertyEnumerator = propGrid.AppendProperty(catRoot, 1, "Font", Me, "EditMyFont", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The font used to display the instructions, as Name, Size, Style."
        prop = propGrid.AppendProperty(catRoot, 1, "Color", Me, "MyColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the instructions."
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
End Namespace
