' Shows an OPC-fed system dashboard for one RTU. Five string-array tags are subscribed, and their
' latest values fill grids of disarmed and off-line RTUs, real-time events, alarms in progress and
' acknowledged alarms. OPCData's ValuesChangedAll event only queues each batch; a one-second timer
' started on Loaded drains the queue and does all grid updates. Tag names are built from
' NetworkNode and RTU, so NetworkNode must be set before RTU, whose setter subscribes the tags.
' ClassTagValues carries one event batch through the queue, and Class2Column holds one split row
' for the list-based grids.
Imports System.Collections.ObjectModel
Imports OPCWPFDashboard

Public Class SystemDashboard
    Inherits System.Windows.Controls.Page

    WithEvents OPCData As New OPCWPFDataComponent
    Dim m_RTU As String
    ''' <summary>
    ''' Holds ClassTagValues batches between the data event and the timer tick; both sides lock its
    ''' SyncRoot.
    ''' </summary>
    Private m_DataValuesQueue As New Queue
    ''' <summary>
    ''' Last good-quality value per tag name; a bad-quality reading removes the entry.
    ''' </summary>
    Private m_DataValuesHashtable As New Hashtable
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the thread that created it, so the grid updates it
    ''' drives run there.
    ''' </summary>
    Friend WithEvents TimerToProcessValues As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Set while a tick drains the queue, so an overlapping tick returns at once.
    ''' </summary>
    Dim m_InProcessValues As Boolean = False
    ''' <summary>
    ''' When True, ticks return without draining and no grid is touched.
    ''' </summary>
    Dim m_Closing As Boolean = False

    ''' <summary>
    ''' Raw string arrays last received for each dashboard tag; the three list tags are also split
    ''' into the ObservableCollections below.
    ''' </summary>
    Private m_Disarmed As String()
    Private m_OffLine As String()
    Private m_AlarmsAckedOrClosed As String()
    Private m_AlarmsWithNotification As String()
    Private m_RealTime As String()
    ''' <summary>
    ''' Rows bound to the event and alarm grids, cleared and refilled on each new value so the grid
    ''' sees the change.
    ''' </summary>
    Public m_lstRealTime As New ObservableCollection(Of Class2Column)
    Public m_lstAlarmsWithNotification As New ObservableCollection(Of Class2Column)
    Public m_lstAlarmsAckedOrClosed As New ObservableCollection(Of Class2Column)
    Private m_NetworkNode As String
    Private m_RTUName As String

    Public Property RTU() As String
        Get
            Return m_RTU
        End Get
        Set(ByVal value As String)
            m_RTU = value

            ' Subscribing here uses whatever NetworkNode holds now, so NetworkNode must be set
            ' first or the names lack the node prefix.
            UpdateTags()
        End Set
    End Property
    Public Property NetworkNode() As String
        Get
            Return m_NetworkNode
        End Get
        Set(ByVal value As String)
            m_NetworkNode = value
        End Set
    End Property
    Public Property RTUName() As String
        Get
            Return m_RTUName
        End Get
        Set(ByVal value As String)
            m_RTUName = value
        End Set
    End Property

    ''' <summary>
    ''' Builds each name as node + RTU + dashboard path; node "N1" and RTU "R1" give "N1R1.System
    ''' Dashboard.OffLine.Value". The tick matches incoming names against these same strings, so
    ''' both places must stay in step.
    ''' </summary>
    Private Sub UpdateTags()
        Dim NewTags(4) As String
        NewTags(0) = m_NetworkNode & m_RTU & ".System Dashboard.Disarmed.Value"
        NewTags(1) = m_NetworkNode & m_RTU & ".System Dashboard.OffLine.Value"
        NewTags(2) = m_NetworkNode & m_RTU & ".System Dashboard.Realtime Events.Value"
        NewTags(3) = m_NetworkNode & m_RTU & ".System Dashboard.Alarms Acknowledged.Value"
        NewTags(4) = m_NetworkNode & m_RTU & ".System Dashboard.Alarms In Progress.Value"
        OPCData.AddTags(NewTags)
    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        dgDisarmedRtus.ItemsSource = m_Disarmed

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Runs for every OPC update batch and only enqueues it; parsing and UI work wait for the timer
    ''' tick, which takes the same lock to drain.
    ''' </summary>
    Private Sub OPCData_ValuesChangedAll(ByVal Tags() As String, ByVal Values() As Object, ByVal Qualities() As Boolean, ByVal TimeStamps() As Date) Handles OPCData.ValuesChangedAll
        SyncLock m_DataValuesQueue.SyncRoot
            m_DataValuesQueue.Enqueue(New ClassTagValues(Tags, Values, Qualities, TimeStamps))
        End SyncLock
    End Sub


    ''' <summary>
    ''' Drains all queued batches once per interval, logs each tag reading to a text buffer, keeps
    ''' the good-value table current, and rebinds whichever dashboard grid the tag belongs to.
    ''' </summary>
    Private Sub TimerToProcessValues_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerToProcessValues.Tick
        If m_InProcessValues Then
            'OK not needed but if processing then already in this routine
            Return
        End If
        If m_Closing Then
            'No need if closing
            Return
        End If
        m_InProcessValues = True
        'In tick event inprocess set to queue up new values
        'Move the cached events to here.
        Dim SingleEvent As ClassTagValues
        Dim i As Integer
        Dim CachedQueue(-1) As ClassTagValues
        Dim j As Integer
        ' Copy and clear under the lock, so the event handler can queue new batches while the copy
        ' is processed outside it. With three batches queued, j is 3 and CachedQueue is
        ' redimensioned to indices 0 to 2.
        SyncLock m_DataValuesQueue.SyncRoot
            If m_DataValuesQueue.Count < 1 Then
                'Nothing to process
                m_InProcessValues = False
                Return
            End If
            j = m_DataValuesQueue.Count
            ReDim CachedQueue(j - 1)
            m_DataValuesQueue.CopyTo(CachedQueue, 0)
            m_DataValuesQueue.Clear()
        End SyncLock
        'Now that events are cached new values can be queued again
        Dim TagNames() As String
        Dim TagValues() As Object
        Dim TagQualities() As Boolean
        Dim TagTimeStamps() As Date
        Dim Values As New Text.StringBuilder
        Dim DblValue As Double
        Dim IntValue As Integer
        Dim BolValue As Boolean
        Dim StrValue As String = ""
        Dim ObjValue As Object
        Dim NumTags As Integer
        Dim y As Integer
        ' Batches are handled oldest first, so a tag updated in several batches ends with its
        ' latest value on screen.
        For i = 0 To j - 1
            SingleEvent = CachedQueue(i)
            TagNames = SingleEvent.TagNames
            TagValues = SingleEvent.Values
            TagQualities = SingleEvent.Qualities
            TagTimeStamps = SingleEvent.TimeStamps
            ' Values, Qualities and TimeStamps are indexed by the same y, so each must be at least
            ' as long as TagNames.
            NumTags = TagNames.GetLength(0)
            SyncLock m_DataValuesHashtable.SyncRoot
                For y = 0 To NumTags - 1
                    Try
                        ' A timestamp that fails to format is logged as "Unknown Time" and the
                        ' batch carries on.
                        Values.Append(TagTimeStamps(y).ToString("HH:mm:ss.fff") & " ")
                    Catch ex As Exception
                        Values.Append("Unknown Time ")
                    End Try
                    Values.Append(TagNames(y) & " = ")
                    ' Good quality stores or overwrites the value; bad quality drops the tag from
                    ' the table and is logged as "Bad Quality".
                    If TagQualities(y) Then
                        If m_DataValuesHashtable.Contains(TagNames(y)) Then
                            m_DataValuesHashtable.Item(TagNames(y)) = TagValues(y)
                        Else
                            m_DataValuesHashtable.Add(TagNames(y), TagValues(y))
                        End If

                        Try
                            ' Only the exact types listed write to the log. An array value, such
                            ' as the dashboard string arrays, matches no case and appends nothing;
                            ' a Nothing value throws on GetType and logs "Error".
                            Select Case TagValues(y).GetType
                                Case GetType(Double)
                                    DblValue = CDbl(TagValues(y))
                                    Values.Append(DblValue.ToString)
                                Case GetType(Integer)
                                    IntValue = CInt(TagValues(y))
                                    Values.Append(IntValue.ToString)
                                Case GetType(Boolean)
                                    BolValue = CBool(TagValues(y))
                                    Values.Append(BolValue.ToString)
                                Case GetType(String)
                                    StrValue = CStr(TagValues(y))
                                    Values.Append(StrValue)
                                Case GetType(Object)
                                    ObjValue = TagValues(y)
                            End Select
                        Catch ex As Exception
                            Values.Append("Error")
                        End Try
                    Else
                        If m_DataValuesHashtable.Contains(TagNames(y)) Then
                            m_DataValuesHashtable.Remove(TagNames(y))
                        End If
                        Values.Append("Bad Quality")
                    End If
                    Values.Append(vbCrLf)
                    ' Any exception in the grid update below, such as a value that is not a string
                    ' array, is swallowed so the remaining tags are still processed.
                    Try
                        If Not m_Closing Then

                            Dim OneTag As String = TagNames(y)
                            ' Names are compared with the exact strings UpdateTags subscribed,
                            ' using the current NetworkNode and RTU.
                            If OneTag = m_NetworkNode & m_RTU & ".System Dashboard.Disarmed.Value" Then
                                ' Assigning Object to String() converts at run time. Clearing
                                ' ItemsSource before resetting it makes the grid rebuild even if
                                ' the same array instance comes back.
                                m_Disarmed = TagValues(y)
                                dgDisarmedRtus.ItemsSource = Nothing
                                dgDisarmedRtus.ItemsSource = m_Disarmed
                            End If

                            If OneTag = m_NetworkNode & m_RTU & ".System Dashboard.OffLine.Value" Then
                                m_OffLine = TagValues(y)
                                dgOffLineRtus.ItemsSource = Nothing
                                dgOffLineRtus.ItemsSource = m_OffLine
                            End If

                            ' Each entry is "first|second", so "R7|Door open" gives Column1 "R7"
                            ' and Column2 "Door open". Text after a second "|" is dropped. An
                            ' entry with no "|" makes Columns(1) throw; the outer Try catches it,
                            ' leaving only the rows added so far.
                            If OneTag = m_NetworkNode & m_RTU & ".System Dashboard.Realtime Events.Value" Then
                                Dim Columns As String()
                                m_RealTime = TagValues(y)
                                ' Clearing and re-adding to the bound collection raises change
                                ' notifications, so the grid shows the new list.
                                m_lstRealTime.Clear()
                                Dim n As Integer
                                For n = 0 To m_RealTime.Count - 1
                                    Dim aNewColumn As New Class2Column()
                                    Columns = m_RealTime(n).Split(New Char() {"|"c})
                                    aNewColumn.Column1 = Columns(0)
                                    aNewColumn.Column2 = Columns(1)
                                    m_lstRealTime.Add(aNewColumn)

                                Next
                                dgRealTimeEvents.ItemsSource = m_lstRealTime
                            End If

                            ' Same split as the real-time events, feeding the alarms-in-progress
                            ' grid.
                            If OneTag = m_NetworkNode & m_RTU & ".System Dashboard.Alarms In Progress.Value" Then
                                Dim Columns As String()
                                m_AlarmsWithNotification = TagValues(y)
                                m_lstAlarmsWithNotification.Clear()
                                Dim n As Integer
                                For n = 0 To m_AlarmsWithNotification.Count - 1
                                    Dim aNewColumn As New Class2Column()
                                    Columns = m_AlarmsWithNotification(n).Split(New Char() {"|"c})
                                    aNewColumn.Column1 = Columns(0)
                                    aNewColumn.Column2 = Columns(1)
                                    m_lstAlarmsWithNotification.Add(aNewColumn)

                                Next
                                dgAlarmsWithNotification.ItemsSource = m_lstAlarmsWithNotification
                            End If

                            ' Same split, feeding the acknowledged-or-closed alarms grid.
                            If OneTag = m_NetworkNode & m_RTU & ".System Dashboard.Alarms Acknowledged.Value" Then
                                Dim Columns As String()
                                m_AlarmsAckedOrClosed = TagValues(y)
                                m_lstAlarmsAckedOrClosed.Clear()
                                Dim n As Integer
                                For n = 0 To m_AlarmsAckedOrClosed.Count - 1
                                    Dim aNewColumn As New Class2Column()
                                    Columns = m_AlarmsAckedOrClosed(n).Split(New Char() {"|"c})
                                    aNewColumn.Column1 = Columns(0)
                                    aNewColumn.Column2 = Columns(1)
                                    m_lstAlarmsAckedOrClosed.Add(aNewColumn)

                                Next
                                dgAlarmsAckedOrClosed.ItemsSource = m_lstAlarmsAckedOrClosed
                            End If

                        End If

                    Catch ex As Exception

                    End Try
                Next
            End SyncLock
        Next
        ' Cleared once all cached batches are processed, letting the next tick drain again.
        m_InProcessValues = False
    End Sub

    Private Sub SystemDashboard_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' A 1000 ms interval means queued values reach the screen up to about a second after they
        ' arrive.
        TimerToProcessValues.Interval = 1000
        TimerToProcessValues.Enabled = True

    End Sub

    ''' <summary>
    ''' Opens a new AboutBox1 window without blocking; each call creates another window.
    ''' </summary>
    Private Sub About_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim NewAboutBox As New AboutBox1
        NewAboutBox.Show()
    End Sub

End Class

''' <summary>
''' One ValuesChangedAll batch: four parallel arrays, held by reference exactly as the event passed
''' them.
''' </summary>
Class ClassTagValues
    Friend TagNames() As String
    Friend Values() As Object
    Friend Qualities() As Boolean
    Friend TimeStamps() As Date
    Public Sub New(ByVal NewTagNames() As String, ByVal NewValues() As Object, ByVal NewQualities() As Boolean, ByVal NewTimeStamps() As Date)
        TagNames = NewTagNames
        Values = NewValues
        Qualities = NewQualities
        TimeStamps = NewTimeStamps
    End Sub
End Class


''' <summary>
''' One grid row built from a "first|second" entry, with each part in its own property.
''' </summary>
Public Class Class2Column
    Private m_Column1 As String
    Private m_Column2 As String

    Public Property Column1() As String
        Get
            Return m_Column1
        End Get
        Set(ByVal value As String)
            m_Column1 = value
        End Set
    End Property
    Public Property Column2() As String
        Get
            Return m_Column2
        End Get
        Set(ByVal value As String)
            m_Column2 = value
        End Set
    End Property
End Class
