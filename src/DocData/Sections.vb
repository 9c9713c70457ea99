Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>A section whose elements run in one full-width column.</summary>
Public Class OneColumnSection
    Inherits Section

    Public Sub New()
        SectionType = Enumerations.SectionTypeEnumeration.OneColumn
        ColumnType = "One Column"
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        SectionUtilities.GetProperties(Me, propGrid, False)
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return SectionUtilities.WriteSection(Me, writer, True)
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return SectionUtilities.WriteSection(Me, writer, False)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        SectionUtilities.ReadSection(Me, iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        SectionUtilities.ReadSection(Me, iterator)
    End Sub

    Public Overrides Function Clone() As Object
        Return SectionUtilities.CloneSection(Me, DirectCast(MemberwiseClone(), Section))
    End Function
End Class

''' <summary>
''' A section with two columns; ColumnWidth is the first column's share of the width in percent and
''' each element goes to the column it was added in.
''' </summary>
Public Class TwoColumnSection
    Inherits Section

    Public Sub New()
        SectionType = Enumerations.SectionTypeEnumeration.TwoColumn
        ColumnType = "Two Column"
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        SectionUtilities.GetProperties(Me, propGrid, True)
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return SectionUtilities.WriteSection(Me, writer, True)
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return SectionUtilities.WriteSection(Me, writer, False)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        SectionUtilities.ReadSection(Me, iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        SectionUtilities.ReadSection(Me, iterator)
    End Sub

    Public Overrides Function Clone() As Object
        Return SectionUtilities.CloneSection(Me, DirectCast(MemberwiseClone(), Section))
    End Function
End Class

''' <summary>A section whose elements flow from one half-width column into the next.</summary>
Public Class AutoColumnSection
    Inherits Section

    Public Sub New()
        SectionType = Enumerations.SectionTypeEnumeration.AutoColumn
        ColumnType = "Auto Flow"
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        SectionUtilities.GetProperties(Me, propGrid, False)
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return SectionUtilities.WriteSection(Me, writer, True)
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return SectionUtilities.WriteSection(Me, writer, False)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        SectionUtilities.ReadSection(Me, iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        SectionUtilities.ReadSection(Me, iterator)
    End Sub

    Public Overrides Function Clone() As Object
        Return SectionUtilities.CloneSection(Me, DirectCast(MemberwiseClone(), Section))
    End Function
End Class

''' <summary>
''' What the three section kinds share. A section is saved as an element named after its type
''' (OneColumn, TwoColumn, AutoColumn) holding General, Border, Padding, the property expansion and,
''' for a document, an Elements element with each element's own XML. UDocumentView.ReadSections and
''' LoadSectionOptions read this layout.
''' </summary>
Friend Module SectionUtilities

    Friend Sub GetProperties(ByVal section As Section, ByVal propGrid As PropertyGrid, ByVal hasColumns As Boolean)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim catRoot As PropertyEnumerator = propGrid.AppendRootCategory(1, "Section Options")
        catRoot.Property.Tag = Enumerations.PropertyTagEnumeration.Category
        Dim prop As PropertyEnumerator

        prop = propGrid.AppendProperty(catRoot, 1, "Background Color", section, "BackgroundColor", "")
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "The color used to display the background of the section."

        prop = propGrid.AppendProperty(catRoot, 2, "Start On New Page", section, "StartOnNewPage", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines whether the section starts on a new page."

        prop = propGrid.AppendProperty(catRoot, 2, "Restart Numbering", section, "RestartNumbering", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Determines whether exercise numbering starts again at 1 in this section."

        If hasColumns Then
            prop = propGrid.AppendProperty(catRoot, 4, "Column Spacing", section, "ColumnSpacing", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the space between the columns in 100ths of an inch. Range 0 to 100."

            prop = propGrid.AppendProperty(catRoot, 4, "First Column Width", section, "ColumnWidth", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the width of the first column as a percentage of the section width. Range 20 to 80."
        End If

        section.Border.GetProperties(propGrid, catRoot, "Border")
        section.Padding.GetProperties(propGrid, catRoot, "Border Padding")
    End Sub

    ''' <summary>Writes the section element; withElements adds the section's elements (a document or design group).</summary>
    Friend Function WriteSection(ByVal section As Section, ByVal writer As XmlTextWriter, ByVal withElements As Boolean) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(section.SectionType.ToString, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, section, "General")
        writer = section.Border.WriteProperties(writer)
        writer = section.Padding.WriteProperties(writer)
        section.ElementPropertyExpansion.WriteProperties(writer, "PropertyExpansion")
        If withElements Then
            writer.WriteStartElement("Elements", "http://www.zallalor.com")
            For Each element As Element In section.DataElements
                writer = element.WriteElement(writer)
            Next
            writer.WriteEndElement()
        End If
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>Reads what WriteSection wrote; iterator.Current is the section element. Elements are read by the caller.</summary>
    Friend Sub ReadSection(ByVal section As Section, ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        XmlUtilities.ReadProperties(iterator, section, "General")
        section.Border.ReadProperties(iterator)
        section.Padding.ReadProperties(iterator)
        section.ElementPropertyExpansion.ReadProperties(iterator)
    End Sub

    ''' <summary>Completes a MemberwiseClone: own elements, border, padding and property expansion.</summary>
    Friend Function CloneSection(ByVal source As Section, ByVal clonedSection As Section) As Section
        clonedSection = source.Clone(clonedSection)
        Return DirectCast(source.CloneBase(clonedSection), Section)
    End Function

End Module
End Namespace
