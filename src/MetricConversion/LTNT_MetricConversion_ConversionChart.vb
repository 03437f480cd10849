' Declares which customary system a metric conversion chart uses and which way it converts.
Namespace MetricConversion

    Public Enum ConversionTypeEnumeration
        USCustomary
        Imperial
    End Enum

    Public Enum ConversionDirectionEnumeration
        MetricToUs
        UsToMetric
    End Enum

End Namespace
