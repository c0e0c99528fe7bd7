Imports OPCSystemsInterface.OPCSystemsDelegates

''' <summary>
''' The client's part: it hands a wrapper in with RefreshChartData, subscribes to the wrapper's
''' event, and prints what the service sends back through it.
''' </summary>
Module Program

    ''' <summary>
    ''' Plays the service's side of IOPCSystems.RefreshChartData: one value per tag, sent back
    ''' through the wrapper the client handed in.
    ''' </summary>
    Private Sub RefreshChartData(ByVal ChartInstanceGUID As String, ByVal UpdateRate As Double, ByVal TimeFrame As Double, ByVal Tags As String(), ByRef wrapper As BroadcastTrendDataWrapper)
        Dim trendData(Tags.Length) As Object
        trendData(0) = ChartInstanceGUID
        For i = 0 To Tags.Length - 1
            trendData(i + 1) = Tags(i) & " = " & (i + 1) * UpdateRate / TimeFrame
        Next
        wrapper.SendTrendData(trendData)
    End Sub

    Sub Main()
        Dim wrapper As New BroadcastTrendDataWrapper
        AddHandler wrapper.TrendDataArrived,
            Sub(trendData() As Object)
                Console.WriteLine("Trend data arrived:")
                For Each item In trendData
                    Console.WriteLine("  " & item.ToString())
                Next
            End Sub
        RefreshChartData("chart-1", 500, 60, {"Ramp.Value", "Sine.Value"}, wrapper)
    End Sub

End Module
