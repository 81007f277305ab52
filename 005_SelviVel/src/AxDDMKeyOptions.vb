Imports SKeyLib

''' <summary>
''' The options a key can carry: the name matches a key's options to the applied options, the
''' index is the option's place in the key.
''' </summary>
Friend Module AxDDMKeyOptions
    Friend ReadOnly AxDDM3 As New KeyOption("AxDDM3", 0)
    Friend ReadOnly CustomReport1 As New KeyOption("CustomReport1", 1)
    Friend ReadOnly Sensors_Analox As New KeyOption("Sensors_Analox", 2)
    Friend ReadOnly Sensors_SatSystems As New KeyOption("Sensors_SatSystems", 3)
    Friend ReadOnly Sensors_Cygnus As New KeyOption("Sensors_Cygnus", 4)
    Friend ReadOnly Sensors_GPS As New KeyOption("Sensors_GPS", 5)
    Friend ReadOnly Table_DCIEM As New KeyOption("Table_DCIEM", 6)
    Friend ReadOnly Table_USN As New KeyOption("Table_USN", 7)
    Friend ReadOnly Table_TelriNex As New KeyOption("Table_TelriNex", 8)
    Friend ReadOnly Table_MT92 As New KeyOption("Table_MT92", 9)
    Friend ReadOnly Table_Norwegian As New KeyOption("Table_Norwegian", 10)
End Module
