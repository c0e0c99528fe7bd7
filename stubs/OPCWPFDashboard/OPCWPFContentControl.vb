' Stand-in for the OPC Systems WPF content control: it shows the value of Content_Tag, and raises
' ContentValueTrue or ContentValueFalse when that value turns True or False.
Public Class OPCWPFContentControl
    Inherits ContentControl

    Public Shared ReadOnly Content_TagProperty As DependencyProperty = DependencyProperty.Register("Content_Tag", GetType(String), GetType(OPCWPFContentControl), New PropertyMetadata("", AddressOf Content_TagChanged))
    Public Shared ReadOnly ContentValueTrueEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ContentValueTrue", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(OPCWPFContentControl))
    Public Shared ReadOnly ContentValueFalseEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ContentValueFalse", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(OPCWPFContentControl))

    Public Custom Event ContentValueTrue As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ContentValueTrueEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ContentValueTrueEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event ContentValueFalse As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ContentValueFalseEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ContentValueFalseEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Sub New()
        AddHandler OPCSystemsService.TagChanged, AddressOf Service_TagChanged
    End Sub

    Public Property Content_Tag As String
        Get
            Return CStr(GetValue(Content_TagProperty))
        End Get
        Set(ByVal value As String)
            SetValue(Content_TagProperty, value)
        End Set
    End Property

    Private Shared Sub Content_TagChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        CType(d, OPCWPFContentControl).ShowValue()
    End Sub

    Private Sub Service_TagChanged(ByVal TagPath As String)
        If OPCSystemsService.TagPathOf(Content_Tag) = TagPath Then ShowValue()
    End Sub

    Private Sub ShowValue()
        Dim Found As Boolean
        Dim Value As Object = OPCSystemsService.Read(Content_Tag, Found)
        Dim Turned As Boolean = TypeOf Value Is Boolean AndAlso Not Value.Equals(Content)
        Content = Value
        If Turned Then Me.RaiseEvent(New RoutedEventArgs(If(CBool(Value), ContentValueTrueEvent, ContentValueFalseEvent), Me))
    End Sub

End Class
