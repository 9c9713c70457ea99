Imports ZallaLor.MathResourceStudio6.MyMath.Utilities

''' <summary>
''' Holds the inputs and the formatted results for one circle exercise. All fields are Decimal,
''' String or enum values, so MemberwiseClone in Clone gives an independent copy.
''' </summary>
Public Class CirclesValueSet
    Implements ICloneable

#Region " Properties "
    Private _radius As Decimal = 5
    ''' <summary>
    ''' Gets or sets the circle's radius
    ''' </summary>
    Public Property Radius() As Decimal
        Get
            Return _radius
        End Get
        Set(ByVal Value As Decimal)
            _radius = Value
        End Set
    End Property

    Private _solutionCircumference As String = String.Empty
    ''' <summary>
    ''' Gets or sets the circle's solution circumference formatted for the exercise.
    ''' </summary>
    Public Property SolutionCircumference() As String
        Get
            Return _solutionCircumference
        End Get
        Set(ByVal Value As String)
            _solutionCircumference = Value
        End Set
    End Property
    Private _solutionArea As String = String.Empty
    ''' <summary>
    ''' Gets or sets the circle's solution area.
    ''' </summary>
    Public Property SolutionArea() As String
        Get
            Return _solutionArea
        End Get
        Set(ByVal Value As String)
            _solutionArea = Value
        End Set
    End Property

    Private _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    ''' <summary>
    ''' Gets or sets the task(s) to perform.
    ''' </summary>
    Public Property Task() As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As CirclesTaskEnumeration)
            _task = Value
        End Set
    End Property

    ''' <summary>
    ''' This is a string, not a number. CalculateSolution recognises only four exact texts.
    ''' </summary>
    Private _piValue As String = "3.14"
    ''' <summary>
    ''' Gets or sets the value of PI to be used in the practice problem
    ''' </summary>
    Public Property PiValue() As String
        Get
            Return _piValue
        End Get
        Set(ByVal Value As String)
            _piValue = Value
        End Set
    End Property

    Private _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.RadiusAndDiameter
    ''' <summary>
    ''' Gets or sets the displayed value of the circle.
    ''' </summary>
    Public Property DisplayedValue() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValue
        End Get
        Set(ByVal Value As CirclesDisplayedValuesEnumeration)
            _displayedValue = Value
        End Set
    End Property

    Private _displayValue As String = String.Empty
    ''' <summary>
    ''' Gets or sets the value displayed for the circle
    ''' </summary>
    Public Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal Value As String)
            _displayValue = Value
        End Set
    End Property

    Private _measurementUnit As String = String.Empty
    ''' <summary>
    ''' Gets or sets the unit of measurement.
    ''' </summary>
    Public Property MeasurementUnit() As String
        Get
            Return _measurementUnit
        End Get
        Set(ByVal Value As String)
            _measurementUnit = Value
        End Set
    End Property

#End Region

#Region " Methods "
    Public Sub CalculateSolution()
        Dim piVal As Decimal

        'select the value of PI to use for the calculation
        Select Case PiValue
            Case "3.14"
                piVal = 3.14
            Case "3.142"
                piVal = 3.142
            Case "3.1416"
                piVal = 3.1416
            Case "3.14159"
                piVal = 3.14159
            ' Any unrecognised text, including an empty one, is calculated with 3.14.
            Case Else
                piVal = 3.14
        End Select

        'Calculate the solution for the circumference and area of a circle given its radius
        Dim circumference As Decimal
        Dim area As Decimal

        ' With radius 5 and pi 3.14, the circumference is 31.4 and the area is 78.5.
        circumference = piVal * (Radius * 2)    'Circumference = 2(pi)r
        ' In VB the ^ operator returns a Double, so the result is converted back to Decimal before
        ' multiplying.
        area = piVal * CDec(Radius ^ 2)         'Area = (pi)r^2

        'Format the strings to the locale settings prior to storing the solution
        'Make sure the format of the formatted string matches the database fields
        Dim circumferenceStr As String = NumberToCurrentCultureFormat(circumference)
        Dim areaStr As String = NumberToCurrentCultureFormat(area)

        ' The solutions are stored as finished text, and files keep them in whatever culture they
        ' were formatted in.
        SolutionCircumference = "C=" & circumferenceStr & " " & MeasurementUnit
        SolutionArea = "A=" & areaStr & " " & MeasurementUnit & ChrW(178)

    End Sub

    ''' <summary>
    ''' Sets the displayed valued by converting radius to diameter or answers as requested
    ''' </summary>
    Public Sub SetDisplayValue()
        Dim valueToDisplay As Decimal
        Select Case DisplayedValue
            Case CirclesDisplayedValuesEnumeration.Diameter
                ' For example, a radius of 5 is shown as 10.
                valueToDisplay = Radius * 2
            Case CirclesDisplayedValuesEnumeration.Radius
                valueToDisplay = Radius
        End Select

        Me.DisplayValue = NumberToCurrentCultureFormat(valueToDisplay)
    End Sub

    ''' <summary>
    ''' Writes an xml representation of this object
    ''' </summary>
    ''' <param name="writer">Open Xml Text Writer</param>
    ''' <returns>An xml representation of this object wrapped in a "valueSet" element</returns>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        ' If the writer is Nothing, nothing is written and Nothing is returned.
        If Not writer Is Nothing Then
            'Start the valueSet element
            writer.WriteStartElement("valueSet")

            ' Radius is written with the invariant culture so that ReadXml can parse it in any
            ' locale.
            writer.WriteAttributeString("radius", Me.Radius.ToString(Globalization.CultureInfo.InvariantCulture))
            ' ReadXml reads these attributes by position, so this order must match it exactly.
            writer.WriteAttributeString("solutionCircumference", Me.SolutionCircumference)
            writer.WriteAttributeString("solutionArea", Me.SolutionArea)
            ' The enum values are written as their numeric values, and ReadXml converts them back
            ' from those numbers.
            writer.WriteAttributeString("task", Me.Task)
            writer.WriteAttributeString("piValue", Me.PiValue)
            writer.WriteAttributeString("displayedValue", Me.DisplayedValue)
            writer.WriteAttributeString("displayValue", Me.DisplayValue)
            writer.WriteAttributeString("measurementUnit", Me.MeasurementUnit)

            'Close the valueSet element
            writer.WriteEndElement()
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Expects Current to be on a valueSet element written by WriteXml. Solutions are taken as
    ''' stored, not recalculated.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

        If Not iterator Is Nothing Then

            ' Attributes are read in the order WriteXml wrote them. Reordering either method would
            ' assign values to the wrong properties.
            iterator.Current.MoveToFirstAttribute()

            Me.Radius = DecimalStringToInvariantDecimal(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.SolutionCircumference = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.SolutionArea = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.Task = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.PiValue = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.DisplayedValue = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.DisplayValue = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Me.MeasurementUnit = iterator.Current.Value

        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()

    End Function

#End Region

End Class
