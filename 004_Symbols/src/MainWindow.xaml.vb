''' <summary>
''' App.xaml supplies this class's base type and startup window.
''' </summary>
Class App
End Class

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Public Class MainWindow
    ''' <summary>
    ''' LayoutRoot stays Nothing until InitializeComponent loads the markup.
    ''' </summary>
    Public Sub New()

        InitializeComponent()


    End Sub

End Class
