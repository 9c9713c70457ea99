' Declares three enumerations: the activity kind, the temperature scale and the conversion
' direction, where the last two each offer Mixed.
Namespace Measurement
#Region "Enumerations"

    Public Enum ReadingThermometersActivityEnumeration
        ReadIdentify
        ShadeShow
    End Enum
    Public Enum ReadingThermometersScaleEnumeration
        ''' <summary>
        ''' Fixed values 0, 1 and 2 keep each scale's integer stable.
        ''' </summary>
        Fahrenheit = 0
        Celsius = 1
        Mixed = 2
    End Enum
    Public Enum TemperatureConversionTaskEnumeration
        FahrenheitToCelsius
        CelsiusToFahrenheit
        Mixed
    End Enum

#End Region
End Namespace
