Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Xml.XPath
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.ComponentModel

''' <summary>
''' Holds the shared routines that save and restore an object's browsable properties as XML and that
''' write and check the header information of those files.
''' </summary>
Module XmlUtilities

    'HS 423: Add functions to write properties and read properties of an object to Xml file.
    ''' <summary>
    ''' This is a generic module to write the properties of an object to an Xml stream. Functions 
    ''' must be written for properties of unique types with a switch statement entry between the 
    ''' first try statement and the next case statement. Add a case entry in the first switch 
    ''' statement and place the subroutine that will write that unique property for your class 
    ''' between the next try statement and the catch statement.
    ''' </summary>
    ''' <param name="writer">The xml file to write all the properties to.</param>
    ''' <param name="properties">The object that contains the properties
    ''' that will be stored in the xml file.</param>
    ''' <param name="prefix">The name that identifies this type of object.</param>
    Public Function WriteProperties(ByVal writer As XmlTextWriter, ByVal properties As Object, ByVal prefix As String) As XmlTextWriter
        ' Writes one property element per browsable property of a supported type, each with name,
        ' type and value attributes in that order. When prefix is not empty, the elements are
        ' wrapped in an element named prefix in the module's namespace. The same writer is
        ' returned.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As New Color

        Try
            'Set up initial branch for the object within the Xml doc
            Dim pArray() As PropertyInfo
            Dim pInfo As PropertyInfo
            Dim propertyType As String = String.Empty

            'If the prefix is not an empty string
            If prefix <> String.Empty Then
                Try
                    'Write the object as the start element
                    writer.WriteStartElement(prefix, "http://www.zallalor.com")
                Catch ex As InvalidOperationException
                    ' When the writer's state does not allow a start element, nothing is written
                    ' for this object and the writer is returned as it was.
                    Return writer
                End Try
            End If

            'Create an array of the properties from the object
            pArray = properties.GetType.GetProperties()

            'For each property in the array
            'Do not debug this area. If the Immediate window is 
            'open it raises an InvalidCastException
            For Each pInfo In pArray
                'Some properties will not be persisted
                'Just don't add the browsable attribute to them
                If IsBrowsable(pInfo) = True Then

                    'Check for the types we can handle
                    propertyType = pInfo.PropertyType.Name
                    ' Types are matched on the short type name only. GetProperties returns
                    ' properties in no guaranteed order, which the readers tolerate because they
                    ' look each property up by name.
                    Select Case propertyType
                        Case "Image" 'Image
                            'Write the start element
                            writer.WriteStartElement("property")
                            'write the property name as an attribute
                            writer.WriteAttributeString("name", pInfo.Name)
                            'write the property type
                            writer.WriteAttributeString("type", pInfo.PropertyType.Name)
                            'Set this property value to a temporary image
                            propertyImage = CType(pInfo.GetValue(properties, Nothing), Image)
                            'Write the property value as an attribute
                            writer.WriteAttributeString("value", ImageToBase64String(propertyImage))
                            'Write the end element
                            writer.WriteEndElement()

                        Case "Font" 'Font
                            'Write the start element
                            writer.WriteStartElement("property")
                            'write the property name as an attribute
                            writer.WriteAttributeString("name", pInfo.Name)
                            'write the property type
                            writer.WriteAttributeString("type", pInfo.PropertyType.Name)
                            'Set this property value to a temporary font
                            propertyFont = CType(pInfo.GetValue(properties, Nothing), Font)
                            'Write the property value as an attribute
                            writer.WriteAttributeString("value", GetStringFromFont(propertyFont))
                            'Write the end element
                            writer.WriteEndElement()

                        Case "Color" 'Color object
                            'Write the start element
                            writer.WriteStartElement("property")
                            'write the property name as an attribute
                            writer.WriteAttributeString("name", pInfo.Name)
                            'write the property type
                            writer.WriteAttributeString("type", pInfo.PropertyType.Name)
                            'Set this property value to a temporary color
                            propertyColor = CType(pInfo.GetValue(properties, Nothing), System.Drawing.Color)
                            'Write the property value as an attribute
                            writer.WriteAttributeString("value", CStr(propertyColor.ToArgb))
                            'Write the end element
                            writer.WriteEndElement()

                        ' Booleans are written as True or False, which CBool reads back. Numbers
                        ' are written with CStr under the current culture.
                        Case "String", "Int32", "Int64", "Boolean"
                            'Write the start element
                            writer.WriteStartElement("property")
                            'write the property name as an attribute
                            writer.WriteAttributeString("name", pInfo.Name)
                            'write the property type
                            writer.WriteAttributeString("type", pInfo.PropertyType.Name)
                            'Write the property value as an attribute
                            writer.WriteAttributeString("value", CStr(pInfo.GetValue(properties, Nothing)))
                            'Write the end element
                            writer.WriteEndElement()

                        ' On reading, Decimal goes through DecimalStringToInvariantDecimal,
                        ' Single through CSng and Double through CDbl.
                        Case "Decimal", "Single", "Double"
                            Select Case pInfo.Name

                                Case "AnswerSheetZoom", "DocumentZoom"
                            End Select
                            'Write the start element
                            writer.WriteStartElement("property")
                            'write the property name as an attribute
                            writer.WriteAttributeString("name", pInfo.Name)
                            'write the property type
                            writer.WriteAttributeString("type", pInfo.PropertyType.Name)
                            'Write the property value as an attribute
                            writer.WriteAttributeString("value", CStr(pInfo.GetValue(properties, Nothing)))
                            'Write the end element
                            writer.WriteEndElement()

                        ' Types not listed above are written only when they are enums. Everything
                        ' else, including nested objects, is skipped.
                        Case Else
                            'Write the start element
                            If pInfo.PropertyType.IsEnum Then
                                ' Enum values are written through CStr. The prefixed readers
                                ' accept either a number or, through GetStringToEnumeration, a
                                ' member name.
                                writer.WriteStartElement("property")
                                'write the property name as an attribute
                                writer.WriteAttributeString("name", pInfo.Name)
                                'write the property type
                                writer.WriteAttributeString("type", pInfo.PropertyType.Name)
                                'Write the property value as an attribute
                                writer.WriteAttributeString("value", CStr(pInfo.GetValue(properties, Nothing)))
                                'Write the end element
                                writer.WriteEndElement()
                            End If
                    End Select
                End If
            Next

            ' The element opened above is closed only when one was opened, which keeps the nesting
            ' balanced. With an empty prefix the property elements go straight into the caller's
            ' current element.
            If prefix <> String.Empty Then
                'Close this element branch
                writer.WriteEndElement()
            End If

        Catch ex As IOException
            ' Only IOException is caught here; any other exception propagates to the caller.
            ShowErrorMessage(ex.Message)
        Finally
        End Try

        Return writer

    End Function

    ''' <summary>
    ''' Reads the Xml string passed by an Xml navigator and finds all properties that may have 
    ''' been written to that Xml navigator for the object passed to this function.
    ''' </summary>
    ''' <param name="iterator">The iterator that points to the Xml navigator.</param>
    ''' <param name="properties">The object that contains the property names.</param>
    ''' <param name="prefix">The name that identifies this type of object.</param>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal properties As Object, ByVal prefix As String)
        'Exit function if necessary
        If iterator Is Nothing Then
            ' Reads back what WriteProperties wrote under prefix. Properties are matched by name,
            ' so their order in the file does not matter.
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        Dim propertyNameStr As String = String.Empty
        Dim propertyValueStr As String = String.Empty
        Dim propertyTypeStr As String = String.Empty

        'Set up initial branch for the object within the Xml doc
        Dim pInfo As PropertyInfo
        Dim navigator As XPathNodeIterator
        Dim nodeIterator As XPathNodeIterator

        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As New Color

        'This will be used to move the position of the current namespace
        navigator = iterator.Current.SelectChildren(prefix, "http://www.zallalor.com")
        ' This positions on the first element named prefix; any later element with the same name
        ' is ignored.
        navigator.MoveNext()

        'This will contain the array of property values
        nodeIterator = navigator.Current.SelectChildren(XPathNodeType.Element)

        If nodeIterator.Count > 0 Then

            While nodeIterator.MoveNext
                Try
                    ' Elements that have child nodes are skipped rather than descended into, so
                    ' only flat property elements are read. Attributes do not count as children.
                    If nodeIterator.Current.HasChildren = True Then
                        'This is not the lowest level element we need, so continue to look for another element
                        'that contains the property type, name, and value
                    Else
                        'This is the lowest level element we need, so read it's attributes
                        nodeIterator.Current.MoveToFirstAttribute()
                        ' This relies on the attribute order WriteProperties always uses: name
                        ' first, type second, value third. Reordering the attributes on the
                        ' writing side breaks every read.
                        propertyNameStr = nodeIterator.Current.Value

                        ' The type attribute is skipped. The conversion is chosen from the target
                        ' property's current type, not from the type stored in the file.
                        nodeIterator.Current.MoveToNextAttribute()
                        nodeIterator.Current.MoveToNextAttribute()
                        propertyValueStr = nodeIterator.Current.Value

                        'Reset the navigator
                        nodeIterator.Current.MoveToParent()

                        ' A name in the file that matches no public property returns Nothing and
                        ' is skipped, so files with removed or renamed properties still load.
                        pInfo = properties.GetType.GetProperty(propertyNameStr)

                        'HS 423: Check each property to see if it returned an object before selecting the subroutine that needs this property.
                        If pInfo IsNot Nothing Then
                            'Set the property type string
                            propertyTypeStr = pInfo.PropertyType.Name

                            'Select Case the property name
                            Select Case propertyTypeStr
                                Case "Image"
                                    'Set this property value to a temporary image
                                    propertyImage = ImageFromBase64String(propertyValueStr)
                                    'set the value of the property
                                    pInfo.SetValue(properties, propertyImage, Nothing)
                                Case "Font"
                                    'Set this property value to a temporary font
                                    'When a Font object is serialized into Xml, it does not contain
                                    'the actual font name string
                                    If propertyValueStr.Length >= 7 Then
                                        ' Values with this seven-character prefix are treated as
                                        ' binary-serialized Font objects. Every other value, and
                                        ' any value shorter than seven characters, goes to the
                                        ' text parser. The length check keeps Substring from
                                        ' throwing on short values.
                                        If propertyValueStr.Substring(0, 7) = "AAEAAAD" Then 'See if the string represents a font object
                                            propertyFont = DeserializeFontObject(propertyValueStr)
                                        Else
                                            propertyFont = GetFontFromString(propertyValueStr)
                                        End If
                                    Else
                                        propertyFont = GetFontFromString(propertyValueStr)
                                    End If
                                    'set the value of the property
                                    pInfo.SetValue(properties, propertyFont, Nothing)
                                Case "Color"
                                    'Set this property value to a temporary color
                                    'When a Color object is serialized into Xml, it does not contain
                                    'the actual color value
                                    If propertyValueStr.Length >= 7 Then
                                        ' Values with this prefix are treated as binary-serialized
                                        ' Color objects. All others must be the integer ARGB text
                                        ' that WriteProperties writes.
                                        If propertyValueStr.Substring(0, 7) = "AAEAAAD" Then 'See if the string represents a color object
                                            propertyColor = DeserializeColorObject(propertyValueStr)
                                        Else
                                            ' A non-numeric value makes CInt throw
                                            ' InvalidCastException, which the loop catches. The
                                            ' property keeps its current value and reading moves
                                            ' on to the next element.
                                            propertyColor = Color.FromArgb(CInt(propertyValueStr))
                                        End If
                                    Else
                                        propertyColor = Color.FromArgb(CInt(propertyValueStr))
                                    End If
                                    'set the value of the property
                                    pInfo.SetValue(properties, propertyColor, Nothing)
                                Case "String"
                                    pInfo.SetValue(properties, propertyValueStr, Nothing)
                                Case "Int32"
                                    Dim intValue As Integer
                                    ' TryParse makes an unparsable Int32 value be ignored
                                    ' silently; the property keeps its current value.
                                    If Integer.TryParse(propertyValueStr, intValue) = True Then
                                        pInfo.SetValue(properties, intValue, Nothing)
                                    End If
                                Case "Int64"
                                    ' CLng, CSng and CBool throw InvalidCastException on text they
                                    ' cannot convert, and the catch below leaves the property
                                    ' unchanged.
                                    pInfo.SetValue(properties, CLng(propertyValueStr), Nothing)
                                Case "Decimal"
                                    pInfo.SetValue(properties, DecimalStringToInvariantDecimal(propertyValueStr), Nothing)
                                Case "Single"
                                    ' CSng parses with the current culture, the same culture CStr
                                    ' used when the value was written.
                                    pInfo.SetValue(properties, CSng(propertyValueStr), Nothing)
                                Case "Double"
                                    pInfo.SetValue(properties, CDbl(propertyValueStr), Nothing)
                                Case "Boolean"
                                    pInfo.SetValue(properties, CBool(propertyValueStr), Nothing)
                                Case Else
                                    If pInfo.PropertyType.IsEnum Then
                                        Try
                                            ' Numeric enum text, as WriteProperties writes it,
                                            ' takes this path.
                                            pInfo.SetValue(properties, CInt(propertyValueStr), Nothing)
                                        Catch ex As System.InvalidCastException
                                            ' A member name rather than a number makes CInt throw,
                                            ' so the name is mapped instead.
                                            ' GetStringToEnumeration returns Nothing for anything
                                            ' it does not recognise, and reflection sets a
                                            ' value-type property to its default when given
                                            ' Nothing, so the enum ends up at its zero value.
                                            pInfo.SetValue(properties, GetStringToEnumeration(pInfo, propertyValueStr), Nothing)
                                        End Try
                                    End If
                            End Select
                        End If
                    End If
                Catch ex As InvalidCastException
                    'Do not do anything here until a custom exception handler is written
                Catch ex As StackOverflowException

                Finally

                End Try
            End While
        End If

    End Sub

    ''' <summary>
    ''' Reads the Xml string passed by an Xml navigator and finds all properties that may have 
    ''' been written to that Xml navigator for the object passed to this function.
    ''' </summary>
    ''' <param name="iterator">The iterator that points to the Xml navigator.</param>
    ''' <param name="properties">The object that contains the property names.</param>
    ''' <param name="prefix">The name that identifies this type of object.</param>
    ''' <param name="altPrefix">If your main prefix is missing due to some bug, just try to use this instead.</param>
    ''' <remarks>Add this version if you need better compatibility with older document versions
    ''' This is intended to help fix a bug induced by the initial development of the answer bank class.
    ''' </remarks>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal properties As Object, ByVal prefix As String, ByVal altPrefix As String)
        'Exit function if necessary
        If iterator Is Nothing Then
            ' This works like the other prefixed overload but falls back to altPrefix when no
            ' element named prefix exists. If both exist, only prefix is read.
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        Dim propertyNameStr As String = String.Empty
        Dim propertyValueStr As String = String.Empty
        Dim propertyTypeStr As String = String.Empty

        'Set up initial branch for the object within the Xml doc
        Dim pInfo As PropertyInfo
        Dim navigator As XPathNodeIterator
        Dim nodeIterator As XPathNodeIterator

        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As New Color

        'This will be used to move the position of the current namespace
        navigator = iterator.Current.SelectChildren(prefix, "http://www.zallalor.com")
        navigator.MoveNext()

        ' Count is the number of elements named prefix. Zero means the file uses the alternate
        ' name.
        If navigator.Count < 1 Then
            'Add this check in case the prefix variable was misspelled
            'BUG HS471: some files represent the answer bank using the wrong name space
            navigator = iterator.Current.SelectChildren(altPrefix, "http://www.zallalor.com")
            navigator.MoveNext()
        End If

        'This will contain the array of property values
        nodeIterator = navigator.Current.SelectChildren(XPathNodeType.Element)

        If nodeIterator.Count > 0 Then

            While nodeIterator.MoveNext
                Try
                    If nodeIterator.Current.HasChildren = True Then
                        'This is not the lowest level element we need, so continue to look for another element
                        'that contains the property type, name, and value
                    Else
                        'This is the lowest level element we need, so read it's attributes
                        nodeIterator.Current.MoveToFirstAttribute()
                        propertyNameStr = nodeIterator.Current.Value

                        nodeIterator.Current.MoveToNextAttribute()
                        nodeIterator.Current.MoveToNextAttribute()
                        propertyValueStr = nodeIterator.Current.Value

                        'Reset the navigator
                        nodeIterator.Current.MoveToParent()

                        pInfo = properties.GetType.GetProperty(propertyNameStr)

                        'HS 423: Check each property to see if it returned an object before selecting the subroutine that needs this property.
                        If pInfo IsNot Nothing Then
                            'Set the property type string
                            propertyTypeStr = pInfo.PropertyType.Name

                            'Select Case the property name
                            Select Case propertyTypeStr
                                Case "Image"
                                    'Set this property value to a temporary image
                                    propertyImage = ImageFromBase64String(propertyValueStr)
                                    'set the value of the property
                                    pInfo.SetValue(properties, propertyImage, Nothing)
                                Case "Font"
                                    'Set this property value to a temporary font
                                    'When a Font object is serialized into Xml, it does not contain
                                    'the actual font name string
                                    If propertyValueStr.Length >= 7 Then
                                        If propertyValueStr.Substring(0, 7) = "AAEAAAD" Then 'See if the string represents a font object
                                            propertyFont = DeserializeFontObject(propertyValueStr)
                                        Else
                                            propertyFont = GetFontFromString(propertyValueStr)
                                        End If
                                    Else
                                        propertyFont = GetFontFromString(propertyValueStr)
                                    End If
                                    'set the value of the property
                                    pInfo.SetValue(properties, propertyFont, Nothing)
                                Case "Color"
                                    'Set this property value to a temporary color
                                    'When a Color object is serialized into Xml, it does not contain
                                    'the actual color value
                                    If propertyValueStr.Length >= 7 Then
                                        If propertyValueStr.Substring(0, 7) = "AAEAAAD" Then 'See if the string represents a color object
                                            propertyColor = DeserializeColorObject(propertyValueStr)
                                        Else
                                            propertyColor = Color.FromArgb(CInt(propertyValueStr))
                                        End If
                                    Else
                                        propertyColor = Color.FromArgb(CInt(propertyValueStr))
                                    End If
                                    'set the value of the property
                                    pInfo.SetValue(properties, propertyColor, Nothing)
                                Case "String"
                                    pInfo.SetValue(properties, propertyValueStr, Nothing)
                                Case "Int32"
                                    Dim intValue As Integer
                                    If Integer.TryParse(propertyValueStr, intValue) = True Then
                                        pInfo.SetValue(properties, intValue, Nothing)
                                    End If
                                Case "Int64"
                                    pInfo.SetValue(properties, CLng(propertyValueStr), Nothing)
                                Case "Decimal"
                                    pInfo.SetValue(properties, DecimalStringToInvariantDecimal(propertyValueStr), Nothing)
                                Case "Single"
                                    pInfo.SetValue(properties, CSng(propertyValueStr), Nothing)
                                Case "Double"
                                    pInfo.SetValue(properties, CDbl(propertyValueStr), Nothing)
                                Case "Boolean"
                                    pInfo.SetValue(properties, CBool(propertyValueStr), Nothing)
                                Case Else
                                    If pInfo.PropertyType.IsEnum Then
                                        Try
                                            pInfo.SetValue(properties, CInt(propertyValueStr), Nothing)
                                        Catch ex As System.InvalidCastException
                                            pInfo.SetValue(properties, GetStringToEnumeration(pInfo, propertyValueStr), Nothing)
                                        End Try
                                    End If
                            End Select
                        End If
                    End If
                Catch ex As InvalidCastException
                    'Do not do anything here until a custom exception handler is written
                Finally
                    'Continue with the next property
                End Try
            End While
        End If

    End Sub

    Private Function GetStringToEnumeration(ByVal propertyInfo As PropertyInfo, ByVal propertyValue As String) As Object
        'We will not raise any exception here, as this subroutine should never
        'receive an inappropriate catch value, so if it does we will just exit
        'this part of the subroutine
        If propertyInfo.DeclaringType.Name.ToLower() = "answerbank" Then
            If propertyInfo.Name.ToLower() = "columns" Then
                Try
                    Dim outAnswerBankEnum As Enumerations.AnswerBankColumnsEnumeration
                    outAnswerBankEnum = CType(CInt(System.Enum.Parse(GetType(Enumerations.AnswerBankColumnsEnumeration), propertyValue)), Enumerations.AnswerBankColumnsEnumeration)
                    Return outAnswerBankEnum
                Catch ex As ArgumentException
                End Try
            End If

            If propertyInfo.Name.ToLower() = "numbering" Then
                Try
                    Dim outAnswerBankEnum As Enumerations.AnswerBankNumberingEnumeration
                    ' The two display texts are matched case-insensitively. Anything else must be
                    ' a member name or number accepted by Enum.Parse, which is case-sensitive
                    ' here.
                    Select Case propertyValue.ToLower()
                        Case "lowercase alphabetic"
                            outAnswerBankEnum = Enumerations.AnswerBankNumberingEnumeration.Lowercase
                        Case "uppercase alphabetic"
                            outAnswerBankEnum = Enumerations.AnswerBankNumberingEnumeration.Uppercase
                        Case Else
                            outAnswerBankEnum = CType(CInt(System.Enum.Parse(GetType(Enumerations.AnswerBankNumberingEnumeration), propertyValue)), Enumerations.AnswerBankNumberingEnumeration)
                    End Select
                    Return outAnswerBankEnum
                Catch ex As ArgumentException
                End Try
            End If

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Reads the Xml string passed by an Xml navigator and finds all properties that may have 
    ''' been written to that Xml navigator for the object passed to this function.
    ''' </summary>
    ''' <param name="iterator">The iterator that points to the Xml navigator.</param>
    ''' <param name="properties">The object that contains the property names.</param>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal properties As Object)

        'Exit function if necessary
        If iterator Is Nothing Then
            ' Reads the property elements that are direct children of the current node, with no
            ' wrapping element. Unlike the prefixed overloads, it does not skip elements with
            ' children, does not accept binary Font or Color values, uses CInt for Int32 and
            ' accepts enums only as numbers. A value that fails conversion with
            ' InvalidCastException leaves the property unchanged.
            Throw New ArgumentNullException("iterator")
        End If

        If properties Is Nothing Then
            Throw New ArgumentNullException("properties")
        End If

        Dim propertyNameStr As String = String.Empty
        Dim propertyValueStr As String = String.Empty
        Dim propertyTypeStr As String = String.Empty

        'Set up initial branch for the object within the Xml doc
        Dim pInfo As PropertyInfo
        Dim navigator As XPathNodeIterator

        Dim propertyImage As Image = Nothing
        Dim propertyFont As Font = Nothing
        Dim propertyColor As New Color

        'This will be used to move the position of the current namespace
        navigator = iterator.Current.SelectChildren(XPathNodeType.Element)

        If navigator.Count > 0 Then

            While navigator.MoveNext
                Try
                    'This is the lowest level element we need, so read it's attributes
                    navigator.Current.MoveToFirstAttribute()
                    propertyNameStr = navigator.Current.Value

                    navigator.Current.MoveToNextAttribute()
                    navigator.Current.MoveToNextAttribute()
                    propertyValueStr = navigator.Current.Value

                    'Reset the navigator
                    navigator.Current.MoveToParent()

                    pInfo = properties.GetType.GetProperty(propertyNameStr)

                    'HS 423: Check each property to see if it returned an object before selecting the subroutine that needs this property.
                    If pInfo IsNot Nothing Then
                        'Set the property type string
                        propertyTypeStr = pInfo.PropertyType.Name

                        'Select Case the property name
                        Select Case propertyTypeStr
                            Case "Image"
                                'Set this property value to a temporary image
                                propertyImage = ImageFromBase64String(propertyValueStr)
                                'set the value of the property
                                pInfo.SetValue(properties, propertyImage, Nothing)
                            Case "Font"
                                'Set this property value to a temporary font
                                propertyFont = GetFontFromString(propertyValueStr)
                                'set the value of the property
                                pInfo.SetValue(properties, propertyFont, Nothing)
                            Case "Color"
                                'Set this property value to a temporary color
                                propertyColor = Color.FromArgb(CInt(propertyValueStr))
                                'set the value of the property
                                pInfo.SetValue(properties, propertyColor, Nothing)
                            Case "String"
                                pInfo.SetValue(properties, propertyValueStr, Nothing)
                            Case "Int32"
                                pInfo.SetValue(properties, CInt(propertyValueStr), Nothing)
                            Case "Int64"
                                pInfo.SetValue(properties, CLng(propertyValueStr), Nothing)
                            Case "Decimal"
                                pInfo.SetValue(properties, DecimalStringToInvariantDecimal(propertyValueStr), Nothing)
                            Case "Single"
                                pInfo.SetValue(properties, CSng(propertyValueStr), Nothing)
                            Case "Double"
                                pInfo.SetValue(properties, CDbl(propertyValueStr), Nothing)
                            Case "Boolean"
                                pInfo.SetValue(properties, CBool(propertyValueStr), Nothing)
                            Case Else
                                If pInfo.PropertyType.IsEnum Then
                                    pInfo.SetValue(properties, CInt(propertyValueStr), Nothing)
                                End If
                        End Select
                    End If
                Catch ex As InvalidCastException
                    'Do not do anything here until a custom exception handler is written
                Finally
                End Try
            End While
        End If

    End Sub

    ''' <summary>
    ''' Determines whether or not a property should be browsable according to 
    ''' the existance of a browsable attribute.
    ''' </summary>
    ''' <param name="propertyInfo">The member for which to test for a browsable attribute.</param>
    ''' <returns>boolean true false</returns>
    Public Function IsBrowsable(ByVal propertyInfo As MemberInfo) As Boolean
        'Check for bad parameters and if we don't get any just
        'return here
        If propertyInfo Is Nothing Then
            Throw New ArgumentNullException("propertyInfo")
        End If

        'Declare a browsable attribute that we will use
        Dim brwAttr As BrowsableAttribute

        'Read the member for a browsable attribute
        Dim attrs As Object() =
            propertyInfo.GetCustomAttributes(GetType(BrowsableAttribute), True)

        'If there is an attribute then return its browsable value
        If Not attrs Is Nothing AndAlso attrs.Length > 0 Then
            ' Only the first attribute found is used. With no attribute the method returns False,
            ' so a property is persisted only when it carries Browsable(True) explicitly;
            ' Browsable(False) and no attribute both exclude it.
            brwAttr = CType(attrs(0), BrowsableAttribute)
            Return brwAttr.Browsable
        End If

        'Otherwise, assume no attribute was set
        Return False

    End Function

    ''' <summary>
    ''' Reads the custom string names that will be passed to the XML
    ''' property sectional objects in order to represent the currently active
    ''' document sections within a metadata tree view on multiple pages.
    ''' </summary>
    ''' <returns>An arraylist of string values of the currently active
    ''' section names in the user's document.</returns>
    Public Function GetCustomTextCollection(ByVal filePath As String) As Collections.ArrayList
        ' Returns Nothing, not an empty list, for an empty path, a missing or unopenable file, or
        ' XML that fails to load. An empty list means the document loaded but has no text nodes.
        Dim innerTextArray As Collections.ArrayList = Nothing

        ' In Visual Basic this comparison is also true when filePath is Nothing.
        If filePath = String.Empty Then
            Return innerTextArray
        End If

        If File.Exists(filePath) = False Then
            Return innerTextArray
        End If

        Dim fileStream As FileStream = Nothing
        Try
            'Get the filestream
            fileStream = OpenFileStreamReadOnly(filePath, True)

            If fileStream Is Nothing Then
                Return innerTextArray
            End If

            Dim xDoc As XmlDocument = New XmlDocument
            Try
                'load the filestream into an XML Document
                xDoc.Load(fileStream)
            Catch ex As XmlException
                Return innerTextArray
            End Try

            'Get the XML Navigator object from the doc root -- see below 
            Dim navigator As XPathNavigator = xDoc.CreateNavigator
            If navigator Is Nothing Then
                Return innerTextArray
            End If

            Dim iterator As XPathNodeIterator = navigator.Select("/")
            Dim node As XPathNavigator = iterator.Current
            ' This collects every text node in the document at any depth, in document order.
            ' Element names and attribute values are not included.
            Dim sNodeIterator As XPathNodeIterator = node.SelectDescendants(XPathNodeType.Text, False)    ' Get the text node below the question or prompt element
            Dim nodeValue As String
            Dim kounter As Integer

            innerTextArray = New Collections.ArrayList

            While sNodeIterator.MoveNext     'Replace XPathNodeType.Text with XPathNodeType.Element if we want to get the element names
                kounter += 1
                'Get the value at the node
                nodeValue = sNodeIterator.Current.Value.ToString
                innerTextArray.Add(nodeValue)
            End While

            'Return the ArrayList
            Return innerTextArray

        Finally
            ' The stream is closed on every return path, including the early returns above.
            If fileStream IsNot Nothing Then
                fileStream.Close()
                fileStream.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Writes basic information about the application to the Xml document. This includes application name,
    ''' application version numbers (Major, Minor, Build, Revision) and file type.
    ''' </summary>
    ''' <param name="writer">The XML text writer that writes to the selected location in the current Xml doc.</param>
    ''' <param name="fileType">A string that represents the unique file type for the current Xml doc.</param>
    Public Function WriteApplicationInfo(ByVal writer As XmlTextWriter, ByVal fileType As String) As XmlTextWriter

        'Write the start element
        writer.WriteStartElement("ApplicationInfo")

        'Get the application version major and minor numbers
        Dim vrsnMaj As Integer = My.Application.Info.Version.Major
        Dim vrsnMin As Integer = My.Application.Info.Version.Minor
        Dim vrsnBld As Integer = My.Application.Info.Version.Build
        Dim vrsnRev As Integer = My.Application.Info.Version.Revision

        'Write the applicaiton name and version
        writer.WriteElementString("Application", My.Application.Info.ProductName)
        writer.WriteElementString("VersionMajor", CStr(vrsnMaj))
        writer.WriteElementString("VersionMinor", CStr(vrsnMin))
        writer.WriteElementString("VersionBuild", CStr(vrsnBld))
        writer.WriteElementString("VersionRevision", CStr(vrsnRev))

        ' FileType must stay one of exactly six children of ApplicationInfo, because
        ' DataFileTypeIsMatch reads this element only when the child count is six.
        writer.WriteElementString("FileType", fileType)
        ' ApplicationInfo is written without a namespace of its own, so it takes the default
        ' namespace in scope. DataFileTypeIsMatch finds it only when that is the namespace used
        ' throughout this module.
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes an Xml Document header to the first part of a valid Xml file.
    ''' WARNING: This subroutine should never be called from the writer side
    ''' because the writer side will already contain a header.
    ''' </summary>
    ''' <param name="writer">The XML text writer that writes to the selected location in the writer.</param>
    ''' <returns> The XML text writer with the Xml header.</returns>
    Public Function WriteXmlDocHeader(ByVal writer As XmlTextWriter) As XmlTextWriter
        'Set the formatting properties of the writer
        writer.Formatting = Formatting.Indented
        ' Formatting only takes effect on output written after it is set. Lines are indented by
        ' four spaces.
        writer.Indentation = 4

        'Write the Xml start tag
        writer.WriteStartDocument()
        ' WriteStartDocument must be the writer's first output, and XmlTextWriter throws
        ' InvalidOperationException otherwise. This is why this routine must not run on a writer
        ' that already has a header, such as one from GetNewXmlTextWriter.
        writer.WriteComment("Company Website: http://www.zallalor.com")
        writer.WriteComment("Company Email: support@zallalor.com")
        writer.WriteComment("Modifying this generated file will probably render it invalid.")

        Return writer

    End Function

    ''' <summary>
    ''' Creates a new XmlTextWriter object and returns it. Also sets that object's formatting 
    ''' properties and adds a header with some comments.
    ''' </summary>
    ''' <returns>An XmlTextWriter object.</returns>
    Public Function GetNewXmlTextWriter(ByVal fs As FileStream) As XmlTextWriter
        'Exit the function immediately if necessary
        If fs Is Nothing Then
            ' Callers must check for Nothing. It is returned for a missing stream and, after a
            ' warning, when the writer cannot be created.
            Return Nothing
        End If

        ' Encoding.Unicode makes the file UTF-16 little-endian with a byte order mark, and the
        ' declaration written below names that encoding.
        Dim tempXmlTextWriter As XmlTextWriter = Nothing
        Try
            'Open a text writer
            tempXmlTextWriter = New XmlTextWriter(fs, System.Text.Encoding.Unicode)
        Catch ex As System.ArgumentNullException
            ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
            Return Nothing
        Catch ex As System.ArgumentException
            ShowWarningMessage("File cannot be saved. Reason: " & ex.Message)
            Return Nothing
        End Try

        'Set the formatting properties of the writer
        tempXmlTextWriter.Formatting = Formatting.Indented
        tempXmlTextWriter.Indentation = 4

        'Write the Xml start tag
        tempXmlTextWriter.WriteStartDocument()
        tempXmlTextWriter.WriteComment(My.Resources.TextCompanyWebsite)
        tempXmlTextWriter.WriteComment(My.Resources.TextCompanyEmail)
        tempXmlTextWriter.WriteComment(My.Resources.MessageXMLWarning)

        ' The returned writer already holds its declaration and comments, so WriteXmlDocHeader
        ' must not be called on it.
        Return tempXmlTextWriter

    End Function

    ''' <summary>
    ''' Checks the file to see if the file type information contained within matched the file 
    ''' type name contained in this Xml navigation object.
    ''' </summary>
    ''' <returns>Boolean true false</returns>
    Public Function DataFileTypeIsMatch(ByVal navigator As XPathNavigator, ByVal matchFileType As String) As Boolean
        'We use the file type information to make sure we are 
        'loading the right file type
        'Make an iterator store the values
        Dim iterator As XPathNodeIterator
        ' Returns True only when the FileType text equals matchFileType exactly, with case and
        ' whitespace significant. If several FileType children exist, the last one wins.
        Dim appData As String = String.Empty

        iterator = navigator.SelectDescendants("ApplicationInfo", "http://www.zallalor.com", True)
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        ' The count of six matches exactly the children that WriteApplicationInfo writes:
        ' Application, four version parts and FileType. Any other count, including a file with one
        ' child added or missing, is treated as the older layout, and FileType is then looked up
        ' under Info instead.
        If iterator.Count = 6 Then
            'Use this node name when applicable
            If iterator.Count > 0 Then
                While iterator.MoveNext
                    If iterator.Current.Name.ToLower() = "filetype" Then
                        appData = iterator.Current.Value
                    End If
                End While
            End If
        Else
            'Use this node name to support legacy file types
            iterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
            ' Older files keep the same FileType child under an element named Info in the same
            ' namespace.
            iterator.MoveNext()
            iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If iterator.Count > 0 Then
                While iterator.MoveNext
                    If iterator.Current.Name.ToLower() = "filetype" Then
                        appData = iterator.Current.Value
                    End If
                End While
            End If
        End If

        If appData <> matchFileType Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns an XmlDocument that may be used to parse an existing XML file.
    ''' </summary>
    ''' <param name="filePath">A full file path with drive letter and directory structure.</param>
    ''' <returns>xDoc(An XmlDocument object).</returns>
    Public Function GetNewXmlDocumentForRead(ByVal filePath As String) As XmlDocument
        'If the file stream is not available, then exit
        Dim fileStream As FileStream = Nothing
        Try
            ' Returns Nothing when the file cannot be opened or, after a warning, when the XML is
            ' malformed; other exceptions propagate. Disposing the stream does not affect the
            ' returned document, because Load reads the whole document into memory.
            fileStream = OpenFileStreamReadOnly(filePath, False)

            If fileStream Is Nothing Then
                Return Nothing
            End If

            'Load the filestream into an XML document
            Dim xDoc As XmlDocument = New XmlDocument
            Try
                'load the filestream into an XML Document
                xDoc.Load(fileStream)
            Catch ex As XmlException
                ShowWarningMessage("File cannot be accessed. Reason: " & ex.Message)
                Return Nothing
            End Try

            Return xDoc

        Finally
            If fileStream IsNot Nothing Then
                fileStream.Dispose()
            End If
        End Try

    End Function

#Region "Private Methods"

    ''' <summary>
    ''' Restricts binary deserialization to the drawing types stored in older files.
    ''' </summary>
    Private NotInheritable Class DrawingTypeBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Only these four System.Drawing type names are resolved, and they come from the assembly
        ''' that defines Font; the assembly name in the stream is ignored. Any other type name
        ''' throws SerializationException, which both deserializers turn into their default value.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Select Case typeName
                Case "System.Drawing.Font", "System.Drawing.Color", "System.Drawing.FontStyle", "System.Drawing.GraphicsUnit"
                    Return GetType(Font).Assembly.GetType(typeName, True)
            End Select
            Throw New SerializationException("Type not allowed: " & typeName)
        End Function
    End Class

    ''' <summary>
    ''' Turns a Base64 value back into a Font through BinaryFormatter restricted by
    ''' DrawingTypeBinder. Every expected failure returns a 9-point default font instead of
    ''' throwing.
    ''' </summary>
    Private Function DeserializeFontObject(ByVal fnt As String) As Font
        Dim byteObj() As Byte
        Try
            'Convert Base64String to an array of bytes
            byteObj = Convert.FromBase64String(fnt)
        Catch ex As ArgumentNullException
            ' Any decoding failure gives a 9-point default font. GetFontFromXmlString starts from
            ' a 10-point one, so the two defaults differ.
            Return GetFullStyleSansSerifFont(9)
        Catch ex As FormatException
            Return GetFullStyleSansSerifFont(9)
        End Try

        Dim ms As MemoryStream
        Try
            'Create a new stream 
            ms = New MemoryStream(byteObj)
        Catch ex As ArgumentNullException
            Return GetFullStyleSansSerifFont(9)
        End Try

        'Convert memory stream to a binary stream
        Dim binForm As BinaryFormatter = New BinaryFormatter
        binForm.Binder = New DrawingTypeBinder
        Try
            Return CType(binForm.Deserialize(ms), Font)

        Catch ex As Reflection.TargetInvocationException
            'This exception is raised if the file is an old Word import file 
            Return GetFullStyleSansSerifFont(9)
        Catch ex As SerializationException
            'This exception is raised if the file is an old Word import file 
            Return GetFullStyleSansSerifFont(9)
        Catch ex As System.Security.SecurityException
            'This exception is raised if the file is an old Word import file 
            Return GetFullStyleSansSerifFont(9)
        Catch ex As ArgumentNullException
            'This exception is raised if the file is an old Word import file 
            Return GetFullStyleSansSerifFont(9)
        Finally
            'Close stream
            If ms IsNot Nothing Then
                ms.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Turns a Base64 value back into a Color through BinaryFormatter restricted by
    ''' DrawingTypeBinder. Every expected failure returns Color.Black instead of throwing.
    ''' </summary>
    Public Function DeserializeColorObject(ByVal clr As String) As Color
        Dim byteObj() As Byte
        Try
            'Convert Base64String to an array of bytes
            byteObj = Convert.FromBase64String(clr)
        Catch ex As ArgumentNullException
            Return Color.Black
        Catch ex As FormatException
            Return Color.Black
        End Try

        Dim ms As MemoryStream
        Try
            'Create a new stream 
            ms = New MemoryStream(byteObj)
        Catch ex As ArgumentNullException
            Return Color.Black
        End Try

        'Convert memory stream to a binary stream
        Dim binForm As BinaryFormatter = New BinaryFormatter
        binForm.Binder = New DrawingTypeBinder

        Try
            Return CType(binForm.Deserialize(ms), Color)
        Catch ex As Reflection.TargetInvocationException
            'This exception is raised if the file is an old Word import file 
            Return Color.Black
        Catch ex As SerializationException
            Return Color.Black
        Catch ex As System.Security.SecurityException
            Return Color.Black
        Catch ex As ArgumentNullException
            Return Color.Black
        Catch ex As InvalidCastException
            ' A stream holding another allowed type, such as a Font, deserializes but fails this
            ' cast, and also falls back to black.
            Return Color.Black
        Finally
            If ms IsNot Nothing Then
                'Close stream
                ms.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Writes no XML declaration, so it can be used on a writer that has already started its
    ''' output.
    ''' </summary>
    Public Sub WriteComments(ByVal writer As XmlWriter)
        writer.WriteComment("Company Website: http://www.zallalor.com")
        writer.WriteComment("Company E-mail: support@zallalor.com")
        writer.WriteComment("Modifying this generated file will probably render it invalid.")
    End Sub

    Public Function GetColorFromXmlString(ByVal propertyValue As String) As Color
        Dim wColor As Color = Color.Black
        ' A length over six is the same test as the length of at least seven used in
        ' ReadProperties. A value such as -16777216 is read as ARGB and gives opaque black.
        If propertyValue.Length > 6 Then
            If propertyValue.Substring(0, 7) = "AAEAAAD" Then
                wColor = DeserializeColorObject(propertyValue)
            Else
                wColor = Color.FromArgb(CInt(propertyValue))
            End If
        Else
            wColor = Color.FromArgb(CInt(propertyValue))
        End If
        Return wColor
    End Function

#End Region

#Region "Custom Font Conversion"
    Public Function GetFontFromXmlString(ByVal propertyValue As String) As Font
        Dim wFont As Font = GetFullStyleSansSerifFont(10)
        ' Values of six characters or fewer are never parsed and the 10-point default is returned.
        ' ReadProperties, by contrast, passes short values to GetFontFromString.
        If propertyValue.Length > 6 Then
            If propertyValue.Substring(0, 7) = "AAEAAAD" Then
                wFont = DeserializeFontObject(propertyValue)
            Else
                wFont = GetFontFromString(propertyValue)
            End If
        End If
        Return wFont
    End Function
#End Region

End Module
