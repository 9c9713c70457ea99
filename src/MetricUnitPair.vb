''' <summary>
''' Groups an original and a converted MetricMeasuresUnit with the direction of conversion between
''' them. Both units start as new instances, so they are not Nothing unless a setter assigns
''' Nothing. The direction starts at the enumeration's default value. All three properties simply
''' get and set their fields with no checks.
''' </summary>
Public Class MetricUnitPair
    Public Sub New()

    End Sub

    Private _originalUnit As MetricMeasuresUnit = New MetricMeasuresUnit
    Private _convertedUnit As MetricMeasuresUnit = New MetricMeasuresUnit
    Private _conversionDirection As MetricConversionDirectionEnumeration

    Public Property OriginalUnit() As MetricMeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Public Property ConvertedUnit() As MetricMeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _convertedUnit = value
        End Set
    End Property

    Public Property ConversionDirection() As MetricConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(ByVal value As MetricConversionDirectionEnumeration)
            _conversionDirection = value
        End Set
    End Property

End Class
