''' <summary>
''' Holds an RTU's ID, name and tag path as read-write string properties backed by private fields.
''' </summary>
Public Class ClassRTU

    Private m_RTUName As String
    Private m_RTUID As String
    Private m_TagAndPath As String

    Public Sub New(ByVal RTUID As String, ByVal RTUName As String, ByVal TagAndPath As String)
    End Sub

    ''' <summary>
    ''' Leaves all three fields Nothing until the properties are assigned.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The ID is a String here, unlike the Integer ID in ClassCustomer, so any comparison of IDs is
    ''' textual.
    ''' </summary>
    Public Property RTUID() As String
        Get
            Return m_RTUID
        End Get
        Set(ByVal value As String)
            m_RTUID = value
        End Set
    End Property

    Public Property RTUName() As String
        Get
            Return m_RTUName
        End Get
        Set(ByVal value As String)
            m_RTUName = value
        End Set
    End Property

    Public Property TagAndPath() As String
        Get
            Return m_TagAndPath
        End Get
        Set(ByVal value As String)
            m_TagAndPath = value
        End Set
    End Property
End Class
