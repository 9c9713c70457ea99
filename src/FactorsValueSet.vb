' Holds one factors problem: the number, whether one and the number itself are included, and the
' solution text that CalculateSolution builds from them. Only NumericValue is written to and read
' back from XML, so Solution must be recalculated after ReadXml.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio6.MyMath

Public Class FactorsValueSet 'Factors
    Implements ICloneable

#Region "Fields (3)"

    Private _numericValue As Integer
    Private _solution As String
    Private _includeOneAndNumber As Boolean

#End Region 'Fields

#Region "Properties (3)"

    ' Public Properties (3) 

    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property IncludeOneAndNumber() As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(ByVal value As Boolean)
            _includeOneAndNumber = value
        End Set
    End Property

#End Region 'Properties

#Region "Methods (4)"

    ' Public Methods (4) 

    Public Sub CalculateSolution()
        ' Solution is a stored result and goes stale whenever NumericValue or IncludeOneAndNumber
        ' changes, until this is called again.
        Solution = Utilities.GetFactors(NumericValue, IncludeOneAndNumber)
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' The invariant culture writes the number without locale-specific group separators, so
            ' a saved file reads the same in any culture.
            writer.WriteAttributeString("numericValue", NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement() ' Close valueSet
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Only the first attribute is read, which matches WriteXml writing numericValue as the
            ' sole attribute.
            iterator.Current.MoveToFirstAttribute()
            NumericValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough here because every field is a value type or a string.
        Return MemberwiseClone()
    End Function

#End Region 'Methods

End Class
