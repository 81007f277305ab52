Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Xunit
Imports ZenveNor

Public Class TCPHubTests
    <Fact>
    Public Sub ReadsOverLoopback()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Dim hub As New TCPHub("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
            hub.Open()
            Using peer As TcpClient = listener.AcceptTcpClient()
                Dim data As Byte() = Encoding.ASCII.GetBytes("junk$GPGLL,4916.45*31" & vbCrLf & "abcOKdef")
                peer.GetStream().Write(data, 0, data.Length)
                ' As on a serial port, the delimiter is consumed and left out of the result.
                Assert.Equal("junk", hub.ReadTo("$"))
                Assert.Equal("GPGLL,4916.45*31", hub.ReadLine())
                Assert.Equal("abc", hub.ReadTo("OK"))
                ' The peer keeps the connection open, so the read ends at the receive timeout.
                Assert.Equal("def", hub.ReadToEnd())
            End Using
            hub.Close()
        Finally
            listener.Stop()
        End Try
    End Sub
End Class
