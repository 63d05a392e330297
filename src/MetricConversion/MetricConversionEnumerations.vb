Namespace MetricConversion

    ''' <summary>
    ''' "Metric to US/Imperial", "US/Imperial to Metric": a value set converts metric to
    ''' customary units when its direction is 0.
    ''' </summary>
    Public Enum ConversionDirectionEnumeration
        MetricToUs = 0
        UsToMetric = 1
    End Enum

    ''' <summary>
    ''' "US Customary Units", "Imperial Units": a value set uses US customary volumes when its type
    ''' is 0.
    ''' </summary>
    Public Enum ConversionTypeEnumeration
        USCustomary = 0
        Imperial = 1
    End Enum

End Namespace
