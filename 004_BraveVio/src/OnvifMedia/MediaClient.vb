' Holds data that XmlSerializer maps to and from ONVIF media messages: on-screen display options,
' video source modes and resolutions, stream URIs, stream setup with its chain of transports, and
' an audio decoder extension slot. Each class keeps one private field per property, and every
' setter stores the value and then calls that class's own RaisePropertyChanged, so bound listeners
' hear of each assignment. The Order numbers on element properties fix the sequence in which child
' elements are written and expected when read. Any and AnyAttr members catch elements and
' attributes the classes do not name, so that extra content survives a read-then-write round trip.
Namespace OnvifMedia
    ''' <summary>
    ''' Mapped to an XML type in the ONVIF schema namespace, and XmlSerializer matches incoming
    ''' elements by that namespace, so changing it would stop these options from being read from a
    ''' reply. The class groups what a device reports as possible for its on-screen displays: a
    ''' count limit, the allowed types and positions, and the text and image choices.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Public Class OSDConfigurationOptions
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private maximumNumberOfOSDsField As MaximumNumberOfOSDs

        ''' <summary>
        ''' As an array with an explicit element name, each entry is written as its own repeated
        ''' Type element directly under the parent, with no wrapping list element. A Nothing array
        ''' writes no Type elements at all.
        ''' </summary>
        Private typeField() As OSDType

        ''' <summary>
        ''' Same flat repeated pattern as the type list: one PositionOption element per string,
        ''' written in array order.
        ''' </summary>
        Private positionOptionField() As String

        Private textOptionField As OSDTextOptions

        Private imageOptionField As OSDImgOptions

        Private extensionField As OSDConfigurationOptionsExtension

        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' Once any element member of a type carries Order, XmlSerializer requires every element
        ''' member of that type to have one. A new element property added here without an Order
        ''' value makes building the serializer for this class fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property MaximumNumberOfOSDs() As MaximumNumberOfOSDs
            Get
                Return Me.maximumNumberOfOSDsField
            End Get
            Set
                Me.maximumNumberOfOSDsField = value
                Me.RaisePropertyChanged("MaximumNumberOfOSDs")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Type", Order:=1)>  _
        Public Property Type() As OSDType()
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                Me.RaisePropertyChanged("Type")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("PositionOption", Order:=2)>  _
        Public Property PositionOption() As String()
            Get
                Return Me.positionOptionField
            End Get
            Set
                Me.positionOptionField = value
                Me.RaisePropertyChanged("PositionOption")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property TextOption() As OSDTextOptions
            Get
                Return Me.textOptionField
            End Get
            Set
                Me.textOptionField = value
                Me.RaisePropertyChanged("TextOption")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property ImageOption() As OSDImgOptions
            Get
                Return Me.imageOptionField
            End Get
            Set
                Me.imageOptionField = value
                Me.RaisePropertyChanged("ImageOption")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Extension() As OSDConfigurationOptionsExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        ''' <summary>
        ''' Collects attributes on the incoming element that match no declared member and writes
        ''' them back on output, so extra attributes from a device are kept when an object is read
        ''' and then sent again.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Shared raise path for every setter in this class. It fires on each assignment, even one
        ''' that writes the value already held, because no setter compares old and new values. Array
        ''' properties keep the reference passed in, so later changes to elements of such an array
        ''' raise nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden backing field of the PropertyChanged event. It is
            ' copied into a local before the test, so a listener removed on another thread between
            ' the test and the call cannot leave the call invoking Nothing.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Uses the media wsdl namespace rather than the schema namespace used by most classes here,
    ''' the same as VideoSourceMode. Its only content is unknown child elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/media/wsdl")>  _
    Public Class VideoSourceModeExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private anyField() As System.Xml.XmlElement

        ''' <summary>
        ''' Takes every child element under the extension, whatever its name, as raw XmlElement
        ''' nodes. When the array is Nothing, no children are written.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Describes one mode a video source can run in, as ordered element values plus token and
    ''' Enabled carried as attributes. It sits in the media wsdl namespace, so a reader must expect
    ''' it there and not in the schema namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/media/wsdl")>  _
    Public Class VideoSourceMode
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A Single, so a fractional rate such as 29.97 keeps its fraction. Being a value type, it
        ''' is always written, as 0 when never set.
        ''' </summary>
        Private maxFramerateField As Single

        Private maxResolutionField As VideoResolution

        ''' <summary>
        ''' Carried as one plain string. This class neither splits nor checks it.
        ''' </summary>
        Private encodingsField As String

        ''' <summary>
        ''' A value type with no Specified companion, so a False Reboot is still written out as an
        ''' element rather than left out.
        ''' </summary>
        Private rebootField As Boolean

        Private descriptionField As String

        Private extensionField As VideoSourceModeExtension

        Private tokenField As String

        Private enabledField As Boolean

        Private enabledFieldSpecified As Boolean

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property MaxFramerate() As Single
            Get
                Return Me.maxFramerateField
            End Get
            Set
                Me.maxFramerateField = value
                Me.RaisePropertyChanged("MaxFramerate")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property MaxResolution() As VideoResolution
            Get
                Return Me.maxResolutionField
            End Get
            Set
                Me.maxResolutionField = value
                Me.RaisePropertyChanged("MaxResolution")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Encodings() As String
            Get
                Return Me.encodingsField
            End Get
            Set
                Me.encodingsField = value
                Me.RaisePropertyChanged("Encodings")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Reboot() As Boolean
            Get
                Return Me.rebootField
            End Get
            Set
                Me.rebootField = value
                Me.RaisePropertyChanged("Reboot")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
                Me.RaisePropertyChanged("Description")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Extension() As VideoSourceModeExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        ''' <summary>
        ''' The XML attribute name comes from the property name, so this lower-case token is what
        ''' appears on the wire. Renaming the property would change that name unless an explicit
        ''' name is added to the attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
                Me.RaisePropertyChanged("token")
            End Set
        End Property

        ''' <summary>
        ''' Written as an XML attribute rather than a child element. Whether it is written at all is
        ''' decided by EnabledSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Enabled() As Boolean
            Get
                Return Me.enabledField
            End Get
            Set
                Me.enabledField = value
                Me.RaisePropertyChanged("Enabled")
            End Set
        End Property

        ''' <summary>
        ''' Follows XmlSerializer's Name-plus-Specified convention. When False, the Enabled
        ''' attribute is left out on writing; on reading, the serializer sets it True when the
        ''' attribute is present. Because it starts False, setting Enabled alone writes nothing. For
        ''' example, Enabled True with EnabledSpecified False emits no attribute, while setting both
        ''' to True emits enabled="true". XmlIgnore keeps the flag itself out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property EnabledSpecified() As Boolean
            Get
                Return Me.enabledFieldSpecified
            End Get
            Set
                Me.enabledFieldSpecified = value
                Me.RaisePropertyChanged("EnabledSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A width and height pair held as integers in the schema namespace. Both start at 0 and, being
    ''' value types, are always written, so an unset resolution serializes as 0 by 0 rather than
    ''' being omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Public Class VideoResolution
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private widthField As Integer

        Private heightField As Integer

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Width() As Integer
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = value
                Me.RaisePropertyChanged("Width")
            End Set
        End Property

        ''' <summary>
        ''' Order 1 places Height after Width, and a reader expecting that sequence depends on it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Height() As Integer
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = value
                Me.RaisePropertyChanged("Height")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Carries a stream address together with flags saying when the address stops being usable,
    ''' plus a timeout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Public Class MediaUri
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private uriField As String

        Private invalidAfterConnectField As Boolean

        Private invalidAfterRebootField As Boolean

        Private timeoutField As String

        Private anyField() As System.Xml.XmlElement

        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' DataType anyURI marks the string as a schema URI for the serializer. The value stays a
        ''' String here and is not parsed into a Uri object by this class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=0)>  _
        Public Property Uri() As String
            Get
                Return Me.uriField
            End Get
            Set
                Me.uriField = value
                Me.RaisePropertyChanged("Uri")
            End Set
        End Property

        ''' <summary>
        ''' This flag and InvalidAfterReboot are value types with no Specified companion, so both
        ''' are always written, as False when never set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property InvalidAfterConnect() As Boolean
            Get
                Return Me.invalidAfterConnectField
            End Get
            Set
                Me.invalidAfterConnectField = value
                Me.RaisePropertyChanged("InvalidAfterConnect")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property InvalidAfterReboot() As Boolean
            Get
                Return Me.invalidAfterRebootField
            End Get
            Set
                Me.invalidAfterRebootField = value
                Me.RaisePropertyChanged("InvalidAfterReboot")
            End Set
        End Property

        ''' <summary>
        ''' Declared as an XML duration but held as a String, so the text passes through unparsed.
        ''' Callers that need a time span must convert it themselves.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="duration", Order:=3)>  _
        Public Property Timeout() As String
            Get
                Return Me.timeoutField
            End Get
            Set
                Me.timeoutField = value
                Me.RaisePropertyChanged("Timeout")
            End Set
        End Property

        ''' <summary>
        ''' Order 4 places the catch-all elements after the four named ones in the type's sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=4)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        ''' <summary>
        ''' Keeps unrecognised attributes of the URI element so they are written back unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Describes one transport layer. Tunnel holds another Transport of the same class, so the
    ''' layers form a chain that ends where Tunnel is Nothing. For example, an outer Transport whose
    ''' Tunnel is a second Transport with Tunnel Nothing serializes as a Tunnel element nested once
    ''' inside the outer element, and nothing is written for the final Nothing link.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Public Class Transport
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private protocolField As TransportProtocol

        ''' <summary>
        ''' The serializer follows this reference depth-first. A chain that loops back to an earlier
        ''' Transport would make writing recurse without end, so each link must point to a new
        ''' object or to Nothing.
        ''' </summary>
        Private tunnelField As Transport

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Protocol() As TransportProtocol
            Get
                Return Me.protocolField
            End Get
            Set
                Me.protocolField = value
                Me.RaisePropertyChanged("Protocol")
            End Set
        End Property

        ''' <summary>
        ''' Order 1 puts the nested Tunnel after Protocol. Each nested Transport writes its own
        ''' Protocol first in the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Tunnel() As Transport
            Get
                Return Me.tunnelField
            End Get
            Set
                Me.tunnelField = value
                Me.RaisePropertyChanged("Tunnel")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Bundles the requested stream type and its transport for a stream request, with catch-all
    ''' members for extra elements and attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Public Class StreamSetup
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' An enumeration value, and so always written, as the first member's value when never set.
        ''' </summary>
        Private streamField As StreamType

        Private transportField As Transport

        Private anyField() As System.Xml.XmlElement

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Stream() As StreamType
            Get
                Return Me.streamField
            End Get
            Set
                Me.streamField = value
                Me.RaisePropertyChanged("Stream")
            End Set
        End Property

        ''' <summary>
        ''' The element name is taken from the property name, Transport. A Nothing value writes no
        ''' Transport element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Transport() As Transport
            Get
                Return Me.transportField
            End Get
            Set
                Me.transportField = value
                Me.RaisePropertyChanged("Transport")
            End Set
        End Property

        ''' <summary>
        ''' Order 2 places unknown children after Stream and Transport in the sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=2)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Same copy-then-invoke raise as the other classes. Each class has its own event and raise
        ''' method, so listeners on a StreamSetup do not hear changes made inside its Transport
        ''' object.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Extension slot for audio decoder options in the schema namespace, holding only raw child
    ''' elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Public Class AudioDecoderConfigurationOptionsExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private anyField() As System.Xml.XmlElement

        ''' <summary>
        ''' Takes all child elements, whatever their names, as XmlElement nodes. A Nothing array
        ''' writes an empty extension element if the extension object itself is present.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raised after each assignment to Any. The local copy guards against a listener being
        ''' removed between the test and the call.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

End Namespace
