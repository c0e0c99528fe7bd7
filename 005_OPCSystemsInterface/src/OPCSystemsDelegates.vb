Namespace OPCSystemsDelegates

    ''' <summary>
    ''' The client hands a wrapper in with its Refresh or History call and subscribes to its event;
    ''' the service calls the Send method to carry the data back, across the remoting boundary.
    ''' </summary>
    Public Class BroadcastTrendDataWrapper
        Inherits MarshalByRefObject
        Public Event TrendDataArrived As TrendDataArrivedHandler
        Public Sub SendTrendData(ByVal trendData() As Object)
            RaiseEvent TrendDataArrived(trendData)
        End Sub
    End Class

    Public Class BroadcastLogDataWrapper
        Inherits MarshalByRefObject
        Public Event LogDataArrived As LogDataArrivedHandler
        Public Sub SendLogData(ByVal logData() As Object)
            RaiseEvent LogDataArrived(logData)
        End Sub
    End Class

    Public Class BroadcastAlarmLogDataWrapper
        Inherits MarshalByRefObject
        Public Event AlarmLogDataArrived As AlarmLogDataArrivedHandler
        Public Sub SendAlarmLogData(ByVal alarmLogData() As Object)
            RaiseEvent AlarmLogDataArrived(alarmLogData)
        End Sub
    End Class

    Public Class BroadcastClientDataWrapper
        Inherits MarshalByRefObject
        Public Event ClientDataArrived As ClientDataArrivedHandler
        Public Sub SendClientData(ByVal clientData() As Object)
            RaiseEvent ClientDataArrived(clientData)
        End Sub
    End Class

    Public Class BroadcastAlarmDataWrapper
        Inherits MarshalByRefObject
        Public Event AlarmDataArrived As AlarmDataArrivedHandler
        Public Sub SendAlarmData(ByVal alarmData() As Object)
            RaiseEvent AlarmDataArrived(alarmData)
        End Sub
    End Class

End Namespace
