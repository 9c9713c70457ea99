' Holds the settings for the two operands of a multiplication table drill: a value range and an
' order for the generated numbers. Each class shows its three settings in a SmartPropertyGrid by
' adding a subcategory and binding properties to itself by name. Every property added is tagged
' ExerciseSetGenerate. The two classes differ only in their validator bounds, ±999 for the
' multiplicand and ±99 for the multiplier, and in the range text shown to the user.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Range and order settings for the multiplicand, with defaults 1 to 9 in random order.
''' </summary>
Public Class TableDrillMultiplicationMultiplicand
    Implements ICloneable

    ''' <summary>
    ''' The grid validator limits the value to -999 through 999, and the range text below states the
    ''' same bounds.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer = 9

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer = 1

    ''' <summary>
    ''' The grid shows the three order values with these labels, in this order.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
    Public Property Order() As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random

    ''' <summary>
    ''' A shallow copy is enough here, because every property holds an Integer or an enum value.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cloneTemp As TableDrillMultiplicationMultiplicand
        cloneTemp = CType(Me.MemberwiseClone(), TableDrillMultiplicationMultiplicand)
        Return cloneTemp
    End Function

    ''' <summary>
    ''' Adds a subcategory named subcategoryName under categoryEnum and adds the three settings to
    ''' it, each bound by property name to this instance. The names passed must match the property
    ''' names exactly.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)

        ' Only propGrid is checked; categoryEnum and subcategoryName are passed through as given.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim categorySub As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        categorySub = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        Dim RangeText As String
        ' The bounds are formatted with the current culture's group separators so they match the
        ' validator limits, for example "-999 to 999".
        RangeText = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        prop = propGrid.AppendProperty(categorySub, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & RangeText
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(categorySub, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & RangeText
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(categorySub, 1, "Order", Me, "Order", "")
        ' Order uses the grid's registered "list" editor, so the user picks one of the labels.
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Comment = "Sets the order of the generated numbers."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class

''' <summary>
''' Range and order settings for the multiplier, with the same defaults and grid layout as the
''' multiplicand but a smaller range.
''' </summary>
Public Class TableDrillMultiplicationMultiplier
    Implements ICloneable

    ''' <summary>
    ''' The bounds are ±99 here, compared with ±999 for the multiplicand.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property RangeHigh() As Integer = 9

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property RangeLow() As Integer = 1

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
    Public Property Order() As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cloneTemp As TableDrillMultiplicationMultiplier
        cloneTemp = CType(Me.MemberwiseClone(), TableDrillMultiplicationMultiplier)
        Return cloneTemp
    End Function

    ''' <summary>
    ''' Same steps as the multiplicand version; only the range text differs.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim categorySub As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        categorySub = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        Dim RangeText As String
        ' Must match the ±99 validator bounds above.
        RangeText = (-99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        prop = propGrid.AppendProperty(categorySub, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & RangeText
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(categorySub, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & RangeText
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(categorySub, 1, "Order", Me, "Order", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Comment = "Sets the order of the generated numbers."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
