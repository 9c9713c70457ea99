' Holds the visibility, color and width of the lines drawn in a title group and adds them to a
' SmartPropertyGrid as a "Lines" sub-category under the category passed in. Every field is a value
' type, so the shallow Clone yields a fully independent copy.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace DocData
Public Class TitleGroupLines
    Implements ICloneable

#Region " Lines Settings "
    Dim _lineVisible As Boolean = True
    Dim _lineColor As Color = Color.DimGray
    Dim _lineWidth As Integer = 1

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property LineVisible() As Boolean
        Get
            Return _lineVisible
        End Get
        Set(ByVal value As Boolean)
            _lineVisible = value
        End Set
    End Property

    <Browsable(True), Editor(GetType(MathResourceStudio6.Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator limits the width to 1 to 10. The setter itself accepts any integer, so
    ''' code that assigns LineWidth directly is not bounded.
    ''' </summary>
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 10)>
    Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal value As Integer)
            _lineWidth = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
        ' The grid is required; categoryEnum is passed to AppendSubCategory without a check.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If


        Dim theProp As PropertyEnumerator = Nothing
        Dim theSubcategory As PropertyEnumerator = Nothing

        'add sub category
        theSubcategory = propGrid.AppendSubCategory(categoryEnum, 1, "Lines")

        ' visible
        theProp = propGrid.AppendProperty(theSubcategory, 2, "Visible", Me, "LineVisible", "")
        ' A checkbox feel paired with a checkbox look shows the Boolean as a tick box instead of
        ' as text.
        theProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")

        theProp.Property.Value.Look = New PropertyCheckboxLook
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Determine whether lines are visible under the fields and title."

        'color
        theProp = propGrid.AppendProperty(theSubcategory, 1, "Color", Me, "LineColor", "")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Specify the color used to display the lines. Press the ellipsis button to display the color selection dialog."

        'width
        theProp = propGrid.AppendProperty(theSubcategory, 4, "Width", Me, "LineWidth", "")
        ' The up-down editor steps the width within the range set by the validator on LineWidth.
        theProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        theProp.Property.Tag = PropertyTagEnumeration.Refresh
        theProp.Property.Comment = "Set the width of the lines."

    End Sub

#End Region

End Class
End Namespace
