Public Class Config

    ''' <summary>
    ''' Endpoint Configuration
    ''' </summary>
    ''' <value>Returns Network Address</value>
    ''' <returns>Network Address to Connect</returns>
    Public Shared ReadOnly Property Endpoint As String
        Get
            Endpoint = "node.telemetry.example"
            ' A Nothing or empty setting keeps the default; a whitespace-only value still replaces
            ' it.
            If My.Settings.NetworkNode IsNot Nothing AndAlso My.Settings.NetworkNode.Length > 0 Then
                Endpoint = My.Settings.NetworkNode
            End If
        End Get
    End Property


End Class
