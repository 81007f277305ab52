''' <summary>
''' Common identity of every sensor: its hub address, device type and owning hub.
''' </summary>
Public Interface ISensorBase

    ''' <summary>
    ''' Its address in the master hub
    ''' </summary>
    ReadOnly Property Address As Integer

    ''' <summary>
    ''' The device type
    ''' </summary>
    ReadOnly Property Type As SensorTypes

    ''' <summary>
    ''' The hub it is attached to
    ''' </summary>
    Property Master As SerialHub
End Interface
