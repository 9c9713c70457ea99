' Holds a pair of metric units, an original and a converted one, and turns the original's value
' into the converted unit's value by a power of ten. CalculateSolution reads both units' Level
' properties, scales the value with GetMultiplier and then calls FormatValues to build the
' question and solution text. WriteXml and ReadXml store the pair as a "valueSet" element: the
' original unit first, then the converted one. Clone copies both units so the copy owns its own
' units.
Imports System.Xml
Imports System.Xml.XPath

Public Class MetricMeasureValueSet : Implements ICloneable
    ''' <summary>
    ''' Starts as a new unit, so CalculateSolution and ReadXml can use it at once; the setter still
    ''' accepts Nothing.
    ''' </summary>
    Private _originalUnit As MetricMeasuresUnit = New MetricMeasuresUnit()

    Public Property OriginalUnit() As MetricMeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            Me._originalUnit = value

        End Set
    End Property


    Private _convertedUnit As MetricMeasuresUnit = New MetricMeasuresUnit()

    Public Property ConvertedUnit() As MetricMeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            Me._convertedUnit = value
        End Set
    End Property

    Private _formattedSolution As String
    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal value As String)
            Me._formattedSolution = value
        End Set
    End Property

    Private _formattedQuestion As String
    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal value As String)
            Me._formattedQuestion = value
        End Set
    End Property

    Public Sub CalculateSolution()
        ' In Visual Basic, an Abbreviation of Nothing also equals String.Empty here. In that case
        ' FormatValues is skipped and ConvertedUnit.Value is left unchanged.
        If OriginalUnit.Abbreviation = String.Empty Then
            FormattedSolution = "No Unit"
            FormattedQuestion = "No Unit"
        Else
            Dim multiplier As Decimal
            ' For example, Levels 3 and 0 give steps = 3, a multiplier of 1000, and an original
            ' value of 2.5 becomes 2500.
            Dim steps As Integer = Me.OriginalUnit.Level - Me.ConvertedUnit.Level
            multiplier = GetMultiplier(steps)
            ' Decimal multiplication throws OverflowException if the product is out of range.
            Me.ConvertedUnit.Value = Me.OriginalUnit.Value * multiplier
            FormatValues()
        End If


    End Sub

    Public Sub FormatValues()
        ' Only the question gets the unit abbreviation; the solution below is the bare number.
        FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation

        Dim trimmedValue As Decimal = MyMath.Utilities.RemoveTrailingZerosInDecimal(ConvertedUnit.Value)
        FormattedSolution = MyMath.Utilities.NumberToCurrentCultureFormat(trimmedValue)

    End Sub

    Private Shared Function GetMultiplier(ByVal steps As Integer) As Decimal
        Dim multiplier As Decimal

        Select Case steps
            Case -9
                multiplier = 0.000000001D
            Case -6
                multiplier = 0.000001D
            Case -5
                multiplier = 0.00001D
            Case -4
                multiplier = 0.0001D
            Case -3
                multiplier = 0.001D
            Case -2
                multiplier = 0.01D
            Case -1
                multiplier = 0.1D

            Case 0
                multiplier = 1
            Case 1
                multiplier = 10
            Case 2
                multiplier = 100
            Case 3
                multiplier = 1000
            Case 4
                multiplier = 10000
            Case 5
                multiplier = 100000
            Case 6
                multiplier = 1000000
            ' Steps with no case here, such as 7, 8, -7, -8 or anything beyond 9, get
            ' their power of ten from Case Else.
            Case 9
                multiplier = 1000000000
            Case Else
                ' Powers beyond Decimal's range make CDec throw OverflowException.
                multiplier = CDec(Math.Pow(10, steps))
        End Select

        Return multiplier
    End Function



    ''' <summary>
    ''' Returns the writer it was given, or Nothing when it was given Nothing, so calls can be
    ''' chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")

            writer = OriginalUnit.WriteXml(writer)
            writer = ConvertedUnit.WriteXml(writer)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then

            ' Each unit is read after one MoveNext, in the same order WriteXml writes them. The
            ' result of MoveNext is not checked.
            iterator.MoveNext()
            OriginalUnit.ReadXml(iterator)
            iterator.MoveNext()
            ConvertedUnit.ReadXml(iterator)
        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As MetricMeasureValueSet
        ' The units are copied too, so editing the copy leaves this instance as it is.
        copy = CType(MemberwiseClone(), MetricMeasureValueSet)
        ' Each unit is rebuilt from exactly these five properties: Name, Abbreviation, Checked,
        ' Level and Value.
        copy._originalUnit = New MetricMeasuresUnit With {.Name = OriginalUnit.Name, .Abbreviation = OriginalUnit.Abbreviation, .Checked = OriginalUnit.Checked, .Level = OriginalUnit.Level, .Value = OriginalUnit.Value}
        copy._convertedUnit = New MetricMeasuresUnit With {.Name = ConvertedUnit.Name, .Abbreviation = ConvertedUnit.Abbreviation, .Checked = ConvertedUnit.Checked, .Level = ConvertedUnit.Level, .Value = ConvertedUnit.Value}
        Return copy
    End Function
End Class
