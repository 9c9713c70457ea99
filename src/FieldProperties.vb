' Holds the text, font and color of six page fields placed at top and bottom, left, center and
' right, shows them for editing in a SmartPropertyGrid, and saves and loads them as XML. The font
' is kept twice, as a Font object and as its text form. The FieldFont and EditFieldFont setters
' update each other, so the grid can edit the text while other code reads the Font. The instance
' owns that Font: Dispose releases it, and Clone gives the copy its own through
' FontUtilities.GetFontClone.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Common_Dialogs
Imports System.ComponentModel
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class FieldProperties
    Implements IDisposable, ICloneable

#Region " Fields "

    ''' <summary>
    ''' Field1 to Field6 hold the texts for top left, top center, top right, bottom left, bottom
    ''' center and bottom right, matching the labels GetProperties gives them, and may contain the
    ''' auto content tags described there.
    ''' </summary>
    <Browsable(True)> _
    Public Property Field1 As String = String.Empty

    ''' <summary>
    ''' By default the top center field holds the page tag between dashes and the top right field
    ''' holds the date tag; the other four start empty.
    ''' </summary>
    <Browsable(True)> _
    Public Property Field2 As String = "- <p> -"

    <Browsable(True)> _
    Public Property Field3 As String = "<d>"
    <Browsable(True)> _
    Public Property Field4 As String = String.Empty

    <Browsable(True)> _
    Public Property Field5 As String = String.Empty

    <Browsable(True)> _
    Public Property Field6 As String = String.Empty


    Private _editFieldFont As String = String.Empty
    Public Property EditFieldFont As String
        Get
            Return _editFieldFont
        End Get
        Set(ByVal value As String)
            ' Assigning the same text again does nothing, so no Font is created or disposed.
            If _editFieldFont <> value Then
                'Examine the value for correctness
                Dim myFont As Font = FontUtilities.GetFontFromPropertyString(value)
                ' Only text that parses into a Font is kept. The parsed Font replaces the current
                ' one, which is disposed first because this instance owns it.
                If myFont IsNot Nothing Then
                    _editFieldFont = value
                    If _fieldFont IsNot Nothing Then _fieldFont.Dispose()
                    _fieldFont = myFont
                Else
                    ' Text that does not parse is discarded, and the stored text is rebuilt from
                    ' the current font as name, size and style, so the grid shows the last valid
                    ' value again; with no font it becomes empty.
                    If _fieldFont IsNot Nothing Then
                        _editFieldFont = _fieldFont.Name & ", " & _fieldFont.Size & ", " & _fieldFont.Style.ToString
                    Else
                        _editFieldFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property

    Private _fieldFont As Font
    <Browsable(True)> _
    Public Property FieldFont As Font
        Get
            Return _fieldFont
        End Get
        Set(ByVal value As Font)
            ' The text form is rebuilt in the same name, size, style layout and passed through the
            ' EditFieldFont setter so both values stay matched; a null font clears the text.
            _fieldFont = value

            If _fieldFont IsNot Nothing Then
                EditFieldFont = _fieldFont.Name & ", " & _fieldFont.Size & ", " & _fieldFont.Style.ToString
            Else
                EditFieldFont = String.Empty
            End If

        End Set
    End Property

    Private _fieldColor As Color = Color.Black
    ''' <summary>
    ''' Black by default; the attributes make the grid open the EditorColor editor for this
    ''' property.
    ''' </summary>
    <Browsable(True)> _
        <Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), VisualHint.SmartPropertyGrid.ForceEditor()> _
        Public Property FieldColor As Color
        Get
            Return _fieldColor
        End Get
        Set(ByVal value As Color)
            _fieldColor = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Adds the FieldProperties values to a VisualHint.SmartPropertyGrid.PropertyGrid
    ''' </summary>
    ''' <param name="propGrid">The propGrid to display the PropertyGrid control.</param>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parentPropEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        parentPropEnum = propGrid.AppendRootCategory(1, "Fields")

        ' The category is tagged Category and each property below is tagged Refresh.
        parentPropEnum.Property.Tag = PropertyTagEnumeration.Category

        ' The sample dates in the help text are computed at each call in the current culture:
        ' today as a short date and today plus three days as a long date.
        Dim DateText As String = Date.Now.Date.ToString("d", CultureInfo.CurrentCulture)
        Dim Date3Text As String = Date.Now.Date.AddDays(3).ToString("D", CultureInfo.CurrentCulture)
        Dim AutoTextInstruct As String = "Auto Content Tags: Use special tags in the field text to add automatic content. Use the <p> tag to add auto page numbering, the <f> tag to add the file name or <F> tag to add the file path. Use the <d> or <D> tags to add an auto date and add days to the date with <d+2>. Example: <d> = " & DateText & ", <D+3> = " & Date3Text & "."


        ' Each entry names its bound property of this instance as a string, so renaming Field1 to
        ' Field6, EditFieldFont or FieldColor means changing these strings too.
        propEnum = propGrid.AppendProperty(parentPropEnum, 1, "Top Left", Me, "Field1", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Set the text for the top left field. " & AutoTextInstruct

        propEnum = propGrid.AppendProperty(parentPropEnum, 1, "Top Center", Me, "Field2", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Set the text for the top center field. " & AutoTextInstruct

        propEnum = propGrid.AppendProperty(parentPropEnum, 1, "Top Right", Me, "Field3", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Set the text for the top right field. " & AutoTextInstruct

        propEnum = propGrid.AppendProperty(parentPropEnum, 1, "Bottom Left", Me, "Field4", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Set the text for the bottom left field. " & AutoTextInstruct

        propEnum = propGrid.AppendProperty(parentPropEnum, 1, "Bottom Center", Me, "Field5", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Set the text for the bottom center field. " & AutoTextInstruct

        propEnum = propGrid.AppendProperty(parentPropEnum, 1, "Bottom Right", Me, "Field6", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Set the text for the bottom right field. " & AutoTextInstruct

        ' The font is edited through its text form EditFieldFont with an edit button. Typed text
        ' therefore goes through the parsing setter, and invalid text reverts to the current font.
        propEnum = propGrid.AppendProperty(parentPropEnum, 12, "Font", Me, "EditFieldFont", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "The font used to display the fields. Press the ellipsis button to display the font selection dialog. Maximum font size is 99 points."

        propEnum = propGrid.AppendProperty(parentPropEnum, 1, "Color", Me, "FieldColor", "")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Specifies the color used to display the fields. Press the ellipsis button to display the color selection dialog."


    End Sub

    Public Sub New()
        MyBase.New()
        'initialize the font value to a refer to a recommended default font style.
        FieldFont = FontUtilities.GetFullStyleSansSerifFont(10)
    End Sub

#Region "XML functions"

    ''' <summary>
    ''' A null writer is returned as is, with nothing written.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As XmlTextWriter, ByVal prefix As String) As XmlTextWriter

        If myWriter IsNot Nothing Then
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, prefix)
        End If

        Return myWriter
    End Function

    ''' <summary>
    ''' Finds the first descendant element named prefix and walks its child elements. The name comes
    ''' from each child's first attribute and the value from its third, so that attribute order must
    ''' hold.
    ''' </summary>
    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator, ByVal prefix As String) As Boolean

        ' The six texts are cleared first, so a field absent from the XML loads as empty instead
        ' of keeping its default. Font and color are not reset and keep their values when absent.
        Me.Field1 = String.Empty
        Me.Field2 = String.Empty
        Me.Field3 = String.Empty
        Me.Field4 = String.Empty
        Me.Field5 = String.Empty
        Me.Field6 = String.Empty

        Dim propertyName As String = String.Empty
        Dim propertyValue As String = String.Empty

        Dim myPageIterator As XPathNodeIterator = myIterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", False)
        myPageIterator.MoveNext()
        Dim propertyIterator As XPathNodeIterator = myPageIterator.Current.SelectChildren(XPathNodeType.Element)
        If propertyIterator.Count > 0 Then
            While propertyIterator.MoveNext
                propertyIterator.Current.MoveToFirstAttribute()
                propertyName = propertyIterator.Current.Value
                propertyIterator.Current.MoveToNextAttribute()
                propertyIterator.Current.MoveToNextAttribute()
                propertyValue = propertyIterator.Current.Value

                ' Names match case-insensitively, myfont and mycolor are accepted as aliases, and
                ' unknown names are ignored.
                Select Case propertyName.ToLowerInvariant
                    Case "field1"
                        Me.Field1 = propertyValue

                    Case "field2"
                        Me.Field2 = propertyValue

                    Case "field3"
                        Me.Field3 = propertyValue

                    Case "field4"
                        Me.Field4 = propertyValue

                    Case "field5"
                        Me.Field5 = propertyValue

                    Case "field6"
                        Me.Field6 = propertyValue

                    Case "myfont", "fieldfont"
                        Me.FieldFont = XmlUtilities.GetFontFromXmlString(propertyValue)

                    Case "mycolor", "fieldcolor"
                        Me.FieldColor = XmlUtilities.GetColorFromXmlString(propertyValue)

                End Select

                ' Returns from the attribute to the child element so the next MoveNext moves on to
                ' its sibling.
                propertyIterator.Current.MoveToParent()
            End While
        End If

        Return True

    End Function

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' MemberwiseClone alone would leave both instances sharing one Font, so disposing either
        ' would dispose the other's; the copy is given its own font through the FieldFont setter.
        Dim ret As FieldProperties = Me.MemberwiseClone
        ret.FieldFont = FontUtilities.GetFontClone(Me.FieldFont)

        Return ret

    End Function

#Region " IDisposable Support "

    'To detect redundant calls
    Private disposedValue As Boolean

    'IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' The flag makes repeated calls do nothing. The font is released only when disposing is
        ' True, but the flag is set either way.
        If Not disposedValue Then
            If disposing Then
                If FieldFont IsNot Nothing Then FieldFont.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

#End Region

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
