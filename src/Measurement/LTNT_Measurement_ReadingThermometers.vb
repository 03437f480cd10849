' Declares thermometer worksheet choices: the activity, which scale is shown, and which way
' temperatures are converted. Mixed appears in two enums as a separate member of each.
Namespace Measurement

    Public Enum ReadingThermometersActivityEnumeration
        ReadIdentify
        ShadeShow
    End Enum

    Public Enum ReadingThermometersScaleEnumeration
        Fahrenheit
        Celsius
        Mixed
    End Enum

    Public Enum TemperatureConversionTaskEnumeration
        FahrenheitToCelsius
        CelsiusToFahrenheit
        Mixed
    End Enum
End Namespace
