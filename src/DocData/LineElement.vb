Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Items
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' Represents a line element in a document.
''' </summary>
Public Class LineElement
    Inherits DesignElement

#Region "Constructor"
    ''' <summary>
    ''' Creates a new instance of a <see cref="LineElement"/>.
    ''' </summary>
    Public Sub New()
        ' ElementName becomes the XML element tag written by WriteElement, so changing it changes
        ' the saved format.
        ElementName = "LineElement"
        Name = "Divider Line"

        'Padding
        Padding.Left = 0
        Padding.Right = 0
        ' The top and bottom padding leave space around the line. With LineWidth 1 the element
        ' occupies 1 + 5 + 5 = 11.
        Padding.Top = 5
        Padding.Bottom = 5

        'Border
        Border.LineWidth = 0
        Border.Left = False
        Border.Right = False
        Border.Top = False
        Border.Bottom = False

    End Sub
#End Region

#Region "Public Overrides Methods"
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
        catRoot.Property.Tag = PropertyTagEnumeration.Category

        Dim prop As PropertyEnumerator = Nothing

        'Color
        prop = propGrid.AppendProperty(catRoot, 1, "Color", Me, NameOf(MyColor), "")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."

        'Line Width
        prop = propGrid.AppendProperty(catRoot, 4, "Line Width", Me, NameOf(LineWidth), "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines the width of the line."

        'Padding
        Padding.GetProperties(propGrid, catRoot, "Padding")
    End Sub

    ''' <summary>
    ''' Adds the <see cref="LineElement"/> to the target <see cref="DisplayColumn"/> for display.
    ''' </summary>
    ''' <param name="column">The target display column.</param>
    Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
        Dim leftPadding As Integer = Padding.Left
        Dim rightPadding As Integer = Padding.Right
        ' The line spans the column minus its left and right padding.
        Dim itemWidth As Integer = column.Width - leftPadding - rightPadding

        Dim displayElement As New DisplayElement With {
            .DataElementIndex = Index,
            .DataSectionIndex = column.SectionIndex,
            .Width = column.Width,
            .Padding = Padding,
            .Border = Border
        }

        'Create the row and add the item.
        Dim displayRow As New DisplayRow(column.Width, leftPadding)

        'Add the item to the row.
        Dim line As New LineItem(MyColor, itemWidth, LineWidth)
        line.ElementIndex = Index
        line.SectionIndex = column.SectionIndex
        line.SetLocationLeft(displayRow.CurrentLeft, itemWidth)
        line.SetLocationTop(displayRow.CurrentTop)
        ' The row height is the line width itself, with no extra space; all the spacing comes from
        ' padding.
        displayRow.Height = LineWidth
        displayRow.MyItems.Add(line)
        displayElement.Height += displayRow.Height
        displayElement.Rows.Add(displayRow)

        ' For example, LineWidth 2 with padding 5 and 5 and no border gives 2 + 10 + 0 = 12.
        displayElement.Height += (Padding.Top + Padding.Bottom + (Border.LineWidth * 2))

        column.Height += displayElement.Height
        column.Elements.Add(displayElement)
    End Sub

    Public Overrides Sub ApplyFontChange(applyChangeTo As FontChangeEnumeration, newFont As Font)
        'no action, not implemented
    End Sub

    Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
        'no action, not implemented
    End Sub

    ''' <summary>
    ''' Serializes the object to the specified XmlTextWriter.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter used to serialize the data.</param>
    ''' <returns>The XmlTextWriter provided.</returns>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write General Settings
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write Padding Settings
        writer = Padding.WriteProperties(writer)

        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        'Write General Settings
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write Padding Settings
        writer = Padding.WriteProperties(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        'Read General Settings
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")

        'Read Padding Settings
        Padding.ReadProperties(iterator)
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        'Read General Settings
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")

        'Read Padding Settings
        Padding.ReadProperties(iterator)
    End Sub

    ''' <summary>
    ''' Creates a new <see cref="LineElement"/> that is a copy of the current LineElement.
    ''' </summary>
    ''' <returns>A new <see cref="LineElement"/> that is a copy of this instance.</returns>
    Public Overrides Function Clone() As Object
        Dim clonedElement As LineElement = DirectCast(MemberwiseClone(), LineElement)
        clonedElement.Padding = DirectCast(Padding.Clone(), PaddingProperties)
        Return Clone(clonedElement)
    End Function
#End Region

#Region "Hidden Properties"
    <Browsable(True)>
    <ForceEditor()>
    <Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))>
    Public Property MyColor As Color = Color.Black

    ''' <summary>
    ''' The grid validator limits this to 1 through 10. The property starts at 1, the minimum,
    ''' until it is set.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)>
    Public Property LineWidth As Integer = 1
#End Region

    ''' <summary>
    ''' A line has no item editor, so an edit request always reports no change.
    ''' </summary>
    Public Overrides Function EditItem(propertyId As PropertyIdEnumeration) As Boolean
        Return False
    End Function

End Class
End Namespace
