Imports Microsoft.VisualBasic
Imports OPCSystems
Imports OPCWPFDashboard
Imports System.Net.Sockets
Imports System.Threading
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Main dashboard window. Signing in fills the customer combo box, and picking a customer loads
''' that customer's units and data pages into the tree on a background worker. The customer's
''' Refresh tag clears and reloads both lists.
''' </summary>
Public Class MainWindow

    ''' <summary>
    ''' Root group under which every customer, unit and refresh tag path in this window is built.
    ''' </summary>
    Private m_Root As String = "WELLETRA"

    Private m_OPCSystemsComponent1 As New OPCSystemsComponent
    Private OPCSystemsData As New OPCWPFDataComponent
    Private m_NetworkNodes As New OPCWPFNetworkNodes
    Private bw As New BackgroundWorker
    Private m_ErrorString As String = ""
    Private m_LoggedIn As Boolean = False

    Friend m_OPCWPFLogin As New OPCWPFDashboard.OPCWPFLogIn

    ' Customer Variables
    Private m_User As String = ""     ' System Dashboard Page
    Private m_NetworkNode As String = ""
    Private m_NetworkNodePath As String
    Private m_Customer As String = ""
    Private RTUPath As String = ""
    Private GroupNames() As String
    Private Customers As New List(Of ClassCustomer)
    Private RTUs As New List(Of ClassRTU)
    Private m_Templates As New List(Of String)
    Private SystemDashboardPage As New SystemDashboard

    Private PageData As New PageTagData

    ' User Name and Password for opccheckaccess for internet service
    Private m_UserName As String
    Private m_Password As String
    ' Refresh
    Private m_MainRefresh As Boolean = False

    Dim TestPage As New TestPage()
    Private m_bwRunning As Boolean
    Private m_LoadTestPage As Boolean = False

    ''' <summary>
    ''' The handlers are attached once here, and the one worker is reused for every customer load.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Make background threading object
        bw.WorkerSupportsCancellation = True
        bw.WorkerReportsProgress = True
        AddHandler bw.DoWork, AddressOf bw_DoWork
        AddHandler bw.RunWorkerCompleted, AddressOf bw_RunWorkerCompleted
    End Sub

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Remove background worker handlers
        RemoveHandler bw.DoWork, AddressOf bw_DoWork
        RemoveHandler bw.RunWorkerCompleted, AddressOf bw_RunWorkerCompleted
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If My.Settings.NetworkNode IsNot Nothing Then
            m_NetworkNode = My.Settings.NetworkNode
        End If

        If m_NetworkNode = "" Then m_NetworkNode = "opc-server.example"
        ' Maps localhost to the server node.
        m_NetworkNodes.AddNetworkNodeAlias("localhost", m_NetworkNode)

        ' Path form of the node, prefixed to tag names for the OPC controls, e.g.
        ' "\\opc-server.example\WELLETRA.C01.Refresh.Value". The data pages get the bare node name
        ' instead.
        m_NetworkNodePath = "\\" & m_NetworkNode & "\"
    End Sub

    ' Load Customers: Subroutine to load the customers in the combobox
    Private Sub LoadCustomers()
        ' On failure the cursor goes back to the arrow. On success it stays as the wait cursor
        ' until the worker completes.
        If Not FindCustomerName(m_Customer) Then
            Mouse.OverrideCursor = Cursors.Arrow
            Return
        End If
    End Sub

    ' = Function FindCustomerName(CustName As String) =================================================================================================================
    ' Description:
    '       This function finds the Customer Name associated with CustName
    ' Parameters:
    '       <CustName>                                      String containing the Customer Name
    Private Function FindCustomerName(ByVal CustName As String) As Boolean
        Dim interval() As Integer
        Dim values() As Object

        ' If Test Page The load the group names
        If m_LoadTestPage Then
            TestPage.Text = "Find Customers" & vbCrLf
        End If

        ' Perform the following
        Try
            Dim _Result As Short = m_OPCSystemsComponent1.InRuntime(m_NetworkNode)
            ' Only a result of 1 counts as running. An exception here is shown, but the load still
            ' carries on.
            If _Result <> 1 Then
                MessageBox.Show("Cannot connect to service. Make sure you have a valid internet connection and that Port 58724 is open on you firewalls")
                Return False
            End If
        Catch ex As Exception
            If m_LoadTestPage Then
                TestPage.Text = ex.Message & vbCrLf
            End If

            MessageBox.Show(ex.Message)
        End Try

        If m_LoadTestPage Then
            TestPage.Text = "In Runtime" & vbCrLf
        End If

        ' ' Clear the Treeview
        tv_Groups.Items.Clear()
        If m_LoadTestPage Then
            TestPage.Text = "Groups Clear" & vbCrLf
        End If
        Mouse.OverrideCursor = Cursors.Wait

        ' Read the group names
        GroupNames = m_OPCSystemsComponent1.GetGroupNames(m_Root, m_NetworkNode, m_ErrorString)

        ' If Test Page The load the group names
        If m_LoadTestPage Then
            TestPage.Text = "Get Group Names" & vbCrLf
        End If

        ' Any Errors, or no customers to select
        If GroupNames Is Nothing OrElse GroupNames.Count = 0 Then
            Return False
        End If

        If m_LoadTestPage Then
            TestPage.Text = "Load Combo Box" & vbCrLf
        End If
        Try
            ' One tag per group, in the same order as GroupNames, e.g. group "C01" gives
            ' "WELLETRA.C01.Company Name.Value".
            Dim TempGroupNames(GroupNames.Count - 1) As String

            Dim Customer As ClassCustomer

            For i = 0 To GroupNames.Count - 1
                Customer = New ClassCustomer
                Customer.CustomerID = GroupNames(i)
                Customer.TagAndPath = m_Root & "." & GroupNames(i) & ".Company Name.Value"

                TempGroupNames(i) = m_Root & "." & GroupNames(i) & ".Company Name.Value"

                ' Customers is appended to, not replaced, so it must be empty on entry. Otherwise
                ' values(i) would be written onto older entries.
                Customers.Add(Customer)
            Next

            ' Get the customer names
            values = OPCSystemsData.SyncReadTags(TempGroupNames, interval, 10000)

            For i = 0 To GroupNames.Count - 1
                Customers(i).CustomerName = values(i)
            Next

            ComboBox1.ItemsSource = Nothing
            ComboBox1.ItemsSource = Customers
            ComboBox1.DisplayMemberPath = "CustomerName"
            ComboBox1.SelectedValuePath = "CustomerID"
            ComboBox1.SelectedValue = "CustomerID"
            ' Selecting index 0 raises SelectionChanged, which starts the unit load. This only
            ' happens when m_LoggedIn is True and m_MainRefresh is False.
            ComboBox1.SelectedIndex = 0
        Catch ex As Exception
            If m_LoadTestPage Then
                TestPage.Text = ex.Message & vbCrLf
            End If
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)

            Return False
        End Try

        If m_LoadTestPage Then
            TestPage.Text = "Done Loading Combo Box" & vbCrLf
        End If
        Return True
    End Function

    ' _bwDoWork: Dowork subroutine handles the background processing
    Private Sub bw_DoWork(sender As Object, e As DoWorkEventArgs)
        ' Check to see if the system canceled the thread
        If bw.CancellationPending Then
            e.Cancel = True
            Return
        End If

        ' Let's put the thread to sleep for a bit so it does not get called before work is complete
        System.Threading.Thread.Sleep(10)

        Try
            ' Read the group names for the customer
            GroupNames = m_OPCSystemsComponent1.GetGroupNames(m_Root & "." & m_Customer, m_NetworkNode, m_ErrorString)
            ' Any Errors
            If m_ErrorString <> "Success" Then
                e.Cancel = True
            End If

        Catch ex As Exception
            e.Cancel = True
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so it may touch the controls. The steps after the If block run on
    ''' success, cancel and error alike, which always restores the cursor and clears m_bwRunning.
    ''' A customer picked while the load ran is loaded instead, and these steps wait for that load.
    ''' </summary>
    Private Sub bw_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        If m_LoadTestPage Then
            TestPage.Text = "Background Worker Complete" & vbCrLf
        End If

        Dim interval() As Integer

        If ComboBox1.SelectedIndex >= 0 AndAlso ComboBox1.SelectedValue <> m_Customer Then
            m_Customer = ComboBox1.SelectedValue
            bw.RunWorkerAsync()
            Return
        End If

        ' If thread canceled then we couldn't get the groups, so do not proceed
        If e.Cancelled Then
            MessageBox.Show(m_ErrorString, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        ElseIf e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        Else
            ' Load the treeview with the list of systems installed for this customer
            Try
                Dim i As Integer
                ' ' Clear the Treeview
                If m_LoadTestPage Then
                    TestPage.Text = "Clear TreeView" & vbCrLf
                End If
                tv_Groups.Items.Clear()

                '  Load the PLC names for the drop down box

                Dim RTU As ClassRTU
                Dim AddTreeViewItem As New TreeViewItem
                ' A SelectedIndex of -1 throws here. The catch then shows the error and leaves the
                ' tree empty.
                AddTreeViewItem.Header = Customers(ComboBox1.SelectedIndex).CustomerName

                ' Clear Items to start from scratch
                If m_LoadTestPage Then
                    TestPage.Text = "Items Clear" & vbCrLf
                End If
                AddTreeViewItem.Items.Clear()


                ' Now add the items
                Dim SystemDashboard As New Label
                SystemDashboard.FontWeight = FontWeights.Bold
                SystemDashboard.Content = "System Dashboard"
                ' A tag of "WELLETRA.C01.System Dashboard" splits in OnSelectedItemChanged into
                ' RTUName "System Dashboard" and path "WELLETRA.C01".
                SystemDashboard.Tag = m_Root & "." & m_Customer & "." & "System Dashboard"
                AddTreeViewItem.Items.Add(SystemDashboard)

                Dim TempGroupNames(GroupNames.Count - 1) As String

                ' First, load a temporary array with the contents of a possible label item so we can
                ' request the data all at once
                RTUs.Clear()
                For i = 0 To GroupNames.Count - 1
                    RTU = New ClassRTU
                    RTU.RTUID = GroupNames(i)
                    RTU.TagAndPath = m_Root & "." & m_Customer & "." & GroupNames(i) & ".RTU Name.Value"
                    TempGroupNames(i) = m_Root & "." & m_Customer & "." & GroupNames(i) & ".RTU Name.Value"

                    ' Placeholder only. The name read from the server overwrites it below, in the
                    ' same order as GroupNames.
                    RTU.RTUName = "Name " & i

                    RTUs.Add(RTU)

                Next
                Dim names() As Object = OPCSystemsData.SyncReadTags(TempGroupNames, interval, 10000)

                For i = 0 To GroupNames.Count - 1
                    RTUs(i).RTUName = names(i)
                Next
                m_Templates.Clear()

                If m_LoadTestPage Then
                    TestPage.Text = "Add RTUs" & vbCrLf
                End If
                For Each RTU In RTUs
                    Dim CheckDataTree As New TreeViewItem
                    ' Units whose name read came back empty or Nothing are skipped. So are units
                    ' named "System Dashboard", which would duplicate the entry above. In VB,
                    ' Nothing compares equal to "".
                    If RTU.RTUName <> "" And RTU.RTUName <> "System Dashboard" Then
                        ' If this call returns Nothing, ToList throws. The catch then skips adding
                        ' the whole customer node and shows the error.
                        m_Templates = m_OPCSystemsComponent1.GetGroupNames(m_Root & "." & m_Customer & "." & RTU.RTUID, m_NetworkNode, m_ErrorString).ToList()
                        CheckDataTree.Header = RTU.RTUName
                        For Each OneTemplate In m_Templates
                            Dim TemplateItem As New Label
                            If OneTemplate <> "" Then
                                TemplateItem.FontWeight = FontWeights.Bold

                                TemplateItem.Content = OneTemplate

                                ' Set the Tag for the item to hold the RTU ID and the template name to build the tag, then add it to the item
                                TemplateItem.Tag = m_Root & "." & m_Customer & "." & RTU.RTUID & "." & OneTemplate & "." & RTU.RTUName

                                CheckDataTree.Items.Add(TemplateItem)
                            End If
                        Next

                        AddTreeViewItem.Items.Add(CheckDataTree)
                    End If
                Next
                ' Finally, add the complete item to the treeview
                tv_Groups.Items.Add(AddTreeViewItem)

            Catch ex As Exception
                If m_LoadTestPage Then
                    TestPage.Text = ex.Message & vbCrLf
                End If
                MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try

        End If
        If m_LoadTestPage Then
            TestPage.Text = "Adding RTUs Complete" & vbCrLf
        End If

        Mouse.OverrideCursor = Cursors.Arrow
        OPCbtnRefresh.Visibility = Visibility.Visible
        OPCbtnRefresh.IsEnabled = True
        ' The refresh button, its flash and OPCContentRefresh all use this customer's Refresh tag.
        ' The tag's true and false values drive OPCContentRefresh_True and
        ' OPCContentRefresh_False.
        OPCbtnRefresh.SetValue_Tag = m_NetworkNodePath & m_Root & "." & m_Customer & ".Refresh.Value"
        OPCbtnRefresh.Foreground_Flash_Tag = m_NetworkNodePath & m_Root & "." & m_Customer & ".Refresh.Value"

        OPCContentRefresh.Content_Tag = m_NetworkNodePath & m_Root & "." & m_Customer & ".Refresh.Value"
        m_bwRunning = False
    End Sub

    Private Sub OnSelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles tv_Groups.SelectedItemChanged
        If (e.NewValue Is Nothing) Or ComboBox1.ItemsSource Is Nothing Then Return
        ' Only leaf Labels navigate. The customer and unit nodes are TreeViewItems and are
        ' ignored. The check is for the exact Label type.
        If e.NewValue.GetType IsNot GetType(Label) Then Return

        Dim selLabel As Label
        Try
            selLabel = CType(e.NewValue, Label)
        Catch ex As Exception

            Return
        End Try
        Dim RTUName As String = ""
        Dim LeftRTUTag As String = ""
        Dim TagArray() As String
        Try
            TagArray = selLabel.Tag.ToString().Split(CChar(".")) '(RTUName & "." & OneTemplate
            RTUName = TagArray(TagArray.Count - 1)
            ' With no period in the Tag, Strings.Left throws for a length of -1. The empty catch
            ' then leaves LeftRTUTag as "".
            Dim LastIndexOfPeriod As Integer = selLabel.Tag.LastIndexOf(CChar("."))

            LeftRTUTag = Strings.Left(CStr(selLabel.Tag), LastIndexOfPeriod)

        Catch ex As Exception
        End Try

        Select Case selLabel.Content
            Case "System Dashboard"
                SystemDashboardPage.NetworkNode = m_NetworkNodePath
                SystemDashboardPage.RTU = LeftRTUTag
                SystemDashboardPage.RTUName = RTUName
                Frame1.Navigate(SystemDashboardPage)
            Case "Channel Status"
                ' The three data pages share one PageTagData instance, which is reset with the
                ' current unit each time.
                PageData.UserName = m_UserName
                PageData.Password = m_Password
                PageData.NetworkNode = m_NetworkNode
                PageData.RTU = LeftRTUTag
                PageData.RTUName = RTUName
                Frame1.Navigate(PageData)
            Case "Configuration Data"
                PageData.UserName = m_UserName
                PageData.Password = m_Password
                PageData.NetworkNode = m_NetworkNode
                PageData.RTU = LeftRTUTag
                PageData.RTUName = RTUName
                Frame1.Navigate(PageData)
            Case "Performance Data"
                PageData.UserName = m_UserName
                PageData.Password = m_Password
                PageData.NetworkNode = m_NetworkNode
                PageData.RTU = LeftRTUTag
                PageData.RTUName = RTUName
                Frame1.Navigate(PageData)
            Case Else
                SystemDashboardPage.RTU = LeftRTUTag
                SystemDashboardPage.RTUName = RTUName
                Frame1.Navigate(SystemDashboardPage)
        End Select
    End Sub

    ' Event Handler that handles when the Combo box is changed
    Private Sub cmb_Selection_Changed(sender As Object, e As SelectionChangedEventArgs) Handles ComboBox1.SelectionChanged
        ' If user is nothing through logging off then return
        If m_MainRefresh Or Not m_LoggedIn Then Return

        ' Reset content and navigate while uploading groups
        Frame1.Source = Nothing
        Frame1.Navigate(CType(Nothing, Uri))

        If ComboBox1.Items.Count < 1 Then Return

        ' If test page then load the combo box changed so we can find out where things go wrong
        If m_LoadTestPage Then
            TestPage.Text = "Combo Selected Item Changed" & vbCrLf
        End If

        ' The worker reads m_Customer, so it keeps the customer being loaded until that load
        ' completes, which then loads this pick.
        If m_bwRunning Then Return
        m_Customer = ComboBox1.SelectedValue

        ' "CustomerID" is the literal that FindCustomerName assigns to SelectedValue, and it never
        ' starts a load.
        If m_Customer = "CustomerID" Then
            Return
        End If

        ' BackgroundWorker cannot run twice at once.
        If m_bwRunning = False Then
            ' If test page then load the combo box changed so we can find out where things go wrong
            If m_LoadTestPage Then
                TestPage.Text = "Run Background worker" & vbCrLf
            End If
            m_bwRunning = True
            bw.RunWorkerAsync()
        End If

    End Sub

    ' Event Handler that handles when the Login button is clicked
    Private Sub btnLogIn_Click(sender As Object, e As RoutedEventArgs) Handles btnLogIn.Click
        ' Put the test page into live view
        If m_LoadTestPage Then
            Frame1.Navigate(TestPage)
        End If

        ' Perform the following
        Try
            Dim _Result As Short = m_OPCSystemsComponent1.InRuntime(m_NetworkNode)
            If _Result <> 1 Then
                MessageBox.Show("Cannot connect to service. Make sure you have a valid internet connection and that Port 58724 is open on you firewalls")
                Return
            End If

        Catch ex As Sockets.SocketException
            MessageBox.Show(ex.Message)
        End Try

        If m_LoggedIn = True Then
            ' Log Off
            m_OPCWPFLogin.LogOff()

            ' Clear variables
            m_LoggedIn = False

            ' Update Button and label
            btnLogIn.Content = "Log In"
            lblUser.Content = "Current User: Nobody"

            ' Clear Combo and treeview
            ComboBox1.SelectedIndex = -1

            ' Clear Customer Dictionary and Flags
            Customers.Clear()
            RTUs.Clear()
            OPCbtnRefresh.IsEnabled = False

            ' Clear TreeView
            tv_Groups.Items.Clear()
            Frame1.Source = Nothing
            Frame1.Navigate(CType(Nothing, Uri))
        Else
            Dim myLogIn As New LogIn
            Dim _Ok As String
            myLogIn.Owner = Me
            myLogIn.ShowDialog()

            ' If User selects OK the check the username password
            If myLogIn.DialogResult = True Then
                ' Check to see if the response is blank

                If myLogIn.TextBoxUserName.Text = "" Then
                    MessageBox.Show("User Name is blank", "Invalid User Name", MessageBoxButton.OK, MessageBoxImage.Error)
                    Mouse.OverrideCursor = Cursors.Arrow
                    Return
                End If

                ' Check to see if the login credentials are valid
                _Ok = m_OPCWPFLogin.LogIn(myLogIn.TextBoxUserName.Text, myLogIn.PasswordBoxPassword.Password, m_NetworkNode)

                ' Anything but exactly "Success" is shown as the error text.
                If _Ok <> "Success" Then
                    MessageBox.Show(_Ok, "Log In " & myLogIn.TextBoxUserName.Text, MessageBoxButton.OK, MessageBoxImage.Error)
                    Mouse.OverrideCursor = Cursors.Arrow
                    Return
                End If

                ' The component that reads group names gets the same credentials.
                m_OPCSystemsComponent1.LogIn(myLogIn.TextBoxUserName.Text, myLogIn.PasswordBoxPassword.Password)


                m_UserName = myLogIn.TextBoxUserName.Text
                m_Password = myLogIn.PasswordBoxPassword.Password
                ' Set Login to True for multiple logins
                m_LoggedIn = True

                ' Set Button to log off
                btnLogIn.Content = "Log Off"
                lblUser.Content = "Current User: " & myLogIn.TextBoxUserName.Text
                m_User = myLogIn.TextBoxUserName.Text
                If m_LoadTestPage Then
                    TestPage.Text = vbCrLf & "Logged In" & vbCrLf
                End If
                LoadCustomers()

            End If
        End If
        Dim focusScope As DependencyObject = FocusManager.GetFocusScope(btnLogIn)
        FocusManager.SetFocusedElement(focusScope, Nothing)
        Keyboard.ClearFocus()
    End Sub

    ' Event Handler that handles when the refresh tag returns to false
    Private Sub OPCContentRefresh_False(sender As Object, e As RoutedEventArgs) Handles OPCContentRefresh.ContentValueFalse
        ' Ignores a false value when no refresh was started from this window.
        If m_MainRefresh = False Then Return
        If m_MainRefresh Then
            m_Customer = ComboBox1.SelectedValue()
            OPCbtnRefresh.IsEnabled = True
            OPCbtnRefresh.Content = "Refresh"

            ' Clear the refresh flag
            m_MainRefresh = False

            ' Reload the combobox
            LoadCustomers()

        End If
    End Sub

    Private Sub OPCContentRefresh_True(sender As Object, e As RoutedEventArgs) Handles OPCContentRefresh.ContentValueTrue
        ' While this is True, the selection handler ignores the SelectedIndex reset below.
        ' Customers is cleared here because FindCustomerName appends to it.
        m_MainRefresh = True
        ComboBox1.SelectedIndex = -1


        Customers.Clear()
        RTUs.Clear()

        ' Clear TreeView
        tv_Groups.Items.Clear()
        Frame1.Source = Nothing
        Frame1.Navigate(CType(Nothing, Uri))

        OPCbtnRefresh.IsEnabled = False
        OPCbtnRefresh.Content = "Wait..."
        m_MainRefresh = True


    End Sub

    Private Sub About_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim AboutBox1 As New AboutBox1
        AboutBox1.Show()
    End Sub

End Class
