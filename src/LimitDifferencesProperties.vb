Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Common
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' Optional bounds on each difference. Limit starts False, so differences are unconstrained until
''' the box is ticked. The default bounds are 1 to 20.
''' </summary>
Public Class LimitDifferencesProperties : Implements ICloneable

    Private _limit As Boolean
    Private _differenceMinimum As Integer = 1
    Private _differenceMaximum As Integer = 20

    ''' <summary>
    ''' A MemberwiseClone is a full copy here because all three fields are value types (one Boolean,
    ''' two Integers), so the clone shares nothing with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    <Browsable(True), _
    PropertyValueDisplayedAs( _
    "", _
    "" _
    )> _
    Public Property Limit() As Boolean
        Get
            Return _limit
        End Get
        Set(ByVal Value As Boolean)
            _limit = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid's validator keeps values typed into the grid within 0 through 9999; the setter
    ''' itself stores whatever it is given, and the minimum is not compared with the maximum here.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MinimumDifference() As Integer
        Get
            Return _differenceMinimum
        End Get
        Set(ByVal Value As Integer)
            _differenceMinimum = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MaximumDifference() As Integer
        Get
            Return _differenceMaximum
        End Get
        Set(ByVal Value As Integer)
            _differenceMaximum = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds the limit switch and both bounds under a new subcategory. propGrid must not be Nothing.
    ''' </summary>
    Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                      ByVal subcategoryName As String)

        ' Throwing at once stops a Nothing grid from failing part way through, after some
        ' properties were already appended.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Each call appends a new subcategory, so calling this twice with the same category gives
        ' two copies of the three properties.
        Dim subcategoryEnum As PropertyEnumerator = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        Dim propEnum As PropertyEnumerator

        ' The checkbox feel and look show Limit as a tick box; it carries the ExerciseSetGenerate
        ' tag, as both bounds below do, so all three share one tag.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Apply Limits", Me, "Limit", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether differences are limited based on the selected minimum and maximum. May override settings for minuends and subtrahends."

        ' Both bounds keep the grid's default editor for an Integer; only their comment and tag
        ' are set.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Minimum Difference", Me, "MinimumDifference", "")
        propEnum.Property.Comment = "Limits differences to the selected minimum. May override settings for minuends and subtrahends."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Maximum Difference", Me, "MaximumDifference", "")
        propEnum.Property.Comment = "Limits differences to the selected maximum. May override settings for minuends and subtrahends."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
