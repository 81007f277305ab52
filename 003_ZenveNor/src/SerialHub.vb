' Runs every instrument on one serial port: devices polled by address with CRC-checked binary
' frames (Modbus_SendReceive) or checksummed text commands (SatSystems_SendReceive), and devices
' recognised from what the port delivers (Analox_GetReadings, Nmea_GetReadings,
' Cygnus_GetReadings). ListAllSlaves builds sensor entries by probing addresses, while
' CaptureSlaves binds existing sensor objects, sets their Master to this hub and records in
' HubTypes which device kinds answered. The addressed probes run first, and the unaddressed probes
' run only when none of them answered. Each exchange holds SyncLock on the hub itself so a request
' and its reply stay together across threads, and the 50 ms timeouts from the constructor bound
' how long a silent device holds the port.
Imports System.Collections.ObjectModel
Imports System.IO.Ports
Imports System.Text
Imports System.Threading

Public Class SerialHub
    Inherits SerialPort

    ''' <summary>
    ''' Returns the first DescriptionAttribute text of an enum member, falling back to its name; a
    ''' value with no member of its own, such as CType(7, CygnusRange), gives ToString "7", GetField
    ''' returns Nothing, and the resulting exception turns into "".
    ''' </summary>
    Public Shared Function GetEnumDesc(ByVal val As [Enum]) As String
        Try
            Dim fi = val.GetType().GetField(val.ToString)
            Dim attributes() As System.ComponentModel.DescriptionAttribute
            attributes = CType(fi.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False), System.ComponentModel.DescriptionAttribute())
            If attributes.Length > 0 Then Return attributes(0).Description
            Return val.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

#Region "Variables"
    ''' <summary>
    ''' The getter writes "E" and at once returns whether the buffered input is exactly "E", without
    ''' waiting for a reply; the setter sends "ATE1" or "ATE0". Inside Cygnus_SetConfiguration the
    ''' parameter of the same name hides this property.
    ''' </summary>
    Public Property Echo As Boolean
        Get
            Me.Write("E")
            Return Me.ReadExisting = "E"
        End Get
        Set(value As Boolean)
            Me.Write("ATE" + IIf(value = True, "1", "0"))
        End Set
    End Property

    ''' <summary>
    ''' Device kinds found on this port; entries are only ever added, and CaptureSlaves closes the
    ''' port when the list is still empty after a capture. The list itself is returned, so callers
    ''' can change it.
    ''' </summary>
    Private _HubTypes As New List(Of SerialHubType)
    Public ReadOnly Property HubTypes As List(Of SerialHubType)
        Get
            Return _HubTypes
        End Get
    End Property


    ''' <summary>
    ''' Sensors bound to this hub; outside code sees only a read-only view, so changes go through
    ''' CaptureSlaves.
    ''' </summary>
    Private _capturedslaves As New List(Of ISensorBase)
    Public ReadOnly Property CapturedSlaves As ReadOnlyCollection(Of ISensorBase)
        Get
            Return _capturedslaves.AsReadOnly
        End Get
    End Property
#End Region

#Region "Public Functions"
    Public Enum SerialHubType
        KellerDepthmeter
        SatSystemsGasAnalyzer
        AnaloxGasAnalyzer
        NmeaPositioningDevice
        CygnusThicknessGauge
    End Enum

    ''' <summary>
    ''' DTR and RTS are held high while the port is open; the 50 ms timeouts make ReadByte, ReadLine
    ''' and ReadTo throw TimeoutException quickly, which the probes rely on to treat a silent device
    ''' as absent.
    ''' </summary>
    Public Sub New(name As String, baudrate As Integer, parity As System.IO.Ports.Parity, databits As Integer, stopbits As StopBits)
        MyBase.New(name, baudrate, parity, databits, stopbits)
        Me.DtrEnable = True
        Me.RtsEnable = True

        Me.ReadTimeout = 50
        Me.WriteTimeout = 50
    End Sub

    ''' <summary>
    ''' Shadows SerialPort.Open by signature and takes the same lock as the transactions, so the
    ''' port isn't opened or closed in the middle of an exchange; a call through a SerialPort-typed
    ''' reference reaches the base method without the lock.
    ''' </summary>
    Public Overloads Sub Open()
        SyncLock Me
            MyBase.Open()
        End SyncLock
    End Sub

    Public Overloads Sub Close()
        SyncLock Me
            MyBase.Close()
        End SyncLock
    End Sub

#End Region

#Region "Internal Functions"

    ''' <summary>
    ''' Bitwise CRC-16: each byte is XORed into the low end, then eight times the value shifts right
    ''' and XORs &amp;HA001 when the dropped bit was 1. initial defaults to Nothing, i.e. 0; Modbus
    ''' and thickness-gauge frames pass &amp;HFFFF. The result is {high, low}: one byte &amp;H01
    ''' from 0 steps through A001, F001, D801, CC01, C601, C301, C181, C0C1 and returns {&amp;HC0,
    ''' &amp;HC1}.
    ''' </summary>
    Private Function Crc16(ByVal buffer() As Byte, ByVal offset As Integer, ByVal byteCount As Integer, Optional ByVal initial As UInt16 = Nothing) As Byte()
        Dim dirty As Boolean
        Dim crc_result = initial
        For bcount As Integer = 0 To byteCount - 1
            crc_result = CUShort(crc_result Xor buffer(offset + bcount))
            For jcount As Integer = 0 To 7
                ' The low bit is tested before the shift because it is the bit shifted out; the
                ' XOR applies only after a 1 leaves.
                If (crc_result Mod 2) = 1 Then dirty = True Else dirty = False
                crc_result = CUShort(crc_result \ 2)
                If dirty = True Then crc_result = CUShort(crc_result Xor &HA001)
            Next
        Next
        Return New Byte() {CByte(crc_result >> 8), CByte(crc_result And &HFF)}
    End Function

    ''' <summary>
    ''' Sends sndBuffer with its CRC appended and returns the reply payload without its first two
    ''' bytes and its two CRC bytes. The reply must be exactly expectedReceiveBytes + 4 long:
    ''' Keller_InitializeSlave passes 6, so 10 bytes are read and bytes 2 to 7 are returned.
    ''' </summary>
    Private Function Modbus_SendReceive(ByVal sndBuffer() As Byte, ByVal expectedReceiveBytes As Integer) As Byte()
        Dim receiveLength As Integer = 0
        Dim receiveBuffer() As Byte
        Dim startIndex As Integer = 0
        Dim receivedCount As Integer = 0
        Dim crbuffer(sndBuffer.Length + 2 - 1) As Byte
        ' CRC over the request with initial &HFFFF; the high byte is placed before the low byte,
        ' in the order Crc16 returns them.
        Dim crc As Byte() = Crc16(sndBuffer, 0, sndBuffer.Length, &HFFFF)
        For c As Integer = 0 To sndBuffer.Length - 1
            crbuffer(c) = sndBuffer(c)
        Next
        crbuffer(crbuffer.Length - 2) = crc(0)
        crbuffer(crbuffer.Length - 1) = crc(1)
        receiveLength = expectedReceiveBytes + 4
        receiveBuffer = New Byte(receiveLength - 1) {}
        SyncLock Me
            ' Discards any waiting input so leftover bytes from a stream or from an earlier
            ' timed-out exchange aren't taken as the start of this reply.
            ReadExisting()
            Write(crbuffer, 0, crbuffer.Length)
            Thread.Sleep(1)
            receivedCount = 0
            ' A ReadByte timeout ends the loop silently; unfilled bytes stay 0 and the CRC check
            ' below then throws, so a silent address surfaces as a plain Exception.
            Try
                While receivedCount < receiveLength
                    receiveBuffer(receivedCount) = CByte(ReadByte())
                    receivedCount += 1
                End While
            Catch ex As Exception
            End Try

        End SyncLock

        ' The reply CRC is checked over everything but its last two bytes; startIndex is always 0
        ' here.
        crc = Crc16(receiveBuffer, startIndex, receiveLength - 2 - startIndex, &HFFFF)
        If crc(0) <> receiveBuffer(receiveLength - 2) OrElse crc(1) <> receiveBuffer(receiveLength - 1) Then Throw New Exception

        ' A function byte above &H7F marks an error reply; codes 1, 2, 3 and &H20 map to the
        ' Keller exceptions, and any other code falls through and is returned like a normal
        ' payload.
        If receiveBuffer(startIndex + 1) > &H7F Then
            Select Case receiveBuffer(startIndex + 2)
                Case 1
                    Throw New KellerFunctionException
                Case 2
                    Throw New KellerOperationException
                Case 3
                    Throw New KellerLengthException
                Case &H20
                    Throw New KellerInitializationException
            End Select

        End If

        ' Copies bytes 2 through receiveLength - 3, which is exactly expectedReceiveBytes bytes.
        Dim returnBuffer(expectedReceiveBytes - 1) As Byte
        For cont = startIndex + 2 To receiveLength - 3
            returnBuffer(cont - startIndex - 2) = receiveBuffer(cont)
        Next

        Return returnBuffer
    End Function

    ''' <summary>
    ''' Rebinds the given sensors: each is first dropped from the captured list and re-added only if
    ''' its device answers, so a sensor that no longer responds loses its place. Opens the port if
    ''' needed, and probe exceptions are swallowed per sensor.
    ''' </summary>
    Friend Sub CaptureSlaves(sensors As List(Of ISensorBase))
        If sensors Is Nothing OrElse sensors.Count = 0 Then Exit Sub

        If IsOpen = False Then Open()
        For Each sensor In sensors
            If _capturedslaves.Contains(sensor) Then _capturedslaves.Remove(sensor)

            Select Case sensor.Type
                Case SensorTypes.Keller
                    Try
                        ' Keller_InitializeSlave throws on any failure, so reaching the next line
                        ' means the address answered.
                        Keller_InitializeSlave(CUShort(sensor.Address))
                        If HubTypes.Contains(SerialHubType.KellerDepthmeter) = False Then HubTypes.Add(SerialHubType.KellerDepthmeter)
                        _capturedslaves.Add(sensor)
                        sensor.Master = Me
                    Catch ex As Exception
                    End Try

                Case SensorTypes.SatSystems
                    Try
                        ' SatSystems_GetModel either returns text or throws; a throw skips this
                        ' sensor.
                        If SatSystems_GetModel(CUShort(sensor.Address)) IsNot Nothing Then
                            If HubTypes.Contains(SerialHubType.SatSystemsGasAnalyzer) = False Then HubTypes.Add(SerialHubType.SatSystemsGasAnalyzer)
                            _capturedslaves.Add(sensor)
                            sensor.Master = Me
                        End If
                    Catch ex As Exception
                    End Try

            End Select
        Next

        ' The unaddressed probes run only when the captured list is empty after the loop, counting
        ' sensors kept from earlier calls. Each probe reads from the live stream, so each can take
        ' up to the read timeout.
        If _capturedslaves.Count = 0 Then
            Dim analoxData As Object = Analox_GetReadings()
            ' Analox_GetReadings always returns a GasAnalyzer_Data, so the check rests on IsEmpty;
            ' the hub type is recorded even when no sensor has the reported address.
            If TypeOf (analoxData) Is GasAnalyzer_Data And Not analoxData.IsEmpty Then
                ' Each pass removes only its matching sensor from the captured list before
                ' adding it, so no sensor is listed twice and a sensor captured by an earlier
                ' pass in this block stays captured.
                For Each sensor In sensors
                    If sensor.Address = analoxData.Address Then
                        If _capturedslaves.Contains(sensor) Then _capturedslaves.Remove(sensor)
                        _capturedslaves.Add(sensor)
                        sensor.Master = Me
                        Exit For
                    End If
                Next
                If HubTypes.Contains(SerialHubType.AnaloxGasAnalyzer) = False Then HubTypes.Add(SerialHubType.AnaloxGasAnalyzer)
            End If

            ' Nothing means no sentence arrived or it was shorter than six characters.
            Dim nmeaData As Object = Nmea_GetReadings()
            If nmeaData IsNot Nothing Then
                For Each sensor In sensors
                    ' -1 is the address ListAllSlaves gives NMEA devices. Analox analyzers and
                    ' thickness gauges are kept at -1 too, so the type is matched as well.
                    If sensor.Type = SensorTypes.NmeaPos AndAlso sensor.Address = -1 Then
                        If _capturedslaves.Contains(sensor) Then _capturedslaves.Remove(sensor)
                        _capturedslaves.Add(sensor)
                        sensor.Master = Me
                        Exit For
                    End If
                Next
                If HubTypes.Contains(SerialHubType.NmeaPositioningDevice) = False Then HubTypes.Add(SerialHubType.NmeaPositioningDevice)
            End If

            Dim cygnusData As Object = Cygnus_GetReadings()
            ' Cygnus_GetReadings always returns a structure, so IsEmpty signals no gauge.
            If Not cygnusData.IsEmpty Then
                For Each sensor In sensors
                    ' Matches either the reported Address or -1; only the first matching sensor is
                    ' taken.
                    If sensor.Type = SensorTypes.Cygnus AndAlso (sensor.Address = cygnusData.Address OrElse sensor.Address = -1) Then
                        If _capturedslaves.Contains(sensor) Then _capturedslaves.Remove(sensor)
                        _capturedslaves.Add(sensor)
                        sensor.Master = Me
                        Exit For
                    End If
                Next
                If HubTypes.Contains(SerialHubType.CygnusThicknessGauge) = False Then HubTypes.Add(SerialHubType.CygnusThicknessGauge)
            End If
        End If


        ' Closes only when no device kind has ever been recorded on this hub, so a port with
        ' earlier captures stays open even if every sensor failed this time.
        If HubTypes.Count = 0 And IsOpen = True Then Close()
    End Sub

    ''' <summary>
    ''' Appends a SlaveSensor for each responding device to slaves, so the list must already exist.
    ''' With type Nothing every kind is scanned; otherwise only the listed addressed kinds are,
    ''' while the unaddressed probes run whenever the addressed scans found nothing. With KeepOpen
    ''' False the port is closed afterwards.
    ''' </summary>
    Friend Sub ListAllSlaves(ByRef slaves As List(Of SensorModule.SlaveSensor), KeepOpen As Boolean, Optional ByVal type As SensorTypes() = Nothing, Optional ByRef ScanningData As ScanningData = Nothing)
        If IsOpen = False Then Open()


        Dim validSlavesNumber As UShort = 0
        ' Addresses 1 to 99 are probed one by one; with 50 ms timeouts a scan in which no address
        ' answers takes several seconds.
        If type Is Nothing OrElse type.Contains(SensorTypes.Keller) Then
            For i = 1 To 99
                Dim sensor As New SensorModule.SlaveSensor
                sensor.Type = SensorTypes.Keller
                sensor.Address = i
                Try
                    Keller_InitializeSlave(i)
                    slaves.Add(sensor)
                    validSlavesNumber += 1
                Catch ex As Exception
                End Try

                ' Progress advances once per probed address, whether or not it answered: 99 steps
                ' here and 254 in the next scan.
                If ScanningData IsNot Nothing Then ScanningData.ScanProgress_Local += ScanningData.StepSize
            Next
        End If

        If type Is Nothing OrElse type.Contains(SensorTypes.SatSystems) Then
            For i = 1 To 254
                Dim sensor As New SensorModule.SlaveSensor
                sensor.Type = SensorTypes.SatSystems
                sensor.Address = i
                Try
                    If SatSystems_GetModel(i) IsNot Nothing Then
                        slaves.Add(sensor)
                        validSlavesNumber += 1
                    End If
                Catch ex As Exception
                End Try

                If ScanningData IsNot Nothing Then ScanningData.ScanProgress_Local += ScanningData.StepSize
            Next
        End If

        ' Runs only when neither addressed scan found a device in this call.
        If validSlavesNumber = 0 Then
            Dim analoxData As Object = Analox_GetReadings()
            If Not analoxData.IsEmpty Then
                Dim sensor As New SensorModule.SlaveSensor
                sensor.Type = SensorTypes.Analox
                sensor.Address = analoxData.Address
                slaves.Add(sensor)
            End If

            Dim nmeaData As Object = Nmea_GetReadings()
            If nmeaData IsNot Nothing Then
                Dim sensor As New SensorModule.SlaveSensor
                sensor.Type = SensorTypes.NmeaPos
                sensor.Address = -1
                slaves.Add(sensor)
            End If

            Dim cygnusData As Object = Cygnus_GetReadings()
            If Not cygnusData.IsEmpty Then
                Dim sensor As New SensorModule.SlaveSensor
                sensor.Type = SensorTypes.Cygnus
                ' The gauge's serial number is stored as the address; CaptureSlaves also accepts
                ' -1 for a Cygnus sensor.
                sensor.Address = cygnusData.Serial
                slaves.Add(sensor)
            End If

        End If

        ' With KeepOpen True the port stays open even if nothing answered.
        If KeepOpen = False And IsOpen = True Then Close()
    End Sub

#Region "Keller Depthmeter wh6"

    ''' <summary>
    ''' Thrown by Modbus_SendReceive for error code 1 in an error reply.
    ''' </summary>
    Friend Class KellerFunctionException
        Inherits Exception
        Friend Sub New(ByVal [Message] As String)
            MyBase.New(Message)
        End Sub
        Friend Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Thrown by Modbus_SendReceive for error code 2 in an error reply.
    ''' </summary>
    Friend Class KellerOperationException
        Inherits Exception
        Friend Sub New(ByVal [Message] As String)
            MyBase.New(Message)
        End Sub
        Friend Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Thrown by Modbus_SendReceive for error code 3 in an error reply.
    ''' </summary>
    Friend Class KellerLengthException
        Inherits Exception
        Friend Sub New(ByVal [Message] As String)
            MyBase.New(Message)
        End Sub
        Friend Sub New()

        End Sub

    End Class

    ''' <summary>
    ''' Thrown by Modbus_SendReceive for error code &amp;H20; Keller_GetReading answers it with one
    ''' re-initialize and retry.
    ''' </summary>
    Friend Class KellerInitializationException
        Inherits Exception
        Friend Sub New(ByVal [Message] As String)
            MyBase.New(Message)
        End Sub
        Friend Sub New()

        End Sub
    End Class

    Friend Class SerialHubTransmitException
        Inherits Exception
        Friend Sub New(ByVal [Message] As String)
            MyBase.New(Message)
        End Sub
        Friend Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Thrown by SatSystems_SendReceive when the reply checksum doesn't match.
    ''' </summary>
    Friend Class ValidationException
        Inherits Exception
        Friend Sub New(ByVal [Message] As String)
            MyBase.New(Message)
        End Sub
        Friend Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Sends {addr, 48} and discards the 6-byte payload; its use is to throw when the address
    ''' doesn't answer properly, which the scans and captures treat as the presence test. addr must
    ''' fit in a byte.
    ''' </summary>
    Friend Sub Keller_InitializeSlave(ByVal addr As UShort)
        Dim request() As Byte = {addr, 48}
        Modbus_SendReceive(request, 6)
    End Sub

    ''' <summary>
    ''' Requests channel chan with function byte 73 and expects a 5-byte payload of four value bytes
    ''' and a status byte. Returns NaN when the device doesn't answer or flags the reading.
    ''' </summary>
    Friend Function Keller_GetReading(ByVal addr As UShort, ByVal chan As UShort) As Double
        Dim reply() As Byte = Nothing
        Try
            reply = Modbus_SendReceive({addr, 73, chan}, 5)
        Catch ex As Exception
            ' Only an initialization error gets one re-initialize and retry; any other failure
            ' leaves reply Nothing and yields NaN.
            If TypeOf ex Is KellerInitializationException Then
                Keller_InitializeSlave(addr)
                ' The retry has no catch, so a second failure propagates to the caller.
                reply = Modbus_SendReceive({addr, 73, chan}, 5)
            End If
        End Try
        If reply Is Nothing Then Return Double.NaN

        ' Reversing puts the trailing status byte at reply(0) and leaves the four float bytes in
        ' reply(1..4) in the order BitConverter.ToSingle reads them.
        Array.Reverse(reply)
        ' A BitArray over one byte holds bits 0 to 7, low bit first; NaN is returned when bit chan
        ' or bit 7 is set, and a chan above 7 makes the index throw. Example: status &H82 with
        ' chan 1 gives NaN on both counts.
        Dim bits = New Collections.BitArray(New Byte() {reply(0)})
        If bits(chan) = True OrElse bits(7) = True Then Return Double.NaN

        ' The single-precision value is widened to Double and rounded to 7 decimal places.
        Return Math.Round(BitConverter.ToSingle(reply, 1), 7)
    End Function

#End Region

#Region "Analox Probe Z-2950"

    ''' <summary>
    ''' One gas-analyzer reading with up to four value/unit pairs, filled by both gas-analyzer
    ''' readers; IsEmpty True means the other fields carry no data.
    ''' </summary>
    Friend Structure GasAnalyzer_Data

        Friend [Date] As Date
        Friend Value1 As Double
        Friend Unit1 As String
        Friend Value2 As Double
        Friend Unit2 As String
        Friend Value3 As Double
        Friend Unit3 As String
        Friend Value4 As Double
        Friend Unit4 As String
        Friend Alarms As UShort
        Friend MutedAlarms As UShort
        Friend Statuses As UShort
        Public IsEmpty As Boolean
        Public Address As Integer
        Public Status As String
    End Structure

    ''' <summary>
    ''' Reads one line and parses its comma-separated fields: the date as year-month-day, the time
    ''' as hours:minutes:seconds, a status, a unit, values from field 4 on, and a last field holding
    ''' "SDA" followed by the address. Any read failure, including a timeout, gives an empty result.
    ''' </summary>
    Friend Function Analox_GetReadings() As GasAnalyzer_Data
        Dim allstrings() As String = {}
        SyncLock Me
            Try
                allstrings = Me.ReadLine.Split(",")
            Catch ex As Exception

            End Try
        End SyncLock


        Dim returndata As New GasAnalyzer_Data
        returndata.IsEmpty = True

        ' Rejects short lines, lines without the marker and statuses other than "OK" or "Fault";
        ' past these checks, parsing errors aren't caught and propagate.
        If allstrings.Length < 5 Then Return returndata
        If Not allstrings(allstrings.Length - 1).Contains("SDA") Then Return returndata
        If allstrings(2) <> "OK" And allstrings(2) <> "Fault" Then Return returndata

        Dim dateString = allstrings(0).Split("-")
        Dim timeString = allstrings(1).Split(":")

        ' Holds field 4 onward, the last marker field included, in eight slots, so a line of more
        ' than twelve fields throws. Fields 4 to 7 must parse as numbers, so a usable line has at
        ' least nine fields.
        Dim valueStrings(7) As Object
        For c = 0 To allstrings.Length - 4 - 1
            valueStrings(c) = allstrings(c + 4)
        Next

        returndata.IsEmpty = False
        returndata.Status = allstrings(2)

        ' Drops the three marker characters: a last field "SDA12" gives address 12.
        returndata.Address = Integer.Parse(allstrings(allstrings.Length - 1).Remove(0, 3))
        returndata.Date = New Date(dateString(0), dateString(1), dateString(2), timeString(0), timeString(1), timeString(2))

        ' AllowDecimalPoint alone admits no sign, spaces or group separators, so "-0.5" throws.
        ' All four values share the unit in field 3.
        returndata.Value1 = Double.Parse(CStr(valueStrings(0)), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit1 = allstrings(3)
        returndata.Value2 = Double.Parse(CStr(valueStrings(1)), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit2 = allstrings(3)
        returndata.Value3 = Double.Parse(CStr(valueStrings(2)), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit3 = allstrings(3)
        returndata.Value4 = Double.Parse(CStr(valueStrings(3)), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit4 = allstrings(3)

        Return returndata
    End Function

#End Region

#Region "Sat SystemsGMP343"

    ''' <summary>
    ''' Sends msg as ASCII followed by its CRC (initial 0) as four uppercase hex digits and a
    ''' carriage return, then reads byte by byte until a carriage return. The reply's last five
    ''' bytes are its own hex CRC and CR, checked against the CRC of everything before them. A read
    ''' timeout isn't caught here and reaches the caller.
    ''' </summary>
    Private Function SatSystems_SendReceive(ByVal msg As String) As String
        Dim msgbytes(msg.Length - 1) As Byte
        For i = 0 To msg.Length - 1
            msgbytes(i) = Asc(msg(i))
        Next
        Dim checksum As Byte() = Crc16(msgbytes, 0, msgbytes.Length)
        Dim sndmsg As String = msg + checksum(0).ToString("X2") + checksum(1).ToString("X2") + vbCr
        Dim recbytes() As Byte = {}
        SyncLock Me
            Write(sndmsg)
            Do
                ' ReDim Preserve adds one element on each pass, so the buffer always ends at the
                ' last byte read.
                ReDim Preserve recbytes(recbytes.Length)
                recbytes(recbytes.Length - 1) = CByte(ReadByte())
            Loop Until recbytes(recbytes.Length - 1) = 13
        End SyncLock
        Dim crc = Crc16(recbytes, 0, recbytes.Length - 5)
        Dim msgEndindex = recbytes.Length - 5

        If crc(0).ToString("X2") <> Chr(recbytes(msgEndindex)) & Chr(recbytes(msgEndindex + 1)) OrElse crc(1).ToString("X2") <> Chr(recbytes(msgEndindex + 2)) & Chr(recbytes(msgEndindex + 3)) Then Throw New ValidationException

        ' Only a reply starting with '!' (&H21) returns text; any other reply with a valid
        ' checksum returns Nothing.
        If recbytes(0) = &H21 Then
            ' Takes msgEndindex - 4 bytes starting at byte 7: a 30-byte reply has msgEndindex 25
            ' and yields bytes 7 to 27.
            Return Me.Encoding.GetString(recbytes, 7, msgEndindex - 4)
        End If
        Return Nothing
    End Function

    Friend Function SatSystems_GetLabel(ByVal addr As UShort) As String
        ' Sends "*", the address as two hex digits and ";PL;", so address 10 becomes "*0A;PL;".
        ' The first ';'-separated field is the label, and "none" becomes "".
        Dim label = SatSystems_SendReceive("*" & addr.ToString("X2") & ";PL;").Split(";")(0)
        If label = "none" Then label = ""
        Return label
    End Function
    Friend Function SatSystems_GetModel(ByVal addr As UShort) As String
        ' A reply without the '!' marker makes Split run on Nothing and throw, so callers get text
        ' or an exception; the scans treat an exception as no device.
        Return SatSystems_SendReceive("*" & addr.ToString("X2") & ";MD;").Split(";")(0)
    End Function
    Friend Function SatSystems_GetReadings(ByVal addr As UShort) As GasAnalyzer_Data
        Dim allstring As Object
        ' The lock is taken again inside SatSystems_SendReceive, which works because Monitor locks
        ' are re-entrant for the same thread.
        SyncLock Me
            allstring = SatSystems_SendReceive("*" & addr.ToString("X2") & ";RD;")
        End SyncLock
        ' A reply without the success marker gives no readings.
        If allstring Is Nothing Then Return New GasAnalyzer_Data With {.IsEmpty = True}

        ' Normalizes unit spellings so each value field reads "number unit": "20.9 %o2" becomes
        ' "20.9 % O2", and "0.9 bar" becomes "0.9 bar O2". Then splits on ';'.
        allstring = allstring.Replace(" bar", " bar O2").Replace(" %co2", " % CO2").Replace(" %o2", " % O2").Replace(" %rh", " % RH").Split(";")

        Dim returndata As New GasAnalyzer_Data
        returndata.IsEmpty = True

        ' Each field up to the fourth from last is split at its first space into number and unit,
        ' in eight slots, so a reply of more than eleven fields throws. The first four fields must
        ' be "number unit" pairs.
        Dim valueStrings(7) As Object
        For c = 0 To allstring.Length - 4
            valueStrings(c) = allstring(c).Split(New Char() {" "c}, 2)
        Next

        returndata.IsEmpty = False
        returndata.Date = Date.Now

        returndata.Value1 = Double.Parse(valueStrings(0)(0), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit1 = valueStrings(0)(1)
        returndata.Value2 = Double.Parse(valueStrings(1)(0), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit2 = valueStrings(1)(1)
        returndata.Value3 = Double.Parse(valueStrings(2)(0), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit3 = valueStrings(2)(1)
        returndata.Value4 = Double.Parse(valueStrings(3)(0), System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.NumberFormatInfo.InvariantInfo)
        returndata.Unit4 = valueStrings(3)(1)

        ' A muted-alarm field (with M), when present, is the third-from-last field and sits
        ' between the alarms and the statuses; otherwise alarms are third from last and muted
        ' alarms are 0.
        returndata.Alarms = CUShort(If(allstring(allstring.Length - 3).Contains("M"), allstring(allstring.Length - 4).Split(" ")(0), allstring(allstring.Length - 3).Split(" ")(0)))
        returndata.MutedAlarms = CUShort(If(allstring(allstring.Length - 3).Contains("M"), allstring(allstring.Length - 3).Split(" ")(0), Nothing))
        ' Only the first character of the second-to-last field is parsed, so a status field "12"
        ' gives 1.
        returndata.Statuses = CUShort(Integer.Parse(allstring(allstring.Length - 2)(0)))

        Return returndata
    End Function

#End Region

#Region "NMEA Device GPS"

    ''' <summary>
    ''' Discards input up to and including the next '$', then reads the rest of that line and puts
    ''' the '$' back. A timeout leaves the string empty, and like any result under six characters it
    ''' returns Nothing; otherwise the result of NmeaParser.ParseNmeaPacket is returned as Object.
    ''' </summary>
    Friend Function Nmea_GetReadings() As Object
        Dim stringdata = ""
        SyncLock Me
            Try
                Me.ReadTo("$")
                stringdata = "$" + Me.ReadLine
            Catch ex As Exception
            End Try
        End SyncLock

        If stringdata.Length < 6 Then Return Nothing

        Return NmeaParser.ParseNmeaPacket(stringdata)
    End Function
#End Region

#Region "Cygnus IV Thickness Gauge"
    ''' <summary>
    ''' One thickness reading; Serial comes from the reply bytes, and IsEmpty True means the
    ''' exchange failed.
    ''' </summary>
    Friend Structure ThicknessGauge_Data
        Public [Date] As Date
        Public Serial As Integer
        Public Value As Double
        Public IsEmpty As Boolean
        Public Address As Integer
        Public Status As String
    End Structure

    ''' <summary>
    ''' Sends a fixed request, then waits for the bytes 2, "U", "U", 6, each loop skipping input
    ''' until its own byte arrives, and reads until 368 characters in total, header included. The
    ''' port is raised from 9600 to 115200 baud for this. It is set back to 9600, with both buffers
    ''' cleared, only when the exchange fails, so after a success the port stays at 115200.
    ''' </summary>
    Friend Function Cygnus_GetReadings() As ThicknessGauge_Data
        Dim changedrate = False
        If BaudRate = 9600 Then
            changedrate = True
            BaudRate = 115200
        End If

        Dim stringerror As Boolean = False
        Dim total As String = ""

        Dim requestmessage As Byte() = {2, &H55, &H55, 1, &H80, &HC, &H0, &H40, 1, &HFF, &H88, &H98}
        Try
            SyncLock Me
                Write(requestmessage, 0, requestmessage.Length)
                ' The 50 ms pause gives the reply time to start before the first ReadByte, which
                ' has the same 50 ms timeout.
                Thread.Sleep(50)
                Do
                Loop Until Chr(ReadByte) = Chr(2)
                Do
                Loop Until Chr(ReadByte) = "U"c
                Do
                Loop Until Chr(ReadByte) = "U"c
                Do
                Loop Until Chr(ReadByte) = Chr(6)
                total = Chr(2) & "UU" & Chr(6)
                Do
                    total = total & Chr(ReadByte)
                Loop Until total.Length = 368
            End SyncLock
        Catch
            If changedrate Then
                BaudRate = 9600
                DiscardInBuffer()
                DiscardOutBuffer()
            End If

            stringerror = True
        End Try

        Dim returndata As New ThicknessGauge_Data
        returndata.IsEmpty = True
        If stringerror Then Return returndata

        ' A value field of five NUL characters gives 0 instead of being parsed.
        Dim placeholder = Chr(0) & Chr(0) & Chr(0) & Chr(0) & Chr(0)
        returndata.Date = Date.Now
        ' Bytes 9 to 12 of the reply are read as an Int32 in the machine's byte order, which
        ' BitConverter uses.
        returndata.Serial = BitConverter.ToInt32(total.Select(Function(c) CByte(Asc(c))).ToArray, 9)
        ' The value is characters 26 to 30, parsed with surrounding spaces allowed, so " 4.50"
        ' gives 4.5.
        returndata.Value = If(total.Substring(26, 5) = placeholder, 0, Double.Parse(total.Substring(26, 5), Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowDecimalPoint, Globalization.NumberFormatInfo.InvariantInfo))
        returndata.IsEmpty = False


        Return returndata

    End Function

    ''' <summary>
    ''' Sent as a single byte by Cygnus_SetConfiguration.
    ''' </summary>
    Public Enum CygnusEcho As Byte
        SingleEcho = 1
        EchoEcho = 2
        MultipleEcho = 3
    End Enum
    ''' <summary>
    ''' Range codes are sent as one byte; GetEnumDesc turns them into display text, so Auto gives
    ''' "Auto-Range".
    ''' </summary>
    Public Enum CygnusRange As Byte
        <ComponentModel.Description("0.6in / 15mm")> FifteenMm = 0
        <ComponentModel.Description("1.2in / 30mm")> ThirtyMm = 1
        <ComponentModel.Description("2.4in / 60mm")> SixtyMm = 2
        <ComponentModel.Description("4.0in / 100mm")> OneHundredMm = 3
        <ComponentModel.Description("8.0in / 200mm")> TwoHundredMm = 4
        <ComponentModel.Description("Auto-Range")> Auto = &H80
    End Enum

    ''' <summary>
    ''' Probe codes are sent as two bytes in the machine's byte order, via BitConverter.GetBytes.
    ''' </summary>
    Public Enum CygnusProbe As Int16
        <ComponentModel.Description("S2C")> S2C = &H200
        <ComponentModel.Description("S3C")> S3C = &H400
        <ComponentModel.Description("S5C")> S5C = &H500
        <ComponentModel.Description("S5A")> S5A = &H600
        <ComponentModel.Description("T2C")> T2C = &H700
        <ComponentModel.Description("T5B")> T5B = &H800
    End Enum

    ''' <summary>
    ''' Passed as the Velocity word by Cygnus_SetConfiguration. StainlessSteel316 and F51DuplexSteel
    ''' share 2264, so a stored value can't tell them apart, and GetEnumDesc gives the description
    ''' of whichever name ToString returns.
    ''' </summary>
    Public Enum CygnusMaterial As Short
        <ComponentModel.Description("Custom")> Custom = &H0
        <ComponentModel.Description("Mild Steel / Corten Steel")> MildCortenSteel = 2331
        <ComponentModel.Description("Tool Steel")> ToolSteel = 2311
        <ComponentModel.Description("Stainless Steel 302")> StainlessSteel302 = 2228
        <ComponentModel.Description("Stainless Steel 347")> StainlessSteel347 = 2280
        <ComponentModel.Description("Stainless Steel 314")> StainlessSteel314 = 2250
        <ComponentModel.Description("Stainless Steel 316")> StainlessSteel316 = 2264
        <ComponentModel.Description("F51 Duplex Steel")> F51DuplexSteel = 2264
        <ComponentModel.Description("Aluminium (alloyed)")> AluminiumAlloyed = 2514
        <ComponentModel.Description("Aluminium (2014)")> Aluminium2014 = 2488
        <ComponentModel.Description("Aluminium (2014 T4)")> Aluminium2014T4 = 2508
        <ComponentModel.Description("Aluminium (2117 T4)")> Aluminium2117T4 = 2559
        <ComponentModel.Description("Tin")> Tin = 1307
        <ComponentModel.Description("Titanium")> Titanium = 2453
        <ComponentModel.Description("Tungsten Carbide")> TungstenCarbide = 2622
        <ComponentModel.Description("Grey Cast Iron")> GreyCastIron = 1811
        <ComponentModel.Description("Brass (CuZn40)")> BrassCuZn40 = 1732
        <ComponentModel.Description("Brass (Naval)")> BrassNaval = 1705
        <ComponentModel.Description("Brass (CuZn30)")> BrassCuZn30 = 1850
        <ComponentModel.Description("Cooper")> Copper = 1969
        <ComponentModel.Description("Inconel")> Inconel = 2244
        <ComponentModel.Description("Lead")> Lead = 846
        <ComponentModel.Description("Monel")> Monel = 2126
        <ComponentModel.Description("Nickel")> Nickel = 2217
        <ComponentModel.Description("Phosphor Bronze")> PhosphorBronze = 1390
    End Enum

    ''' <summary>
    ''' Sends six setting frames in a fixed order (units, Velocity, Range, DeepCoat, Probe, Echo),
    ''' each with its CRC (initial &amp;HFFFF) appended low byte first, the reverse of
    ''' Modbus_SendReceive. No replies are read, and a failed write is swallowed so later frames
    ''' still go out. The baud rate is raised from 9600 to 115200 for the duration and restored at
    ''' the end.
    ''' </summary>
    Friend Sub Cygnus_SetConfiguration(Optional ByVal Imperial As Boolean = True,
                                       Optional ByVal Velocity As Int16 = CygnusMaterial.MildCortenSteel,
                                       Optional ByVal Range As CygnusRange = CygnusRange.Auto,
                                       Optional ByVal Echo As CygnusEcho = CygnusEcho.MultipleEcho,
                                       Optional ByVal DeepCoat As Boolean = False,
                                       Optional ByVal Probe As CygnusProbe = CygnusProbe.S2C)
        Dim changedrate As Boolean = False
        If BaudRate = 9600 Then
            changedrate = True
            BaudRate = 115200
        End If

        ' The sixth byte is &HA in the eight-byte frames and &HB in the nine-byte ones that carry
        ' a two-byte value; Imperial True puts 1 in the last byte.
        Dim frame() As Byte = {2, &H55, &H55, 4, &H80, &HA, &H0, &H0}
        frame(7) = CType(If(Imperial = True, 1, 0), Byte)
        Dim crc() As Byte = Crc16(frame, 0, frame.Length, &HFFFF)
        SyncLock Me
            Try
                Write(frame.Concat(New Byte() {crc(1), crc(0)}).ToArray, 0, frame.Length + 2)
            Catch
            End Try

        End SyncLock


        ' BitConverter uses the machine byte order, so on little-endian hosts the low byte of
        ' Velocity goes first: MildCortenSteel, 2331 = &H091B, sends &H1B then &H09.
        Dim bytes = BitConverter.GetBytes(Velocity)
        frame = {2, &H55, &H55, 2, &H80, &HB, &H0, bytes(0), bytes(1)}
        crc = Crc16(frame, 0, frame.Length, &HFFFF)
        SyncLock Me
            Try
                Write(frame.Concat(New Byte() {crc(1), crc(0)}).ToArray, 0, frame.Length + 2)
            Catch
            End Try

        End SyncLock

        frame = {2, &H55, &H55, 5, &H80, &HA, &H0, CByte(Range)}
        crc = Crc16(frame, 0, frame.Length, &HFFFF)
        SyncLock Me
            Try
                Write(frame.Concat(New Byte() {crc(1), crc(0)}).ToArray, 0, frame.Length + 2)
            Catch
            End Try

        End SyncLock

        frame = {2, &H55, &H55, 3, &H80, &HA, &H0, &H0}
        frame(7) = CType(If(DeepCoat = True, 1, 0), Byte)
        crc = Crc16(frame, 0, frame.Length, &HFFFF)
        SyncLock Me
            Try
                Write(frame.Concat(New Byte() {crc(1), crc(0)}).ToArray, 0, frame.Length + 2)
            Catch
            End Try

        End SyncLock

        bytes = BitConverter.GetBytes(CType(Probe, Short))
        frame = {2, &H55, &H55, &H12, &H80, &HB, &H0, bytes(0), bytes(1)}
        crc = Crc16(frame, 0, frame.Length, &HFFFF)
        SyncLock Me
            Try
                Write(frame.Concat(New Byte() {crc(1), crc(0)}).ToArray, 0, frame.Length + 2)
            Catch
            End Try

        End SyncLock

        ' Echo here is the CygnusEcho parameter, not the Echo property, so this sends its byte
        ' value and doesn't touch the port's echo query.
        frame = {2, &H55, &H55, &HE, &H80, &HA, &H0, CByte(Echo)}
        crc = Crc16(frame, 0, frame.Length, &HFFFF)
        SyncLock Me
            Try
                Write(frame.Concat(New Byte() {crc(1), crc(0)}).ToArray, 0, frame.Length + 2)
            Catch
            End Try

        End SyncLock


        If changedrate = True Then
            BaudRate = 9600
        End If
    End Sub
#End Region

#End Region

End Class
