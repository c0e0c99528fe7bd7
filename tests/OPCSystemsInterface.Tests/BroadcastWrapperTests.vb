Imports OPCSystemsInterface.OPCSystemsDelegates

Public Class BroadcastWrapperTests

    <Fact>
    Public Sub DataSentThroughEachWrapperReachesItsSubscriberUnchanged()
        ' The items mix a string, a Double, a Boolean and a Date, so a wrapper that converted or
        ' dropped any item would fail the check.
        Dim sent As Object() = {"Ramp.Value", 42.5, True, #2026-01-02 03:04:05#}
        Dim received As New List(Of Object())

        Dim trend As New BroadcastTrendDataWrapper
        ' All five handlers add to one list, so its count shows how many events were raised in
        ' total.
        AddHandler trend.TrendDataArrived, Sub(data) received.Add(data)
        Dim log As New BroadcastLogDataWrapper
        AddHandler log.LogDataArrived, Sub(data) received.Add(data)
        Dim alarmLog As New BroadcastAlarmLogDataWrapper
        AddHandler alarmLog.AlarmLogDataArrived, Sub(data) received.Add(data)
        Dim client As New BroadcastClientDataWrapper
        AddHandler client.ClientDataArrived, Sub(data) received.Add(data)
        Dim alarm As New BroadcastAlarmDataWrapper
        AddHandler alarm.AlarmDataArrived, Sub(data) received.Add(data)

        trend.SendTrendData(sent)
        log.SendLogData(sent)
        alarmLog.SendAlarmLogData(sent)
        client.SendClientData(sent)
        alarm.SendAlarmData(sent)

        ' Five entries mean one event for each of the five Send calls.
        Assert.Equal(5, received.Count)
        ' Each received array is compared item by item with the array that was sent.
        Assert.All(received, Sub(data) Assert.Equal(sent, data))
    End Sub

End Class
