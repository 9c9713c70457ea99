' Holds one regrouping choice for each of the ones, tens, hundreds and thousands columns of an
' addition exercise and exposes them for editing in a SmartPropertyGrid. GetProperties adds a
' subcategory under a category the caller supplies, then appends four radio-button rows. Each row
' is bound by property name to this instance, so the grid reads and writes through the public
' properties. Clone gives a shallow copy, which is enough because every field holds only an enum
' value.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class BasicAdditionRegroupingProperties
    Implements ICloneable

    ''' <summary>
    ''' Every column starts at No, so a new instance asks for no regrouping in any column until the
    ''' grid changes it.
    ''' </summary>
    Private _regrouping1 As RegroupingEnumeration = RegroupingEnumeration.No
    Private _regrouping10 As RegroupingEnumeration = RegroupingEnumeration.No
    Private _regrouping100 As RegroupingEnumeration = RegroupingEnumeration.No
    Private _regrouping1000 As RegroupingEnumeration = RegroupingEnumeration.No

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim o As BasicAdditionRegroupingProperties
        ' MemberwiseClone copies all four enum fields by value, so changing the copy never affects
        ' the original.
        o = CType(Me.MemberwiseClone(), BasicAdditionRegroupingProperties)
        Return o
    End Function

#Region " Regrouping - General "

    <System.ComponentModel.Browsable(True)> _
    Public Property Regrouping1() As RegroupingEnumeration
        Get
            Return _regrouping1
        End Get
        Set(value As RegroupingEnumeration)
            _regrouping1 = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Property Regrouping10() As RegroupingEnumeration
        Get
            Return _regrouping10
        End Get
        Set(value As RegroupingEnumeration)
            _regrouping10 = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Property Regrouping100() As RegroupingEnumeration
        Get
            Return _regrouping100
        End Get
        Set(value As RegroupingEnumeration)
            _regrouping100 = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Property Regrouping1000() As RegroupingEnumeration
        Get
            Return _regrouping1000
        End Get
        Set(value As RegroupingEnumeration)
            _regrouping1000 = value
        End Set
    End Property

    ''' <summary>
    ''' propGrid must not be Nothing. categoryEnum and subcategoryName are passed to the grid
    ''' unchecked, and the new rows are placed under the subcategory this call creates.
    ''' </summary>
    Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If

        Dim subcatEnum As PropertyEnumerator = Nothing
        Dim pEnum As PropertyEnumerator = Nothing
        subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName) ' Specify the category for the exercise that you are editing.
        ' The grid binds to Me through the string "Regrouping1", so it must match the property
        ' name exactly; renaming a property without changing its string here breaks that row's
        ' binding.
        pEnum = propGrid.AppendProperty(subcatEnum, 3, "Regrouping on 1s", Me, "Regrouping1", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height from the number of values the radio-button look displays, so each
        ' choice gets its own line; it must follow the Look assignment that supplies those values.
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Specifies regrouping for the ones column where regrouping is possible. May override range settings for addends."
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' The remaining three rows repeat the same feel, look, height and tag setup; only the
        ' label, bound property name and comment change.
        pEnum = propGrid.AppendProperty(subcatEnum, 3, "Regrouping on 10s", Me, "Regrouping10", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Specifies regrouping for the tens column where regrouping is possible. May override range settings for addends."
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum = propGrid.AppendProperty(subcatEnum, 3, "Regrouping on 100s", Me, "Regrouping100", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Specifies regrouping for the hundreds column where regrouping is possible. May override range settings for addends."
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum = propGrid.AppendProperty(subcatEnum, 3, "Regrouping on 1000s", Me, "Regrouping1000", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Specifies regrouping for the thousands column where regrouping is possible. May override range settings for addends."
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

#End Region

End Class
