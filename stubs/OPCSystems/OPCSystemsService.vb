' Stand-in for the OPC Systems service, a server that commands devices and is not rebuilt here: a tag
' table read from OPCSystemsTags.txt beside the program, one Group.Tag.Parameter=Value a line, with ";"
' between the items of a list value. Node names, "\\node\" prefixes and aliases all reach this one table.
' A write of True to a customer's Refresh.Value tag is a refresh: after the change is raised, the
' service reads the tag table file again, then writes False to that tag.
Imports System.Globalization
Imports System.IO

Friend NotInheritable Class OPCSystemsService

    Friend Shared ReadOnly FilePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OPCSystemsTags.txt")
    Friend Shared ReadOnly Aliases As New Dictionary(Of String, String)
    ''' <summary>Raised after a write, with the tag path less any node prefix.</summary>
    Friend Shared Event TagChanged(ByVal TagPath As String)

    Private Shared ReadOnly Paths As New List(Of String)
    Private Shared ReadOnly Values As New Dictionary(Of String, Object)
    Private Shared m_Loaded As Boolean

    ''' <summary>The service runs where its tag table could be read.</summary>
    Friend Shared ReadOnly Property Running As Boolean
        Get
            Load()
            Return m_Loaded
        End Get
    End Property

    Private Shared Sub Load()
        SyncLock Values
            If m_Loaded OrElse Not File.Exists(FilePath) Then Return
            For Each Line As String In File.ReadAllLines(FilePath)
                Dim i As Integer = Line.IndexOf("="c)
                If i > 0 Then
                    Dim TagPath As String = Line.Substring(0, i).Trim()
                    If Not Values.ContainsKey(TagPath) Then Paths.Add(TagPath)
                    Values(TagPath) = ParseValue(Line.Substring(i + 1).Trim())
                End If
            Next
            m_Loaded = True
        End SyncLock
    End Sub

    ''' <summary>"A;B" is a list of two, "A;" a list of one; True and False are Booleans; numbers are Doubles.</summary>
    Private Shared Function ParseValue(ByVal Text As String) As Object
        If Text.Contains(";") Then
            Dim Items As List(Of String) = Text.Split(";"c).ToList()
            If Items(Items.Count - 1) = "" Then Items.RemoveAt(Items.Count - 1)
            Return Items.ToArray()
        End If
        Dim BooleanValue As Boolean
        Dim DoubleValue As Double
        If Boolean.TryParse(Text, BooleanValue) Then Return BooleanValue
        If Double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, DoubleValue) Then Return DoubleValue
        Return Text
    End Function

    ''' <summary>"\\node\WELLETRA.Refresh.Value" gives "WELLETRA.Refresh.Value".</summary>
    Friend Shared Function TagPathOf(ByVal FullPath As String) As String
        If FullPath.StartsWith("\\") Then
            Dim i As Integer = FullPath.IndexOf("\"c, 2)
            If i > 0 Then Return FullPath.Substring(i + 1)
        End If
        Return FullPath
    End Function

    Friend Shared Function Read(ByVal FullPath As String, ByRef Found As Boolean) As Object
        Load()
        Dim Value As Object = Nothing
        SyncLock Values
            Found = Values.TryGetValue(TagPathOf(FullPath), Value)
        End SyncLock
        Return Value
    End Function

    Friend Shared Sub Write(ByVal FullPath As String, ByVal Value As Object)
        Load()
        Dim TagPath As String = TagPathOf(FullPath)
        SyncLock Values
            If Not Values.ContainsKey(TagPath) Then Paths.Add(TagPath)
            Values(TagPath) = Value
        End SyncLock
        RaiseEvent TagChanged(TagPath)
        If True.Equals(Value) AndAlso TagPath.EndsWith(".Refresh.Value") Then
            SyncLock Values
                Paths.Clear()
                Values.Clear()
                m_Loaded = False
                Load()
            End SyncLock
            Write(FullPath, False)
        End If
    End Sub

    ''' <summary>
    ''' The groups (or, with Tags, the tags) directly under Group, in the order of the table;
    ''' Nothing where no tag lies in or under Group.
    ''' </summary>
    Friend Shared Function Children(ByVal Group As String, ByVal Tags As Boolean) As String()
        Load()
        Dim Names As New List(Of String)
        Dim Found As Boolean = False
        SyncLock Values
            For Each TagPath As String In Paths
                Dim Parts() As String = TagPath.Split("."c)
                If Parts.Length < 3 Then Continue For
                Dim TagGroup As String = String.Join(".", Parts, 0, Parts.Length - 2)
                Dim Name As String = Nothing
                If TagGroup = Group Then
                    Found = True
                    If Tags Then Name = Parts(Parts.Length - 2)
                ElseIf TagGroup.StartsWith(Group & ".") Then
                    Found = True
                    If Not Tags Then Name = TagGroup.Substring(Group.Length + 1).Split("."c)(0)
                End If
                If Name IsNot Nothing AndAlso Not Names.Contains(Name) Then Names.Add(Name)
            Next
        End SyncLock
        Return If(Found, Names.ToArray(), Nothing)
    End Function

End Class
