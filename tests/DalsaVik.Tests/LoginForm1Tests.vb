Imports System.IO

''' <summary>
''' Drives LoginForm1 as the program shows it: Load reads DANSrv.exe.config beside the program,
''' OK writes it back, Cancel leaves it alone.
''' </summary>
Public Class LoginForm1Tests

    ''' <summary>
    ''' Every test writes or deletes this one file before it shows the form, so no test relies on
    ''' what an earlier test left behind.
    ''' </summary>
    Private ReadOnly ConfigPath As String = Path.Combine(Application.StartupPath, "DANSrv.exe.config")

    ''' <summary>
    ''' The trailing empty item makes String.Join end the text with a line break; the OK test
    ''' compares the whole file against this text with only the two values swapped, so any other
    ''' change the form makes to the file fails it.
    ''' </summary>
    Private Shared ReadOnly SampleConfig As String = String.Join(Environment.NewLine,
        "<?xml version=""1.0"" encoding=""utf-8""?>",
        "<configuration>",
        "  <appSettings>",
        "    <add key=""UserName"" value=""operator""/>",
        "    <add key=""Password"" value=""secret""/>",
        "  </appSettings>",
        "</configuration>", "")

    ''' <summary>Shows the form, closing any message box that Load raises, and returns it.</summary>
    Private Shared Function ShowForm(ByRef messages As List(Of String)) As Form
        Dim seen As New List(Of String)
        ' A WinForms timer ticks on the UI thread, including inside the loop of a modal message
        ' box, so it can close a box that Load shows while form.Show is still waiting on it.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick,
            Sub()
                ' OpenForms is copied first because closing a form removes it from that collection
                ' during the loop.
                For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                    ' Any open form other than the login form is taken to be a message box.
                    If Not TypeOf open Is DalsaVik.LoginForm1 Then
                        ' Mono's message box paints its text from a private field rather than a label.
                        Dim text = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        ' Where the field is absent, the box's title is recorded instead of its
                        ' text.
                        seen.Add(If(text Is Nothing, open.Text, CStr(text.GetValue(open))))
                        open.Close()
                    End If
                Next
            End Sub
        closer.Start()
        Dim form As New DalsaVik.LoginForm1
        form.Show()
        ' DoEvents handles any messages still queued before the closer stops.
        Application.DoEvents()
        closer.Stop()
        ' The caller gets the very list that the closer appended to.
        messages = seen
        Return form
    End Function

    <Fact>
    Public Sub LoadShowsTheValuesAndOkWritesThemBackKeepingTheOtherLines()
        File.WriteAllText(ConfigPath, SampleConfig)
        Dim messages As List(Of String) = Nothing
        Dim form = ShowForm(messages)

        ' Controls(name) finds only direct children of the form by their Name, so these lookups
        ' need the text boxes and buttons placed directly on it.
        Assert.Equal("operator", form.Controls("UsernameTextBox").Text)
        Assert.Equal("secret", form.Controls("PasswordTextBox").Text)

        form.Controls("UsernameTextBox").Text = "admin"
        form.Controls("PasswordTextBox").Text = "n3w"
        ' PerformClick runs the OK handler before it returns, so the file is already written when
        ' the asserts below run.
        CType(form.Controls("OK"), Button).PerformClick()

        Assert.True(form.IsDisposed)
        ' The expected text is the sample with only the two value attributes replaced.
        Assert.Equal(SampleConfig.Replace("value=""operator""", "value=""admin""").Replace("value=""secret""", "value=""n3w"""),
                     File.ReadAllText(ConfigPath))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub OkKeepsTheFileWellFormedForValuesWithXmlCharactersAndLoadShowsThemAgain()
        File.WriteAllText(ConfigPath, SampleConfig)
        Dim messages As List(Of String) = Nothing
        Dim form = ShowForm(messages)
        ' The text holds &, double quotes and <, and the password already holds "&amp;"; it must
        ' come back literally and not as "&", so the values must be escaped once on writing and
        ' unescaped once on reading.
        form.Controls("UsernameTextBox").Text = "Tom & ""Jerry"" <ops>"
        form.Controls("PasswordTextBox").Text = "p'w&amp;"
        CType(form.Controls("OK"), Button).PerformClick()

        Dim written As New Xml.XmlDocument
        ' XmlDocument.Load throws on a file that is not well-formed, so this load is itself part
        ' of the check.
        written.Load(ConfigPath)
        Assert.Equal("Tom & ""Jerry"" <ops>", written.SelectSingleNode("//add[@key='UserName']/@value").Value)
        Assert.Equal("p'w&amp;", written.SelectSingleNode("//add[@key='Password']/@value").Value)

        ' The form is shown again so that Load reads the file that OK just wrote.
        form = ShowForm(messages)
        Assert.Equal("Tom & ""Jerry"" <ops>", form.Controls("UsernameTextBox").Text)
        Assert.Equal("p'w&amp;", form.Controls("PasswordTextBox").Text)
        ' This form was never dismissed by a button, so it is closed here.
        form.Close()
    End Sub

    <Fact>
    Public Sub CancelWritesNothing()
        File.WriteAllText(ConfigPath, SampleConfig)
        Dim messages As List(Of String) = Nothing
        Dim form = ShowForm(messages)
        form.Controls("UsernameTextBox").Text = "admin"
        CType(form.Controls("Cancel"), Button).PerformClick()

        Assert.True(form.IsDisposed)
        Assert.Equal(SampleConfig, File.ReadAllText(ConfigPath))
    End Sub

    <Theory>
    <InlineData(Nothing, "Could not find DANSrv.exe.config file")>
    <InlineData("    <add key=""Password"" value=""secret""/>", "Username record not found")>
    <InlineData("    <add key=""UserName"" value=""operator""/>", "Password record not found")>
    Public Sub LoadReportsAMissingFileOrRecordAndCloses(onlyLine As String, expected As String)
        ' Nothing stands for a missing file; otherwise the file has only an appSettings element
        ' with a single record, with no declaration and no configuration root.
        If onlyLine Is Nothing Then
            File.Delete(ConfigPath)
        Else
            File.WriteAllText(ConfigPath, String.Join(Environment.NewLine, "<appSettings>", onlyLine, "</appSettings>", ""))
        End If
        Dim messages As List(Of String) = Nothing
        Dim form = ShowForm(messages)

        ' Exactly one message is expected, and it must carry this text.
        Assert.Equal({expected}, messages)
        Assert.True(form.IsDisposed)
    End Sub

End Class
