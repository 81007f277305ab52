' Defines XML-serialisable data classes for analytics and rule engine extensions, rule engine
' settings, engine input info, PTZ configuration, PTZ speed and a two-component vector, each
' placed in the schema namespace named by its XmlTypeAttribute. XmlSerializer reads and writes
' them through their public properties: Order values fix the sequence of child elements,
' attribute-marked properties become XML attributes, and the Any and AnyAttr arrays keep content
' that no named member matches. Every setter stores its value in a private backing field first and
' then raises PropertyChanged with the property's name, so bound views refresh after each
' assignment. The objects nest, for example PTZConfiguration holding a PTZSpeed that holds a
' Vector2D, and each object reports only changes to its own properties. Option Strict Off permits
' implicit narrowing conversions and late binding anywhere in the file.
Option Strict Off
Option Explicit On


Namespace OnvifMedia
    
    ''' <summary>
    ''' GeneratedCode marks the class as tool output, Serializable allows runtime serialization,
    ''' DebuggerStepThrough makes the debugger step over its accessors, DesignerCategory("code")
    ''' stops the designer from opening it as a component, and XmlTypeAttribute binds the type to
    ''' the schema namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class AnalyticsEngineConfigurationExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Receives every child element that XmlSerializer cannot match to a named member; Nothing
        ''' means no extension content, and nothing is then written.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                ' Returns the stored array itself, so replacing an element in place changes the
                ' data without raising PropertyChanged.
                Return Me.anyField
            End Get
            Set
                ' Keeps the caller's array reference, so later edits the caller makes to that
                ' array show up here too.
                Me.anyField = Value
                ' Raised after the store so handlers already read the new array; there is no
                ' equality check, so reassigning the same array still notifies.
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        ''' <summary>
        ''' VB gives this event a hidden backing field named PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each class in this file declares its own copy of this helper; it is Protected, so only
        ''' the class or a subclass can raise notifications.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate to a local first, so a handler removed on another thread between
            ' the test and the call cannot leave Nothing to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing and the notification is skipped.
            If (Not (propertyChanged) Is Nothing) Then
                ' Calls each subscribed handler with this object as sender and the given property
                ' name in the event arguments.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class RuleEngineConfiguration
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Because XmlElementAttribute sits on an array, items are written as repeated Rule
        ''' elements directly under the parent with no wrapper; Nothing or an empty array writes no
        ''' Rule element.
        ''' </summary>
        Private ruleField() As Config
        
        ''' <summary>
        ''' Order 1 places Extension after all Rule elements; Nothing omits the element.
        ''' </summary>
        Private extensionField As RuleEngineConfigurationExtension
        
        ''' <summary>
        ''' Collects attributes on this element that no named member claims, so they survive a
        ''' read-then-write round trip.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Rule", Order:=0)>  _
        Public Property Rule() As Config()
            Get
                Return Me.ruleField
            End Get
            Set
                ' Replaces the whole rule list; adding or changing rules inside the existing array
                ' does not notify.
                Me.ruleField = Value
                Me.RaisePropertyChanged("Rule")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Extension() As RuleEngineConfigurationExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = Value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = Value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers hear only about this object's own properties, not about changes made inside
        ''' its Rule or Extension objects.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same pattern as the other classes: store first, then notify with the exact property name
        ''' string, which must match the property for bindings to react.
        ''' </summary>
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
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class RuleEngineConfigurationExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Catch-all for unknown child elements of the rule engine extension; XmlAnyElement with
        ''' Order 0 makes them its only ordered content.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = Value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        ''' <summary>
        ''' Independent of the parent RuleEngineConfiguration's event, so replacing Any here does
        ''' not notify the parent.
        ''' </summary>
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
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class AnalyticsEngineInputInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Single Config element written first (Order 0); Nothing omits it.
        ''' </summary>
        Private inputInfoField As Config
        
        ''' <summary>
        ''' Order 1 puts Extension after InputInfo; Nothing omits it.
        ''' </summary>
        Private extensionField As AnalyticsEngineInputInfoExtension
        
        ''' <summary>
        ''' Keeps unmatched attributes of the input info element for round trips.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property InputInfo() As Config
            Get
                Return Me.inputInfoField
            End Get
            Set
                ' Notifies only when the InputInfo reference is replaced, not when the Config
                ' object itself changes.
                Me.inputInfoField = Value
                Me.RaisePropertyChanged("InputInfo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Extension() As AnalyticsEngineInputInfoExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = Value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = Value
                Me.RaisePropertyChanged("AnyAttr")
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
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class AnalyticsEngineInputInfoExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds unknown child elements of the input info extension; Nothing writes no children.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = Value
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
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class AnalyticsDeviceEngineConfigurationExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds unknown child elements for the device engine extension, in the same way as the
        ''' other extension classes.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = Value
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
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class PTZConfiguration
        Inherits ConfigurationEntity
        
        ''' <summary>
        ''' Order 0 makes NodeToken the first child element; Nothing omits it.
        ''' </summary>
        Private nodeTokenField As String
        
        ''' <summary>
        ''' This and the next five space fields are anyURI strings kept as plain text; they are not
        ''' parsed into Uri objects, and Nothing omits each element.
        ''' </summary>
        Private defaultAbsolutePantTiltPositionSpaceField As String
        
        Private defaultAbsoluteZoomPositionSpaceField As String
        
        Private defaultRelativePanTiltTranslationSpaceField As String
        
        Private defaultRelativeZoomTranslationSpaceField As String
        
        Private defaultContinuousPanTiltVelocitySpaceField As String
        
        Private defaultContinuousZoomVelocitySpaceField As String
        
        ''' <summary>
        ''' Nested speed object; the serializer writes its PanTilt and Zoom inside a DefaultPTZSpeed
        ''' element at Order 7.
        ''' </summary>
        Private defaultPTZSpeedField As PTZSpeed
        
        ''' <summary>
        ''' Held as an xs:duration string, for example "PT10S" for ten seconds, not as a TimeSpan.
        ''' </summary>
        Private defaultPTZTimeoutField As String
        
        ''' <summary>
        ''' Nothing omits the PanTiltLimits element at Order 9.
        ''' </summary>
        Private panTiltLimitsField As PanTiltLimits
        
        ''' <summary>
        ''' Nothing omits the ZoomLimits element at Order 10.
        ''' </summary>
        Private zoomLimitsField As ZoomLimits
        
        ''' <summary>
        ''' Order 11 makes Extension the last child element.
        ''' </summary>
        Private extensionField As PTZConfigurationExtension
        
        ''' <summary>
        ''' Integer attribute; as a value type it cannot be Nothing, so moveRampFieldSpecified
        ''' decides whether it appears.
        ''' </summary>
        Private moveRampField As Integer
        
        ''' <summary>
        ''' XmlSerializer's Specified convention: when False the MoveRamp attribute is not written,
        ''' and on reading it is set True if the attribute is present.
        ''' </summary>
        Private moveRampFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written only when presetRampFieldSpecified is True.
        ''' </summary>
        Private presetRampField As Integer
        
        ''' <summary>
        ''' Tells the serializer whether PresetRamp was present or should be written.
        ''' </summary>
        Private presetRampFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written only when presetTourRampFieldSpecified is True.
        ''' </summary>
        Private presetTourRampField As Integer
        
        ''' <summary>
        ''' Tells the serializer whether PresetTourRamp was present or should be written.
        ''' </summary>
        Private presetTourRampFieldSpecified As Boolean
        
        ''' <summary>
        ''' Keeps attributes that match none of the three ramp attributes or base-class members.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NodeToken() As String
            Get
                Return Me.nodeTokenField
            End Get
            Set
                Me.nodeTokenField = Value
                ' This class declares no event or RaisePropertyChanged of its own, so this call
                ' goes to the ConfigurationEntity base member.
                Me.RaisePropertyChanged("NodeToken")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=1)>  _
        Public Property DefaultAbsolutePantTiltPositionSpace() As String
            Get
                Return Me.defaultAbsolutePantTiltPositionSpaceField
            End Get
            Set
                ' No format check is made; any string, including a non-URI, is stored and
                ' notified.
                Me.defaultAbsolutePantTiltPositionSpaceField = Value
                Me.RaisePropertyChanged("DefaultAbsolutePantTiltPositionSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=2)>  _
        Public Property DefaultAbsoluteZoomPositionSpace() As String
            Get
                Return Me.defaultAbsoluteZoomPositionSpaceField
            End Get
            Set
                Me.defaultAbsoluteZoomPositionSpaceField = Value
                Me.RaisePropertyChanged("DefaultAbsoluteZoomPositionSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=3)>  _
        Public Property DefaultRelativePanTiltTranslationSpace() As String
            Get
                Return Me.defaultRelativePanTiltTranslationSpaceField
            End Get
            Set
                Me.defaultRelativePanTiltTranslationSpaceField = Value
                Me.RaisePropertyChanged("DefaultRelativePanTiltTranslationSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=4)>  _
        Public Property DefaultRelativeZoomTranslationSpace() As String
            Get
                Return Me.defaultRelativeZoomTranslationSpaceField
            End Get
            Set
                Me.defaultRelativeZoomTranslationSpaceField = Value
                Me.RaisePropertyChanged("DefaultRelativeZoomTranslationSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=5)>  _
        Public Property DefaultContinuousPanTiltVelocitySpace() As String
            Get
                Return Me.defaultContinuousPanTiltVelocitySpaceField
            End Get
            Set
                Me.defaultContinuousPanTiltVelocitySpaceField = Value
                Me.RaisePropertyChanged("DefaultContinuousPanTiltVelocitySpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=6)>  _
        Public Property DefaultContinuousZoomVelocitySpace() As String
            Get
                Return Me.defaultContinuousZoomVelocitySpaceField
            End Get
            Set
                Me.defaultContinuousZoomVelocitySpaceField = Value
                Me.RaisePropertyChanged("DefaultContinuousZoomVelocitySpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property DefaultPTZSpeed() As PTZSpeed
            Get
                Return Me.defaultPTZSpeedField
            End Get
            Set
                ' Replacing the speed object notifies here; edits to the PTZSpeed itself notify
                ' only that object's subscribers.
                Me.defaultPTZSpeedField = Value
                Me.RaisePropertyChanged("DefaultPTZSpeed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="duration", Order:=8)>  _
        Public Property DefaultPTZTimeout() As String
            Get
                Return Me.defaultPTZTimeoutField
            End Get
            Set
                ' The text is stored unvalidated; a malformed duration is not rejected at
                ' assignment.
                Me.defaultPTZTimeoutField = Value
                Me.RaisePropertyChanged("DefaultPTZTimeout")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property PanTiltLimits() As PanTiltLimits
            Get
                Return Me.panTiltLimitsField
            End Get
            Set
                ' Notifies only when a different limits object is assigned.
                Me.panTiltLimitsField = Value
                Me.RaisePropertyChanged("PanTiltLimits")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property ZoomLimits() As ZoomLimits
            Get
                Return Me.zoomLimitsField
            End Get
            Set
                Me.zoomLimitsField = Value
                Me.RaisePropertyChanged("ZoomLimits")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property Extension() As PTZConfigurationExtension
            Get
                Return Me.extensionField
            End Get
            Set
                ' Extension replacement notifies; its contents do not.
                Me.extensionField = Value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MoveRamp() As Integer
            Get
                Return Me.moveRampField
            End Get
            Set
                ' Does not set MoveRampSpecified: setting MoveRamp to 3 while the flag stays False
                ' still leaves the attribute out of the output.
                Me.moveRampField = Value
                Me.RaisePropertyChanged("MoveRamp")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MoveRampSpecified() As Boolean
            Get
                ' XmlIgnore keeps the flag itself out of the XML while the serializer still
                ' consults it.
                Return Me.moveRampFieldSpecified
            End Get
            Set
                ' Set this True alongside MoveRamp when the value must be written; it raises its
                ' own notification.
                Me.moveRampFieldSpecified = Value
                Me.RaisePropertyChanged("MoveRampSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property PresetRamp() As Integer
            Get
                Return Me.presetRampField
            End Get
            Set
                ' Like MoveRamp, the value is written only when PresetRampSpecified is True.
                Me.presetRampField = Value
                Me.RaisePropertyChanged("PresetRamp")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PresetRampSpecified() As Boolean
            Get
                Return Me.presetRampFieldSpecified
            End Get
            Set
                ' Set True to emit PresetRamp; after reading, True means the attribute was present
                ' in the input.
                Me.presetRampFieldSpecified = Value
                Me.RaisePropertyChanged("PresetRampSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property PresetTourRamp() As Integer
            Get
                Return Me.presetTourRampField
            End Get
            Set
                ' Written only when PresetTourRampSpecified is True.
                Me.presetTourRampField = Value
                Me.RaisePropertyChanged("PresetTourRamp")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PresetTourRampSpecified() As Boolean
            Get
                Return Me.presetTourRampFieldSpecified
            End Get
            Set
                ' Set True to emit PresetTourRamp; after reading, True means the attribute was
                ' present.
                Me.presetTourRampFieldSpecified = Value
                Me.RaisePropertyChanged("PresetTourRampSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                ' Replacing the array notifies; adding attributes to the existing array does not.
                Me.anyAttrField = Value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class PTZSpeed
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order 0 puts PanTilt before Zoom; Nothing omits it.
        ''' </summary>
        Private panTiltField As Vector2D
        
        ''' <summary>
        ''' Order 1 element; Nothing omits it.
        ''' </summary>
        Private zoomField As Vector1D
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property PanTilt() As Vector2D
            Get
                Return Me.panTiltField
            End Get
            Set
                ' Notifies only on reassignment of the vector, not on changes to its x, y or
                ' space.
                Me.panTiltField = Value
                Me.RaisePropertyChanged("PanTilt")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Zoom() As Vector1D
            Get
                Return Me.zoomField
            End Get
            Set
                Me.zoomField = Value
                Me.RaisePropertyChanged("Zoom")
            End Set
        End Property
        
        ''' <summary>
        ''' Separate from the events of the contained vectors, so changes to PanTilt.x are not
        ''' reported here.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same store-then-notify helper; Protected, so outside code cannot raise this event.
        ''' </summary>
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
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.onvif.org/ver10/schema")>  _
    Public Class Vector2D
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Single-precision value written as attribute x; with no Specified flag it is always
        ''' written, so an unset vector serializes as x="0".
        ''' </summary>
        Private xField As Single
        
        ''' <summary>
        ''' Always written as attribute y in the same way, with 0 as its default.
        ''' </summary>
        Private yField As Single
        
        ''' <summary>
        ''' anyURI attribute naming the coordinate space; Nothing omits the attribute.
        ''' </summary>
        Private spaceField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property x() As Single
            Get
                Return Me.xField
            End Get
            Set
                ' Notification names are lowercase here to match the property names x, y and space
                ' exactly.
                Me.xField = Value
                Me.RaisePropertyChanged("x")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property y() As Single
            Get
                Return Me.yField
            End Get
            Set
                Me.yField = Value
                Me.RaisePropertyChanged("y")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="anyURI")>  _
        Public Property space() As String
            Get
                Return Me.spaceField
            End Get
            Set
                ' The string is stored without URI validation before notifying.
                Me.spaceField = Value
                Me.RaisePropertyChanged("space")
            End Set
        End Property
        
        ''' <summary>
        ''' Each Vector2D instance has its own subscribers; a containing PTZSpeed does not relay
        ''' these events.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Handlers run synchronously on the thread that performed the assignment.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
