Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Properties
Imports System.ComponentModel

Namespace Measurement
''' <summary>
''' Inputs and results of one temperature conversion; all fields are value types or strings, so a
''' memberwise copy is enough to clone it.
''' </summary>
Public Class TemperatureConversionValueSet : Implements ICloneable

#Region " Member Variables "
    Private _task As Integer
    Private _conversionValue As Decimal
    Private _convertedValue As Decimal
    Private _formattedSolution As String
    Private _formattedQuestion As String
    Private _maxDecimalPlaces As Integer = 6
#End Region

#Region " Constructors "
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' The task to complete: 0 converts Fahrenheit to Celsius, otherwise Celsius to Fahrenheit.
    ''' </summary>
    <Browsable(True)>
    Public Property Task() As Integer
        Get
            Return _task
        End Get
        Set(ByVal value As Integer)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' The temperature (Fahrenheit or Celsius) given in the problem.  The solution is found by converting 
    ''' this value.
    ''' </summary>
    <Browsable(True)>
    Public Property ConversionValue() As Decimal
        Get
            Return _conversionValue
        End Get
        Set(ByVal value As Decimal)
            _conversionValue = value
        End Set
    End Property

    ''' <summary>
    ''' The converted value, in Fahrenheit or Celsius.
    ''' </summary>
    <Browsable(True)>
    Public Property ConvertedValue() As Decimal
        Get
            Return _convertedValue
        End Get
        Set(ByVal value As Decimal)
            _convertedValue = value
        End Set
    End Property

    ''' <summary>
    ''' The formatted solution.
    ''' </summary>
    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal value As String)
            _formattedSolution = value
        End Set
    End Property

    ''' <summary>
    ''' The formatted question.
    ''' </summary>
    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal value As String)
            _formattedQuestion = value
        End Set
    End Property

    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(ByVal value As Integer)
            _maxDecimalPlaces = value
        End Set
    End Property

#End Region

#Region " Friend Properties "
#End Region

#Region " Private Properties "
#End Region

#Region " Protected Properties "
#End Region

#Region " Public Methods "

    Public Sub CalculateConversion()
        ' Given Celsius temp, F =  (9x/5) + 32
        ' Given Fahrenheit temp, C =  (5/9)(x - 32)
        If Task = 0 Then
            ' Multiplying before dividing keeps the factor 5/9 from being rounded first. Task 0
            ' with 212 gives (212 - 32) * 5 / 9 = 100.
            ConvertedValue = ((ConversionValue - 32) * 5) / 9
            FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(ConversionValue) & " " & Chr(176) & "F"
        Else
            ' With 37, 37 * 9 / 5 + 32 = 98.6.
            ConvertedValue = ((ConversionValue * 9) / 5) + 32
            FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(ConversionValue) & " " & Chr(176) & "C"
        End If
        ' Only the displayed solution is rounded; ConvertedValue keeps full Decimal precision. 100
        ' °F gives 37.777… stored and "37.777778" shown at 6 places. Math.Round rounds halves to
        ' even and throws if MaxDecimalPlaces is outside 0–28.
        FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(Math.Round(ConvertedValue, MaxDecimalPlaces))
    End Sub

    ''' <summary>
    ''' Saves the contents of this class to an XML file.
    ''' </summary>
    ''' <param name="myWriter">The XmlTextWriter to write the XML.</param>
    Public Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter
        myWriter.WriteStartElement("ValueSet")
        ' ReadXml passes the same "General" name, so the two must be changed together.
        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
        myWriter.WriteEndElement()
        Return myWriter
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
        End If
    End Sub
#End Region
#Region " Friend Methods "
#End Region
#Region " Private Methods "
#End Region
#Region " Protected Methods "
#End Region

#Region " ICloneable Interface "
    ''' <summary>
    ''' Returns a copy of this ValueSet.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim temp As TemperatureConversionValueSet
        temp = CType(MyBase.MemberwiseClone, TemperatureConversionValueSet)
        Return temp
    End Function
#End Region
End Class
End Namespace
