''' <summary>
''' Declares the application class, which adds no members of its own.
''' </summary>
Public Class Application

End Class
