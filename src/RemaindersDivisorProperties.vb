' Holds the divisor's generation settings: a range that defaults to 10–99, a distribution choice
' and a rounding flag. GetProperties adds them to a SmartPropertyGrid sub-category bound to this
' instance by property name. The layout follows the dividend settings but with narrower limits,
' and Clone's member copy is independent because all fields are value types.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports System.Globalization


Public Class RemaindersDivisorProperties
    Implements ICloneable

    Private _rangeHigh As Int64 = 99
    Private _rangeLow As Int64 = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _round As Boolean

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' The validator allows -99,999 through 99,999, and the same limits appear in the rangeRule
    ''' text so the grid's help matches what is enforced.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
    Property RangeHigh() As Int64
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Int64)
            _rangeHigh = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
    Property RangeLow() As Int64
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Int64)
            _rangeLow = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAsAttribute("Normal", "Balanced")> _
    Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAsAttribute("", "")> _
    Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

    ''' <summary>
    ''' A null grid throws ArgumentNullException before any row is added. Each AppendProperty call
    ''' binds a row to this object through the property name string.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'SubCategory-Number
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'Range
        Dim rangeRule As String = (-99999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (99999).ToString("N0", CultureInfo.CurrentCulture)
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. " & "Valid values: " & rangeRule
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. " & "Valid values: " & rangeRule
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' The radio row is sized to one line per displayed value, giving one line each for Normal
        ' and Balanced.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


        'Round
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Round carries the ExerciseSetUpdate tag, while the range and distribution rows carry
        ' ExerciseSetGenerate.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

End Class
