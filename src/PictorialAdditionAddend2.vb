' Holds a low and high integer bound and shows them in a SmartPropertyGrid. GetProperties adds a
' subcategory under the caller's category and binds both properties to this instance by name, so
' grid edits go straight into the backing fields. Clone gives callers an independent copy.
Imports VisualHint.SmartPropertyGrid
Public Class PictorialAdditionAddend2
    Implements System.ICloneable

#Region " Properties Backing Field Handles "
    ''' <summary>
    ''' A new instance starts with the range 1 to 9, inside the 1 to 20 bounds of the grid
    ''' validators.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
#End Region

#Region " Clone "
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, but both fields are Integers, so the copy's range
    ''' changes apart from the source's.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim cloned As PictorialAdditionAddend2
        cloned = CType(Me.MemberwiseClone, PictorialAdditionAddend2)
        Return cloned
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' The setter stores any Integer it is given; the 1 to 20 bounds come only from the MinMax
    ''' validator attribute, which governs edits made through the grid.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator( _
         GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal Value As Integer)
            Me._rangeHigh = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator( _
         GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Integer)
            Me._rangeLow = Value
        End Set
    End Property
#End Region

#Region " Get Properties "
    ''' <summary>
    ''' AppendProperty binds by the property-name strings "RangeHigh" and "RangeLow", so they must
    ''' match the property names exactly; only propGrid is checked for Nothing.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        'Throw and exception if the specified property grid reference is not set to a valid control instance
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        'Initialize temporary property enumerator
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        'Initialize temporary sub-property enumerator
        Dim subPropEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        'Append 'Addend2' subcategory
        propEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        'Assign resources
        Dim ValidRange As String = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (20).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        'Append 'Range High' property
        subPropEnum = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "RangeHigh", "")
        ' ValidRange repeats the validator bounds as text in the current culture, such as "1 to
        ' 20", so the text and the attributes must change together.
        subPropEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & ValidRange
        subPropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        'Append 'Range Low' property
        subPropEnum = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "RangeLow", "")
        subPropEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & ValidRange
        subPropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

End Class
