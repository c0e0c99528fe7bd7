' Stand-in for the OPC Systems WPF data component: reads tags from, and subscribes to, the tag table
' of the OPCSystems stand-in.
Public Class OPCWPFDataComponent

    ''' <summary>Raised for the tags added, with their values at once, and again whenever one is written.</summary>
    Public Event ValuesChangedAll(ByVal Tags() As String, ByVal Values() As Object, ByVal Qualities() As Boolean, ByVal TimeStamps() As Date)

    Private ReadOnly m_Tags As New List(Of String)

    Public Sub New()
        AddHandler OPCSystemsService.TagChanged, AddressOf Service_TagChanged
    End Sub

    ''' <summary>The value of each tag, Nothing where it is unknown; Errors holds 0 for a tag read, 1 for one unknown.</summary>
    Public Function SyncReadTags(ByVal Tags() As String, ByRef Errors() As Integer, ByVal TimeOut As Integer) As Object()
        Dim Values(Tags.Length - 1) As Object
        ReDim Errors(Tags.Length - 1)
        For i As Integer = 0 To Tags.Length - 1
            Dim Found As Boolean
            Values(i) = OPCSystemsService.Read(Tags(i), Found)
            Errors(i) = If(Found, 0, 1)
        Next
        Return Values
    End Function

    Public Sub AddTags(ByVal Tags() As String)
        m_Tags.AddRange(Tags)
        RaiseValues(Tags)
    End Sub

    Private Sub RaiseValues(ByVal Tags() As String)
        Dim Values(Tags.Length - 1) As Object
        Dim Qualities(Tags.Length - 1) As Boolean
        Dim TimeStamps(Tags.Length - 1) As Date
        For i As Integer = 0 To Tags.Length - 1
            Values(i) = OPCSystemsService.Read(Tags(i), Qualities(i))
            TimeStamps(i) = Date.Now
        Next
        RaiseEvent ValuesChangedAll(Tags, Values, Qualities, TimeStamps)
    End Sub

    Private Sub Service_TagChanged(ByVal TagPath As String)
        Dim Changed() As String = m_Tags.Where(Function(Tag) OPCSystemsService.TagPathOf(Tag) = TagPath).ToArray()
        If Changed.Length > 0 Then RaiseValues(Changed)
    End Sub

End Class
