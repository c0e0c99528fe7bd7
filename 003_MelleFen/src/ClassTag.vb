' Describes one tag for the dashboard: its group, name and path, its value and data type as
' strings, and display settings such as visibility states and an edit button type. The Group
' setter keeps a derived GroupName in step. Description and TagPath are not stored; they build
' dotted read addresses from the group and tag name each time they are read. Set Group before
' reading GroupName.
Imports System.Windows
Public Class ClassTag

    Private m_Group As String
    Private m_GroupName As String
    Private m_TagAndPath As String
    Private m_Description As String
    Private m_TagName As String
    Private m_Value As String
    Private m_DataType As String
    Private m_MinimumValue As Double
    Private m_MaximumValue As Double
    Private m_GraphVisible As Visibility
    Private m_RectangleVisible As Visibility
    Private m_BackgroundTag As String
    Private m_EditButtonDataType As OPCWPFDashboard.OPCWPFButton.DataTypeTypes
    Private m_EditButtonContent As String
    ''' <summary>
    ''' Unlike the other Visibility fields, the edit button and the trend point start explicitly
    ''' Visible.
    ''' </summary>
    Private m_EditButtonVisibility As Visibility = Visibility.Visible
    Private m_TrendPointVisible As Visibility = Visibility.Visible

    Public Sub New(ByVal Group As String, ByVal TagName As String, ByVal TagAndPath As String, ByVal DataType As System.Windows.Controls.Image, ByVal Description As String, ByVal Value As String, ByVal MinimumValue As Double, ByVal MaximumValue As Double, ByVal GraphVisible As Visibility, ByVal BackgroundTag As String, ByVal RectangleVisible As Visibility, ByVal EditButtonDataType As OPCWPFDashboard.OPCWPFButton.DataTypeTypes, ByVal EditButtonContent As String, ByVal EditButtonVisibility As Visibility, ByVal TrendPointVisible As Visibility)

    End Sub

    Public Sub New(ByVal Group As String, ByVal TagName As String, ByVal TagAndPath As String, ByVal DataType As String, ByVal Value As String)

    End Sub

    Public Sub New()

    End Sub

    Public Property Group() As String
        Get
            Return m_Group
        End Get
        Set(ByVal value As String)
            m_Group = value
            ' Refreshes GroupName on every assignment. Assigning Nothing to Group makes the
            ' Replace call in SetGroupName throw a NullReferenceException.
            Call SetGroupName()
        End Set
    End Property

    Public ReadOnly Property GroupName() As String
        Get
            ' Stays Nothing until Group has been assigned at least once, because only the Group
            ' setter fills it.
            Return m_GroupName
        End Get
    End Property

    '#######################################################################################
    ' Description:
    '   This function combines the Group, TagName and
    '   .Description tags to create the tag for reading the tags description
    ' Parameters: 
    '   none
    '
    Public ReadOnly Property Description() As String
        Get
            ' Only a Group of exactly one space counts as no group. Group " " with TagName "T1"
            ' gives "T1.Description", while Group "" gives ".T1.Description".
            If m_Group = " " Then
                Return m_TagName + ".Description"
            Else
                Return m_Group + "." + m_TagName + ".Description"
            End If
        End Get
    End Property

    Public Property TagName() As String
        Get
            Return m_TagName
        End Get
        Set(ByVal value As String)
            m_TagName = value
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

    Public Property DataType() As String
        Get
            Return m_DataType
        End Get
        Set(ByVal value As String)
            m_DataType = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal value As String)
            m_Value = value
        End Set
    End Property

    '#######################################################################################
    ' Description:
    '   This function combines the Group TagName and
    '   creates the tag for reading the tags description
    ' Parameters: 
    '   none
    '
    Public ReadOnly Property TagPath() As String
        Get
            ' Always includes the separator, with no blank-group case as in Description. For
            ' example, Group "Pumps" and TagName "P1" give "Pumps.P1".
            Return m_Group + "." + m_TagName
        End Get
    End Property

    '#######################################################################################
    ' Description:
    '   This substitutes character in the Group name that might use characters in the Group name that makes
    '   a path invalid
    ' Parameters: 
    '   none
    '
    Private Sub SetGroupName()
        ' Example: Group "Area.Line1" yields GroupName "Area Line1". All other characters are left
        ' unchanged.
        m_GroupName = m_Group.Replace(".", " ")
    End Sub

End Class
