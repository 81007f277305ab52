''' <summary>
''' SetConfiguration is the call that sends these settings to the hub. Velocity must stay between
''' 2000 and 30000, which fits a Short (maximum 32767). Imperial switches to inches.
''' </summary>
Public Interface IThicknessGauge
    Inherits ISensor

    ''' <summary>
    ''' The serial number
    ''' </summary>
    ReadOnly Property Serial As String

    ''' <summary>
    ''' The current depth value
    ''' </summary>
    ReadOnly Property Value As Double

    ''' <summary>
    ''' The current signal strength. A value between 0 and 100
    ''' </summary>
    ReadOnly Property Strength As Integer

    ''' <summary>
    ''' When True, measurement units are expresed in inches and in/sec
    ''' </summary>
    Property Imperial As Boolean

    ''' <summary>
    ''' Gets or set the ultrasound velocity in the material. A value between 2000 and 30000
    ''' </summary>
    Property Velocity As Short

    ''' <summary>
    ''' Gets or sets the measurement range
    ''' </summary>
    Property Range As SerialHub.CygnusRange

    ''' <summary>
    ''' Gets or sets the echo type tobe measured
    ''' </summary>
    Property Echo As SerialHub.CygnusEcho

    ''' <summary>
    ''' Gets or sets  a value indicating if the Deep Mode enabled flag is set
    ''' </summary>
    Property DeepCoat As Boolean

    ''' <summary>
    ''' Gets or sets the probe type
    ''' </summary>
    Property Probe As SerialHub.CygnusProbe

    ''' <summary>
    ''' Sends device configuration to the hub
    ''' </summary>
    Function SetConfiguration() As Task

End Interface
