''' <summary>
''' Defines device firmware types.
''' </summary>
Public Enum FirmwareType
    ''' <summary>
    ''' Unknown firmware.
    ''' </summary>
    Unknown = 0
    ''' <summary>
    ''' BIOS firmware.
    ''' </summary>
    Bios = 1
    ''' <summary>
    ''' UEFI based firmware.
    ''' </summary>
    Uefi = 2
    ''' <summary>
    ''' Max count.
    ''' </summary>
    Max
End Enum
''' <summary>
''' Defines secure boot status.
''' </summary>
Public Enum SecureBoot
    ''' <summary>
    ''' Status is unavailable.
    ''' </summary>
    Unavailable = 0
    ''' <summary>
    ''' Secure boot disabled.
    ''' </summary>
    [Disabled] = 1
    ''' <summary>
    ''' Secure boot enabled.
    ''' </summary>
    Enabled = 2
End Enum

''' <summary>
''' Defines device certification status.
''' </summary>
Public Enum Certification
    ''' <summary>
    ''' Not available.
    ''' </summary>
    NotAvailable = 0
    ''' <summary>
    ''' Driver does not require MS signature for its target operating system.
    ''' </summary>
    NotRequired = 1
    ''' <summary>
    ''' A development status mode that does not require the correct signature.
    ''' </summary>
    [Override] = 2
    ''' <summary>
    ''' Required signature attached and it is a retail driver.
    ''' </summary>
    Required = 3
    ''' <summary>
    ''' A development and very limited distribution status mode that only requires a test signature.
    ''' </summary>
    TestMode = 4
End Enum

''' <summary>
''' Fields declared with Dim in a Structure are public. DriverVerStr holds the version as text, and
''' DriverVerVal holds it as a 64-bit number.
''' </summary>
Public Structure Driver
    Dim HardwareId As String
    Dim DriverDate As String
    Dim DriverDesc As String
    Dim DriverMfg As String
    Dim DriverName As String
    Dim DriverPath As String
    Dim DriverVerStr As String
    Dim DriverVerVal As UInt64
End Structure
''' <summary>
''' Pairs a hardware id with its COM port name. This is distinct from IO.Ports.SerialPort, which
''' SerialHub names by namespace.
''' </summary>
Public Structure SerialPort
    Dim HardwareId As String
    Dim ComPort As String
End Structure
''' <summary>
''' Unlike Driver, every field here is a string, including the version.
''' </summary>
Public Structure UsbDevice
    Dim HardwareId As String
    Dim DriverDesc As String
    Dim DriverGuid As String
    Dim DriverInf As String
    Dim DriverName As String
    Dim DriverVersion As String
End Structure
