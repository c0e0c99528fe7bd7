' Stand-in for the OPC Systems client component: it answers from the tag table of OPCSystemsService.
Public Class OPCSystemsComponent

    Private m_UserName As String = ""

    ''' <summary>1 where the service runs on the node, else 0.</summary>
    Public Function InRuntime(ByVal NetworkNode As String) As Short
        Return If(OPCSystemsService.Running, 1S, 0S)
    End Function

    Public Sub LogIn(ByVal UserName As String, ByVal Password As String)
        m_UserName = UserName
    End Sub

    ''' <summary>The groups under Group; ErrorString is "Success" or the reason for Nothing.</summary>
    Public Function GetGroupNames(ByVal Group As String, ByVal NetworkNode As String, ByRef ErrorString As String) As String()
        Return Answer(Group, False, ErrorString)
    End Function

    ''' <summary>The tags in Group; ErrorString is "Success" or the reason for Nothing.</summary>
    Public Function GetTagNames(ByVal Group As String, ByVal NetworkNode As String, ByRef ErrorString As String) As String()
        Return Answer(Group, True, ErrorString)
    End Function

    Private Function Answer(ByVal Group As String, ByVal Tags As Boolean, ByRef ErrorString As String) As String()
        If m_UserName = "" Then
            ErrorString = "Not logged in"
            Return Nothing
        End If
        Dim Names() As String = OPCSystemsService.Children(Group, Tags)
        ErrorString = If(Names Is Nothing, "Group " & Group & " not found", "Success")
        Return Names
    End Function

End Class
