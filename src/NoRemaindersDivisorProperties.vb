' Holds the settings used to generate the divisor of a no-remainder division exercise and exposes
' them on a SmartPropertyGrid. The settings are a range defaulting to 10–99, a distribution and a
' rounding flag. GetProperties adds a subcategory whose rows bind to this instance's properties by
' name string, so each string must match a property. Clone is a shallow MemberwiseClone, and
' because every field is a value type the copy stands alone.
Option Explicit On
Option Strict On

Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class NoRemaindersDivisorProperties : Implements ICloneable

#Region " Constructors "

    Public Sub New()
    End Sub

#End Region

#Region " Variables "

    ''' <summary>
    ''' The defaults give two-digit divisors. The setters do not check that low stays at or below
    ''' high; the grid's validator limits input to ±99,999.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _round As Boolean

#End Region

#Region " Clone "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone()
    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' These bounds must stay in step with the literals that build the help text in GetProperties.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-99999L, 99999L})> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-99999L, 99999L})> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

#End Region

#Region " Language "

    ''' <summary>
    ''' Throws ArgumentNullException when no grid is given. Range and Distribution rows are tagged
    ''' ExerciseSetGenerate, while the Round row is tagged ExerciseSetUpdate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'Subcategory.
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The bounds are formatted with the current culture's group separators, for example
        ' -99,999 to 99,999 under en-US.
        Dim sRangeValues As String = (-99999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (99999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        'High.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & sRangeValues
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Low.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & sRangeValues
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The row is made as tall as the number of displayed values, two from the Distribution
        ' attribute, so each radio button gets a line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Rounding.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Unlike the other rows here and the dividend's Round row, this row carries the
        ' ExerciseSetUpdate tag.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

#End Region


End Class
