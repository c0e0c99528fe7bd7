' Stand-in for the OPC Systems WPF button: a click writes True to SetValue_Tag, and the foreground
' flashes while Foreground_Flash_Tag is True.
Imports System.Windows.Media
Imports System.Windows.Threading

Public Class OPCWPFButton
    Inherits Button

    Public Enum DataTypeTypes
        [Boolean]
        [Double]
        [String]
    End Enum

    Public Property SetValue_Tag As String = ""

    Private m_Foreground_Flash_Tag As String = ""
    Private m_Foreground As Brush
    Private WithEvents FlashTimer As New DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(500)}

    Public Sub New()
        AddHandler OPCSystemsService.TagChanged, AddressOf Service_TagChanged
    End Sub

    Public Property Foreground_Flash_Tag As String
        Get
            Return m_Foreground_Flash_Tag
        End Get
        Set(ByVal value As String)
            m_Foreground_Flash_Tag = value
            UpdateFlash()
        End Set
    End Property

    ''' <summary>Writes only for a user signed in through OPCWPFLogIn.</summary>
    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        If SetValue_Tag <> "" AndAlso OPCWPFLogIn.CurrentUser <> "" Then OPCSystemsService.Write(SetValue_Tag, True)
    End Sub

    Private Sub Service_TagChanged(ByVal TagPath As String)
        If OPCSystemsService.TagPathOf(m_Foreground_Flash_Tag) = TagPath Then UpdateFlash()
    End Sub

    Private Sub UpdateFlash()
        Dim Found As Boolean
        If True.Equals(OPCSystemsService.Read(m_Foreground_Flash_Tag, Found)) Then
            If Not FlashTimer.IsEnabled Then
                m_Foreground = Foreground
                FlashTimer.Start()
            End If
        ElseIf FlashTimer.IsEnabled Then
            FlashTimer.Stop()
            Foreground = m_Foreground
        End If
    End Sub

    Private Sub FlashTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles FlashTimer.Tick
        Foreground = If(Foreground Is Brushes.Red, m_Foreground, Brushes.Red)
    End Sub

End Class
