''' <summary>
''' Declares callback signatures; four pass an untyped Object array, and the message callback passes
''' a single String.
''' </summary>
Public Delegate Sub LogDataArrivedHandler(ByVal logData() As Object)
Public Delegate Sub MessageArrivedHandler(ByVal msg As String)
Public Delegate Sub AlarmDataArrivedHandler(ByVal alarmData() As Object)
Public Delegate Sub AlarmLogDataArrivedHandler(ByVal alarmLogData() As Object)
Public Delegate Sub ClientDataArrivedHandler(ByVal clientData() As Object)
