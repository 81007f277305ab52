Imports System.Xml

''' <summary>
''' Enum describing the current device status
''' </summary>
''' <remarks></remarks>
Public Enum DeviceStatus
    ''' <summary>
    ''' Inactive is zero, the default value, so a status that was never assigned reads as Inactive.
    ''' </summary>
    Inactive = 0
    Active = 1
    ''' <summary>
    ''' NewStatus is raised when the status moves between these values, such as when a connection is
    ''' lost.
    ''' </summary>
    Lost = 2
End Enum

''' <summary>
''' Describes a sensor device
''' </summary>
''' <remarks></remarks>
Public Interface ISensor
    Inherits ISensorBase

    ''' <summary>
    ''' Occurs when a new reading is available (data received)
    ''' </summary>
    ''' <remarks></remarks>
    Event NewReading As EventHandler

    ''' <summary>
    ''' Occurs when the device status has changed (Connection lost or established)
    ''' </summary>
    ''' <remarks></remarks>
    Event NewStatus As EventHandler

    ''' <summary>
    ''' The device ID
    ''' </summary>
    Property ID As String

    ''' <summary>
    ''' The device name
    ''' </summary>
    Property DeviceName As String

    ''' <summary>
    ''' The current device status
    ''' </summary>
    ReadOnly Property Status As DeviceStatus

    ''' <summary>
    ''' The timestamp for the last valid data received
    ''' </summary>
    ReadOnly Property ReadingTimeStamp As Date

    ''' <summary>
    ''' Updates the sensor with latest data
    ''' </summary>
    Function ReadDataAsync() As Task

    ''' <summary>
    ''' Create an xml node describing the sensor
    ''' </summary>
    Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement

    ''' <summary>
    ''' Load sensor info from XML node
    ''' </summary>
    Sub LoadFromXmlNode(node As XmlNode)

End Interface
