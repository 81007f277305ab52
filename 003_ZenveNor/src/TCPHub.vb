Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Friend Class TCPHub : Implements ICommunicationHub
    Private client As New TcpClient
    Private stream As NetworkStream
    Private reader As StreamReader
    Private _host As String
    Private _port As Integer

    Sub New(host As String, port As Integer)
        _host = host
        _port = port
    End Sub

    Public Sub Open() Implements ICommunicationHub.Open
        ' A closed TcpClient cannot reconnect, so each Open closes the one it replaces and builds
        ' a new one. Reads and writes throw IOException after 300 ms.
        client.Close()
        client = New TcpClient With {.ReceiveTimeout = 300, .SendTimeout = 300}
        Try
            client.Connect(_host, _port)
        Catch
            ' A client that failed to connect is closed before the error reaches the caller.
            client.Close()
            Throw
        End Try
        stream = client.GetStream
        reader = New StreamReader(stream)
    End Sub

    Public Sub Close() Implements ICommunicationHub.Close
        ' Needs Open first; reader is Nothing until then. Disposing it also closes the stream.
        reader.Dispose()
        client.Close()
    End Sub

    Public Sub Discard() Implements ICommunicationHub.Discard
    End Sub

    Public Sub Write(buffer() As Byte, offset As Integer, count As Integer) Implements ICommunicationHub.Write
        stream.Write(buffer, offset, count)
    End Sub

    Public Function ReadByte() As Integer Implements ICommunicationHub.ReadByte
        'The ReadByte method will wait for incoming data only if there will be no data coming at all during the ReadTimeout.
        Return stream.ReadByte
    End Function

    Public Function ReadLine() As String Implements ICommunicationHub.ReadLine
        ' The reader buffers ahead, so bytes it has taken are not seen by ReadByte, which reads
        ' the stream directly.
        Return reader.ReadLine
    End Function

    Public Function ReadTo(value As String) As String Implements ICommunicationHub.ReadTo
        Dim textBuilder As New StringBuilder
        Dim sliceOfStr = New Char(value.Length - 1) {}
        Dim sliceOfStrIndex As Integer = 0
        Dim charFromStream As Integer

        ' Whatever was appended before the loop ends is returned, even when value was never seen.
        While reader.EndOfStream = False
            charFromStream = reader.Read
            If charFromStream = -1 Then Exit While

            textBuilder.Append(ChrW(charFromStream))
            ' sliceOfStr holds the last value.Length characters read, oldest first.
            Array.Copy(sliceOfStr, 1, sliceOfStr, 0, value.Length - 1)
            sliceOfStr(value.Length - 1) = ChrW(charFromStream)

            sliceOfStrIndex += 1
            If sliceOfStrIndex >= value.Length Then
                If sliceOfStr = value Then
                    ' As on a serial port, the value is consumed and left out of the result.
                    textBuilder.Length -= value.Length
                    Exit While
                End If
            End If
        End While

        Return textBuilder.ToString
    End Function

    Public Function ReadToEnd() As String Implements ICommunicationHub.ReadToEnd
        Dim textBuilder As New StringBuilder
        ' Read one character at a time, so what came before the receive timeout is kept.
        Try
            Dim charFromStream As Integer = reader.Read
            While charFromStream <> -1
                textBuilder.Append(ChrW(charFromStream))
                charFromStream = reader.Read
            End While
        Catch ex As Exception
        End Try
        Return textBuilder.ToString
    End Function

    Public Property BaudRate As Integer Implements ICommunicationHub.BaudRate
        Get
            ' Always 9600, the same rate the serial hub starts with; assignments are ignored.
            Return 9600
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property IsOpen() As Boolean Implements ICommunicationHub.IsOpen
        Get
            ' Connected reflects the last socket operation, not the live link.
            Return client.Connected
        End Get
    End Property
End Class
