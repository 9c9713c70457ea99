' Declares two enumerations: the direction of a conversion and which non-metric system applies, US
' customary or imperial.
Namespace MetricConversion
#Region "Enumerations"
    Public Enum ConversionDirectionEnumeration
        MetricToUs
        UsToMetric
    End Enum
    Public Enum ConversionTypeEnumeration
        USCustomary
        Imperial
    End Enum
#End Region
End Namespace
