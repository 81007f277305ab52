Imports System.Xml
Imports SelbeTra

''' <summary>
''' One step of a deco schedule: a named stop (or travel, move or safety leg) at a depth for a
''' duration in minutes, with its breathing gas and whether it is a surface-decompression step.
''' The step name drives the schedule flags and the charts ("Travel", "Move", "Safety", "Stop").
''' </summary>
Public Class DecoStep
    Inherits DiveStep

#Region "Properties"
    ''' <summary>
    ''' Breathing gas of the step; "" when the table names none.
    ''' </summary>
    Public ReadOnly Property Gas As String = ""
    ''' <summary>
    ''' True for a surface-decompression (chamber) step.
    ''' </summary>
    Public ReadOnly Property SurfaceDecompression As Boolean
    ''' <summary>
    ''' Duration of the step in minutes, the same as Time.
    ''' </summary>
    Public ReadOnly Property TotalTime As Double
        Get
            Return Time
        End Get
    End Property
#End Region 'Properties

#Region "Constructors"
    Public Sub New(ByVal name As String, ByVal depth As Double, ByVal duration As Double, ByVal gas As String, ByVal surface As Boolean)
        MyBase.New(name, depth, duration)
        _Gas = If(gas, "")
        _SurfaceDecompression = surface
    End Sub
    ''' <summary>
    ''' After this, check XmlLoadingFailed.
    ''' </summary>
    Public Sub New(ByVal node As XmlNode)
        MyBase.New()
        LoadFromXmlNode(node)
    End Sub
#End Region 'Constructors

#Region "Methods"
    ''' <summary>
    ''' Returns an independent copy of the step, with its Reached and Left times.
    ''' </summary>
    Public Shared Function CopyStep(ByVal source As DecoStep) As DecoStep
        Dim copy As New DecoStep(source.Name, source.Depth, source.Time, source.Gas, source.SurfaceDecompression)
        copy.Reached = source.Reached
        copy.Left = source.Left
        Return copy
    End Function
#End Region 'Methods

#Region "IXmlObject"
    Friend Overrides Function CreateXmlNode(ByVal xmlDoc As XmlDocument, ByVal nodename As String) As XmlElement
        Dim XmlElem_DecoStep As XmlElement = MyBase.CreateXmlNode(xmlDoc, nodename)

        XmlUtilities.AppendChild(xmlDoc, XmlElem_DecoStep, Gas, "Gas")
        XmlUtilities.AppendChild(xmlDoc, XmlElem_DecoStep, SurfaceDecompression, "SurfaceDecompression")

        Return XmlElem_DecoStep
    End Function

    Protected Overrides Sub LoadFromXmlNode(ByVal node As XmlNode)
        MyBase.LoadFromXmlNode(node)
        If node Is Nothing Then Exit Sub

        ' Both are optional: a missing gas loads as "" and a missing flag as False.
        _Gas = XmlUtilities.LoadElement_String(node, "Gas", "")
        _SurfaceDecompression = XmlUtilities.LoadElement_Boolean(node, "SurfaceDecompression", False)
    End Sub
#End Region 'IXmlObject

End Class
