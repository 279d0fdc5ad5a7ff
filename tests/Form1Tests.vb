' Drives a real Form1 under Xvfb. The test itself stands for the servers: it listens on
' 127.0.0.1:9999, where the setting points the form's query, and answers to the sender's port 9998.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests

    ''' <summary>
    ''' Runs the message loop until Done holds or the seconds have passed.
    ''' </summary>
    Private Shared Sub Pump(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Integer = 6)
        Dim Deadline As DateTime = DateTime.Now.AddSeconds(Seconds)
        While Not Done() AndAlso DateTime.Now < Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Shared Function NewForm() As Form1
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim Form As New Form1()
        Form.Show()
        Return Form
    End Function

    ''' <summary>
    ''' Answers a query waiting at the server with the replies.
    ''' </summary>
    Private Shared Sub Answer(ByVal Server As Net.Sockets.UdpClient, ByVal Replies() As String)
        If Server.Available > 0 Then
            Dim Sender As New Net.IPEndPoint(Net.IPAddress.Any, 0)
            Server.Receive(Sender)
            ' Gives the worker time to bind port 9998.
            Threading.Thread.Sleep(200)
            For Each Reply As String In Replies
                Dim Bytes() As Byte = Text.Encoding.ASCII.GetBytes(Reply)
                Server.Send(Bytes, Bytes.Length, New Net.IPEndPoint(Sender.Address, 9998))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens a form and answers its search rounds with the replies until its grid shows rows.
    ''' </summary>
    Private Shared Function SearchWith(ByVal ParamArray Replies() As String) As Form1
        Using Server As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 9999))
            Dim Form As Form1 = NewForm()
            Pump(Function()
                     Answer(Server, Replies)
                     Return Form.DataGridView.Rows.Count > 0
                 End Function)
            Return Form
        End Using
    End Function

    ''' <summary>
    ''' Ends the form's worker so that the next form can bind port 9998.
    ''' </summary>
    Private Shared Sub Finish(ByVal Form As Form1)
        Form.Searcher.Enabled = False
        Form.BackgroundWorker1.CancelAsync()
        Pump(Function() Not Form.BackgroundWorker1.IsBusy)
        Form.Dispose()
    End Sub

    Private Shared Function Cells(ByVal Form As Form1, ByVal Column As Integer) As String()
        Return Form.DataGridView.Rows.Cast(Of DataGridViewRow)().Select(Function(Row) CStr(Row.Cells(Column).Value)).ToArray()
    End Function

    <Fact>
    Public Sub StartSetsUpGridAndSearches()
        Using Server As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 9999))
            Server.Client.ReceiveTimeout = 5000
            Dim Form As Form1 = NewForm()
            Dim Sender As New Net.IPEndPoint(Net.IPAddress.Any, 0)
            Assert.NotEmpty(Server.Receive(Sender))
            Assert.Equal({"Hostname", "Hyperlink", "IP-Adresse", "Uptime", "ID"}, Form.DataGridView.Columns.Cast(Of DataGridViewColumn)().Select(Function(Column) Column.Name))
            Assert.True(Form.BackgroundWorker1.IsBusy)
            Assert.True(Form.Searcher.Enabled)
            Finish(Form)
        End Using
    End Sub

    <Fact>
    Public Sub SearchRoundListsRepliesSortedByHostname()
        Dim Form As Form1 = SearchWith("x:zeta.lan:10.0.0.9/24:93784.6:3:SSL", "x:alpha:192.168.1.5/24:59:1:HTTP")
        Assert.Equal({"alpha", "zeta.lan"}, Cells(Form, 0))
        Assert.Equal({"http://192.168.1.5:10000", "https://zeta.lan:10000"}, Cells(Form, 1))
        Assert.Equal({"192.168.1.5/24", "10.0.0.9/24"}, Cells(Form, 2))
        Assert.Equal({"00d 00h 00m 59s", "01d 02h 03m 05s"}, Cells(Form, 3))
        Assert.Equal({"1", "3"}, Cells(Form, 4))
        Assert.Equal("2 Server gefunden...", Form.ToolStripStatusLabel1.Text)
        ' A later round with as many servers shows its own servers and uptimes.
        Using Server As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 9999))
            Pump(Function()
                     Answer(Server, {"x:zeta.lan:10.0.0.9/24:93790:3:SSL", "x:beta:192.168.1.6/24:60:2:HTTP"})
                     Return Cells(Form, 0).Contains("beta")
                 End Function)
        End Using
        Assert.Equal({"beta", "zeta.lan"}, Cells(Form, 0))
        Assert.Equal({"00d 00h 01m 00s", "01d 02h 03m 10s"}, Cells(Form, 3))
        Finish(Form)
    End Sub

    <Fact>
    Public Sub RepliesThatDoNotFitAreIgnored()
        Dim Form As Form1 = SearchWith("x:five:10.0.0.1/24:5:1", "x:short:ab:5:2:SSL", "x:words:10.0.0.3/24:abc:3:SSL", "x:good:10.0.0.4/24:5:4:SSL")
        Assert.Equal({"good"}, Cells(Form, 0))
        Finish(Form)
    End Sub

    <Fact>
    Public Sub LinksAndDuplicatesFollowTheirRules()
        ' The second reply repeats ID and link of the first; the last has the same ID with another link.
        Dim Form As Form1 = SearchWith("x:a.lan:10.0.0.1/24:5:1:plain", "x:a.lan:10.0.0.2/24:5:1:plain", "x:b:10.0.0.3/24:5:2:SSLv3", "x:c:10.0.0.4/24:5:1:x")
        Assert.Equal({"http://a.lan:10000", "https://10.0.0.3:10000", "http://10.0.0.4:10000"}, Cells(Form, 1))
        Finish(Form)
    End Sub

    <Fact>
    Public Sub StopAndStartMenuItem()
        Dim Form As Form1 = NewForm()
        Form.StopToolStripMenuItem.PerformClick()
        Assert.False(Form.Searcher.Enabled)
        Assert.Equal("&Start", Form.StopToolStripMenuItem.Text)
        Assert.Equal("Suche gestoppt...", Form.ToolStripStatusLabel1.Text)
        Form.StopToolStripMenuItem.PerformClick()
        Assert.True(Form.Searcher.Enabled)
        Assert.Equal("&Stop", Form.StopToolStripMenuItem.Text)
        Assert.Equal("Suchen...", Form.ToolStripStatusLabel1.Text)
        Finish(Form)
    End Sub

    <Fact>
    Public Sub ClickingALinkCellOpensIt()
        Dim OnCellClick As Reflection.MethodInfo = GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' A column header click on the still empty grid opens nothing. This Mono raises no click
        ' for headers, so the event goes to the form's handler as .NET raises it, with row -1.
        Dim Empty As Form1 = NewForm()
        GetType(Form1).GetMethod("DataGridView_CellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Empty, {Empty.DataGridView, New DataGridViewCellEventArgs(0, -1)})
        Finish(Empty)
        Dim Form As Form1 = SearchWith("x:alpha:192.168.1.5/24:59:1:HTTP")
        Form.DataGridView.CurrentCell = Form.DataGridView.Rows(0).Cells(0)
        OnCellClick.Invoke(Form.DataGridView, {New DataGridViewCellEventArgs(0, 0)})
        ' No browser opens on this Mono, so Process.Start throws: proof that the link reached it.
        Form.DataGridView.CurrentCell = Form.DataGridView.Rows(0).Cells(1)
        Dim Thrown As Exception = Assert.Throws(Of Reflection.TargetInvocationException)(Sub() OnCellClick.Invoke(Form.DataGridView, {New DataGridViewCellEventArgs(1, 0)}))
        Assert.IsType(Of ComponentModel.Win32Exception)(Thrown.InnerException)
        Finish(Form)
    End Sub

    <Fact>
    Public Sub InfoShowsTheVersionBox()
        Dim Form As Form1 = NewForm()
        Dim Caption As String = Nothing, Message As String = Nothing
        Dim Closer As New Timer With {.Interval = 200}
        AddHandler Closer.Tick, Sub()
                                    For Each Box As Form In Application.OpenForms
                                        If Box IsNot Form Then
                                            Caption = Box.Text
                                            Message = CStr(Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box))
                                            Closer.Stop()
                                            Box.Close()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        Closer.Start()
        Form.InfoToolStripMenuItem1.PerformClick()
        Assert.Equal("Info", Caption)
        Assert.Contains("Version 1.0", Message)
        Finish(Form)
    End Sub

    <Fact>
    Public Sub WebseiteOpensTheMakersPage()
        Dim Form As Form1 = NewForm()
        ' No browser opens on this Mono, so Process.Start throws: proof that the page reached it.
        Dim Thrown As ComponentModel.Win32Exception = Assert.Throws(Of ComponentModel.Win32Exception)(Sub() Form.WebseiteToolStripMenuItem.PerformClick())
        Assert.Contains(Thrown.StackTrace.Split(ChrW(10)), Function(Line) Line.Contains("Process.Start"))
        Finish(Form)
    End Sub

    <Fact>
    Public Sub BeendenEndsTheApplication()
        Dim Form As Form1 = NewForm()
        Form.BeendenToolStripMenuItem.PerformClick()
        Pump(Function() Application.OpenForms.Count = 0, 2)
        Assert.Empty(Application.OpenForms)
        Finish(Form)
    End Sub

End Class
