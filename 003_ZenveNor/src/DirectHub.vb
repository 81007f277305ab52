' Adapts a SerialPort to ICommunicationHub by passing each call straight to the port. The
' constructor fixes the settings: 9600 baud, 50 ms timeouts, and DTR and RTS raised. Close
' disposes the port as well as closing it.
Imports System.IO.Ports

Friend Class DirectHub : Implements ICommunicationHub
    Private device As New SerialPort

    Sub New(portname As String)
        device.PortName = portname
        device.BaudRate = 9600
        ' With these timeouts, a read or write that cannot finish within 50 ms throws
        ' TimeoutException instead of blocking.
        device.ReadTimeout = 50
        device.WriteTimeout = 50
        device.DtrEnable = True
        device.RtsEnable = True
    End Sub

    Public Sub Open() Implements ICommunicationHub.Open
        device.Open()
    End Sub

    Public Sub Close() Implements ICommunicationHub.Close
        device.Close()
        device.Dispose()
    End Sub

    Public Sub Discard() Implements ICommunicationHub.Discard
        ' Empties both driver buffers, so the next read sees only bytes that arrive after this
        ' call.
        device.DiscardInBuffer()
        device.DiscardOutBuffer()
    End Sub

    Public Sub Write(buffer() As Byte, offset As Integer, count As Integer) Implements ICommunicationHub.Write
        device.Write(buffer, offset, count)
    End Sub

    Public Function ReadByte() As Integer Implements ICommunicationHub.ReadByte
        Return device.ReadByte
    End Function

    Public Function ReadLine() As String Implements ICommunicationHub.ReadLine
        ' Waits for the port's NewLine sequence. Under the 50 ms timeout, a line that takes longer
        ' to arrive throws TimeoutException.
        Return device.ReadLine
    End Function

    Public Function ReadTo(value As String) As String Implements ICommunicationHub.ReadTo
        Return device.ReadTo(value)
    End Function

    Public Function ReadToEnd() As String Implements ICommunicationHub.ReadToEnd
        Return device.ReadExisting
    End Function

    Public Property BaudRate As Integer Implements ICommunicationHub.BaudRate
        Get
            Return device.BaudRate
        End Get
        Set(value As Integer)
            device.BaudRate = value
        End Set
    End Property

    Public ReadOnly Property IsOpen() As Boolean Implements ICommunicationHub.IsOpen
        Get
            Return device.IsOpen
        End Get
    End Property
End Class
