''' <summary>
''' The supported sensor types
''' </summary>
Public Enum SensorTypes
    ''' <summary>
    ''' Read from each sensor's Type element in the XML. Undefined selects the simulation devices.
    ''' </summary>
    Undefined = 0
    Keller = 1
    Analox = 2
    SatSystems = 3
    Cygnus = 4
    NmeaPos = 5
End Enum
