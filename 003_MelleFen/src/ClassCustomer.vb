''' <summary>
''' Holds one customer's numeric ID, name and tag path string as plain read-write properties, with
''' backing fields and no validation.
''' </summary>
Public Class ClassCustomer

    Private m_CustomerName As String
    Private m_CustomerID As Integer
    Private m_TagAndPath As String

    ''' <summary>
    ''' Assigns through the property setters, which store each argument unchanged. The parameterless
    ''' constructor leaves the ID at 0 and both strings Nothing.
    ''' </summary>
    Public Sub New(ByVal CustomerID As Integer, ByVal CustomerName As String, ByVal TagAndPath As String)
        Me.CustomerID = CustomerID
        Me.CustomerName = CustomerName
        Me.TagAndPath = TagAndPath
    End Sub

    Public Sub New()

    End Sub

    Public Property CustomerID() As Integer
        Get
            Return m_CustomerID
        End Get
        Set(ByVal value As Integer)
            m_CustomerID = value
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            Return m_CustomerName
        End Get
        Set(ByVal value As String)
            m_CustomerName = value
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
