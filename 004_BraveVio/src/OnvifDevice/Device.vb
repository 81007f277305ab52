' Maps ONVIF PTZ node and coordinate-space descriptions to and from XML through XmlSerializer, and
' every class reports each property assignment through INotifyPropertyChanged. One branch starts
' at PTZNodeExtension, which holds a PTZPresetTourSupported (with its own extension) and a
' PTZNodeExtension2 for further content. The other branch is PTZSpaces, which holds arrays of
' Space2DDescription and Space1DDescription, and each of those bounds its axes with FloatRange
' pairs. Each setter stores the value first and only then calls its class's RaisePropertyChanged,
' so handlers read the new value. The Order numbers on the element attributes fix the sequence in
' which child elements are written.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace OnvifDevice
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class PTZNodeExtension2
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Collects child elements that no declared member matches. The attribute on Any restricts
        ''' capture to the schema namespace, so elements from other namespaces are not collected
        ''' here, unlike the Any members of the other extension classes.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute([Namespace]:="http://www.onvif.org/ver10/schema", Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                ' Returns the stored array itself, so changing its items from outside alters this
                ' object without any PropertyChanged notification.
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                ' Raised after the assignment, so a handler that reads Any already sees the new
                ' array.
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers are stored in the hidden PropertyChangedEvent field that Visual Basic creates
        ''' for this event, and RaisePropertyChanged reads that field.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate into a local first, so a handler removed on another thread
            ' between the check and the call cannot leave a null reference to invoke.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' The field is Nothing while no handler is attached, and in that case the notification
            ' is skipped.
            If (Not (handler) Is Nothing) Then
                ' Passes this instance as sender and the property name exactly as the setter
                ' spelled it, so listeners that compare names depend on those literals.
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class PTZPresetTourSupportedExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Unlike PTZNodeExtension2, the attribute here names no namespace, so unmatched elements
        ''' from any namespace are kept.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                ' No comparison with the old value is made, so assigning the same array again
                ' still raises the event.
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same local-copy pattern as the other classes: the snapshot protects the null check
            ' against concurrent unsubscription.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class PTZPresetTourSupported
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Value type with default 0. Without a matching Specified member, XmlSerializer always
        ''' writes it, even when it was never set. Nothing checks it against the number of
        ''' operations listed.
        ''' </summary>
        Private maximumNumberOfPresetToursField As Integer
        
        ''' <summary>
        ''' The named element attribute makes each PTZPresetTourOperation element repeat directly
        ''' under the parent with no wrapper. For example, three such elements give an array of
        ''' length 3, and Nothing means none were present.
        ''' </summary>
        Private pTZPresetTourOperationField() As PTZPresetTourOperation
        
        ''' <summary>
        ''' Optional child. When it is Nothing, no Extension element is written, and reading XML
        ''' without one leaves it Nothing.
        ''' </summary>
        Private extensionField As PTZPresetTourSupportedExtension
        
        ''' <summary>
        ''' Receives the attributes on this element that match no declared member, so they survive a
        ''' read-then-write round trip.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property MaximumNumberOfPresetTours() As Integer
            Get
                Return Me.maximumNumberOfPresetToursField
            End Get
            Set
                Me.maximumNumberOfPresetToursField = value
                ' Fires on every assignment, including the one XmlSerializer makes while reading
                ' the value from XML.
                Me.RaisePropertyChanged("MaximumNumberOfPresetTours")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PTZPresetTourOperation", Order:=1)>  _
        Public Property PTZPresetTourOperation() As PTZPresetTourOperation()
            Get
                Return Me.pTZPresetTourOperationField
            End Get
            Set
                ' Replaces the whole array reference. Changing a single entry in place does not
                ' pass through here and raises nothing.
                Me.pTZPresetTourOperationField = value
                Me.RaisePropertyChanged("PTZPresetTourOperation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Extension() As PTZPresetTourSupportedExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                ' Only replacing the reference notifies here. Changes inside the extension object
                ' raise events on that object, not on this one.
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
                Me.anyAttrField = value
                ' Notifies under the name "AnyAttr", which matches the property name.
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The snapshot keeps the null check and the call working on the same delegate.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Partial Class PTZNodeExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order 0 puts these captured elements ahead of SupportedPresetTour and Extension when the
        ''' object is written.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        ''' <summary>
        ''' Nested preset-tour capabilities. When it is Nothing, the SupportedPresetTour element is
        ''' left out on write.
        ''' </summary>
        Private supportedPresetTourField As PTZPresetTourSupported
        
        ''' <summary>
        ''' Further extension level. Its type keeps unmatched elements only from the schema
        ''' namespace.
        ''' </summary>
        Private extensionField As PTZNodeExtension2
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                ' Listeners learn only that the array reference changed, not which elements
                ' differ.
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property SupportedPresetTour() As PTZPresetTourSupported
            Get
                Return Me.supportedPresetTourField
            End Get
            Set
                Me.supportedPresetTourField = value
                ' Notifications do not bubble up. Handlers on this object are not told when a
                ' property inside the preset-tour object changes.
                Me.RaisePropertyChanged("SupportedPresetTour")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Extension() As PTZNodeExtension2
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                ' The value is stored by reference, so one PTZNodeExtension2 set on two parents is
                ' shared, and an edit through either parent shows in both.
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same snapshot-then-check pattern used throughout, so a concurrent removal of the
            ' last handler is harmless.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class PTZSpacesExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Catch-all for unmatched child elements under a PTZSpaces extension, from any namespace
        ''' because the attribute names none.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                ' Assignment first, notification second, matching every other setter.
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Reads the event's hidden backing field into a local before testing it.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class Space1DDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized with the xs:anyURI data type, but the setter accepts any string without
        ''' checking its form.
        ''' </summary>
        Private uRIField As String
        
        ''' <summary>
        ''' Holds the reference it is given. Changes to Min or Max inside the FloatRange raise
        ''' events on the FloatRange, not on this description.
        ''' </summary>
        Private xRangeField As FloatRange
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=0)>  _
        Public Property URI() As String
            Get
                Return Me.uRIField
            End Get
            Set
                Me.uRIField = value
                ' The literal passed here must match the property name for binding listeners to
                ' react.
                Me.RaisePropertyChanged("URI")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property XRange() As FloatRange
            Get
                Return Me.xRangeField
            End Get
            Set
                Me.xRangeField = value
                ' Assigning Nothing is accepted and also notifies. On write, the XRange element is
                ' then omitted.
                Me.RaisePropertyChanged("XRange")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' The notification is skipped while no handler is attached.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class FloatRange
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Single with default 0. Nothing enforces Min &lt;= Max, so a range such as Min 1, Max -1
        ''' is stored and written as given.
        ''' </summary>
        Private minField As Single
        
        ''' <summary>
        ''' Written after Min because of its higher Order. For example, Min -1 and Max 1 produce a
        ''' Min element followed by a Max element.
        ''' </summary>
        Private maxField As Single
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Min() As Single
            Get
                Return Me.minField
            End Get
            Set
                Me.minField = value
                ' Each bound notifies separately, so setting both raises two events, and a handler
                ' run between them can see a mixed old and new pair.
                Me.RaisePropertyChanged("Min")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Max() As Single
            Get
                Return Me.maxField
            End Get
            Set
                Me.maxField = value
                ' Raised even when the new value equals the old one, because no comparison is
                ' made.
                Me.RaisePropertyChanged("Max")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Guards against invoking a delegate that is Nothing when no handler is subscribed.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class Space2DDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Identifies the space. As in the 1D form, only its XML data type is declared and the
        ''' setter does no validation.
        ''' </summary>
        Private uRIField As String
        
        ''' <summary>
        ''' The Order values place XRange before YRange, and both follow the URI.
        ''' </summary>
        Private xRangeField As FloatRange
        
        ''' <summary>
        ''' Second axis range, kept by reference like XRange. Its own Min and Max changes are not
        ''' reported by this class.
        ''' </summary>
        Private yRangeField As FloatRange
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=0)>  _
        Public Property URI() As String
            Get
                Return Me.uRIField
            End Get
            Set
                Me.uRIField = value
                ' Same notify-after-store rule as every setter in these classes.
                Me.RaisePropertyChanged("URI")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property YRange() As FloatRange
            Get
                Return Me.yRangeField
            End Get
            Set
                Me.yRangeField = value
                ' Passing Nothing notifies and drops the YRange element from later output.
                Me.RaisePropertyChanged("YRange")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Uses the local snapshot for both the test and the call.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class PTZSpaces
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Each array takes its repeated elements without a wrapper. Pan/tilt position, translation
        ''' and velocity spaces use the 2D description, while the zoom spaces use the 1D one.
        ''' </summary>
        Private absolutePanTiltPositionSpaceField() As Space2DDescription
        
        ''' <summary>
        ''' Zoom spaces are one-dimensional, so only an XRange applies to each entry.
        ''' </summary>
        Private absoluteZoomPositionSpaceField() As Space1DDescription
        
        Private relativePanTiltTranslationSpaceField() As Space2DDescription
        
        Private relativeZoomTranslationSpaceField() As Space1DDescription
        
        ''' <summary>
        ''' Both velocity arrays are serialized after the relative translation arrays, as the Order
        ''' values set.
        ''' </summary>
        Private continuousPanTiltVelocitySpaceField() As Space2DDescription
        
        Private continuousZoomVelocitySpaceField() As Space1DDescription
        
        ''' <summary>
        ''' Uses the 1D description even though it concerns pan/tilt, so a speed space has a single
        ''' XRange rather than separate pan and tilt ranges.
        ''' </summary>
        Private panTiltSpeedSpaceField() As Space1DDescription
        
        ''' <summary>
        ''' Holds the last of the eight space arrays. Order 7 places it just before Extension.
        ''' </summary>
        Private zoomSpeedSpaceField() As Space1DDescription
        
        ''' <summary>
        ''' Extension comes last among the elements, at Order 8. When it is Nothing, it is omitted.
        ''' </summary>
        Private extensionField As PTZSpacesExtension
        
        ''' <summary>
        ''' Holds attributes on the PTZSpaces element that no member maps, so they are kept through
        ''' reading and writing.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("AbsolutePanTiltPositionSpace", Order:=0)>  _
        Public Property AbsolutePanTiltPositionSpace() As Space2DDescription()
            Get
                Return Me.absolutePanTiltPositionSpaceField
            End Get
            Set
                Me.absolutePanTiltPositionSpaceField = value
                ' Replacing the array notifies here, but adding to or editing entries of the
                ' existing array does not.
                Me.RaisePropertyChanged("AbsolutePanTiltPositionSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("AbsoluteZoomPositionSpace", Order:=1)>  _
        Public Property AbsoluteZoomPositionSpace() As Space1DDescription()
            Get
                Return Me.absoluteZoomPositionSpaceField
            End Get
            Set
                Me.absoluteZoomPositionSpaceField = value
                ' The notification name matches the property and its element name.
                Me.RaisePropertyChanged("AbsoluteZoomPositionSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("RelativePanTiltTranslationSpace", Order:=2)>  _
        Public Property RelativePanTiltTranslationSpace() As Space2DDescription()
            Get
                Return Me.relativePanTiltTranslationSpaceField
            End Get
            Set
                Me.relativePanTiltTranslationSpaceField = value
                Me.RaisePropertyChanged("RelativePanTiltTranslationSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("RelativeZoomTranslationSpace", Order:=3)>  _
        Public Property RelativeZoomTranslationSpace() As Space1DDescription()
            Get
                Return Me.relativeZoomTranslationSpaceField
            End Get
            Set
                Me.relativeZoomTranslationSpaceField = value
                Me.RaisePropertyChanged("RelativeZoomTranslationSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ContinuousPanTiltVelocitySpace", Order:=4)>  _
        Public Property ContinuousPanTiltVelocitySpace() As Space2DDescription()
            Get
                Return Me.continuousPanTiltVelocitySpaceField
            End Get
            Set
                Me.continuousPanTiltVelocitySpaceField = value
                ' Fires after the new velocity array is stored, so handlers can read it at once.
                Me.RaisePropertyChanged("ContinuousPanTiltVelocitySpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ContinuousZoomVelocitySpace", Order:=5)>  _
        Public Property ContinuousZoomVelocitySpace() As Space1DDescription()
            Get
                Return Me.continuousZoomVelocitySpaceField
            End Get
            Set
                Me.continuousZoomVelocitySpaceField = value
                Me.RaisePropertyChanged("ContinuousZoomVelocitySpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PanTiltSpeedSpace", Order:=6)>  _
        Public Property PanTiltSpeedSpace() As Space1DDescription()
            Get
                Return Me.panTiltSpeedSpaceField
            End Get
            Set
                Me.panTiltSpeedSpaceField = value
                ' Fires whether or not the new array differs from the old one.
                Me.RaisePropertyChanged("PanTiltSpeedSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ZoomSpeedSpace", Order:=7)>  _
        Public Property ZoomSpeedSpace() As Space1DDescription()
            Get
                Return Me.zoomSpeedSpaceField
            End Get
            Set
                Me.zoomSpeedSpaceField = value
                Me.RaisePropertyChanged("ZoomSpeedSpace")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property Extension() As PTZSpacesExtension
            Get
                Return Me.extensionField
            End Get
            Set
                Me.extensionField = value
                ' Only swapping the extension reference is reported here.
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
                Me.anyAttrField = value
                ' Raised after the attribute array is replaced, including with Nothing.
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The hidden event field is copied so that concurrent unsubscription between the check
            ' and the call cannot cause a null invocation.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                ' Sends this instance as sender and the literal property name as event data.
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
