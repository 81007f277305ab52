' Describes device resources such as video and audio sources and outputs, relay outputs, digital
' inputs, network interfaces, PTZ nodes, OSD settings and storage configuration as classes that
' XmlSerializer reads from and writes to XML. DeviceEntity supplies the shared token attribute and
' the change-notification plumbing. Every other class here inherits it, so each instance carries a
' token and raises PropertyChanged through the one protected RaisePropertyChanged. Each setter
' stores its value and then raises the event under the property's own name. Optional value-typed
' members are paired with ignored Specified flags, and in most classes Any and AnyAttr hold XML
' content that no property maps, so that content survives a read and rewrite.
Namespace OnvifDevice
    ''' <summary>
    ''' Each XmlInclude below registers a subclass with XmlSerializer, so a member declared as
    ''' DeviceEntity can hold any of these types and is written with an xsi:type naming the concrete
    ''' class. A new subclass serialized through a DeviceEntity-typed member must be listed here
    ''' too, or the serializer rejects it.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(OSDConfiguration)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PTZNode)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DigitalInput)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RelayOutput)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(NetworkInterface)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AudioOutput)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(VideoOutput)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AudioSource)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(VideoSource)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(StorageConfiguration)),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class DeviceEntity
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Backing store for token. While it is Nothing, the token attribute is left out of the
        ''' written XML.
        ''' </summary>
        Private tokenField As String

        ''' <summary>
        ''' Listeners attach here. Visual Basic exposes the backing delegate as
        ''' PropertyChangedEvent, which is what RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Mapped to an XML attribute rather than a child element, so it appears on the start tag
        ''' of whichever subclass element is written and needs no Order value alongside the
        ''' subclasses' ordered elements.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set(ByVal value As String)
                ' The field is assigned before notifying, so a handler that reads token sees the
                ' new value. No equality check is made, so assigning the same string again still
                ' raises the event.
                Me.tokenField = value
                Me.RaisePropertyChanged("token")
            End Set
        End Property

        ''' <summary>
        ''' Called by every setter in the subclasses. The name passed must match the public property
        ''' exactly, because binding listeners compare against that string.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied into a local first, so a handler detached on another thread
            ' between the test and the call cannot leave the invocation with Nothing.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing and the call is skipped, so a setter
            ' then does nothing beyond storing its value.
            If (Not (propertyChanged) Is Nothing) Then
                ' Passes Me as the sender, so a handler attached through a DeviceEntity reference
                ' still receives the concrete subclass instance.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class


    ''' <summary>
    ''' Order numbers 0 to 5 fix the sequence in which the child elements are written and expected.
    ''' Once any element member of a class uses Order, XmlSerializer requires all of them to, so a
    ''' new element property here needs an Order value as well.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class OSDConfiguration
        Inherits DeviceEntity

        Private videoSourceConfigurationTokenField As OSDReference

        Private typeField As OSDType

        Private positionField As OSDPosConfiguration

        ''' <summary>
        ''' TextString and Image are independent members, and nothing in this class ties either to
        ''' Type. Each is written only when not Nothing, so keeping them consistent with Type is
        ''' left to the caller.
        ''' </summary>
        Private textStringField As OSDTextConfiguration

        Private imageField As OSDImgConfiguration

        Private extensionField As OSDConfigurationExtension

        ''' <summary>
        ''' Receives attributes on the element that no property maps. XmlSerializer fills it while
        ''' reading and writes its entries back, so unknown attributes survive a read-modify-write
        ''' cycle.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property VideoSourceConfigurationToken() As OSDReference
            Get
                Return Me.videoSourceConfigurationTokenField
            End Get
            Set(ByVal value As OSDReference)
                Me.videoSourceConfigurationTokenField = value
                Me.RaisePropertyChanged("VideoSourceConfigurationToken")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Type() As OSDType
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As OSDType)
                Me.typeField = value
                Me.RaisePropertyChanged("Type")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property Position() As OSDPosConfiguration
            Get
                Return Me.positionField
            End Get
            Set(ByVal value As OSDPosConfiguration)
                Me.positionField = value
                Me.RaisePropertyChanged("Position")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property TextString() As OSDTextConfiguration
            Get
                Return Me.textStringField
            End Get
            Set(ByVal value As OSDTextConfiguration)
                Me.textStringField = value
                Me.RaisePropertyChanged("TextString")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property Image() As OSDImgConfiguration
            Get
                Return Me.imageField
            End Get
            Set(ByVal value As OSDImgConfiguration)
                Me.imageField = value
                Me.RaisePropertyChanged("Image")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>
        Public Property Extension() As OSDConfigurationExtension
            Get
                Return Me.extensionField
            End Get
            Set(ByVal value As OSDConfigurationExtension)
                ' Left Nothing, no Extension element is written, because reference-typed elements
                ' without a nullable setting are simply omitted.
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Mixes six ordered child elements with two optional Boolean attributes, each attribute
    ''' governed by its Specified companion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class PTZNode
        Inherits DeviceEntity

        Private nameField As String

        Private supportedPTZSpacesField As PTZSpaces

        ''' <summary>
        ''' An Integer element with no Specified flag is always written, so a node whose value was
        ''' never set reports 0 presets rather than omitting the element.
        ''' </summary>
        Private maximumNumberOfPresetsField As Integer

        ''' <summary>
        ''' Likewise always written; an unset value goes out as False.
        ''' </summary>
        Private homeSupportedField As Boolean

        ''' <summary>
        ''' Because the XmlElement attribute names the element, each string becomes its own sibling
        ''' element with no wrapping element. A Nothing array writes none, and an empty array also
        ''' writes none.
        ''' </summary>
        Private auxiliaryCommandsField() As String

        Private extensionField As PTZNodeExtension

        Private fixedHomePositionField As Boolean

        ''' <summary>
        ''' Companion flag for FixedHomePosition. XmlSerializer writes that attribute only while
        ''' this is True and sets it to True when the attribute is read, which is how an absent
        ''' attribute is told apart from an explicit False.
        ''' </summary>
        Private fixedHomePositionFieldSpecified As Boolean

        Private geoMoveField As Boolean

        Private geoMoveFieldSpecified As Boolean

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
                Me.RaisePropertyChanged("Name")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property SupportedPTZSpaces() As PTZSpaces
            Get
                Return Me.supportedPTZSpacesField
            End Get
            Set(ByVal value As PTZSpaces)
                Me.supportedPTZSpacesField = value
                Me.RaisePropertyChanged("SupportedPTZSpaces")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property MaximumNumberOfPresets() As Integer
            Get
                Return Me.maximumNumberOfPresetsField
            End Get
            Set(ByVal value As Integer)
                Me.maximumNumberOfPresetsField = value
                Me.RaisePropertyChanged("MaximumNumberOfPresets")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property HomeSupported() As Boolean
            Get
                Return Me.homeSupportedField
            End Get
            Set(ByVal value As Boolean)
                Me.homeSupportedField = value
                Me.RaisePropertyChanged("HomeSupported")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("AuxiliaryCommands", Order:=4)>
        Public Property AuxiliaryCommands() As String()
            Get
                Return Me.auxiliaryCommandsField
            End Get
            Set(ByVal value As String())
                Me.auxiliaryCommandsField = value
                Me.RaisePropertyChanged("AuxiliaryCommands")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>
        Public Property Extension() As PTZNodeExtension
            Get
                Return Me.extensionField
            End Get
            Set(ByVal value As PTZNodeExtension)
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        ''' <summary>
        ''' Setting this alone does not emit it; FixedHomePositionSpecified must also be True. For
        ''' example, FixedHomePosition = True with the flag still False produces no attribute at
        ''' all.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property FixedHomePosition() As Boolean
            Get
                Return Me.fixedHomePositionField
            End Get
            Set(ByVal value As Boolean)
                Me.fixedHomePositionField = value
                Me.RaisePropertyChanged("FixedHomePosition")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer pairs it with its value
        ''' by the name pattern of the property name plus Specified, so renaming either one breaks
        ''' the pairing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property FixedHomePositionSpecified() As Boolean
            Get
                Return Me.fixedHomePositionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.fixedHomePositionFieldSpecified = value
                Me.RaisePropertyChanged("FixedHomePositionSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Same pairing as FixedHomePosition: written only while GeoMoveSpecified is True, and read
        ''' back as False with the flag False when absent.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property GeoMove() As Boolean
            Get
                Return Me.geoMoveField
            End Get
            Set(ByVal value As Boolean)
                Me.geoMoveField = value
                Me.RaisePropertyChanged("GeoMove")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property GeoMoveSpecified() As Boolean
            Get
                Return Me.geoMoveFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.geoMoveFieldSpecified = value
                ' Notifies under the flag's own name, so listeners watching GeoMove are not told
                ' when only its presence changes.
                Me.RaisePropertyChanged("GeoMoveSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Has no mapped child elements; all of the element's content is kept in Any, and the idle
    ''' state travels as an optional attribute. DebuggerStepThrough makes the debugger step over
    ''' these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class DigitalInput
        Inherits DeviceEntity

        ''' <summary>
        ''' An XmlAnyElement with no name collects every child element in document order as raw
        ''' XmlElement nodes, and writes them back in the array's order.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement

        ''' <summary>
        ''' An enum field always holds some value, its default when nothing was read.
        ''' IdleStateSpecified, not this field, says whether the XML carried the attribute.
        ''' </summary>
        Private idleStateField As DigitalIdleState

        Private idleStateFieldSpecified As Boolean

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As System.Xml.XmlElement())
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property IdleState() As DigitalIdleState
            Get
                Return Me.idleStateField
            End Get
            Set(ByVal value As DigitalIdleState)
                Me.idleStateField = value
                Me.RaisePropertyChanged("IdleState")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property IdleStateSpecified() As Boolean
            Get
                Return Me.idleStateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                ' Clearing this flag drops the attribute on the next write, even though IdleState
                ' still holds its last value.
                Me.idleStateFieldSpecified = value
                Me.RaisePropertyChanged("IdleStateSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Properties is written first and the Any array after it, following Order 0 then 1. Any
    ''' unmapped elements following Properties are therefore kept and re-emitted after it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class RelayOutput
        Inherits DeviceEntity

        ''' <summary>
        ''' Left Nothing, the Properties element is omitted when writing.
        ''' </summary>
        Private propertiesField As RelayOutputSettings

        Private anyField() As System.Xml.XmlElement

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Properties() As RelayOutputSettings
            Get
                Return Me.propertiesField
            End Get
            Set(ByVal value As RelayOutputSettings)
                Me.propertiesField = value
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=1)>
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As System.Xml.XmlElement())
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Enabled is a plain Boolean and so is always written. The other five elements are reference
    ''' types and are omitted while Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class NetworkInterface
        Inherits DeviceEntity

        Private enabledField As Boolean

        Private infoField As NetworkInterfaceInfo

        Private linkField As NetworkInterfaceLink

        Private iPv4Field As IPv4NetworkInterface

        Private iPv6Field As IPv6NetworkInterface

        Private extensionField As NetworkInterfaceExtension

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Enabled() As Boolean
            Get
                Return Me.enabledField
            End Get
            Set(ByVal value As Boolean)
                Me.enabledField = value
                Me.RaisePropertyChanged("Enabled")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Info() As NetworkInterfaceInfo
            Get
                Return Me.infoField
            End Get
            Set(ByVal value As NetworkInterfaceInfo)
                Me.infoField = value
                Me.RaisePropertyChanged("Info")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property Link() As NetworkInterfaceLink
            Get
                Return Me.linkField
            End Get
            Set(ByVal value As NetworkInterfaceLink)
                Me.linkField = value
                Me.RaisePropertyChanged("Link")
            End Set
        End Property

        ''' <summary>
        ''' IPv4 and IPv6 are independent members, and nothing here requires either one. Each is
        ''' written only when it is not Nothing, so an interface object can carry one, both or
        ''' neither.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property IPv4() As IPv4NetworkInterface
            Get
                Return Me.iPv4Field
            End Get
            Set(ByVal value As IPv4NetworkInterface)
                Me.iPv4Field = value
                Me.RaisePropertyChanged("IPv4")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property IPv6() As IPv6NetworkInterface
            Get
                Return Me.iPv6Field
            End Get
            Set(ByVal value As IPv6NetworkInterface)
                Me.iPv6Field = value
                Me.RaisePropertyChanged("IPv6")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>
        Public Property Extension() As NetworkInterfaceExtension
            Get
                Return Me.extensionField
            End Get
            Set(ByVal value As NetworkInterfaceExtension)
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Carries only the inherited token plus unmapped content: child elements land in Any and extra
    ''' attributes in AnyAttr, both written back unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class AudioOutput
        Inherits DeviceEntity

        Private anyField() As System.Xml.XmlElement

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As System.Xml.XmlElement())
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' RefreshRate and AspectRatio are Single values, each gated by its own Specified flag. Layout,
    ''' Resolution and Extension are omitted whenever they are Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoOutput
        Inherits DeviceEntity

        Private layoutField As Layout

        Private resolutionField As VideoResolution

        Private refreshRateField As Single

        Private refreshRateFieldSpecified As Boolean

        Private aspectRatioField As Single

        Private aspectRatioFieldSpecified As Boolean

        Private extensionField As VideoOutputExtension

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Layout() As Layout
            Get
                Return Me.layoutField
            End Get
            Set(ByVal value As Layout)
                Me.layoutField = value
                Me.RaisePropertyChanged("Layout")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Resolution() As VideoResolution
            Get
                Return Me.resolutionField
            End Get
            Set(ByVal value As VideoResolution)
                Me.resolutionField = value
                Me.RaisePropertyChanged("Resolution")
            End Set
        End Property

        ''' <summary>
        ''' Written only when RefreshRateSpecified is True. For example, RefreshRate = 60 with the
        ''' flag left False yields an output element with no RefreshRate child, and reading that
        ''' back gives 0 with the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property RefreshRate() As Single
            Get
                Return Me.refreshRateField
            End Get
            Set(ByVal value As Single)
                Me.refreshRateField = value
                Me.RaisePropertyChanged("RefreshRate")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property RefreshRateSpecified() As Boolean
            Get
                Return Me.refreshRateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.refreshRateFieldSpecified = value
                Me.RaisePropertyChanged("RefreshRateSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Emitted only when AspectRatioSpecified is True. Assigning a value does not set the flag,
        ''' so both must be set together.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property AspectRatio() As Single
            Get
                Return Me.aspectRatioField
            End Get
            Set(ByVal value As Single)
                Me.aspectRatioField = value
                Me.RaisePropertyChanged("AspectRatio")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property AspectRatioSpecified() As Boolean
            Get
                Return Me.aspectRatioFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.aspectRatioFieldSpecified = value
                Me.RaisePropertyChanged("AspectRatioSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property Extension() As VideoOutputExtension
            Get
                Return Me.extensionField
            End Get
            Set(ByVal value As VideoOutputExtension)
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Channels is always written, because an Integer element without a Specified companion is
    ''' always serialized, as 0 when never set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class AudioSource
        Inherits DeviceEntity

        Private channelsField As Integer

        Private anyField() As System.Xml.XmlElement

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Channels() As Integer
            Get
                Return Me.channelsField
            End Get
            Set(ByVal value As Integer)
                Me.channelsField = value
                Me.RaisePropertyChanged("Channels")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=1)>
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As System.Xml.XmlElement())
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Framerate, a Single with no Specified flag, is always written. Resolution, Imaging and
    ''' Extension are omitted when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoSource
        Inherits DeviceEntity

        Private framerateField As Single

        Private resolutionField As VideoResolution

        Private imagingField As ImagingSettings

        Private extensionField As VideoSourceExtension

        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' Assigning 0 cannot be told apart in the XML from never assigning, since both serialize
        ''' as 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Framerate() As Single
            Get
                Return Me.framerateField
            End Get
            Set(ByVal value As Single)
                Me.framerateField = value
                Me.RaisePropertyChanged("Framerate")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Resolution() As VideoResolution
            Get
                Return Me.resolutionField
            End Get
            Set(ByVal value As VideoResolution)
                Me.resolutionField = value
                Me.RaisePropertyChanged("Resolution")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property Imaging() As ImagingSettings
            Get
                Return Me.imagingField
            End Get
            Set(ByVal value As ImagingSettings)
                Me.imagingField = value
                Me.RaisePropertyChanged("Imaging")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property Extension() As VideoSourceExtension
            Get
                Return Me.extensionField
            End Get
            Set(ByVal value As VideoSourceExtension)
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set(ByVal value As System.Xml.XmlAttribute())
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Its XmlType names the device service namespace rather than the schema namespace the other
    ''' classes here use, so its Data element is qualified differently even though it shares
    ''' DeviceEntity as its base. It has neither Any nor AnyAttr, so unmapped children or attributes
    ''' are not kept when one is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/device/wsdl")>
    Public Class StorageConfiguration
        Inherits DeviceEntity

        ''' <summary>
        ''' Left Nothing, no Data element is written, leaving only the token attribute on the
        ''' element.
        ''' </summary>
        Private dataField As StorageConfigurationData

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Data() As StorageConfigurationData
            Get
                Return Me.dataField
            End Get
            Set(ByVal value As StorageConfigurationData)
                Me.dataField = value
                Me.RaisePropertyChanged("Data")
            End Set
        End Property

    End Class


End Namespace
