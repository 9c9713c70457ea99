' Stand-in for the VisualHint SmartPropertyGrid library: a row of the grid, its value bound by
' reflection to a property of an object, and the enumerator that walks the rows.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' One row: a category, or a property bound to a real property of a real object. Rows added
    ''' under it are its Children.
    ''' </summary>
    Public Class [Property]

        Friend ReadOnly Children As New List(Of [Property])
        Friend Parent As [Property]
        Friend Enabled As Boolean = True
        Friend ReadOnly IsCategory As Boolean

        Friend Sub New(ByVal id As Integer, ByVal displayName As String, ByVal value As PropertyValue)
            Me.Id = id
            Me.DisplayName = displayName
            Me.Value = value
            IsCategory = value Is Nothing
            If value IsNot Nothing Then
                value.Owner = Me
                Name = value.Descriptor.Name
            Else
                Name = displayName
            End If
            HeightMultiplier = 1
            ImageIndex = -1
        End Sub

        Public Property Id As Integer
        ''' <summary>The bound property's name (the label for a category).</summary>
        Public Property Name As String
        ''' <summary>The label shown in the row.</summary>
        Public Property DisplayName As String
        Public Property Tag As Object
        Public Property Comment As String = String.Empty
        Public Property Feel As PropertyFeel
        Public Property HeightMultiplier As Integer
        Public Property ImageIndex As Integer
        Public Property Expanded As Boolean = True
        ''' <summary>Nothing for a category.</summary>
        Public ReadOnly Property Value As PropertyValue

        Public Property Look As PropertyLook
            Get
                Return If(Value Is Nothing, Nothing, Value.Look)
            End Get
            Set(ByVal look As PropertyLook)
                If Value IsNot Nothing Then Value.Look = look
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The value of a row: reads and writes the bound property through its PropertyDescriptor,
    ''' so the property's TypeConverter turns text into values and back.
    ''' </summary>
    Public Class PropertyValue
        Implements ITypeDescriptorContext

        Friend Owner As [Property]
        Friend ReadOnly Target As Object
        Friend ReadOnly Descriptor As PropertyDescriptor
        Private ReadOnly _validators As New List(Of PropertyValidatorMinMax)

        Friend Sub New(ByVal target As Object, ByVal propertyName As String)
            Me.Target = target
            Descriptor = TypeDescriptor.GetProperties(target)(propertyName)
            If Descriptor Is Nothing Then
                Throw New ArgumentException("No property " & propertyName & " on " & target.GetType().Name, "propertyName")
            End If
            For Each validatorAttribute As PropertyValidatorAttribute In Descriptor.Attributes.OfType(Of PropertyValidatorAttribute)()
                Dim validator As PropertyValidatorMinMax = validatorAttribute.CreateValidator()
                If validator IsNot Nothing Then _validators.Add(validator)
            Next
        End Sub

        Public Property Look As PropertyLook
        Public Property ForeColor As Color = Color.Empty

        Public Function GetValue() As Object
            Return Descriptor.GetValue(Target)
        End Function

        ''' <summary>
        ''' The choices of an enumeration (PropertyValueDisplayedAs strings for the first members,
        ''' or all member names, in member order), of a Boolean, or of a String with PropertyValueDisplayedAs (the strings
        ''' themselves); empty for other types.
        ''' </summary>
        Public Function GetDisplayedValues() As String()
            Dim displayedAs As PropertyValueDisplayedAsAttribute = Descriptor.Attributes.OfType(Of PropertyValueDisplayedAsAttribute)().FirstOrDefault()
            If IsEnum Then
                Dim names As String() = EnumFields.Select(Function(f) f.Name).ToArray()
                ' With PropertyValueDisplayedAs only the members it names are offered.
                If displayedAs IsNot Nothing Then Return displayedAs.Strings.Take(names.Length).ToArray()
                Return names
            ElseIf IsBoolean Then
                If displayedAs IsNot Nothing AndAlso displayedAs.Strings.Length = 2 Then Return displayedAs.Strings
                Return New String() {Boolean.TrueString, Boolean.FalseString}
            ElseIf displayedAs IsNot Nothing AndAlso Descriptor.PropertyType Is GetType(String) Then
                Return displayedAs.Strings
            End If
            Return New String() {}
        End Function

        Friend ReadOnly Property IsEnum As Boolean
            Get
                Return Descriptor.PropertyType.IsEnum
            End Get
        End Property

        Friend ReadOnly Property IsBoolean As Boolean
            Get
                Return Descriptor.PropertyType Is GetType(Boolean)
            End Get
        End Property

        ''' <summary>The enumeration's members in declaration order.</summary>
        Friend ReadOnly Property EnumFields As FieldInfo()
            Get
                Return Descriptor.PropertyType.GetFields(BindingFlags.Public Or BindingFlags.Static).OrderBy(Function(f) f.MetadataToken).ToArray()
            End Get
        End Property

        ''' <summary>The value that the index-th displayed value stands for.</summary>
        Friend Function ChoiceValue(ByVal index As Integer) As Object
            If IsEnum Then Return EnumFields(index).GetValue(Nothing)
            If IsBoolean Then Return index = 0
            Return GetDisplayedValues()(index)
        End Function

        ''' <summary>The text shown for the current value.</summary>
        Friend Function GetDisplayString() As String
            Dim current As Object = GetValue()
            Dim displayed As String() = GetDisplayedValues()
            For i As Integer = 0 To displayed.Length - 1
                If Object.Equals(ChoiceValue(i), current) Then Return displayed(i)
            Next
            Try
                Return Descriptor.Converter.ConvertToString(Me, CultureInfo.CurrentCulture, current)
            Catch ex As NotSupportedException
                Return If(current Is Nothing, String.Empty, current.ToString())
            End Try
        End Function

        ''' <summary>The UITypeEditor of the property's Editor attribute, if any.</summary>
        Friend Function GetEditor() As Drawing.Design.UITypeEditor
            Dim info As PropertyInfo = Target.GetType().GetProperties().First(Function(p) p.Name = Descriptor.Name)
            For Each editorAttribute As EditorAttribute In info.GetCustomAttributes(GetType(EditorAttribute), True)
                Dim editorType As Type = Type.GetType(editorAttribute.EditorTypeName)
                If editorType IsNot Nothing AndAlso GetType(Drawing.Design.UITypeEditor).IsAssignableFrom(editorType) Then
                    Return DirectCast(Activator.CreateInstance(editorType), Drawing.Design.UITypeEditor)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Converts text (a displayed value, or text for the TypeConverter) and sets it. Returns
        ''' False and leaves the property alone when the text does not convert or is refused.
        ''' </summary>
        Friend Function SetValueFromString(ByVal text As String) As Boolean
            Dim displayed As String() = GetDisplayedValues()
            For i As Integer = 0 To displayed.Length - 1
                If displayed(i).Length > 0 AndAlso String.Equals(displayed(i), text, StringComparison.CurrentCultureIgnoreCase) Then
                    Return SetValue(ChoiceValue(i))
                End If
            Next
            Dim converted As Object
            Try
                converted = Descriptor.Converter.ConvertFromString(Me, CultureInfo.CurrentCulture, text)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is NotSupportedException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex.InnerException Is FormatException OrElse TypeOf ex.InnerException Is OverflowException
                Return False
            End Try
            Return SetValue(converted)
        End Function

        ''' <summary>Sets the property if every validator accepts the value.</summary>
        Friend Function SetValue(ByVal value As Object) As Boolean
            For Each validator As PropertyValidatorMinMax In _validators
                If Not validator.Check(value) Then Return False
            Next
            Descriptor.SetValue(Target, value)
            Return True
        End Function

#Region "ITypeDescriptorContext (for the converter and the editor)"
        Friend Grid As PropertyGrid

        Private ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return Target
            End Get
        End Property

        Private ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return Descriptor
            End Get
        End Property

        Private Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function

        Private Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Private Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(Windows.Forms.Design.IWindowsFormsEditorService) Then Return Grid
            Return Nothing
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Points at one row in a list of sibling rows. MoveNext moves it along; RightBound is the
    ''' position past the last sibling, and is the enumerator itself once it has got there.
    ''' </summary>
    Public Class PropertyEnumerator

        Private ReadOnly _siblings As List(Of [Property])
        Private _index As Integer

        Friend Sub New(ByVal siblings As List(Of [Property]), ByVal index As Integer)
            _siblings = siblings
            _index = index
        End Sub

        ''' <summary>The row, or Nothing past the end.</summary>
        Public ReadOnly Property [Property] As [Property]
            Get
                If _index >= 0 AndAlso _index < _siblings.Count Then Return _siblings(_index)
                Return Nothing
            End Get
        End Property

        Public Sub MoveNext()
            If _index < _siblings.Count Then _index += 1
        End Sub

        Public ReadOnly Property RightBound As PropertyEnumerator
            Get
                If _index >= _siblings.Count Then Return Me
                Return New PropertyEnumerator(_siblings, _siblings.Count)
            End Get
        End Property

        ''' <summary>An enumerator on the first child of the row.</summary>
        Public ReadOnly Property Children As PropertyEnumerator
            Get
                Return New PropertyEnumerator([Property].Children, 0)
            End Get
        End Property

        Public Function GetSiblingEnumerator() As PropertyEnumerator
            Return New PropertyEnumerator(_siblings, _index)
        End Function

    End Class

End Namespace
