' Holds the settings for generating the subtrahend in table-drill subtraction: a value range from
' 1 to 9 by default and a generation order, Random by default. GetProperties adds the three
' settings as rows of a new SmartPropertyGrid subcategory, bound by name to this object and tagged
' ExerciseSetGenerate. Both range ends are limited to -999 through 999 by the validator
' attributes. Clone returns a memberwise copy.
Imports VisualHint.SmartPropertyGrid
Public Class TableDrillSubtractionSubtrahend
    Implements ICloneable

#Region " Fields "
    ''' <summary>
    ''' The defaults 1 to 9 stay below the minuend's 10 to 18, so default differences run from 10 -
    ''' 9 = 1 up to 18 - 1 = 17.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random
#End Region

#Region " Constructors "
    Public Sub New() 'do not define
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Every field is a value type, so the memberwise copy is fully independent of the
        ' original.
        Return MemberwiseClone
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' The validator bounds of -999 and 999 must match the numbers shown in the ValidValues text
    ''' built in GetProperties.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("Random", "Ascending", "Descending")> Public Property Order() As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property
#End Region

#Region " GetProperties "
    Public Overloads Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim SubCatEnum As PropertyEnumerator = Nothing
        Dim PropEnum As PropertyEnumerator = Nothing

        SubCatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Formatted with the current culture, so the text reads "-999 to 999" with that culture's
        ' sign and separators.
        Dim ValidValues As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) + " to " + (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        ' The grid binds this row by the property name string, so renaming RangeHigh also requires
        ' changing this argument.
        PropEnum = propGrid.AppendProperty(SubCatEnum, 1, "Range High", Me, "RangeHigh", "")
        ' Unlike the minuend's comments, this one carries no warning about negative answers.
        PropEnum.Property.Comment = "Sets the high end of the value range. Valid values: " + ValidValues
        PropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        PropEnum = propGrid.AppendProperty(SubCatEnum, 1, "Range Low", Me, "RangeLow", "")
        PropEnum.Property.Comment = "Sets the low end of the value range. Valid values: " + ValidValues
        PropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        PropEnum = propGrid.AppendProperty(SubCatEnum, 1, "Order", Me, "Order", "")
        ' The list feel turns Order into a dropdown of the three names given by
        ' PropertyValueDisplayedAs.
        PropEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        PropEnum.Property.Comment = "Sets the order of the generated numbers."
        PropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub
#End Region

End Class
