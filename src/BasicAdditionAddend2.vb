' Holds the second addend's settings for basic addition, a value range and a distribution, and
' publishes them to a SmartPropertyGrid. GetProperties appends a subcategory under the given
' category and binds each row to this instance by name, so changes flow through the setters into
' the fields. The 0 to 9,999 limit is written in the validator attributes and again in the
' description text, and both have to stay in step.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Common
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports System.Globalization

Public Class BasicAdditionAddend2 : Implements ICloneable

    ''' <summary>
    ''' The range starts at 1 to 9; nothing here stops RangeLow from being set above RangeHigh.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    ''' <summary>
    ''' The shallow copy is still fully independent because the fields hold only value types.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' The 0 to 9,999 bound is enforced by the grid validator only; the setter stores any Integer
    ''' it receives.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs( _
    "Normal", _
    "Balanced" _
    )> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Throws when propGrid is Nothing; the three rows edit this object itself.
    ''' </summary>
    Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                      ByVal subcategoryName As String)

        'GUARD
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'DECLARE: Property enumerators
        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'APPEND: Subcategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'DECLARE: Display descriptions
        Dim validRange As String = 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)

        'APPEND: Properties

        'Range High
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        ' validRange is culture-formatted, so en-US shows "0 to 9,999" after both range
        ' descriptions.
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        ' The "radiobutton" feel plus PropertyRadioButtonLook present the enumeration as radio
        ' buttons instead of a dropdown.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' With the two labels "Normal" and "Balanced" the multiplier is 2, leaving one line per
        ' radio button.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a " & _
            "normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
