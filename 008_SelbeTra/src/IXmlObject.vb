Imports System.Xml
''' <summary>
''' Contract for objects that write themselves into an XmlDocument and read themselves back from a
''' node.
''' </summary>
Public Interface IXmlObject
    ReadOnly Property XmlLoadingFailed As Boolean
    ''' <summary>
    ''' Returns the XmlNode for this Object
    ''' </summary>
    ''' <param name="nodename">Specifies the Node-Name. Can be left empty for all classes that have a standard XmlNodeName.</param>
    Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement
    Sub LoadFromXmlNode(node As XmlNode)
End Interface
