Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>A section whose elements run in one full-width column.</summary>
Public Class OneColumnSection
    Inherits ColumnsSection

    Public Sub New()
        MyBase.New(Enumerations.SectionTypeEnumeration.OneColumn, "One Column", False)
    End Sub
End Class

''' <summary>
''' A section with two columns; ColumnWidth is the first column's share of the width in percent and
''' each element goes to the column it was added in.
''' </summary>
Public Class TwoColumnSection
    Inherits ColumnsSection

    Public Sub New()
        MyBase.New(Enumerations.SectionTypeEnumeration.TwoColumn, "Two Column", True)
    End Sub
End Class

''' <summary>A section whose elements flow from one half-width column into the next.</summary>
Public Class AutoColumnSection
    Inherits ColumnsSection

    Public Sub New()
        MyBase.New(Enumerations.SectionTypeEnumeration.AutoColumn, "Auto Flow", False)
    End Sub
End Class

''' <summary>
''' What the three section kinds share. A section is saved as an element named after its type
''' (OneColumn, TwoColumn, AutoColumn) holding General, Border, Padding, the property expansion and,
''' for a document, an Elements element with each element's own XML. UDocumentView.ReadSections and
''' LoadSectionOptions read this layout.
''' </summary>
Public MustInherit Class ColumnsSection
    Inherits Section

    ''' <summary>Whether the grid offers the column spacing and first column width.</summary>
    Private ReadOnly _hasColumns As Boolean

    Protected Sub New(ByVal type As Enumerations.SectionTypeEnumeration, ByVal typeName As String, ByVal hasColumns As Boolean)
        SectionType = type
        ColumnType = typeName
        _hasColumns = hasColumns
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Section Options")
        catRoot.Property.Tag = Enumerations.PropertyTagEnumeration.Category
        Dim prop As PropertyEnumerator

        prop = propGrid.AppendProperty(catRoot, 1, "Background Color", Me, "BackgroundColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the background of the section."

        prop = propGrid.AppendProperty(catRoot, 2, "Start On New Page", Me, "StartOnNewPage", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines whether the section starts on a new page."

        prop = propGrid.AppendProperty(catRoot, 2, "Restart Numbering", Me, "RestartNumbering", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines whether exercise numbering starts again at 1 in this section."

        If _hasColumns Then
            prop = propGrid.AppendProperty(catRoot, 4, "Column Spacing", Me, "ColumnSpacing", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the space between the columns in 100ths of an inch. Range 0 to 100."

            prop = propGrid.AppendProperty(catRoot, 4, "First Column Width", Me, "ColumnWidth", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the width of the first column as a percentage of the section width. Range 20 to 80."
        End If

        Border.GetProperties(propGrid, catRoot, "Border")
        Padding.GetProperties(propGrid, catRoot, "Border Padding")
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return WriteSection(writer, True)
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return WriteSection(writer, False)
    End Function

    ''' <summary>Writes the section element; withElements adds the section's elements (a document or design group).</summary>
    Private Function WriteSection(ByVal writer As XmlTextWriter, ByVal withElements As Boolean) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(SectionType.ToString, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)
        ElementPropertyExpansion.WriteProperties(writer, "PropertyExpansion")
        If withElements Then
            writer.WriteStartElement("Elements", "http://www.zallalor.com")
            For Each element As Element In DataElements
                writer = element.WriteElement(writer)
            Next
            writer.WriteEndElement()
        End If
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>Reads what WriteSection wrote; iterator.Current is the section element. Elements are read by the caller.</summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, Me, "General")
        Border.ReadProperties(iterator)
        Padding.ReadProperties(iterator)
        ElementPropertyExpansion.ReadProperties(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        ReadElement(iterator)
    End Sub

    ''' <summary>Completes a MemberwiseClone: own elements, border, padding and property expansion.</summary>
    Public Overrides Function Clone() As Object
        Return CloneBase(Clone(DirectCast(MemberwiseClone(), Section)))
    End Function
End Class
End Namespace
