' Holds XML-serializable data classes for the ONVIF schema namespace: a one-value vector, pan/tilt
' and zoom limit descriptions, and the pan/tilt control-direction settings with their extensions.
' Every class keeps each value in a private field behind a public property whose setter stores the
' value and then raises PropertyChanged with that property's name, so bound views can follow
' edits. XmlSerializer maps each property to a child element in its declared Order, or to an
' attribute, while the Any and AnyAttr arrays collect unmapped elements and attributes so that
' extension content survives a read-and-write round trip. Objects nest as PanTiltLimits to
' Space2DDescription, ZoomLimits to Space1DDescription, and PTZConfigurationExtension to
' PTControlDirection, which holds EFlip, Reverse and PTControlDirectionExtension. No setter checks
' its input or compares it with the old value, so every assignment raises the event, even one that
' repeats the current value.
Option Strict On
Option Explicit On


Namespace OnvifMedia
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class Vector1D
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backs the x attribute. A Single defaults to 0, so a missing attribute reads back as 0,
        ''' and with no Specified companion member x is always written out, even when it is 0.
        ''' </summary>
        Private xField As Single
        
        ''' <summary>
        ''' Backs the space attribute. While it is Nothing the serializer leaves the attribute out,
        ''' and on reading it stays Nothing when the attribute is absent.
        ''' </summary>
        Private spaceField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property x() As Single
            Get
                Return Me.xField
            End Get
            Set
                Me.xField = value
                ' The event fires only after the field is assigned, so a handler that reads x back
                ' sees the new value; assigning the same number again still raises it.
                Me.RaisePropertyChanged("x")
            End Set
        End Property
        
        ''' <summary>
        ''' DataType anyURI only sets the XML schema type the serializer uses; the setter does not
        ''' check that the string is a well-formed URI.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="anyURI")>  _
        Public Property space() As String
            Get
                Return Me.spaceField
            End Get
            Set
                Me.spaceField = value
                Me.RaisePropertyChanged("space")
            End Set
        End Property
        
        ''' <summary>
        ''' VB declares a hidden PropertyChangedEvent delegate field for this event, and
        ''' RaisePropertyChanged reads that field directly instead of using RaiseEvent.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate into a local means a handler removed by another thread between
            ' the check and the call cannot leave the invocation pointing at Nothing.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers nothing is raised, yet the setter has already stored the value,
            ' so the event is a notification only and never gates the update.
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class PanTiltLimits
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Stays Nothing until it is assigned or read from XML; the serializer then omits the Range
        ''' element, so callers must check for Nothing before reading the ranges.
        ''' </summary>
        Private rangeField As Space2DDescription
        
        ''' <summary>
        ''' Order numbers fix the element sequence for both writing and reading; XmlSerializer
        ''' requires every element member of a type to carry an Order once any one does, so a new
        ''' member needs one too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Range() As Space2DDescription
            Get
                Return Me.rangeField
            End Get
            Set
                Me.rangeField = value
                ' The name passed must match the property name exactly, because listeners match on
                ' this string; renaming the property without updating the literal would silently
                ' break bindings.
                Me.RaisePropertyChanged("Range")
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class Space2DDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Identifies the coordinate space that the two ranges apply to; it is written as the first
        ''' child, ahead of XRange and YRange.
        ''' </summary>
        Private uRIField As String
        
        ''' <summary>
        ''' Each axis gets its own range object, so X and Y limits can differ; replacing one axis
        ''' raises only that axis's change name.
        ''' </summary>
        Private xRangeField As FloatRange
        
        ''' <summary>
        ''' Written third, after URI and XRange; if it is Nothing the element is omitted and only
        ''' the X limits are sent.
        ''' </summary>
        Private yRangeField As FloatRange
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=0)>  _
        Public Property URI() As String
            Get
                Return Me.uRIField
            End Get
            Set
                Me.uRIField = value
                ' Changing URI does not touch the ranges, so a caller switching spaces must also
                ' replace XRange and YRange if their limits differ.
                Me.RaisePropertyChanged("URI")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property XRange() As FloatRange
            Get
                Return Me.xRangeField
            End Get
            Set
                Me.xRangeField = value
                Me.RaisePropertyChanged("XRange")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property YRange() As FloatRange
            Get
                Return Me.yRangeField
            End Get
            Set
                Me.yRangeField = value
                Me.RaisePropertyChanged("YRange")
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class ZoomLimits
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Zoom uses a one-axis description instead of the two-axis one used for pan/tilt, so only
        ''' a single range is available here.
        ''' </summary>
        Private rangeField As Space1DDescription
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Range() As Space1DDescription
            Get
                ' Returns the stored object itself, so editing its members changes this ZoomLimits
                ' in place and raises change events on the inner object only, not "Range" here.
                Return Me.rangeField
            End Get
            Set
                Me.rangeField = value
                Me.RaisePropertyChanged("Range")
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class Space1DDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private uRIField As String
        
        ''' <summary>
        ''' Space1DDescription mirrors Space2DDescription minus the Y axis, with the single range
        ''' written after URI at Order 1.
        ''' </summary>
        Private xRangeField As FloatRange
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=0)>  _
        Public Property URI() As String
            Get
                Return Me.uRIField
            End Get
            Set
                Me.uRIField = value
                Me.RaisePropertyChanged("URI")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property XRange() As FloatRange
            Get
                Return Me.xRangeField
            End Get
            Set
                Me.xRangeField = value
                Me.RaisePropertyChanged("XRange")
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class PTZConfigurationExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This Any carries no namespace filter, so on reading it gathers unmapped child elements
        ''' from any namespace; at Order 0 they are written before PTControlDirection and Extension.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        ''' <summary>
        ''' The property shares its name with its type; while it is Nothing the element is omitted
        ''' and no direction settings are sent.
        ''' </summary>
        Private pTControlDirectionField As PTControlDirection
        
        ''' <summary>
        ''' Holds the next nested extension level and is written last, after the wildcard elements
        ''' and PTControlDirection.
        ''' </summary>
        Private extensionField As PTZConfigurationExtension2
        
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                ' The array is stored by reference, so changing its elements later leaves the
                ' event unraised; assign a new array to notify listeners.
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property PTControlDirection() As PTControlDirection
            Get
                Return Me.pTControlDirectionField
            End Get
            Set
                Me.pTControlDirectionField = value
                Me.RaisePropertyChanged("PTControlDirection")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Extension() As PTZConfigurationExtension2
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
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class PTControlDirection
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written first in the control-direction element, ahead of Reverse and Extension, per
        ''' their Order values.
        ''' </summary>
        Private eFlipField As EFlip
        
        Private reverseField As Reverse
        
        Private extensionField As PTControlDirectionExtension
        
        ''' <summary>
        ''' Collects attributes on this element that no member maps; they are written back
        ''' unchanged, and an empty or Nothing array writes none.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property EFlip() As EFlip
            Get
                Return Me.eFlipField
            End Get
            Set
                Me.eFlipField = value
                ' Replacing the EFlip object raises "EFlip" here, but changing its Mode later only
                ' raises "Mode" on the EFlip object itself.
                Me.RaisePropertyChanged("EFlip")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Reverse() As Reverse
            Get
                Return Me.reverseField
            End Get
            Set
                Me.reverseField = value
                Me.RaisePropertyChanged("Reverse")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Extension() As PTControlDirectionExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAnyAttribute needs an XmlAttribute array; at most one such member per class is
        ''' allowed, and it takes no Order because attributes are not sequenced.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class EFlip
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Mode is the first child element; the members after it only carry wildcard content.
        ''' </summary>
        Private modeField As EFlipMode
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Mode() As EFlipMode
            Get
                Return Me.modeField
            End Get
            Set
                Me.modeField = value
                Me.RaisePropertyChanged("Mode")
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike the unfiltered Any in PTZConfigurationExtension, this one accepts only unmapped
        ''' elements in the schema namespace, so unknown elements from other namespaces are not
        ''' collected here.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute([Namespace]:="http://www.onvif.org/ver10/schema", Order:=1)>  _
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
        ''' Keeps attributes found on the EFlip element that no member maps, so vendor attributes
        ''' survive a round trip.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class Reverse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same pattern as EFlip: a mode first, then wildcard elements and attributes, so both
        ''' direction settings serialize the same way.
        ''' </summary>
        Private modeField As ReverseMode
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Mode() As ReverseMode
            Get
                Return Me.modeField
            End Get
            Set
                Me.modeField = value
                Me.RaisePropertyChanged("Mode")
            End Set
        End Property
        
        ''' <summary>
        ''' Filtered to the schema namespace like EFlip.Any; at Order 1 any captured elements are
        ''' written after Mode.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute([Namespace]:="http://www.onvif.org/ver10/schema", Order:=1)>  _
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
                ' As with other array properties, only assigning a new array raises "AnyAttr";
                ' editing entries of the current array does not.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>  _
    Partial Public Class PTControlDirectionExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Has no typed members, only wildcard elements and attributes, so everything inside the
        ''' extension element is kept as raw XML nodes that callers must read themselves.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Because this is the only element member, Order 0 has nothing to sequence against, but it
        ''' keeps the same Order rule as the other types.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute([Namespace]:="http://www.onvif.org/ver10/schema", Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                ' Listeners receive "Any" whenever the array reference is replaced, including when
                ' it is set to Nothing to clear the captured content.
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
        
        ''' <summary>
        ''' Each class declares its own event and raiser instead of sharing a base class; a change
        ''' to the notification pattern has to be repeated in every class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so only this class or a derived class can raise the event, for example after
        ''' changing a field directly.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                ' Handlers run on the thread that called the setter, so a UI binding updated from
                ' a background thread must marshal the call itself.
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
