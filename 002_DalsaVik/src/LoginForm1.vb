' Lets the user view and change the user name and password stored in DANSrv.exe.config in the
' application's startup folder. On load, LoadFromFile reads every line into AllLinesFromFile,
' records which lines hold the user name and password, and shows their decoded values. OK_Click
' depends on that state: it splices the escaped text box contents back into the same two lines and
' rewrites the whole file. The form closes itself whenever loading cannot find the file or either
' record, so OK only runs with both indexes set.
Imports System.IO
Public Class LoginForm1
    ''' <summary>
    ''' Holds the file contents line by line, so unchanged lines are written back verbatim; the two
    ''' indexes stay -1 until LoadFromFile finds the matching lines.
    ''' </summary>
    Private AllLinesFromFile As New ArrayList
    Private m_UserNameIndex As Integer = -1
    Private m_PasswordIndex As Integer = -1
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim iStartpos, iEndPos As Integer
        Dim Line As String
        Dim strPassword As String = ""
        Dim strUserName As String = ""

        Line = AllLinesFromFile.Item(m_UserNameIndex)
        ' Adding 7 skips the seven characters of value=" itself; for <add key="UserName"
        ' value="bob"/> the start lands on b and the end on the closing "/>, so the three
        ' characters bob are replaced.
        iStartpos = Line.LastIndexOf("value=""") + 7
        iEndPos = Line.LastIndexOf("""/>")
        ' Escaping turns characters such as & or < into XML entities, and the HtmlDecode call in
        ' LoadFromFile reverses this when the file is next read.
        strUserName = System.Security.SecurityElement.Escape(Me.UsernameTextBox.Text)
        'Substitute the line with the old user name with the one with the new user name
        AllLinesFromFile.Item(m_UserNameIndex) = Line.Substring(0, iStartpos) + strUserName + Line.Substring(iEndPos)

        Line = AllLinesFromFile.Item(m_PasswordIndex)
        iStartpos = Line.LastIndexOf("value=""") + 7
        iEndPos = Line.LastIndexOf("""/>")
        strPassword = System.Security.SecurityElement.Escape(Me.PasswordTextBox.Text)
        'Substitute the line which with the old password with the one with the new password
        AllLinesFromFile.Item(m_PasswordIndex) = Line.Substring(0, iStartpos) + strPassword + Line.Substring(iEndPos)


        Dim writer As StreamWriter = Nothing

        Try
            ' The file is overwritten rather than appended to.
            writer = New StreamWriter(System.Windows.Forms.Application.StartupPath & "\DANSrv.exe.config")
            For Each Line In AllLinesFromFile
                writer.WriteLine(Line)
            Next
            writer.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Saving OPC Server Configuration File", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Try
                writer.Close()
            Catch
            End Try
        End Try


        ' The form closes whether or not the save succeeded.
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub LoginForm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadFromFile()
    End Sub

    Private Sub LoadFromFile()
        Dim iStartPos, iEndPos, i As Integer
        Dim Line As String
        Dim strPassword, strUserName As String

        Dim reader As StreamReader = Nothing
        Dim str As String
        Try
            reader = New StreamReader(System.Windows.Forms.Application.StartupPath & "\DANSrv.exe.config")
            ' The first line is read before the loop, so an empty file still adds one Nothing
            ' entry; that is why the search loop below checks for Nothing.
            str = reader.ReadLine()
            AllLinesFromFile.Add(str)
            While Not reader.EndOfStream
                str = reader.ReadLine()
                AllLinesFromFile.Add(str)
            End While
            reader.Close()
        Catch
            Try
                reader.Close()
            Catch ex2 As Exception
            End Try
        End Try

        ' Count is zero only when opening or reading the file threw before the first Add.
        If AllLinesFromFile.Count < 1 Then
            MessageBox.Show("Could not find DANSrv.exe.config file", "Error loading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If
        i = 0
        ' Contains is case-sensitive, and a later match overwrites an earlier one, so the last
        ' line containing each word is used.
        For Each Line In AllLinesFromFile
            If Line IsNot Nothing AndAlso Line.Contains("UserName") Then m_UserNameIndex = i
            If Line IsNot Nothing AndAlso Line.Contains("Password") Then m_PasswordIndex = i
            i = i + 1
        Next
        If m_UserNameIndex < 0 Then
            MessageBox.Show("Username record not found", "Error loading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        If m_PasswordIndex < 0 Then
            MessageBox.Show("Password record not found", "Error loading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        Line = AllLinesFromFile.Item(m_UserNameIndex)
        iStartPos = Line.LastIndexOf("value=""") + 7
        iEndPos = Line.LastIndexOf("""/>")
        ' The value is taken from between value=" and the last "/> on the line, then decoded back
        ' into plain text.
        strUserName = System.Net.WebUtility.HtmlDecode(Line.Substring(iStartPos, iEndPos - iStartPos))

        Line = AllLinesFromFile.Item(m_PasswordIndex)
        iStartPos = Line.LastIndexOf("value=""") + 7
        iEndPos = Line.LastIndexOf("""/>")
        strPassword = System.Net.WebUtility.HtmlDecode(Line.Substring(iStartPos, iEndPos - iStartPos))

        Me.UsernameTextBox.Text = strUserName
        Me.PasswordTextBox.Text = strPassword
    End Sub

End Class
