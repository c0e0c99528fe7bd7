' Login window that focuses the user name box when created, reports True as its dialog result on
' OK, and can be moved by dragging its title bar.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class LogIn

    Public Sub New()
        InitializeComponent()
        TextBoxUserName.Focus()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButtonOK.Click
        ' Setting DialogResult also closes a window that was shown with ShowDialog.
        Me.DialogResult = True
    End Sub

    Private Sub TitleBar_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Me.DragMove()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub
End Class
