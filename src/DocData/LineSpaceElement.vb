Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Items
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' Represents a line space element in a document.
''' </summary>
Public Class LineSpaceElement
    Inherits DesignElement

#Region "Constructor"
    ''' <summary>
    ''' Creates a new instance of a <see cref="LineSpaceElement"/>.
    ''' </summary>
    Public Sub New()
        ElementName = "LineSpaceElement"
        Name = "Line Space"

        'Padding
        Padding.Left = 0
        Padding.Right = 0
        Padding.Top = 0
        Padding.Bottom = 0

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

        'Height
        Dim prop As PropertyEnumerator = Nothing
        prop = propGrid.AppendProperty(catRoot, 5, "Height", Me, NameOf(MyHeight), "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets the height of the line spacing in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 100."
    End Sub

    ''' <summary>
    ''' Adds the <see cref="LineSpaceElement"/> to the target <see cref="DisplayColumn"/> for display.
    ''' </summary>
    ''' <param name="column">The target display column.</param>
    Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
        Dim displayElement As New DisplayElement With {
            .DataElementIndex = Index,
            .DataSectionIndex = column.SectionIndex,
            .Width = column.Width,
            .Padding = Padding,
            .Border = Border
        }

        'Create the row and add the item.
        Dim displayRow As New DisplayRow(column.Width, column.Left)

        'Add the item to the row.
        Dim line As New LineSpaceItem(MyHeight, column.Width) With {
            .BackgroundColor = column.BackgroundColor
        }
        line.ElementIndex = Index
        line.SectionIndex = column.SectionIndex
        line.SetLocationLeft(displayRow.CurrentLeft, column.Width)
        line.SetLocationTop(displayRow.CurrentTop)
        ' The row height comes from the item's Height rather than from MyHeight directly.
        displayRow.Height = line.Height
        displayRow.MyItems.Add(line)
        displayElement.Height += displayRow.Height
        displayElement.Rows.Add(displayRow)

        ' The constructor sets padding and border to zero, and this class never reads them, so
        ' this normally adds 0 and the element height equals the item height.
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
        ' Only the General settings are saved. Padding and Border are not written, so a loaded
        ' spacer keeps the constructor values.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write General Settings
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        'Write General Settings
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return writer
    End Function

    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        'Read General Settings
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineSpaceElementProperties")
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        'Read General Settings
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineSpaceElementProperties")

    End Sub

    ''' <summary>
    ''' Creates a new <see cref="LineSpaceElement"/> that is a copy of the current LineSpaceElement.
    ''' </summary>
    ''' <returns>A new <see cref="LineSpaceElement"/> that is a copy of this instance.</returns>
    Public Overrides Function Clone() As Object
        Dim clonedElement As LineSpaceElement = DirectCast(MemberwiseClone(), LineSpaceElement)
        Return Clone(clonedElement)
    End Function
#End Region

#Region "Hidden Properties"
    ''' <summary>
    ''' The value is in hundredths of an inch, limited to 1 through 100 by the grid. The default of
    ''' 10 is a tenth of an inch.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property MyHeight As Integer = 10

#End Region

    Public Overrides Function EditItem(propertyId As PropertyIdEnumeration) As Boolean
        Return False
    End Function

End Class
End Namespace
