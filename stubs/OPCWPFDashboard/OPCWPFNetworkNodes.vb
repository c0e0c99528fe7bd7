' Stand-in for the OPC Systems WPF network nodes: an alias names a node; every node reaches the one
' tag table of the OPCSystems stand-in.
Public Class OPCWPFNetworkNodes

    Public Sub AddNetworkNodeAlias(ByVal AliasName As String, ByVal NetworkNode As String)
        OPCSystemsService.Aliases(AliasName) = NetworkNode
    End Sub

End Class
