' Represents a number line in a document: its unit count, start value, step, label visibility,
' label font, colors and line width. It exposes those settings in a property grid and lays itself
' out into a display column. AddToDisplayColumn wraps a single NumberLineItem in one DisplayRow
' inside one DisplayElement, and grows the column by the resulting height. Settings are saved and
' restored through XmlUtilities under the "General" group, followed by the padding. The label font
' is held by reference: replacing it through the font change or the font dialog disposes the
' previous font, and Dispose releases the current one.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports VisualHint.SmartPropertyGrid

Namespace DocData
Public Class NumberLineElement : Inherits DesignElement
#Region " Local Variables "

    ''' <summary>
    ''' Defaults give two units starting at zero with a step of five. The setters store any value;
    ''' the ranges come only from the PropertyValidator attributes.
    ''' </summary>
    Private _units As Integer = 2
    Private _startPoint As Integer
    Private _increment As Integer = 5
    Private _showUnitNumbers As Boolean = True

    ''' <summary>
    ''' Text form of the label font shown in the grid, kept in step by the LineLabelsFont setter.
    ''' For example, Arial 10 bold becomes "Arial, 10, Bold".
    ''' </summary>
    Private _editLineLabelsFont As String = String.Empty
    Private _lineLabelsFont As Font
    Private _lineLabelsColor As Color = Color.Black
    Private _lineColor As Color = Color.Black
    Private _lineWidth As Integer = 1

#End Region

#Region " Public Properties "

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> Public Property Units() As Integer
        Get
            Return _units
        End Get
        Set(ByVal Value As Integer)
            _units = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -10000, 10000)> Public Property StartPoint() As Integer
        Get
            Return _startPoint
        End Get
        Set(ByVal Value As Integer)
            _startPoint = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)> Public Property Increment() As Integer
        Get
            Return _increment
        End Get
        Set(ByVal Value As Integer)
            _increment = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")> Public Property ShowUnitNumbers() As Boolean
        Get
            Return _showUnitNumbers
        End Get
        Set(ByVal Value As Boolean)
            _showUnitNumbers = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no Browsable attribute, yet the grid's "Line Labels Font" row binds to it. Assigning
    ''' text here does not change the Font itself.
    ''' </summary>
    Public Property EditLineLabelsFont() As String
        Get
            Return _editLineLabelsFont
        End Get
        Set(ByVal Value As String)
            _editLineLabelsFont = Value
        End Set
    End Property

    <Browsable(True)>
    Public Property LineLabelsFont() As Font
        Get
            Return _lineLabelsFont
        End Get
        Set(ByVal Value As Font)
            ' Stores the given reference without disposing the font it replaces; ApplyFontChange
            ' and EditFont dispose the old font themselves after calling this setter.
            _lineLabelsFont = Value
            If _lineLabelsFont IsNot Nothing Then
                EditLineLabelsFont = _lineLabelsFont.Name & ", " & _lineLabelsFont.Size & ", " & _lineLabelsFont.Style.ToString
            Else
                EditLineLabelsFont = String.Empty
            End If
        End Set
    End Property

    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property LineLabelsColor() As Color
        Get
            Return _lineLabelsColor
        End Get
        Set(ByVal Value As Color)
            _lineLabelsColor = Value
        End Set
    End Property

    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal Value As Color)
            _lineColor = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)> Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal Value As Integer)
            _lineWidth = Value
        End Set
    End Property

#End Region

#Region " Public Methods - GetProperties "

    ''' <summary>
    ''' Builds an "Element Options" category with the line settings, then a "Line Format"
    ''' subcategory for line and label appearance, then the padding rows. Every row is bound by
    ''' property name to this instance.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
        pRoot.Property.Tag = PropertyTagEnumeration.Category
        Dim pe As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        pe = propGrid.AppendProperty(pRoot, 1, "Units", Me, "Units", "")
        pe.Property.Comment = "Sets the number of units shown on the number line. Valid range: 1 to 20"
        pe.Property.Tag = PropertyTagEnumeration.Refresh

        pe = propGrid.AppendProperty(pRoot, 1, "Start Point", Me, "StartPoint", "")
        pe.Property.Comment = "Sets the first point on the number line. Valid range: -10000 to 10000"
        pe.Property.Tag = PropertyTagEnumeration.Refresh

        pe = propGrid.AppendProperty(pRoot, 1, "Increment", Me, "Increment", "")
        pe.Property.Comment = "Sets the amount by which the number line is incremented. Valid range: 1 to 1000"
        pe.Property.Tag = PropertyTagEnumeration.Refresh

        ' The checkbox feel and look make the Boolean edit as a tick box instead of a text value.
        pe = propGrid.AppendProperty(pRoot, 2, "Show Unit Numbers", Me, "ShowUnitNumbers", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook
        pe.Property.Tag = PropertyTagEnumeration.Refresh
        pe.Property.Comment = "Sets whether the unit numbers are shown on the number line."

        pe = propGrid.AppendSubCategory(pRoot, 1, "Line Format")

        p = propGrid.AppendProperty(pe, 1, "Line Color", Me, "LineColor", "")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."

        ' The up/down feel steps the width, and the 1 to 4 validator on LineWidth bounds it.
        p = propGrid.AppendProperty(pe, 4, "Line Width", Me, "LineWidth", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Determines the width of the line. Valid values: 1 to 4."

        ' Bound to the EditLineLabelsFont text, not to the Font, so the row shows a readable
        ' summary. A font picked through EditFont reaches this text through the LineLabelsFont
        ' setter.
        p = propGrid.AppendProperty(pe, 15, "Line Labels Font", Me, "EditLineLabelsFont", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "The font used to display the number line units. Press the ellipsis button to display the font selection dialog."

        p = propGrid.AppendProperty(pe, 1, "Line Labels Color", Me, "LineLabelsColor", "")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "The color used to display the numbers. Press the ellipsis button to display the color selection dialog."

        ' Padding rows are appended under the same root category, not under "Line Format".
        Me.Padding.GetProperties(propGrid, pRoot, "Padding")
    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Sets five units of vertical padding, no horizontal padding and no border, so the line spans
    ''' the full column width.
    ''' </summary>
    Public Sub New()
        ElementName = "NumberLineElement"
        Name = "Number Line"
        Padding.Left = 0
        Padding.Right = 0
        Padding.Top = 5
        Padding.Bottom = 5
        Border.LineWidth = 0
        Border.Left = False
        Border.Right = False
        Border.Top = False
        Border.Bottom = False
        ' Assigned through the property so that EditLineLabelsFont is filled as well. The font and
        ' colors come from the workspace's document settings.
        LineLabelsFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
        LineColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLines
        LineLabelsColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLineLabels
    End Sub

#End Region

#Region " Public Methods - AddToDisplayColumn "

    ''' <summary>
    ''' Example: a 400-wide column with 10 padding on each side gives rowWidth 380 for the item. The
    ''' element's height is the item height plus top and bottom padding plus twice the border width;
    ''' with the defaults that is item height + 5 + 5 + 0.
    ''' </summary>
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        Dim leftPadding As Integer = Me.Padding.Left
        Dim rightPadding As Integer = Me.Padding.Right
        Dim rowWidth As Integer = column.Width - leftPadding - rightPadding

        Dim dispElement As New DisplayElement
        dispElement.DataElementIndex = Me.Index
        dispElement.DataSectionIndex = column.SectionIndex
        ' The display element takes the whole column width; padding narrows only the item.
        dispElement.Width = column.Width
        dispElement.Padding = Me.Padding
        dispElement.Border = Me.Border

        Dim dispRow As New DisplayRow(column.Width, leftPadding)
        Dim item As New NumberLineItem(LineLabelsColor, LineColor, rowWidth, LineWidth)
        item.ElementIndex = Me.Index
        item.SectionIndex = column.SectionIndex
        ' Setup runs before item.Height is read on the next line, which takes the row height from
        ' the item.
        item.Setup(dispRow.CurrentLeft, dispRow.CurrentTop, Units, StartPoint, Increment, ShowUnitNumbers, LineLabelsFont)

        dispRow.Height = item.Height
        dispRow.MyItems.Add(item)
        dispElement.Height += dispRow.Height
        dispElement.Rows.Add(dispRow)
        ' Padding and border are added after the row height, so the border counts once at the top
        ' and once at the bottom.
        dispElement.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)
        column.Height += dispElement.Height
        column.Elements.Add(dispElement)
    End Sub

#End Region

#Region " Public Methods - Apply Font/Color Change "

    ''' <summary>
    ''' Acts only on NumberLineLabels. It stores a clone of the given font, and the identity check
    ''' keeps it from disposing the font it has just stored.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
        If applyChangeTo = FontChangeEnumeration.NumberLineLabels Then
            Dim oldFont As Font = _lineLabelsFont
            LineLabelsFont = FontUtilities.GetFontClone(newFont)
            If oldFont IsNot Nothing AndAlso oldFont IsNot _lineLabelsFont Then oldFont.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Two independent checks, so each kind of change touches only its own color; other kinds are
    ''' ignored.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
        If applyChangeTo = ColorChangeEnumeration.NumberLines Then LineColor = newColor
        If applyChangeTo = ColorChangeEnumeration.NumberLineLabels Then LineLabelsColor = newColor
    End Sub

#End Region

#Region " Public Methods - Write/ReadXml "

    ''' <summary>
    ''' Wraps the settings in an element named after ElementName in a fixed namespace. WriteOptions
    ''' writes the same content without the wrapper.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' The writer is reassigned from each helper's return value, so later writes use whatever
        ' writer the helper hands back.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Padding.WriteProperties(writer)

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Padding.WriteProperties(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A null iterator is ignored here rather than thrown on, unlike the writers. Reading the
    ''' general properties and then the padding mirrors the write order.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyNumberLineElementProperties")
        Padding.ReadProperties(iterator)
    End Sub

    ''' <summary>
    ''' Same body as ReadElement; options and elements share one format.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyNumberLineElementProperties")
        Padding.ReadProperties(iterator)
    End Sub

#End Region

#Region " Public Methods - Clone "

    ''' <summary>
    ''' MemberwiseClone copies references, so the font and padding are replaced with clones. Without
    ''' this, the copy and the original would share one Font, and disposing either would break the
    ''' other.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As NumberLineElement = CType(Me.MemberwiseClone, NumberLineElement)

        copy.LineLabelsFont = CType(Me.LineLabelsFont.Clone, Font)
        copy.Padding = CType(Me.Padding.Clone, PaddingProperties)
        copy = CType(Clone(copy), NumberLineElement)

        Return copy
    End Function

#End Region

#Region " Public Methods - EditItem "

    ''' <summary>
    ''' Only the font button is handled; False tells the caller that nothing changed.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean

        Select Case propertyId
            Case PropertyIdEnumeration.ButtonEditFont
                Return EditFont()
        End Select

        Return False

    End Function

#End Region

#Region " Private Methods - EditFont "

    ''' <summary>
    ''' The dialog is preloaded with the current font, and its color option is hidden because the
    ''' label color is a separate property. OK stores the dialog's font directly and returns True;
    ''' cancel leaves everything as it was and returns False.
    ''' </summary>
    Private Function EditFont() As Boolean
        Using dialog As New FormFontDialog
            dialog.HideColorOption = True
            dialog.MyFont = LineLabelsFont

            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim oldFont As Font = _lineLabelsFont
                LineLabelsFont = dialog.MyFont
                ' Disposes the old font only if the dialog returned a different instance, so the
                ' stored font stays usable.
                If oldFont IsNot Nothing AndAlso oldFont IsNot _lineLabelsFont Then oldFont.Dispose()
                Return True
            Else
                Return False
            End If
        End Using
    End Function

#End Region

#Region " IDisposible Support "

    ''' <summary>
    ''' Set once the font has been released, so repeated Dispose calls do nothing here.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class dispose even if releasing the font throws.
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    _lineLabelsFont.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
End Namespace
