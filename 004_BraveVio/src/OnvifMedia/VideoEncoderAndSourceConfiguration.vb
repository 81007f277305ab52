' Defines the serializable data classes for a video encoder configuration and a video source
' configuration, which System.Xml.Serialization maps to XML using element order, attribute and
' wildcard annotations. VideoEncoder2Configuration holds a VideoResolution2, a VideoRateControl2
' and a MulticastConfiguration. VideoSourceConfiguration holds an IntRectangle and an extension
' chain that runs through VideoSourceConfigurationExtension to Rotate and
' VideoSourceConfigurationExtension2. Each property setter stores its value and then raises a
' change notification under the property's own name. Optional value-type members are paired with
' an ignored Specified flag, and that flag decides whether the member is written.
Imports System.Xml.Serialization

Namespace OnvifMedia

    ''' <summary>
    ''' Holds one encoder configuration. This class declares no RaisePropertyChanged of its own, so
    ''' every setter below calls the one inherited from ConfigurationEntity. DebuggerStepThrough
    ''' makes the debugger step over these accessors, so put breakpoints in the callers instead.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoEncoder2Configuration
        Inherits ConfigurationEntity

        ''' <summary>
        ''' When this is null, the Encoding element is left out of the output, because the
        ''' serializer skips null reference members that are not marked nullable.
        ''' </summary>
        Private encodingField As String

        Private resolutionField As VideoResolution2

        Private rateControlField As VideoRateControl2

        Private multicastField As MulticastConfiguration

        ''' <summary>
        ''' This is a Single with no Specified partner, so the Quality element is always written; a
        ''' fresh instance writes 0.
        ''' </summary>
        Private qualityField As Single

        Private anyField() As System.Xml.XmlElement

        ''' <summary>
        ''' The serializer reads this only when govLengthFieldSpecified is True; that flag is what
        ''' makes this value-type attribute optional.
        ''' </summary>
        Private govLengthField As Integer

        Private govLengthFieldSpecified As Boolean

        Private profileField As String

        Private guaranteedFrameRateField As Boolean

        Private guaranteedFrameRateFieldSpecified As Boolean

        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' Order values 0 through 5 fix the element sequence as Encoding, Resolution, RateControl,
        ''' Multicast, Quality, then any unknown elements. Once one element member uses Order, the
        ''' serializer requires Order on every element member, so a new element must take the next
        ''' number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Encoding() As String
            Get
                Return Me.encodingField
            End Get
            Set
                ' The setter does not compare against the old value, so assigning the same string
                ' again still raises a notification.
                Me.encodingField = value
                ' This string must match the property name exactly, or listeners that filter by
                ' name will miss the change.
                Me.RaisePropertyChanged("Encoding")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Resolution() As VideoResolution2
            Get
                Return Me.resolutionField
            End Get
            Set
                Me.resolutionField = value
                Me.RaisePropertyChanged("Resolution")
            End Set
        End Property
        ''' Optional element to configure rate control related parameters.
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property RateControl() As VideoRateControl2
            Get
                ' A null value means no RateControl element is written, so callers must check for
                ' null before reading FrameRateLimit or BitrateLimit through this property.
                Return Me.rateControlField
            End Get
            Set
                Me.rateControlField = value
                Me.RaisePropertyChanged("RateControl")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property Multicast() As MulticastConfiguration
            Get
                ' The setter keeps the object it is given rather than a copy, so later edits made
                ' directly on that object raise no notification from this class.
                Return Me.multicastField
            End Get
            Set
                Me.multicastField = value
                Me.RaisePropertyChanged("Multicast")
            End Set
        End Property
        ''' <summary>
        ''' The encoder target Quality ( 0-10; 0 means quality is not configured )
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property Quality() As Single
            Get
                ' Example: Quality = 0 still writes a Quality element with the value 0, because
                ' nothing here suppresses it; the receiver decides what 0 means.
                Return Me.qualityField
            End Get
            Set
                Me.qualityField = value
                Me.RaisePropertyChanged("Quality")
            End Set
        End Property

        ''' <summary>
        ''' Collects child elements that no property here names, so they survive a read and write
        ''' round trip; Order 5 places them after Quality.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=5)>
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                ' The array reference is stored as is, so changing an entry inside it raises no
                ' notification; only replacing the whole array does.
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        ''' <summary>
        ''' Written as an attribute on the configuration element rather than as a child, and only
        ''' when GovLengthSpecified is True. Example: GovLength = 30 with the flag False writes
        ''' nothing, while reading an element that carries the attribute sets the flag to True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property GovLength() As Integer
            Get
                Return Me.govLengthField
            End Get
            Set
                Me.govLengthField = value
                Me.RaisePropertyChanged("GovLength")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer pairs it with GovLength
        ''' by name, so renaming either property breaks the pairing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property GovLengthSpecified() As Boolean
            Get
                Return Me.govLengthFieldSpecified
            End Get
            Set
                Me.govLengthFieldSpecified = value
                Me.RaisePropertyChanged("GovLengthSpecified")
            End Set
        End Property

        ''' <summary>
        ''' A null string omits the attribute; a reference type needs no Specified flag because null
        ''' already means absent.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Profile() As String
            Get
                Return Me.profileField
            End Get
            Set
                Me.profileField = value
                Me.RaisePropertyChanged("Profile")
            End Set
        End Property

        ''' <summary>
        ''' In this field, False and absent look the same; only GuaranteedFrameRateSpecified tells
        ''' them apart after a read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property GuaranteedFrameRate() As Boolean
            Get
                Return Me.guaranteedFrameRateField
            End Get
            Set
                Me.guaranteedFrameRateField = value
                Me.RaisePropertyChanged("GuaranteedFrameRate")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property GuaranteedFrameRateSpecified() As Boolean
            Get
                Return Me.guaranteedFrameRateFieldSpecified
            End Get
            Set
                Me.guaranteedFrameRateFieldSpecified = value
                Me.RaisePropertyChanged("GuaranteedFrameRateSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Holds the attributes on the configuration element that no property here maps, and writes
        ''' them back unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlike the ConfigurationEntity subclasses, this class implements INotifyPropertyChanged
    ''' directly by declaring its own event and raiser.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoResolution2
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Width and Height have no Specified flags, so both elements are always written, with 0
        ''' when unset; nothing here checks that they are positive.
        ''' </summary>
        Private widthField As Integer

        Private heightField As Integer

        Private anyField() As System.Xml.XmlElement

        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' Horizontal Resolution in pixels.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Width() As Integer
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = value
                ' The name passed here must stay identical to the property name for binding to
                ' pick up the change.
                Me.RaisePropertyChanged("Width")
            End Set
        End Property
        ''' Vertical Resolution in pixels.
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Height() As Integer
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = value
                Me.RaisePropertyChanged("Height")
            End Set
        End Property
        ''' Allows to define additional resolution parameters like bpp.
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=2)>
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property

        ''' <summary>
        ''' In Visual Basic, raising an event with no handlers attached does nothing, so RaiseEvent
        ''' needs no null check.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so derived classes can raise notifications for their own properties; the
        ''' sender is always Me.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Configuration of the rate control
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoRateControl2
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' FrameRateLimit and BitrateLimit have no Specified flags, so both elements always appear,
        ''' with 0 for a limit that was never set.
        ''' </summary>
        Private frameRateLimitField As Single

        Private bitrateLimitField As Integer

        Private anyField() As System.Xml.XmlElement

        Private constantBitRateField As Boolean

        Private constantBitRateFieldSpecified As Boolean

        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' Maximum output framerate in fps. If an EncodingInterval is provided the resulting encoded framerate will be reduced by the given factor.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property FrameRateLimit() As Single
            Get
                Return Me.frameRateLimitField
            End Get
            Set
                Me.frameRateLimitField = value
                Me.RaisePropertyChanged("FrameRateLimit")
            End Set
        End Property
        ''' <summary>
        ''' the maximum output bitrate in kbps
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property BitrateLimit() As Integer
            Get
                ' The value is an Integer in kbps; for example, 4096 means 4096 kbps, and anything
                ' above Integer.MaxValue cannot be stored.
                Return Me.bitrateLimitField
            End Get
            Set
                Me.bitrateLimitField = value
                Me.RaisePropertyChanged("BitrateLimit")
            End Set
        End Property
        ''' Allows to define additional parameters for rate control
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=2)>
        Public Property Any() As System.Xml.XmlElement()
            Get
                ' Order 2 places these unknown elements after BitrateLimit on output.
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property

        ''' <summary>
        ''' Example: setting ConstantBitRate = True alone writes no attribute;
        ''' ConstantBitRateSpecified must also be True for the attribute to appear.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ConstantBitRate() As Boolean
            Get
                Return Me.constantBitRateField
            End Get
            Set
                Me.constantBitRateField = value
                Me.RaisePropertyChanged("ConstantBitRate")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ConstantBitRateSpecified() As Boolean
            Get
                Return Me.constantBitRateFieldSpecified
            End Get
            Set
                ' The serializer sets this flag to True when it reads a ConstantBitRate attribute,
                ' and leaves it False when the attribute is missing.
                Me.constantBitRateFieldSpecified = value
                Me.RaisePropertyChanged("ConstantBitRateSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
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
        ''' Each setter calls this after the field is stored, so handlers that read the property
        ''' back see the new value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a SourceToken with an IntRectangle Bounds and an optional Extension chain. The
    ''' inherited ConfigurationEntity supplies the RaisePropertyChanged that these setters call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoSourceConfiguration
        Inherits ConfigurationEntity

        ''' <summary>
        ''' When this is null, the SourceToken element is omitted.
        ''' </summary>
        Private sourceTokenField As String

        Private boundsField As IntRectangle

        Private anyField() As System.Xml.XmlElement

        Private extensionField As VideoSourceConfigurationExtension

        Private viewModeField As String

        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' Reference to the physical input.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property SourceToken() As String
            Get
                Return Me.sourceTokenField
            End Get
            Set
                Me.sourceTokenField = value
                Me.RaisePropertyChanged("SourceToken")
            End Set
        End Property

        ''' <summary>
        ''' A null value omits the element; when it is present, its four values go out as attributes
        ''' of the Bounds element rather than as child elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Bounds() As IntRectangle
            Get
                Return Me.boundsField
            End Get
            Set
                Me.boundsField = value
                Me.RaisePropertyChanged("Bounds")
            End Set
        End Property

        ''' <summary>
        ''' Order 2 places unknown elements between Bounds and Extension on output.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=2)>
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
        ''' This is the entry to the nested chain: VideoSourceConfigurationExtension, then Rotate or
        ''' VideoSourceConfigurationExtension2. Any level may be null, so walk the chain with a null
        ''' check at each level.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property Extension() As VideoSourceConfigurationExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property
        ''' <summary>
        ''' When present the device will spawn the media profiles in one of the view modes defined by the device. DEPRECATED starts with onvif version 20.06; replaced by guaranteeFrameRate in VideoEncoder2Configuration
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ViewMode() As String
            Get
                Return Me.viewModeField
            End Get
            Set
                ' A null string omits the ViewMode attribute entirely.
                Me.viewModeField = value
                Me.RaisePropertyChanged("ViewMode")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' No attribute name is given, so the lower-case property names x, y, width and height become
    ''' the attribute names exactly as written, and renaming a property renames its attribute.
    ''' Example: 0, 0, 1920, 1080 writes x="0" y="0" width="1920" height="1080".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class IntRectangle
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' There are no Specified flags, so all four attributes are always written, with 0 when
        ''' unset.
        ''' </summary>
        Private xField As Integer

        Private yField As Integer

        Private widthField As Integer

        Private heightField As Integer

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property x() As Integer
            Get
                Return Me.xField
            End Get
            Set
                Me.xField = value
                ' The notification names are lower-case too, matching the property names.
                Me.RaisePropertyChanged("x")
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property y() As Integer
            Get
                Return Me.yField
            End Get
            Set
                Me.yField = value
                Me.RaisePropertyChanged("y")
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property width() As Integer
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = value
                Me.RaisePropertyChanged("width")
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property height() As Integer
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = value
                Me.RaisePropertyChanged("height")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' This class has no wildcard members, so unknown children of this element are not kept when it
    ''' is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoSourceConfigurationExtension
        Implements System.ComponentModel.INotifyPropertyChanged

        Private rotateField As Rotate

        Private extensionField As VideoSourceConfigurationExtension2

        ''' <summary>
        ''' Order 0 and 1 write Rotate before the nested Extension element; either one may be null
        ''' and is then omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Rotate() As Rotate
            Get
                Return Me.rotateField
            End Get
            Set
                Me.rotateField = value
                Me.RaisePropertyChanged("Rotate")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Extension() As VideoSourceConfigurationExtension2
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Mode is always written as an element, while Degree is optional through DegreeSpecified;
    ''' AnyAttr keeps any unmapped attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class Rotate
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' This is a value type with no Specified flag, so Mode is always written; a fresh instance
        ''' holds the default RotateMode value.
        ''' </summary>
        Private modeField As RotateMode

        Private degreeField As Integer

        Private degreeFieldSpecified As Boolean

        Private extensionField As RotateExtension

        Private anyAttrField() As System.Xml.XmlAttribute

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Mode() As RotateMode
            Get
                Return Me.modeField
            End Get
            Set
                Me.modeField = value
                Me.RaisePropertyChanged("Mode")
            End Set
        End Property

        ''' <summary>
        ''' Here the Specified flag controls a child element rather than an attribute: with
        ''' DegreeSpecified False, the Degree element is omitted entirely. Example: Degree = 90 with
        ''' DegreeSpecified = True writes Degree between Mode and Extension.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Degree() As Integer
            Get
                Return Me.degreeField
            End Get
            Set
                Me.degreeField = value
                Me.RaisePropertyChanged("Degree")
            End Set
        End Property

        ''' <summary>
        ''' Set this flag to True together with Degree, or the value is dropped on output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property DegreeSpecified() As Boolean
            Get
                Return Me.degreeFieldSpecified
            End Get
            Set
                Me.degreeFieldSpecified = value
                Me.RaisePropertyChanged("DegreeSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property Extension() As RotateExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Contains only a wildcard, which carries whatever schema-namespace child elements appear
    ''' inside Rotate's Extension.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class RotateExtension
        Implements System.ComponentModel.INotifyPropertyChanged

        Private anyField() As System.Xml.XmlElement

        ''' <summary>
        ''' The Namespace argument limits capture to elements in the schema namespace, so child
        ''' elements from other namespaces are not collected here.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute([Namespace]:="http://www.onvif.org/ver10/schema", Order:=0)>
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    <System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class VideoSourceConfigurationExtension2
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A null or empty array writes no LensDescription elements at all.
        ''' </summary>
        Private lensDescriptionField() As LensDescription

        Private sceneOrientationField As SceneOrientation

        Private anyField() As System.Xml.XmlElement

        ''' <summary>
        ''' Naming the element on an array property makes each entry a repeated LensDescription
        ''' sibling with no wrapping element, so three entries write three consecutive
        ''' LensDescription elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("LensDescription", Order:=0)>
        Public Property LensDescription() As LensDescription()
            Get
                Return Me.lensDescriptionField
            End Get
            Set
                Me.lensDescriptionField = value
                Me.RaisePropertyChanged("LensDescription")
            End Set
        End Property

        ''' <summary>
        ''' A null value omits the element; when present, it is written after every LensDescription
        ''' entry.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property SceneOrientation() As SceneOrientation
            Get
                Return Me.sceneOrientationField
            End Get
            Set
                Me.sceneOrientationField = value
                Me.RaisePropertyChanged("SceneOrientation")
            End Set
        End Property

        ''' <summary>
        ''' As in RotateExtension, only schema-namespace elements are captured, and Order 2 writes
        ''' them after SceneOrientation.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute([Namespace]:="http://www.onvif.org/ver10/schema", Order:=2)>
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
        ''' Raised once for each assignment, even when the new value equals the old one.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
