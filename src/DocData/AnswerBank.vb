Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' The answer bank of an exercise set: one entry per exercise holding its formatted solution,
''' shown below the exercises when Visible is set. Entries keep the exercise order unless
''' OrderByValue is set, which lists them by solution value.
''' </summary>
Public Class AnswerBank
    Implements ICloneable

#Region "Properties"
    ''' <summary>Gets or sets whether the answer bank is shown below the exercises.</summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property Visible As Boolean

    ''' <summary>Gets or sets whether the entries are listed by solution value rather than in exercise order.</summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property OrderByValue As Boolean

    Private _editMyFont As String = String.Empty
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal value As String)
            ' Same rules as AppearanceProperties.EditMyFont: text that does not parse restores the
            ' text of the current font.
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

    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor)), ForceEditor()>
    Public Property MyBackgroundColor As Color = Color.White

    ''' <summary>Gets or sets the entry lettering (a NumberingStyle value).</summary>
    <Browsable(True)>
    Public Property Numbering As Integer = Enumerations.NumberingStyle.Upper_Case_Letter

    Public Property Border As New Properties.Common.BorderProperties2

    Public Property Padding As New Properties.Common.PaddingProperties2

    ''' <summary>Gets the entries, one per exercise, in display order.</summary>
    Public ReadOnly Property Entries As New Items.ItemCollection
#End Region

#Region "Constructors"
    Public Sub New()
        MyFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontAnswerBanks)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorAnswerBanks
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Rebuilds the entries from the exercises of a set. Items that are not exercises are skipped.
    ''' </summary>
    Public Sub Update(ByVal exercises As Items.ItemCollection)
        Entries.Clear()
        If exercises Is Nothing Then Return
        Dim list As New List(Of Items.AnswerBankItem)
        For Each item As Items.Item In exercises
            Dim exercise As Items.Exercise = TryCast(item, Items.Exercise)
            If exercise IsNot Nothing Then list.Add(New Items.AnswerBankItem(exercise, list.Count + 1))
        Next
        If OrderByValue Then
            ' A stable sort keeps equal values in exercise order.
            list = list.OrderBy(Function(entry) entry.DecimalValue).ToList()
        End If
        For i As Integer = 0 To list.Count - 1
            list(i).ItemNumber = i + 1
            Entries.Add(list(i))
        Next
    End Sub

    ''' <summary>
    ''' Replaces the answer of the entry that belongs to the exercise at exerciseIndex.
    ''' </summary>
    Public Sub ChangeAnswerBank(ByVal exerciseIndex As Integer, ByVal newFormattedValue As String)
        For Each entry As Items.AnswerBankItem In Entries
            If entry.ExerciseIndex = exerciseIndex Then
                entry.ChangeAnswer(newFormattedValue)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Applies the bank font, colour and lettering to every entry.</summary>
    Public Sub RefreshFormat()
        For Each entry As Items.AnswerBankItem In Entries
            entry.RefreshFormat(MyFont, MyColor, Numbering)
            entry.Width = entry.Labels(0).Width
            entry.Height = entry.CalculateHeight()
        Next
    End Sub

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal orderable As Boolean)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Answer Bank Display Options")
        catRoot.Property.Tag = Enumerations.PropertyTagEnumeration.Category
        Dim prop As PropertyEnumerator

        prop = propGrid.AppendProperty(catRoot, 2, "Visible", Me, "Visible", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines whether the answer bank is shown below the exercises."

        If orderable Then
            prop = propGrid.AppendProperty(catRoot, 2, "Order By Value", Me, "OrderByValue", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New PropertyCheckboxLook
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            prop.Property.Comment = "Lists the answers by value instead of in exercise order."
        End If

        prop = propGrid.AppendProperty(catRoot, 11, "Font", Me, "EditMyFont", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The font used to display the answer bank."

        prop = propGrid.AppendProperty(catRoot, 1, "Color", Me, "MyColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the answer bank."

        prop = propGrid.AppendProperty(catRoot, 1, "Background Color", Me, "MyBackgroundColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the background of the answer bank."

        Border.GetProperties(propGrid, catRoot, "Border")
        Padding.GetProperties(propGrid, catRoot, "Border Padding")
    End Sub

    ''' <summary>
    ''' Writes the AnswerBank properties, border and padding inside an AnswerBankOptions element, so
    ''' that they are not read back as the exercise set's own Border and Padding.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("AnswerBankOptions", "http://www.zallalor.com")
            XmlUtilities.WriteProperties(writer, Me, "AnswerBank")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>A missing AnswerBankOptions element leaves every value in place.</summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return
        Dim options As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren("AnswerBankOptions", "http://www.zallalor.com")
        If Not options.MoveNext() Then Return
        XmlUtilities.ReadProperties(options, Me, "AnswerBank")
        Border.ReadProperties(options)
        Padding.ReadProperties(options)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cloned As AnswerBank = DirectCast(MemberwiseClone(), AnswerBank)
        cloned.Border = DirectCast(Border.Clone, Properties.Common.BorderProperties2)
        cloned.Padding = DirectCast(Padding.Clone, Properties.Common.PaddingProperties2)
        cloned._entries = DirectCast(Entries.Clone, Items.ItemCollection)
        Return cloned
    End Function
#End Region

End Class
End Namespace
