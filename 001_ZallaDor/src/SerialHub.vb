' Talks to gas sensors and depth meters on one serial port in three wire formats: binary Modbus
' frames for the depth meters, checksummed ASCII lines for one gas sensor family, and
' comma-separated text pushed by another sensor. ListSensors probes each address range, records
' responders in Slaves and sets HubType; the reading methods are then called per address. Requests
' and replies are wrapped in SyncLock Me so threads sharing the hub don't interleave, and each
' Modbus and ASCII exchange first discards pending input. Reading the Echo property itself writes
' to the port.
Imports System.Text

Public Class SerialHub
    Inherits IO.Ports.SerialPort

    ''' <summary>
    ''' Raised by Modbus_SendReceive when a device answers with an exception reply whose code byte
    ''' is 0x20; other exception codes give SerialHubTransmitException.
    ''' </summary>
    Public Class SerialHubNotInitializedException
        Inherits Exception
        Public Sub New(Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New()
            MyBase.New()
        End Sub
    End Class
    Public Class SerialHubTransmitException
        Inherits Exception
        Public Sub New(Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New()
            MyBase.New()
        End Sub
    End Class
    ''' <summary>
    ''' Raised when the checksum of a reply, binary or ASCII, doesn't match the bytes received.
    ''' </summary>
    Public Class ValidationException
        Inherits Exception
        Public Sub New(Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' Bit flags that HubType adds together, so a hub with both depth meters and ASCII gas sensors
    ''' reports 2 + 4 = 6.
    ''' </summary>
    Public Enum SerialHubType As Integer
        AnaloxGasSensor = 1
        KellerDepthmeter = 2
        SatSystemsGasSensor = 4
    End Enum
    ''' <summary>
    ''' Per-device type stored in Slaves; its numbers differ from SerialHubType's bit values, so one
    ''' can't be cast to the other.
    ''' </summary>
    Public Enum SlaveType
        Undefined = 0
        KellerDepthmeter = 1
        SatSystemsGasSensor = 2
    End Enum
    ''' <summary>
    ''' IsEmpty is True when a reply couldn't be parsed, with the other fields left at defaults; the
    ''' comma-separated sensor fills only Date, Value1 and Unit1.
    ''' </summary>
    Public Structure GasSensor_Data
        Public IsEmpty As Boolean
        Public [Date] As Date
        Public Value1 As Double
        Public Unit1 As String
        Public Value2 As Double
        Public Unit2 As String
        Public Alarms As UShort
        Public MutedAlarms As UShort
        Public Statuses As UShort
    End Structure
    ''' <summary>
    ''' A value type, so List.Contains and Remove in ListSensors match entries by Type and Address
    ''' together.
    ''' </summary>
    Public Structure Slave
        Public Type As SlaveType
        Public Address As UShort
    End Structure

    Public Overloads Sub Open(portName As String)
        ' Takes the same lock as the exchanges, so changing the port waits for any locked write or
        ' read in progress.
        SyncLock Me
            Me.PortName = portName
            MyBase.Open()
        End SyncLock
    End Sub
    Public Overloads Sub Close()
        SyncLock Me
            MyBase.Close()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Bitwise reflected CRC-16 with polynomial 0xA001: each byte is XORed into the low end and
    ''' shifted out a bit at a time, XORing the polynomial whenever a 1 drops off. Initial 0xFFFF
    ''' gives the Modbus checksum and 0 the ASCII protocol's; the result is high byte first.
    ''' </summary>
    Private Function Crc16(buffer() As Byte, offset As Integer, count As Integer, Optional initial As UShort = 0) As Byte()
        For i As Integer = 0 To count - 1
            initial = initial Xor buffer(offset + i)
            For j As Integer = 0 To 7
                Dim odd As Boolean = (initial Mod 2 = 1)
                initial \= 2
                If odd Then initial = initial Xor 40961
            Next
        Next
        Return {CByte(initial >> 8), CByte(initial And 255)}
    End Function
    Private Function Modbus_SendReceive(buffer() As Byte, count As Integer) As Byte()
        Dim echoOffset As Integer = 0
        ' Grows the frame by two bytes for the checksum, computed over the original bytes, so a
        ' two-byte request becomes four bytes.
        ReDim Preserve buffer(buffer.Length + 1)
        Crc16(buffer, 0, buffer.Length - 2, &HFFFF).CopyTo(buffer, buffer.Length - 2)
        ' Reading Echo sends a probe byte; when echo is on, the reply starts with a copy of the
        ' whole sent frame, checksum included, which is skipped.
        If Echo Then echoOffset = buffer.Length
        SyncLock Me
            ' Discards stale input so the first byte read below belongs to this reply.
            ReadExisting()
            Write(buffer, 0, buffer.Length)
        End SyncLock
        ' The reply is address, function, count payload bytes and the two checksum bytes, so an
        ' upper bound of count + echoOffset + 3 reads count + 4 bytes after the echo; count 6
        ' with no echo reads 10 bytes.
        ReDim buffer(count + echoOffset + 3)
        SyncLock Me
            For i As Integer = 0 To buffer.Length - 1
                ' Each ReadByte waits up to ReadTimeout (50 ms) and throws TimeoutException if
                ' nothing arrives, which is how a probe of an empty address fails.
                buffer(i) = ReadByte()
            Next
        End SyncLock
        ' The checksum covers the reply from its address byte through the payload, not the echo.
        Dim crc As Byte() = Crc16(buffer, echoOffset, buffer.Length - echoOffset - 2, &HFFFF)
        If crc(0) <> buffer(buffer.Length - 2) OrElse crc(1) <> buffer(buffer.Length - 1) Then Throw New ValidationException()
        ' A function byte with the high bit set marks an exception reply; the byte after it is the
        ' exception code.
        If buffer(echoOffset + 1) > &H7F Then
            If buffer(echoOffset + 2) = &H20 Then Throw New SerialHubNotInitializedException()
            Throw New SerialHubTransmitException()
        End If
        ' Skips the address and function bytes; count 6 returns the six payload bytes.
        Return buffer.Skip(echoOffset + 2).Take(count).ToArray()
    End Function
    Private Function SatSystems_SendReceive(msg As String) As String
        ' Each character must be below 256 or CByte throws OverflowException.
        Dim buffer(msg.Length - 1) As Byte
        For i As Integer = 0 To msg.Length - 1
            buffer(i) = CByte(AscW(msg(i)))
        Next
        SyncLock Me
            ReadExisting()
        End SyncLock
        Dim crc() As Byte = Crc16(buffer, 0, buffer.Length, 0)
        SyncLock Me
            ' The frame is the message, then the checksum as four hexadecimal digits, then CR.
            Write(msg & crc(0).ToString("X2") & crc(1).ToString("X2") & ChrW(13))
        End SyncLock
        Dim reply(0) As Byte
        Dim start As Date = Date.Now
        ' Collects bytes until a CR, which stays as the last byte, or until 150 ms pass; a silent
        ' device instead ends with a TimeoutException from ReadByte after 50 ms.
        While Date.Now.Subtract(start).TotalMilliseconds < 150
            reply(reply.Length - 1) = CByte(ReadByte())
            If reply(reply.Length - 1) <> 13 Then
                ReDim Preserve reply(reply.Length)
            Else
                Exit While
            End If
        End While
        ' The last five bytes are four hex checksum digits and the CR; the checksum is computed
        ' over everything before them and compared one digit pair at a time.
        crc = Crc16(reply, 0, reply.Length - 5, 0)
        Dim crcOffset As Integer = reply.Length - 5
        If crc(0).ToString("X2") <> ChrW(reply(crcOffset)) & ChrW(reply(crcOffset + 1)) Then Throw New ValidationException()
        If crc(1).ToString("X2") <> ChrW(reply(crcOffset + 2)) & ChrW(reply(crcOffset + 3)) Then Throw New ValidationException()
        ' Only replies starting with '!' carry data, decoded after the first seven bytes with the
        ' port's Encoding property; any other reply gives Nothing, which ListSensors reads as no
        ' device.
        If reply(0) = AscW("!"c) Then
            Return Encoding.GetString(reply.Skip(7).Take(crcOffset - 4).ToArray())
        Else
            Return Nothing
        End If
    End Function

    '
    ' Hub Type Method
    '

    Public ReadOnly Property HubType As SerialHubType
    Public ReadOnly Property Slaves As New List(Of Slave)
    Public Async Function ListSensors() As Task
        ' Uses whatever PortName was set before, and closes the port at the end even if it was
        ' already open on entry.
        If Not IsOpen Then Open()
        For modbusAddress As Integer = 1 To 99
            Dim _slave As New Slave With {
                .Type = SlaveType.KellerDepthmeter,
                .Address = modbusAddress
            }
            ' Any exception from the probe, whether timeout, checksum or exception reply, means no
            ' depth meter at that address and drops an entry left from an earlier scan.
            Try
                Dim serialNumber As Byte() = Me.Keller_InitializeSlave(modbusAddress)
                ' The bit is added only while clear, so repeated finds or rescans don't carry into
                ' other flags.
                If (CInt(HubType) And SerialHubType.KellerDepthmeter) = 0 Then _HubType += SerialHubType.KellerDepthmeter
                If Not _Slaves.Contains(_slave) Then _Slaves.Add(_slave)
            Catch ex As Exception
                If _Slaves.Contains(_slave) Then _Slaves.Remove(_slave)
            End Try
        Next
        ' Covers every two-digit hex address except 00 and FF.
        For serialAddress As Integer = 1 To 254
            Dim _slave As New Slave With {
                .Type = SlaveType.SatSystemsGasSensor,
                .Address = serialAddress
            }
            Try
                If SatSystems_GetModel(serialAddress) IsNot Nothing Then
                    If (CInt(HubType) And SerialHubType.SatSystemsGasSensor) = 0 Then _HubType += SerialHubType.SatSystemsGasSensor
                    If Not _Slaves.Contains(_slave) Then _Slaves.Add(_slave)
                Else
                    If _Slaves.Contains(_slave) Then _Slaves.Remove(_slave)
                End If
            Catch ex As Exception
                If _Slaves.Contains(_slave) Then _Slaves.Remove(_slave)
            End Try
        Next
        ' The comma-separated sensor is tried only when no addressed device answered; it is
        ' detected from text already waiting on the port, and HubType is then assigned rather than
        ' added to.
        If Slaves.Count = 0 Then
            If Analox_GetReadings().IsEmpty = False Then
                If (CInt(HubType) And SerialHubType.AnaloxGasSensor) = 0 Then _HubType = SerialHubType.AnaloxGasSensor
            End If
        End If
        If IsOpen Then Close()
    End Function

    '
    ' Hub Configuration Methods
    '

    ' Serial Hub echoes back all commands and characters sent to it, prepending
    ' them to the response. If the Echo property is enabled then relevant
    ' methods skip the response bytes that correspond to the echo.
    Public Property Echo As Boolean
        Get
            ' Writes "E" and is True only when the pending input is exactly "E"; that input is
            ' consumed.
            Write("E")
            Return ReadExisting() = "E"
        End Get
        Set(value As Boolean)
            ' Sends ATE1 or ATE0; nothing is read back.
            Write("ATE" + IIf(value, "1", "0"))
        End Set
    End Property
    ''' <summary>
    ''' Sets the port's own DtrEnable, RtsEnable and timeouts; 50 ms timeouts end a probe of an
    ''' address with no device.
    ''' </summary>
    Public Sub New()
        DtrEnable = True
        RtsEnable = True
        ReadTimeout = 50
        WriteTimeout = 50
    End Sub

    '
    ' Analox Gas Sensor Methods
    '
    Public Function Analox_GetReadings() As GasSensor_Data
        Dim Parts As String()
        SyncLock Me
            ' Takes whatever text is already buffered, without sending a request.
            Parts = Me.ReadExisting().Split(",")
        End SyncLock
        Dim Result As New GasSensor_Data With {.IsEmpty = True}
        If Parts Is Nothing Then Return Result
        ' Valid text ends in a field containing SDA and has OK or Fault as its third field;
        ' anything else yields IsEmpty = True.
        If Not Parts(Parts.Length - 1).Contains("SDA") Then Return Result
        If Not (Parts(2) = "OK" Or Parts(2) = "Fault") Then Return Result
        Result.IsEmpty = False
        ' Field 0 splits on '-' into year, month and day, field 1 on ':' into hour, minute and
        ' second; the six strings convert to integers for the Date constructor.
        Dim DateTimeString = Parts(0).Split("-").Concat(Parts(1).Split(":")).ToArray()
        Result.Date = New Date(DateTimeString(0), DateTimeString(1), DateTimeString(2),
                               DateTimeString(3), DateTimeString(4), DateTimeString(5))
        ' The sensor sends a point as decimal separator, whatever the host culture.
        Result.Value1 = Double.Parse(Parts(4), Globalization.CultureInfo.InvariantCulture)
        Result.Unit1 = Parts(3)
        Return Result
    End Function

    '
    ' Keller Depthmeter Methods
    '

    Public Function Keller_InitializeSlave(addr As UInt16) As Byte()
        ' Function code 0x30, six payload bytes back; ListSensors uses only whether it succeeds.
        Return Modbus_SendReceive({addr, &H30}, 6)
    End Function
    Public Function Keller_GetReading(addr As UInt16, chan As UInt16) As Single
        ' The last of the five payload bytes is a status byte and the first four a float sent most
        ' significant byte first; reversing puts the status at index 0 and the float in
        ' little-endian order at 1 to 4 for BitConverter on a little-endian host.
        Dim data As IEnumerable(Of Byte) = Modbus_SendReceive({addr, &H49S, chan}, 5).Reverse
        Dim status As New BitArray({data(0)})
        ' Status bit chan (bit 0 lowest) or bit 7 set gives NaN; chan above 7 makes BitArray
        ' throw.
        If status(chan) OrElse status(7) Then Return Single.NaN
        Return Math.Round(BitConverter.ToSingle(data.ToArray(), 1), 7)
    End Function

    '
    ' SatSystems Gas Sensor Methods
    '

    Public Function SatSystems_GetModel(addr As UInt16) As String
        ' The address is sent as two hexadecimal digits, so 5 becomes "*05;MD;".
        Return SatSystems_SendReceive("*" & addr.ToString("X2") & ";MD;")
    End Function
    Public Function SatSystems_GetReadings(addr As UInt16) As GasSensor_Data
        Dim Parts
        ' Monitor locks are reentrant, so the lock inside SatSystems_SendReceive doesn't block
        ' against this one.
        SyncLock Me
            ' A reply without data gives Nothing, read as no fields.
            Parts = If(SatSystems_SendReceive("*" & addr.ToString("X2") & ";RD;"), "").Split(";")
        End SyncLock
        Dim Result As New GasSensor_Data With {
            .IsEmpty = Not (Parts.Length > 1)
        }
        If Result.IsEmpty Then Return Result
        ' For a reply "x;1.5 %;20.9 %;3 A;0 S" this gives Value1 1.5 "%", Value2 20.9 "%", Alarms
        ' 3 and Statuses 0; the numeric strings convert implicitly to UShort.
        Dim Value1Parts = Parts(1).Split(" ")
        Dim Value2Parts = Parts(2).Split(" ")
        Result.Date = Date.Now
        Result.Value1 = Double.Parse(Value1Parts(0), Globalization.CultureInfo.InvariantCulture)
        Result.Unit1 = Value1Parts(1)
        Result.Value2 = Double.Parse(Value2Parts(0), Globalization.CultureInfo.InvariantCulture)
        Result.Unit2 = Value2Parts(1)
        ' A muted-alarm field ("M"), when present, sits between the alarms and the statuses.
        Result.Alarms = If(Parts(Parts.Length - 2).Contains("M"), Parts(Parts.Length - 3).Split(" ")(0), Parts(Parts.Length - 2).Split(" ")(0))
        ' Without the M field MutedAlarms is 0.
        Result.MutedAlarms = If(Parts(Parts.Length - 2).Contains("M"), Parts(Parts.Length - 2).Split(" ")(0), Nothing)
        Result.Statuses = Parts(Parts.Length - 1).Split(" ")(0)
        Return Result
    End Function

End Class
