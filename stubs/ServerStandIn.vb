' Stand-in for the LAN servers that answer the program's search; not the real server. It listens
' on UDP 9999 on 127.0.0.1 and answers every datagram with one reply per server named on the
' command line, sent to the sender's address on port 9998. Each argument is one server as
' hostname:address:uptime-at-start-in-seconds:ID:mode, e.g. box.lan:10.0.0.5/24:3600:7:SSL
' (mode SSL for https, anything else for http). The reply puts an empty field 0 in front and
' counts the uptime on from the stand-in's start.
Module ServerStandIn

    Sub Main(ByVal args() As String)
        Dim Started As DateTime = DateTime.UtcNow
        Dim UDPServer As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 9999))
        Dim Sender As New Net.IPEndPoint(Net.IPAddress.Any, 0)

        While True
            UDPServer.Receive(Sender)
            Dim Elapsed As Long = CLng(Math.Floor((DateTime.UtcNow - Started).TotalSeconds))
            For Each Server As String In args
                Dim Fields() As String = Server.Split(":"c)
                Fields(2) = (CLng(Fields(2)) + Elapsed).ToString()
                Dim Reply() As Byte = Text.Encoding.ASCII.GetBytes(":" & String.Join(":", Fields))
                UDPServer.Send(Reply, Reply.Length, New Net.IPEndPoint(Sender.Address, 9998))
            Next
        End While
    End Sub

End Module
