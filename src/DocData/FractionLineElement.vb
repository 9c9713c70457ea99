Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.My.Resources
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports VisualHint.SmartPropertyGrid

Namespace DocData
    ''' <summary>
    ''' This class provides logic for the horizontal fraction line shown on a number line toolbar button.  
    ''' </summary>
    Public Class FractionLineElement
        Inherits DesignElement

#Region "Constructors"

        ''' <summary>
        ''' Initializes an instance of the <see cref="T:FractionLineElement" />.
        ''' </summary>
        Public Sub New()
            'Set the element name
            ElementName = "FractionLineElement"

            'set the default display name
            Name = "Fraction Line"

            'Set the default padding for the component
            Padding.Left = 0
            ' Top and bottom padding of 5 each adds 10 to the element height in
            ' AddToDisplayColumn. The zero sides give the line the full column width.
            Padding.Right = 0
            Padding.Top = 5
            Padding.Bottom = 5

            'Set the default border for this element
            Border.LineWidth = 0
            ' With LineWidth 0, the border adds no height in AddToDisplayColumn.
            Border.Left = False
            Border.Right = False
            Border.Top = False
            Border.Bottom = False

            'Set the default fonts and colors used for this element
            LineLabelsFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
            LineColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLines
            LineLabelsColor = FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLineLabels
        End Sub

#End Region

#Region "Public properties"

#Region "Units"
        ''' <summary>
        ''' Gets and sets the number of units to show in the Fraction Line.
        ''' </summary>
        ''' <value>An <see cref="System.Int32">integer</see> value representing the number of units to show in the line.</value>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)>
        Public Property Units() As Integer
            Get
                Return _units
            End Get
            Set(ByVal value As Integer)
                ' The 1 to 10 limit comes from the validator in the property grid. The setter
                ' stores any value.
                _units = value
            End Set
        End Property
#End Region

#Region "StartPoint"
        ''' <summary>
        ''' Gets and sets the starting value for the line.
        ''' </summary>
        ''' <value>An <see cref="System.Int32">integer</see> value representing the starting value for the line.</value>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -1000, 1000)>
        Public Property StartPoint() As Integer
            Get
                Return _startPoint
            End Get
            Set(ByVal value As Integer)
                ' The setter stores any value. The -1000 to 1000 limit applies through the grid
                ' validator.
                _startPoint = value
            End Set
        End Property
#End Region

#Region "Fraction"
        ''' <summary>
        ''' Gets and sets the fraction of a number we are working with.
        ''' </summary>
        ''' <value>An <see cref="System.Int32">integer</see> value representing the fraction of a number to be worked
        ''' with in the fraction line.</value>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 12)>
        Public Property Fraction() As Integer
            Get
                Return _fraction
            End Get
            Set(ByVal value As Integer)
                ' The setter stores any value. The 1 to 12 limit applies through the grid
                ' validator.
                _fraction = value
            End Set
        End Property
#End Region

#Region "ShowUnitNumbers"
        ''' <summary>
        ''' Gets and sets whether the unit numbers are shown on the fraction line.
        ''' </summary>
        ''' <value>A <see cref="System.Boolean">Boolean</see> value.</value>
        <Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property ShowUnitNumbers() As Boolean
            Get
                Return _showUnitNumbers
            End Get
            Set(ByVal value As Boolean)
                _showUnitNumbers = value
            End Set
        End Property
#End Region

#Region "LineLabelsFont"
        ''' <summary>
        ''' Gets and sets the font.
        ''' </summary>
        ''' <value>A <see cref="EditFont">Text string</see>.</value>
        Public Property EditLineLabelsFont() As String
            Get
                Return _editLineLabelsFont
            End Get
            Set(ByVal value As String)
                ' Text stored here does not change LineLabelsFont. The font changes only through
                ' EditFont, ApplyFontChange or the LineLabelsFont setter.
                _editLineLabelsFont = value
            End Set
        End Property

        ''' <summary>
        ''' Gets and sets the font 
        ''' </summary>
        ''' <value>A <see cref="System.Drawing.Font">Font</see> object.</value>
        <Browsable(True)>
        Public Property LineLabelsFont() As Font
            Get
                Return _lineLabelsFont
            End Get
            Set(ByVal value As Font)
                _lineLabelsFont = value
                If _lineLabelsFont IsNot Nothing Then
                    ' For Arial at 9 points, regular, this gives "Arial, 9, Regular".
                    EditLineLabelsFont = _lineLabelsFont.Name & ", " & CStr(_lineLabelsFont.Size) & ", " & _lineLabelsFont.Style.ToString
                Else
                    EditLineLabelsFont = String.Empty
                End If
            End Set
        End Property
#End Region

#Region "LineLabelsColor"
        ''' <summary>
        ''' Gets and sets the color for the fraction line labels
        ''' </summary>
        ''' <value>A <see cref="System.Drawing.Color">Color</see> object.</value>
        <Browsable(True)>
        <Editor(GetType(EditorColor), GetType(UITypeEditor))>
        <ForceEditor()>
        Public Property LineLabelsColor() As Color
            Get
                Return _lineLabelsColor
            End Get
            Set(ByVal value As Color)
                _lineLabelsColor = value
            End Set
        End Property
#End Region

#Region "LineColor"
        ''' <summary>
        ''' Gets and sets the color used for the number line itself
        ''' </summary>
        ''' <value>A <see cref="System.Drawing.Color">Color</see> object.</value>
        <Browsable(True)>
        <Editor(GetType(EditorColor), GetType(UITypeEditor))>
        <ForceEditor()>
        Public Property LineColor() As Color
            Get
                Return _lineColor
            End Get
            Set(ByVal value As Color)
                _lineColor = value
            End Set
        End Property
#End Region

#Region "LineWidth"
        ''' <summary>
        ''' Gets and sets the width of the line
        ''' </summary>
        ''' <value>An <see cref="System.Int32">integer</see> value.</value>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
        Public Property LineWidth() As Integer
            Get
                Return _lineWidth
            End Get
            Set(ByVal value As Integer)
                ' The setter stores any value. The 1 to 4 limit applies through the grid
                ' validator.
                _lineWidth = value
            End Set
        End Property

#End Region

#End Region

#Region "GetProperties"

        ''' <summary>
        ''' Sets the grid properties of the fraction line.
        ''' </summary>
        ''' <param name="propGrid">A <see cref="PropertyGrid"/> instance where the Element's properties are added.</param>
        ''' <remarks>
        ''' <para>An instance of the <see cref="PropertyGrid"/> class is used to display the element's
        ''' properties in the Properties window. The properties available for this method are based 
        ''' on the specific type of document, property, and section selected.
        ''' </para>
        ''' <para>
        ''' The &quot;Options&quot; category contains the properties unique to this tool.
        ''' </para>
        ''' <para>
        ''' The Element Options category contains options related to the Activity Title, Section Header, and the 
        ''' Structure element. Steps, Multiple Choice, and Theorem elements have Element Options such as
        ''' vertical spacing and indent.
        ''' </para>
        ''' <para>
        ''' The Padding Category is used to determine placement of the text box for the selected element.  
        ''' All properties mentioned above for the fraction line can be set from this 
        ''' window. 
        ''' </para>
        ''' </remarks>
        ''' <seealso cref="PaddingProperties">Padding Properties</seealso>
        ' ReSharper disable RedundantAssignment
        ' ReSharper disable UnusedVariable
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException(NameOf(propGrid))
            End If
            'Get the element option root category. This call only returns the 
            'root category if one exists, or it creates a new root category if necessary.
            Dim catEnum As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            catEnum.Property.Tag = PropertyTagEnumeration.Category
            Dim pEnum As PropertyEnumerator = Nothing

            'Set the number of units displayed in the number line
            pEnum = propGrid.AppendProperty(catEnum, 1, "Units", Me, "Units", "")
            pEnum.Property.Comment = "Sets the number of units shown on the fraction line. Valid range: 1 to 10"
            pEnum.Property.Tag = PropertyTagEnumeration.Refresh

            'Set the starting value used in the fraction line
            pEnum = propGrid.AppendProperty(catEnum, 1, "Start Point", Me, "StartPoint", "")
            pEnum.Property.Comment = "Sets the first point on the fraction line. Valid range: -1000 to 1000"
            pEnum.Property.Tag = PropertyTagEnumeration.Refresh

            'Set the fraction.  
            pEnum = propGrid.AppendProperty(catEnum, 1, "Fraction", Me, "Fraction", "")
            pEnum.Property.Comment = "Sets the unit fraction. Valid range: 1 to 12"
            pEnum.Property.Tag = PropertyTagEnumeration.Refresh

            'Should a user be able to see the fraction (number under the fraction
            pEnum = propGrid.AppendProperty(catEnum, 2, "Show Unit Numbers", Me, "ShowUnitNumbers", "")
            pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pEnum.Property.Value.Look = New PropertyCheckboxLook
            pEnum.Property.Tag = PropertyTagEnumeration.Refresh
            pEnum.Property.Comment = "Sets whether the unit numbers are shown on the fraction line."

            ' Colour, width and label font go in a "Line Format" subcategory under the element
            ' options.
            Dim catEnum2 As PropertyEnumerator = propGrid.AppendSubCategory(catEnum, 1, "Line Format")

            'Set the color for the numbers
            Dim pEnum2 As PropertyEnumerator = propGrid.AppendProperty(catEnum2, 1, "Line Color", Me, "LineColor", "")
            pEnum2.Property.Tag = PropertyTagEnumeration.Refresh
            pEnum2.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."
            pEnum2 = propGrid.AppendProperty(catEnum2, 4, "Line Width", Me, "LineWidth", "")
            pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pEnum2.Property.Tag = PropertyTagEnumeration.Refresh
            pEnum2.Property.Comment = "Determines the width of the line. Valid values: 1 to 4."

            'Set the color for number line labels (number below the number line)
            pEnum2 = propGrid.AppendProperty(catEnum2, 15, "Line Labels Font", Me, "EditLineLabelsFont", "")
            pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pEnum2.Property.Tag = PropertyTagEnumeration.Refresh
            pEnum2.Property.Comment = "The font used to display the fraction line units. Press the ellipsis button to display the font selection dialog."
            pEnum2 = propGrid.AppendProperty(catEnum2, 1, "Line Labels Color", Me, "LineLabelsColor", "")
            pEnum2.Property.Tag = PropertyTagEnumeration.Refresh
            pEnum2.Property.Comment = "The color used to display the numbers. Press the ellipsis button to display the color selection dialog."

            ' Padding adds its own properties under the same root category, after the line format
            ' entries.
            Padding.GetProperties(propGrid, catEnum, "Padding")
        End Sub
        ' ReSharper restore RedundantAssignment
        ' ReSharper restore UnusedVariable

#End Region

#Region "AddToDisplayColumn"

        ''' <summary>
        ''' Creates an instance of the number line element and assign it properties based on the data 
        ''' element attached to it.  This method requires a reference to the parent display column and
        ''' the viewable area within the parent display column.
        ''' </summary>
        ''' <param name="column">The reference to the parent <see cref="DisplayColumn"></see> instance.</param>
        Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
            Dim cLeft As Integer = Padding.Left
            Dim cRight As Integer = Padding.Right

            'Get the maximum width and height
            Dim maxWidth As Integer = column.Width - cLeft - cRight

            'Create the element where all the information will be collected
            Dim el As New DisplayElement With {
                .DataElementIndex = Index,
                .DataSectionIndex = column.SectionIndex,
                .Width = column.Width,
                .Padding = Me.Padding,
                .Border = Me.Border
            }

            'Create the number line row 
            Dim row As New DisplayRow(column.Width, cLeft)

            'Get all the properties associated with this element
            Dim thisLine As New FractionLineItem(LineLabelsColor, LineColor, maxWidth, LineWidth) With {
                .ElementIndex = Index,
                .SectionIndex = column.SectionIndex
            }
            ' Setup must run before the row height is read, because the item's Height is known
            ' only after layout.
            thisLine.Setup(row.CurrentLeft, row.CurrentTop, Me.Units, Me.StartPoint, Me.Fraction, Me.ShowUnitNumbers, LineLabelsFont)

            'Get the height of the current row
            row.Height = thisLine.Height

            'Add this line to the row
            row.MyItems.Add(thisLine)

            'Get the height of all rows collected so far
            el.Height += row.Height

            'Add the current row to the element
            el.Rows.Add(row)

            'get the total element height by adding the element height (so far), and the top/bottom border and padding
            '(based on user preference)
            el.Height += (Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2))

            'Add the element height to the column height so far...
            column.Height += el.Height

            'Add the element to the column
            column.Elements.Add(el)
        End Sub

#End Region

#Region "ApplyFontChange"

        ''' <summary>
        ''' Passes the font information from the main form and applies the font change to the selected 
        ''' element.
        ''' </summary>
        ''' <param name="applyChangeTo">A <see cref="ParagraphFontTypeEnumeration">font type to be changed from the main form's formatting tool bar.</see></param>
        ''' <param name="newFont">A new font object to be changed for the current <see cref="ParagraphFontTypeEnumeration">Font Type</see></param>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
            ' Only the number line label font applies to this element. Other font kinds are
            ' ignored.
            If applyChangeTo = FontChangeEnumeration.NumberLineLabels Then 'labels below the number line
                ' A copy is taken because Dispose later disposes LineLabelsFont, and the caller's
                ' font must not go with it.
                Dim oldFont As Font = LineLabelsFont
                LineLabelsFont = FontUtilities.GetFontClone(newFont)
                If oldFont IsNot Nothing Then
                    oldFont.Dispose()
                End If
            End If
        End Sub
#End Region

#Region "ApplyColorChange"
        ''' <summary>
        ''' Passes the color information from the main form and applies the color change to the 
        ''' selected element.
        ''' </summary>
        ''' <param name="applyChangeTo">A <see cref="ColorChangeEnumeration">color type</see> to be changed
        ''' from the main form's formatting tool bar.</param>
        ''' <param name="newColor">A new color object to be changed for the current <see cref="ColorChangeEnumeration">Color Type</see></param>
        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
            ' Each call changes at most one of the two colours, depending on which kind is passed.
            ' Other kinds leave both unchanged.
            If applyChangeTo = ColorChangeEnumeration.NumberLines Then 'color of the number line
                LineColor = newColor
            End If
            If applyChangeTo = ColorChangeEnumeration.NumberLineLabels Then 'labels below the number line
                LineLabelsColor = newColor
            End If
        End Sub
#End Region

#Region "Write Xml Formatted Segment"
        ''' <summary>
        ''' Writes the element data in Xml format to the opened writer for this element.
        ''' </summary>
        ''' <param name="writer">The <see cref="System.Xml.XmlTextWriter">XmlTextWriter</see> to which
        ''' the xml data is to be written.</param>
        ''' <returns>The <see cref="System.Xml.XmlTextWriter">XmlTextWriter</see> object containing the currently
        ''' documented element.</returns>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If

            ' The element tag is named after ElementName, set in the constructor. WriteOptions
            ' writes the same content without this wrapper, leaving the enclosing element to the
            ' caller.
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            ' The general properties are written before the padding. ReadElement and ReadOptions
            ' read them back in the same order.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Padding.WriteProperties(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Padding.WriteProperties(writer)
            Return writer
        End Function


#End Region

#Region "Read Xml Formatted Segment"
        ''' <summary>
        ''' Reads the element data from the open reader and stores it in the data structure.
        ''' </summary>
        ''' <param name="iterator">The <see cref="System.Xml.XPath.XPathNodeIterator">XPathNodeIterator</see> from which
        ''' the xml data is to be read.</param>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            ' A Nothing iterator leaves every property at its current value.
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyFractionLineElementProperties")
                Me.Padding.ReadProperties(iterator)
            End If
        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyFractionLineElementProperties")
                Me.Padding.ReadProperties(iterator)
            End If
        End Sub

#End Region
#Region "Clone"
        ''' <summary>
        ''' Returns a <seealso cref="System.Object">Object</seealso> that is cast into an instance of 
        ''' <seealso cref="FractionLineElement"></seealso> that contains a copy of the current object.
        ''' </summary>
        ''' <returns>An <seealso cref="FractionLineElement"></seealso> instance.
        ''' </returns>
        ''' <remarks>The developer is responsible for handling the cast. In order for the cast to work, 
        ''' the return was performed by this method.
        ''' </remarks>
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies the value fields. The font and padding are then replaced so
            ' the copy does not share them with the original.
            Dim newFractionLine As FractionLineElement = CType(Me.MemberwiseClone(), FractionLineElement)

            'Copy the fraction line object
            newFractionLine.LineLabelsFont = CType(Me.LineLabelsFont.Clone, Font)
            newFractionLine.Padding = CType(Me.Padding.Clone, PaddingProperties)

            newFractionLine = CType(Clone(newFractionLine), FractionLineElement)
            Return newFractionLine
        End Function
#End Region

#Region "Edit Item"
        ''' <summary>
        ''' When called will set the associated properties to the selected element
        ''' </summary>
        ''' <param name="propertyId">A propertyID used to determine which property values 
        ''' below should be set.</param>
        ''' <returns>Will return True if related property was updated.  False if not updated.</returns>
        ''' <seealso cref="ApplyFontChange">Apply font Change</seealso>
        ''' <seealso cref="ApplyColorChange">Apply Color Change</seealso>
        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean

            ' Only the font button is handled here. Every other property id returns False so the
            ' caller knows nothing changed.
            Select Case propertyId
                Case PropertyIdEnumeration.ButtonEditFont
                    Return EditFont()
            End Select
            Return False
        End Function


        ''' <summary>
        ''' Will edit the font and returns whether the text font was changed.
        ''' </summary>
        ''' <returns>Returns True if font was changed; otherwise, False.</returns>
        Private Function EditFont() As Boolean
            'Open the font dialog
            Using fontDialog As New FormFontDialog With {
                .HideColorOption = True
            }
            ' The dialog opens on the current label font. Cancel returns False and leaves the font
            ' unchanged.
            fontDialog.MyFont = LineLabelsFont
            If fontDialog.ShowDialog() = DialogResult.OK Then
                Dim oldFont As Font = LineLabelsFont
                LineLabelsFont = fontDialog.MyFont
                If oldFont IsNot Nothing AndAlso oldFont IsNot LineLabelsFont Then oldFont.Dispose()
                Return True
            End If
            End Using
            Return False
        End Function
#End Region

        ''' <summary>
        ''' The defaults are two units starting at 0, with a fraction value of 5.
        ''' </summary>
        Private _units As Integer = 2
        Private _startPoint As Integer
        Private _fraction As Integer = 5
        Private _showUnitNumbers As Boolean = True

        Private _editLineLabelsFont As String = String.Empty
        Private _lineLabelsFont As Font
        Private _lineLabelsColor As Color = Color.Black
        Private _lineColor As Color = Color.Black
        Private _lineWidth As Integer = 1

#Region " I Disposable implementation "

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Finally makes the base class Dispose run even if disposing the font throws. In that
            ' case the disposed flag stays False.
            Try
                If Not Me.disposedValue Then
                    If disposing Then
                        ' Dispose managed resources.
                        Me._lineLabelsFont.Dispose()

                    End If


                End If
                Me.disposedValue = True
            Finally
                ' call to base class Dispose method on element
                MyBase.Dispose(disposing)
            End Try

        End Sub


#End Region
        Private disposedValue As Boolean        ' To detect redundant calls

    End Class

End Namespace
