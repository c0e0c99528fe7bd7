Imports OPCSystems
Imports System.Windows

''' <summary>
''' One unit's data page (Channel Status, Configuration Data or Performance Data): a row for each
''' tag of the page's group, showing the tag's name, its description and its value.
''' </summary>
Public Class PageTagData
    Inherits System.Windows.Controls.Page

    Private m_OPCSystemsComponent As New OPCSystemsComponent
    Private m_ErrorString As String = ""
    Private m_UserName As String
    Private m_Password As String
    Private m_NetworkNode As String
    Private m_RTU As String
    Private m_RTUName As String

    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal value As String)
            m_UserName = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property
    Public Property NetworkNode() As String
        Get
            Return m_NetworkNode
        End Get
        Set(ByVal value As String)
            m_NetworkNode = value
        End Set
    End Property
    ''' <summary>
    ''' The group of the page's tags, e.g. "WELLETRA.101.R1.Channel Status". Setting it lists the
    ''' tags at once, so UserName, Password and NetworkNode must be assigned before it.
    ''' </summary>
    Public Property RTU() As String
        Get
            Return m_RTU
        End Get
        Set(ByVal value As String)
            m_RTU = value
            UpdateTags()
        End Set
    End Property
    Public Property RTUName() As String
        Get
            Return m_RTUName
        End Get
        Set(ByVal value As String)
            m_RTUName = value
            lblRTUName.Content = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The rows' OPC content controls read each tag's description (ClassTag.Description) and its
    ''' value (TagPath & ".Value" on the node).
    ''' </summary>
    Private Sub UpdateTags()
        Dim Tags As New List(Of ClassTag)
        m_OPCSystemsComponent.LogIn(m_UserName, m_Password)
        Dim TagNames() As String = m_OPCSystemsComponent.GetTagNames(m_RTU, m_NetworkNode, m_ErrorString)
        If TagNames Is Nothing Then
            MessageBox.Show(m_ErrorString, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        Else
            For Each OneTagName In TagNames
                Dim Tag As New ClassTag
                Tag.Group = m_RTU
                Tag.TagName = OneTagName
                Tag.TagAndPath = "\\" & m_NetworkNode & "\" & Tag.TagPath & ".Value"
                Tags.Add(Tag)
            Next
        End If
        lvTags.ItemsSource = Tags
    End Sub

End Class
