' Holds a switch and a minimum and maximum sum and shows them in a SmartPropertyGrid under a
' caller-named subcategory. GetProperties binds each grid row to this instance by property name,
' so grid edits write into the backing fields. The switch is edited as a checkbox, and the two
' sums are held to 1 through 20 by grid validators. Clone gives callers an independent copy.
Imports VisualHint.SmartPropertyGrid

Public Class PictorialAdditionLimitSums
    Implements System.ICloneable

#Region " Properties Backing Field Handles "
    ''' <summary>
    ''' Limit starts False, and the sums start at 1 and 20, the full range the validators allow.
    ''' </summary>
    Private _limit As Boolean
    Private _sumMinimum As Integer = 1
    Private _sumMaximum As Integer = 20
#End Region

#Region " Clone "
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy; all three fields are value types, so the copy's
    ''' settings change apart from the source's.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim cloned As PictorialAdditionLimitSums
        cloned = CType(Me.MemberwiseClone, PictorialAdditionLimitSums)
        Return cloned
    End Function
#End Region

#Region " Properties "
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("", "")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Limit() As Boolean
        Get
            Return Me._limit
        End Get
        Set(ByVal Value As Boolean)
            Me._limit = Value
        End Set
    End Property

    ''' <summary>
    ''' As with MaximumSum, the setter stores any Integer; the 1 to 20 bounds apply only to edits
    ''' made through the grid's MinMax validator.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator( _
         GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property MinimumSum() As Integer
        Get
            Return Me._sumMinimum
        End Get
        Set(ByVal Value As Integer)
            Me._sumMinimum = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator( _
         GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property MaximumSum() As Integer
        Get
            Return Me._sumMaximum
        End Get
        Set(ByVal Value As Integer)
            Me._sumMaximum = Value
        End Set
    End Property
#End Region

#Region " Get Properties "
    ''' <summary>
    ''' The strings "Limit", "MinimumSum" and "MaximumSum" bind rows to properties by name and must
    ''' match them exactly; propGrid must not be Nothing.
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
        'Append 'Limit Sums' subcategory
        propEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        'Append 'Limit' property
        subPropEnum = propGrid.AppendProperty(propEnum, 2, "Apply Limits", Me, "Limit", "")
        ' The grid's registered "checkbox" feel lets the user change the Boolean in place, and
        ' PropertyCheckboxLook draws it as a checkbox.
        subPropEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subPropEnum.Property.Value.Look = New PropertyCheckboxLook
        subPropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subPropEnum.Property.Comment = "Specifies whether sums are limited based on the selected minimum and maximum. May override settings for addends."
        'Append 'Minimum Sum' property
        subPropEnum = propGrid.AppendProperty(propEnum, 1, "Minimum Sum", Me, "MinimumSum", "")
        subPropEnum.Property.Comment = "Limits sums to the selected minimum. May override settings for addends."
        subPropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        'Append 'Maximum Sum' property
        subPropEnum = propGrid.AppendProperty(propEnum, 1, "Maximum Sum", Me, "MaximumSum", "")
        subPropEnum.Property.Comment = "Limits sums to the selected maximum. May override settings for addends."
        ' All three rows carry the ExerciseSetGenerate tag, the same value the properties of
        ' PictorialAdditionAddend2 use.
        subPropEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

End Class
