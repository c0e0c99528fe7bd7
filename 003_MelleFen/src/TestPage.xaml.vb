''' <summary>
''' Page whose Text setter appends to TextBlock1 rather than replacing its contents.
''' </summary>
Class TestPage

    Public Property Text() As String
        Get
            Return TextBlock1.Text
        End Get
        Set(ByVal value As String)
            TextBlock1.Text += value
        End Set
    End Property

End Class
