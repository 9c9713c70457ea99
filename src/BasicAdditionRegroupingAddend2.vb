' Holds the range and distribution settings for the second addend. The defaults are the same 100
' to 999 range with Normal distribution, but grid input is capped at 9999 rather than 99999.
' GetProperties adds a subcategory of three rows bound by property name to this instance, all
' tagged ExerciseSetGenerate. Their descriptions warn that regrouping settings may override these
' values. Clone copies only value-type fields, so the copy changes independently.
Imports VisualHint.SmartPropertyGrid
Imports System.Globalization
Public Class BasicAdditionRegroupingAddend2
 Implements ICloneable

#Region "Fields"

 Private _rangeHigh As Integer = 999
 Private _rangeLow As Integer = 100
 Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

#End Region

#Region "Methods"

 Public Function Clone() As Object Implements System.ICloneable.Clone
  ' Create the new PropertySet object
  Dim newBasicAdditionRegroupingAddend2 As BasicAdditionRegroupingAddend2 = DirectCast(MemberwiseClone(), BasicAdditionRegroupingAddend2)
  ' return the new PropertySet object
  Return newBasicAdditionRegroupingAddend2
 End Function

#End Region

#Region "Properties"

 ''' <summary>
 ''' The validator allows 0 through 9999 in the grid, but the setter does no checking, so a value
 ''' assigned in code is stored as given.
 ''' </summary>
 <System.ComponentModel.Browsable(True)>
 <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
 Public Property RangeHigh() As Integer
  Get
   Return _rangeHigh
  End Get
  Set(ByVal Value As Integer)
   _rangeHigh = Value
  End Set
 End Property

 <System.ComponentModel.Browsable(True)>
 <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
 Public Property RangeLow() As Integer
  Get
   Return _rangeLow
  End Get
  Set(ByVal Value As Integer)
   _rangeLow = Value
  End Set
 End Property

 ''' <summary>
 ''' The two labels here become the radio choices, and their count sets the row to two lines tall in
 ''' GetProperties.
 ''' </summary>
 <System.ComponentModel.Browsable(True)>
 <PropertyValueDisplayedAs("Normal", "Balanced")>
 Public Property Distribution() As Enumerations.DistributionEnumeration
  Get
   Return _distribution
  End Get
  Set(ByVal Value As Enumerations.DistributionEnumeration)
   _distribution = Value
  End Set
 End Property

#End Region

 ''' <summary>
 ''' Rows are bound to Me through the strings "RangeHigh", "RangeLow" and "Distribution", so
 ''' renaming a property breaks its row. A null grid throws before any subcategory is appended.
 ''' </summary>
 Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)
  If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
  ' Declare enumerator
  Dim subCatEnum As PropertyEnumerator = Nothing
  Dim propEnum As PropertyEnumerator = Nothing
  ' define subcategory
  subCatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
  ' With the 9999 bound and an en-US culture this gives "0 to 9,999", matching the validator
  ' attributes. Changing only one of them makes the description wrong.
  Dim availableRange As String = 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)
  ' define properties
  ' change range high
  propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range High", Me, "RangeHigh", "")
  propEnum.Property.Comment = "Sets the high end of the value range. Values may be overridden by regrouping settings. Valid values: " & availableRange
  propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
  ' change range low
  propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range Low", Me, "RangeLow", "")
  propEnum.Property.Comment = "Sets the low end of the value range. Values may be overridden by regrouping settings. Valid values: " & availableRange
  propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
  ' change distribution
  propEnum = propGrid.AppendProperty(subCatEnum, 3, "Distribution", Me, "Distribution", "")
  ' set the feel
  propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
  ' set the look
  propEnum.Property.Value.Look = New PropertyRadioButtonLook()
  'change the height to display all lines
  propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
  propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range. Values may be overridden by regrouping settings."
  propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
 End Sub

End Class
