''' Communication types.
Public Enum SerialHubType
    KellerDepthmeter
    SatSystemsGasAnalyzer
    AnaloxGasAnalyzer
    NmeaPositioningDevice
    CygnusThicknessGauge
End Enum

Friend Structure GasAnalyzer_Data
    Friend [Date] As DateTime
    Friend Value1 As Double
    Friend Unit1 As String
    Friend Value2 As Double
    Friend Unit2 As String
    Friend Value3 As Double
    Friend Unit3 As String
    Friend Value4 As Double
    Friend Unit4 As String
    Friend Alarms As UInt16
    Friend MutedAlarms As UInt16
    Friend Statuses As UInt16
    ''' <summary>
    ''' Dim in a Structure declares Public fields, so these three are wider than the Friend fields
    ''' above.
    ''' </summary>
    Dim IsEmpty As Boolean
    Dim Address As Integer
    Dim Status As String
End Structure

Friend Structure ThicknessGauge_Data
    Dim [Date] As DateTime
    Dim Serial As Integer
    Dim Value As Double
    Dim IsEmpty As Boolean
    Dim Address As Integer
    Dim Status As String
End Structure


''' Interface for communication devices.
''' The device could be SerialPort or TCP port.
Public Interface ICommunicationHub
    Sub Open()
    Sub Close()
    ''' <summary>
    ''' Serial hubs clear both buffers here; the TCP hub does nothing.
    ''' </summary>
    Sub Discard()

    ''' <summary>
    ''' Reads a number representing the next byte of input
    ''' </summary>
    Function ReadByte() As Integer
    ''' <summary>
    ''' Reads data until a NewLine character has been received.
    ''' </summary>
    ''' <returns>A text line.</returns>
    Function ReadLine() As String
    ''' <summary>
    ''' Reads a text until a specific sequence has been received.
    ''' </summary>
    ''' <param name="value">A sequence of characters.</param>
    ''' <returns>A text line.</returns>
    Function ReadTo(value As String) As String

    ''' <summary>
    ''' Serial returns only what is already buffered; TCP reads until the remote end closes or the
    ''' receive timeout passes, and returns what was read.
    ''' </summary>
    Function ReadToEnd() As String
    Sub Write(buffer As Byte(), offset As Integer, count As Integer)
    Property BaudRate As Integer
    ReadOnly Property IsOpen As Boolean
End Interface
