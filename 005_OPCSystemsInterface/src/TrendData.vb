''' <summary>
''' Defines the signature of the delegate used
''' within the trend data arrival event.
''' </summary>
''' <param name="trendData">the trend data array
''' </param>
Public Delegate Sub TrendDataArrivedHandler(ByVal trendData As Object())
