' Plain data classes that XmlSerializer maps to and from elements of the schema namespace named in
' each XmlType attribute, covering IPv4 addressing, interface link settings and identity, and pane
' layouts with extension slots. The objects nest rather than call each other: IPv4NetworkInterface
' holds an IPv4Configuration, which holds PrefixedIPv4Address entries, and NetworkInterfaceLink
' holds two NetworkInterfaceConnectionSetting values. Every property setter stores the value and
' then calls its own class's RaisePropertyChanged with the property name, so bound views and the
' serializer read the same field. Change notification stays local: assigning a property of a
' nested object raises PropertyChanged only on that nested object, never on its container.
Namespace OnvifMedia
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class PrefixedIPv4Address
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Pairs an address string with a prefix length, and Order 0 and 1 fix Address before
        ''' PrefixLength in the XML. XmlSerializer rejects a class whose element members mix ordered
        ''' and unordered ones, so any new element property here needs its own Order.
        ''' </summary>
        Private addressField As String
        
        ''' <summary>
        ''' An Integer has no Specified companion here, so PrefixLength is always written, even when
        ''' never assigned: a new instance emits an element with text 0, and storing 24 emits 24.
        ''' </summary>
        Private prefixLengthField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token", Order:=0)>  _
        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                ' Address maps to the schema token type, but the setter does no parsing or
                ' validation. Any string is stored as given, and Nothing leaves the Address
                ' element out of the serialized output.
                Me.addressField = value
                ' The name passed must match the property name exactly, because binding code uses
                ' it to pick which value to re-read. The event fires on every assignment, even
                ' when the new value equals the old one.
                Me.RaisePropertyChanged("Address")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property PrefixLength() As Integer
            Get
                Return Me.prefixLengthField
            End Get
            Set
                Me.prefixLengthField = value
                Me.RaisePropertyChanged("PrefixLength")
            End Set
        End Property
        
        ''' <summary>
        ''' Implements INotifyPropertyChanged. VB keeps the subscribed handlers in the hidden
        ''' PropertyChangedEvent field that RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate into a local first, so a handler removed on another thread
            ' between the Nothing test and the call cannot turn the invocation into a
            ' NullReferenceException.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the call is skipped, so a setter then does nothing beyond
            ' storing the field.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class IPv4Configuration
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Element members carry Order 0 to 4, so Manual, LinkLocal, FromDHCP, DHCP and any extra
        ''' elements are written and expected in that sequence. Manual holds an array of addresses
        ''' rather than a single one.
        ''' </summary>
        Private manualField() As PrefixedIPv4Address
        
        Private linkLocalField As PrefixedIPv4Address
        
        Private fromDHCPField As PrefixedIPv4Address
        
        Private dHCPField As Boolean
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Manual", Order:=0)>  _
        Public Property Manual() As PrefixedIPv4Address()
            Get
                Return Me.manualField
            End Get
            Set
                ' XmlElement is used without XmlArray, so each entry is written as its own
                ' repeated Manual element with no wrapper. Two addresses give two sibling Manual
                ' elements, and Nothing or an empty array gives none. Replacing the array raises
                ' the event, but editing an entry in place does not.
                Me.manualField = value
                Me.RaisePropertyChanged("Manual")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property LinkLocal() As PrefixedIPv4Address
            Get
                Return Me.linkLocalField
            End Get
            Set
                ' Stores the reference as given. Nothing omits the LinkLocal element, and later
                ' edits made through the same object change this configuration's XML without
                ' raising PropertyChanged here.
                Me.linkLocalField = value
                Me.RaisePropertyChanged("LinkLocal")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property FromDHCP() As PrefixedIPv4Address
            Get
                Return Me.fromDHCPField
            End Get
            Set
                ' Follows the same reference and omission rules as LinkLocal; nothing here ties
                ' FromDHCP to the DHCP flag.
                Me.fromDHCPField = value
                Me.RaisePropertyChanged("FromDHCP")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property DHCP() As Boolean
            Get
                Return Me.dHCPField
            End Get
            Set
                ' DHCP is a Boolean with no Specified flag, so it is always written; a new
                ' instance emits False.
                Me.dHCPField = value
                Me.RaisePropertyChanged("DHCP")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=4)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                ' On read, XmlAnyElement collects child elements that match none of the named
                ' members and keeps them as XmlElement objects. On write, they are emitted after
                ' DHCP. It has no namespace filter, so elements from any namespace are captured.
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                ' XmlAnyAttribute captures attributes on this element that map to no member, so
                ' they survive a read and write cycle. It needs no Order because sequencing
                ' applies only to elements.
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' Handlers run synchronously on the setter's thread before the setter returns.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class IPv4NetworkInterface
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Enabled and Config are independent: nothing here clears or checks Config when Enabled is
        ''' False, so both are serialized exactly as set.
        ''' </summary>
        Private enabledField As Boolean
        
        Private configField As IPv4Configuration
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Enabled() As Boolean
            Get
                Return Me.enabledField
            End Get
            Set
                Me.enabledField = value
                Me.RaisePropertyChanged("Enabled")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Config() As IPv4Configuration
            Get
                Return Me.configField
            End Get
            Set
                ' Holds a reference, not a copy. Changes made later through the same
                ' IPv4Configuration reach this interface's XML but raise PropertyChanged only on
                ' the configuration object.
                Me.configField = value
                Me.RaisePropertyChanged("Config")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' An exception thrown by a handler propagates out of the property setter after the
                ' field has already been updated, so the new value stays stored.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class NetworkInterfaceConnectionSetting
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' All three members are value types with no Specified flags. A new instance therefore
        ''' serializes as AutoNegotiation False, Speed 0, and Duplex at the enum's zero value.
        ''' </summary>
        Private autoNegotiationField As Boolean
        
        Private speedField As Integer
        
        Private duplexField As Duplex
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property AutoNegotiation() As Boolean
            Get
                Return Me.autoNegotiationField
            End Get
            Set
                Me.autoNegotiationField = value
                Me.RaisePropertyChanged("AutoNegotiation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Speed() As Integer
            Get
                Return Me.speedField
            End Get
            Set
                ' Speed is stored as given with no range or unit check, so a negative number
                ' serializes unchanged.
                Me.speedField = value
                Me.RaisePropertyChanged("Speed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Duplex() As Duplex
            Get
                Return Me.duplexField
            End Get
            Set
                ' XmlSerializer writes the enum member's XML name. A numeric value that matches no
                ' member of Duplex makes serialization throw.
                Me.duplexField = value
                Me.RaisePropertyChanged("Duplex")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class NetworkInterfaceLink
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' AdminSettings and OperSettings share one type but are separate references. Assigning the
        ''' same object to both would make one edit appear in both elements.
        ''' </summary>
        Private adminSettingsField As NetworkInterfaceConnectionSetting
        
        Private operSettingsField As NetworkInterfaceConnectionSetting
        
        Private interfaceTypeField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property AdminSettings() As NetworkInterfaceConnectionSetting
            Get
                Return Me.adminSettingsField
            End Get
            Set
                Me.adminSettingsField = value
                Me.RaisePropertyChanged("AdminSettings")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property OperSettings() As NetworkInterfaceConnectionSetting
            Get
                Return Me.operSettingsField
            End Get
            Set
                ' Nothing compares OperSettings with AdminSettings or copies one into the other;
                ' each is written as its own nested element.
                Me.operSettingsField = value
                Me.RaisePropertyChanged("OperSettings")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property InterfaceType() As Integer
            Get
                Return Me.interfaceTypeField
            End Get
            Set
                ' InterfaceType is a plain Integer with no mapping to names here, so it is written
                ' as its decimal number, 0 when never assigned.
                Me.interfaceTypeField = value
                Me.RaisePropertyChanged("InterfaceType")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class NetworkInterfaceInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Name, HwAddress and MTU are written in that order. Only MTU can be left out while
        ''' holding a value, through its MTUSpecified companion; the two strings are left out only
        ''' when Nothing.
        ''' </summary>
        Private nameField As String
        
        Private hwAddressField As String
        
        Private mTUField As Integer
        
        Private mTUFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
                Me.RaisePropertyChanged("Name")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token", Order:=1)>  _
        Public Property HwAddress() As String
            Get
                Return Me.hwAddressField
            End Get
            Set
                ' HwAddress maps to the schema token type, but no format check happens here, so
                ' any string is kept and written as given.
                Me.hwAddressField = value
                Me.RaisePropertyChanged("HwAddress")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property MTU() As Integer
            Get
                Return Me.mTUField
            End Get
            Set
                ' XmlSerializer writes MTU only when MTUSpecified is True, and sets MTUSpecified
                ' itself when it reads a document that contains MTU. This setter does not set the
                ' flag, so assigning 1500 alone still produces no MTU element; set both.
                Me.mTUField = value
                Me.RaisePropertyChanged("MTU")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MTUSpecified() As Boolean
            Get
                Return Me.mTUFieldSpecified
            End Get
            Set
                ' XmlIgnore keeps the flag out of the XML. The serializer pairs it with MTU by the
                ' name MTU plus Specified, so renaming either property breaks the optional
                ' handling.
                Me.mTUFieldSpecified = value
                Me.RaisePropertyChanged("MTUSpecified")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class VideoOutputExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Acts only as an extension slot: child elements are kept as XmlElement objects so they
        ''' can be written back unchanged.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute([Namespace]:="http://www.onvif.org/ver10/schema", Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                ' The Namespace on XmlAnyElement limits capture to elements in the schema
                ' namespace, so child elements from other namespaces are not collected into this
                ' array.
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class LayoutExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Unlike VideoOutputExtension, its XmlAnyElement has no namespace filter, so child
        ''' elements from any namespace are captured.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                ' Replacing the array raises the event; adding or removing nodes inside an
                ' existing XmlElement does not.
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class PaneLayout
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Pane is a plain string with no format check. Area is written as a nested element of the
        ''' Rectangle type, and extension elements and attributes follow.
        ''' </summary>
        Private paneField As String
        
        Private areaField As Rectangle
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Pane() As String
            Get
                Return Me.paneField
            End Get
            Set
                Me.paneField = value
                Me.RaisePropertyChanged("Pane")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Area() As Rectangle
            Get
                Return Me.areaField
            End Get
            Set
                ' Area comes at Order 1, after Pane and before the extension elements at Order 2.
                ' Reordering these values changes the element sequence the serializer writes and
                ' expects.
                Me.areaField = value
                Me.RaisePropertyChanged("Area")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=2)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                ' Captures child elements not matched by Pane or Area, with no namespace filter,
                ' and writes them back after Area.
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                ' Keeps unmapped attributes of the pane element so they round-trip. Nothing leaves
                ' no extra attributes on output.
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' As in the other classes, the event reports only this object's own assignments,
                ' not changes inside Area or the extension nodes.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
