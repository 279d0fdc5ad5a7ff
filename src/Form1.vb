' Finds servers on the local network in repeated rounds and shows them in a grid. Every two
' seconds the Searcher timer clears the Servers table and calls Searching, which starts
' BackgroundWorker1 listening on UDP port 9998, broadcasts a query to port 9999 and arms the
' one-second Timout timer. The worker passes each datagram it receives to ProgressChanged on the
' UI thread, which parses it, drops duplicates and stores it in Servers. When Timout fires, the
' worker is cancelled and Ausgabe copies the table into the grid. Foundservers and LastFound are
' shared by these handlers, and all of them except DoWork run on the UI thread.
Imports System.ComponentModel

Public Class Form1

    ''' <summary>
    ''' The first index is the field (0 hostname, 1 link, 2 address text as received, 3 uptime text,
    ''' 4 ID) and the second is the server slot 0 to 254. ProgressChanged fills the slots in arrival
    ''' order and Ausgabe reads them.
    ''' </summary>
    Private Servers(4, 254) As String
    ''' <summary>
    ''' Number of filled slots in the current round, which is also the index of the next free slot.
    ''' Searcher and Start reset it to zero.
    ''' </summary>
    Private Foundservers As Short = 0
    ''' <summary>
    ''' Server count at the time of the last grid rebuild.
    ''' </summary>
    Private LastFound As Short = 0

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub SetupDataGridView()

        'Spaltenanzahl
        DataGridView.ColumnCount = 5

        'Header
        With DataGridView.ColumnHeadersDefaultCellStyle
            .BackColor = Color.Orange
            .ForeColor = Color.Black
            .SelectionBackColor = Color.Orange
            .Font = New Font(DataGridView.Font, FontStyle.Bold)
        End With

        'DataGrid-Eigenschaften
        With DataGridView
            .Name = "DataGridView"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            .DefaultCellStyle.SelectionForeColor = Color.White
            .DefaultCellStyle.SelectionBackColor = Color.Orange
            ' Underlined blue text makes the link column look like a hyperlink.
            ' DataGridView_CellClick does the actual opening.
            .Columns(1).DefaultCellStyle.Font = New Font(DataGridView.DefaultCellStyle.Font, FontStyle.Underline)
            .Columns(1).DefaultCellStyle.ForeColor = Color.Blue

            'Spaltennamen
            .Columns(0).Name = "Hostname"
            .Columns(1).Name = "Hyperlink"
            .Columns(2).Name = "IP-Adresse"
            .Columns(3).Name = "Uptime"
            .Columns(4).Name = "ID"

            'Spaltenbreite
            .Columns(0).Width = 150
            .Columns(1).Width = 250
            .Columns(2).Width = 120
            .Columns(3).Width = 100
            .Columns(4).Width = 70

            'Selektionsmodus
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .Dock = DockStyle.None
        End With

        'Spaltenanordung
        'Standardanordnung durch Ändern der Spaltenreihenfolge im Designer verändert.
        'Darum nachfolgend wieder auf Standard gesetzt...
        With DataGridView
            .Columns(0).DisplayIndex = 0
            .Columns(1).DisplayIndex = 1
            .Columns(2).DisplayIndex = 2
            .Columns(3).DisplayIndex = 3
            .Columns(4).DisplayIndex = 4
        End With

    End Sub

    Private Sub Ausgabe()

        ' The grid is rebuilt only when this round's count differs from the last rebuild. A round
        ' with the same count writes its servers into the existing rows instead, so changed uptimes
        ' and replaced servers show while the scroll position stays.
        If Foundservers <> LastFound Then
            DataGridView.Rows.Clear()

            For i As Integer = 0 To Foundservers - 1
                Dim newRow = New String() {Servers(0, i), Servers(1, i), Servers(2, i), Servers(3, i), Servers(4, i)}
                DataGridView.Rows.Add(newRow)
            Next
        Else
            For i As Integer = 0 To Foundservers - 1
                DataGridView.Rows(i).SetValues(Servers(0, i), Servers(1, i), Servers(2, i), Servers(3, i), Servers(4, i))
            Next
        End If

        ' Sorting after all rows are written puts them in hostname order whatever order the
        ' replies arrived in. The Servers table itself stays in arrival order.
        DataGridView.Sort(DataGridView.Columns("Hostname"), System.ComponentModel.ListSortDirection.Ascending)

        LastFound = Foundservers

    End Sub

    ''' <summary>
    ''' Runs one search round. Replies are collected until Timout fires one interval later.
    ''' </summary>
    Private Sub Searching()
        Dim IPv4 As System.Net.IPAddress = System.Net.IPAddress.Parse(System.Configuration.ConfigurationManager.AppSettings("BroadcastAddress"))
        Dim UDPRemoteEndpoint As System.Net.IPEndPoint = New System.Net.IPEndPoint(IPv4, 9999)
        Dim UDPSender As System.Net.Sockets.Socket
        Dim BytesBuffer() As Byte = System.Text.Encoding.ASCII.GetBytes("IS_IT_LANVEREX_SERVER")

        'BackgroundWorker starten
        If Not BackgroundWorker1.IsBusy Then
            ' RunWorkerAsync throws if the worker is still busy, so it is called only when no
            ' worker is running.
            BackgroundWorker1.RunWorkerAsync()
        End If

        'UDP-Telegram senden
        UDPSender = New System.Net.Sockets.Socket(IPv4.AddressFamily, Net.Sockets.SocketType.Dgram, Net.Sockets.ProtocolType.Udp)
        UDPSender.EnableBroadcast = True
        ' A failed send, for example with no network, is swallowed. Timout is still armed, so the
        ' round ends normally, usually with nothing found.
        Try
            UDPSender.SendTo(BytesBuffer, UDPRemoteEndpoint)
        Catch ex As Net.Sockets.SocketException
            'Zwecks Hintergrundsuche keine Fehlermeldung ausgeben
        End Try
        UDPSender.Close()

        'Timer aktivieren. Ablaufen des Timers beendet den BackgroundWorker
        Timout.Enabled = True

    End Sub

#Region "BackgroundWorker"

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        'Dieser Thread stellt fest, ob ein LANVEREX Server über UDP an Port 9998 geantwortet hat.
        'Gefundener Server als "Telegramm" wird zurück in den Haupt-Thread gegeben.

        Dim BGW As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim End_of_Work As Boolean = False
        ' Binds port 9998 for the lifetime of this worker. A new round's worker binds the same
        ' port, so it must be released on every exit path.
        Dim UDPListener As Net.Sockets.UdpClient = New Net.Sockets.UdpClient(9998)
        Dim UDPEndpoint As System.Net.IPEndPoint = New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)

        Try
            ' The loop polls Available instead of blocking in Receive, so the cancellation flag
            ' set by Timout is checked between datagrams. A blocking Receive would wait until a
            ' datagram arrived.
            While End_of_Work = False

                'Ist CancelAsync aufgerufen worden?
                If BackgroundWorker1.CancellationPending Then
                    'Abbruch signalisieren.
                    e.Cancel = True
                    UDPListener.Close()
                    Exit While
                End If

                'UDP-Telegramm empfangen
                If UDPListener.Available > 0 Then
                    Dim UDPMessage As String
                    ' Receive overwrites UDPEndpoint with the sender's address. The code does not
                    ' use it further.
                    Dim bytesReceived() As Byte = UDPListener.Receive(UDPEndpoint)
                    UDPMessage = System.Text.Encoding.ASCII.GetString(bytesReceived, 0, bytesReceived.Length)

                    'Telegramm an den Haupt-Thread übergeben
                    BGW.ReportProgress(0, UDPMessage)
                End If
            End While
        Catch ex As Exception
            'Zwecks Hintergrundsuche keine Fehlermeldung ausgeben
        Finally
            ' Finally closes the listener on both the cancel path and the exception path, freeing
            ' port 9998.
            UDPListener.Close()
        End Try
    End Sub

#End Region

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        ' Reports handled after Timout has requested cancellation are dropped. So are replies that
        ' were queued just before it.
        If Not BackgroundWorker1.CancellationPending Then

            Dim RemoteCommand() As String

            'Gefundene Server
            Dim Uptime, Hyperlink As String
            Dim DaysInt, HoursInt, MinutesInt, SecondsInt As Long

            'Hinzugefügte Server
            Dim Hostname, IPAddr, ID As String
            Dim DoubleFlag As Short = 0

            ' Field 0 is not used. The fields read are 1 hostname, 2 address text, 3 uptime
            ' seconds, 4 ID, and 5, which selects https when it begins with SSL.
            RemoteCommand = e.UserState.ToString().Split(":")

            Dim UptimeSeconds As Double
            ' The guard rejects messages with fewer than six fields, an address field shorter than
            ' the three characters removed below, or an uptime that does not parse with the
            ' current culture's separators. It also keeps the value inside the Long range, so
            ' converting the rounded value cannot overflow.
            If RemoteCommand.Length < 6 OrElse RemoteCommand(2).Length < 3 OrElse
               Not Double.TryParse(RemoteCommand(3), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, UptimeSeconds) OrElse
               Not (UptimeSeconds > Long.MinValue AndAlso UptimeSeconds < Long.MaxValue) Then
                Return
            End If

            'Uptime in SEKUNDEN wird als Gleitkommazahl angegeben und muss gerundet werden um in einen verwertbaren "Ausdruck" umgewandelt zu werden
            'In Integer-Zahl wandeln
            SecondsInt = Math.Round(UptimeSeconds, 0)

            'in Zeitangabe umrechnen und als String formatieren
            DaysInt = SecondsInt \ 86400
            ' The rounded total is split step by step. 93784.6 s rounds to 93785, giving 1 day
            ' with 7385 s left, then 2 h with 185 s left, then 3 min and 5 s. Math.Round rounds
            ' halves to even, so 2.5 s becomes 2.
            SecondsInt = SecondsInt Mod 86400
            HoursInt = SecondsInt \ 3600
            SecondsInt = SecondsInt Mod 3600
            MinutesInt = SecondsInt \ 60
            SecondsInt = SecondsInt Mod 60

            ' The "00" format pads each part to two digits, giving "01d 02h 03m 05s". A day count
            ' of 100 or more prints in full.
            Uptime = Format(DaysInt, "00") & "d " & Format(HoursInt, "00") & "h " & Format(MinutesInt, "00") & "m " & Format(SecondsInt, "00") & "s"

            ' Hyperlink auf Basis der IP-Adresse erzeugen
            If RemoteCommand(5).StartsWith("SSL", StringComparison.Ordinal) Then

                    ' A hostname containing a dot is used directly in the link. Otherwise the
                    ' address field is used with its last three characters removed. Both variants
                    ' use port 10000.
                    If InStr(1, RemoteCommand(1), ".") Then
                        Hyperlink = "https://" & RemoteCommand(1) & ":10000"
                    Else
                        Hyperlink = "https://" & RemoteCommand(2).Remove(RemoteCommand(2).Length - 3) & ":10000"

                    End If
                Else

                    If InStr(1, RemoteCommand(1), ".") Then
                        Hyperlink = "http://" & RemoteCommand(1) & ":10000"
                    Else
                        Hyperlink = "http://" & RemoteCommand(2).Remove(RemoteCommand(2).Length - 3) & ":10000"

                    End If
                End If

            'Doppelter Eintrag prüfen
            Hostname = RemoteCommand(1)
            IPAddr = RemoteCommand(2)
            ID = RemoteCommand(4)

            ' The scan covers all 255 slots. An entry counts as a duplicate only when both ID and
            ' link match, so the same ID with a different link becomes a new row.
            For i As Integer = 0 To 254 Step 1
                If ID = Servers(4, i) Then
                    If Hyperlink = Servers(1, i) Then
                        DoubleFlag = DoubleFlag + 1
                        Exit For
                    End If
                End If
            Next

            'Wenn kein Eintrag vorhanden, ist "DoubleFlag" ungleich 1
            If DoubleFlag = 0 AndAlso Foundservers <= Servers.GetUpperBound(1) Then
                ' Reached only for a new entry while a slot is free. Once all 255 slots are
                ' filled, further servers in the round are ignored.
                Servers(0, Foundservers) = Hostname
                Servers(1, Foundservers) = Hyperlink
                Servers(2, Foundservers) = IPAddr
                Servers(3, Foundservers) = Uptime
                Servers(4, Foundservers) = ID

                Foundservers = Foundservers + 1
            End If

        End If

        ' Forces an immediate repaint. The status count is refreshed even for replies that were
        ' dropped or duplicates.
        Me.Update()
        ToolStripStatusLabel1.Text = Foundservers & " Server gefunden..."

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The grid columns must exist before any round fills Servers and Ausgabe adds rows.
        SetupDataGridView()

        Searching()

    End Sub

    ''' <summary>
    ''' Handles the Timout tick and ends the round. The worker sees the cancel request at its next
    ''' loop check, while Ausgabe shows what was collected up to now.
    ''' </summary>
    Private Sub Timout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timout.Tick

        'Background-Prozess 
        BackgroundWorker1.CancelAsync()

        'Cancel Request
        BackgroundWorker1.CancelAsync()

        'Timer deaktivieren
        Timout.Enabled = False

        'Ausgabe aufrufen
        Ausgabe()

    End Sub

    Private Sub Searcher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Searcher.Tick
        Foundservers = 0
        ' A fresh empty table keeps the new round's duplicate scan from matching last round's
        ' entries.
        Erase Servers
        ReDim Servers(4, 254)
        Searching()
    End Sub

    Private Sub StopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopToolStripMenuItem.Click
        ' The menu caption holds the paused or running state.
        If StopToolStripMenuItem.Text = "&Stop" Then
            StopToolStripMenuItem.Text = "&Start"
            ToolStripStatusLabel1.Text = "Suche gestoppt..."
            ' Stopping only disables the next rounds. A round already running still finishes, and
            ' the grid keeps its last rows.
            Searcher.Enabled = False
        Else
            StopToolStripMenuItem.Text = "&Stop"
            ToolStripStatusLabel1.Text = "Suchen..."
            Foundservers = 0
            Searcher.Enabled = True
        End If

    End Sub

    Private Sub DataGridView_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView.CellClick

        ' Any column whose value starts with "http" qualifies, not only the link column. A click on
        ' a column header (row -1) leaves the current cell, which may be Nothing, alone.
        If e.RowIndex >= 0 AndAlso Mid(DataGridView.CurrentCell.Value, 1, 4) = "http" Then
            Dim Link As Uri = Nothing
            ' The value is opened with the default handler only if it parses as an absolute http
            ' or https URI.
            If Uri.TryCreate(DataGridView.CurrentCell.Value.ToString(), UriKind.Absolute, Link) AndAlso (Link.Scheme = Uri.UriSchemeHttp OrElse Link.Scheme = Uri.UriSchemeHttps) Then
                System.Diagnostics.Process.Start(DataGridView.CurrentCell.Value.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the version box.
    ''' </summary>
    Private Sub InfoToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem1.Click
        MessageBox.Show("Lanverex® Search Tool" & vbCrLf & vbCrLf & "Version 1.0" & vbCrLf & "Build 2019-06-03" & vbCrLf & vbCrLf & "Programmed by Jan Beispiel", "Info", MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' Opens the maker's web page with the default handler.
    ''' </summary>
    Private Sub WebseiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebseiteToolStripMenuItem.Click
        System.Diagnostics.Process.Start("https://www.lanverex.example")

    End Sub
End Class
