' Stand-in for the OPC Systems WPF log-in, over a sign-in service that is not rebuilt here: any user
' signs in while the OPCSystems stand-in runs.
Public Class OPCWPFLogIn

    ''' <summary>The user signed in for the WPF controls; empty after LogOff.</summary>
    Friend Shared CurrentUser As String = ""

    ''' <summary>"Success", or the reason the user could not sign in.</summary>
    Public Function LogIn(ByVal UserName As String, ByVal Password As String, ByVal NetworkNode As String) As String
        If Not OPCSystemsService.Running Then Return "Cannot connect to " & NetworkNode
        CurrentUser = UserName
        Return "Success"
    End Function

    Public Sub LogOff()
        CurrentUser = ""
    End Sub

End Class
