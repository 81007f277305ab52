''' <summary>
''' Exposes the latest NmeaParser objects. FixedData is Nothing until a fix is set, so callers must
''' check it before reading from it.
''' </summary>
Public Interface IPositioningDevice
    Inherits ISensor

    ''' <summary>
    ''' The fixed position for the device. Value will be Nothing if not set
    ''' </summary>
    ReadOnly Property FixedData As NmeaGpsFixedData

    ''' <summary>
    ''' The current NMEA Position object.
    ''' </summary>
    ReadOnly Property Position As NmeaGpsPosition

    ''' <summary>
    ''' The current NMEA Precision object.
    ''' </summary>
    ReadOnly Property Precision As NmeaPrecision

    ''' <summary>
    ''' The current NMEA Satellites object.
    ''' </summary>
    ReadOnly Property Satellites As NmeaSatellites

    ''' <summary>
    ''' The current NMEA Specific Data object.
    ''' </summary>
    ReadOnly Property SpecificData As NmeaSpecificData

    ''' <summary>
    ''' The current NMEA Speed and Direction object.
    ''' </summary>
    ReadOnly Property SpeedDirection As NmeaSpeedDirection

End Interface
