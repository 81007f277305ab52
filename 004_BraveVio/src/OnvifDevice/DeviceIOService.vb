' Defines dynamic DNS settings and the open-ended extension blocks of dynamic DNS and NTP
' information as classes that XmlSerializer maps to XML. Each class implements
' INotifyPropertyChanged on its own, with its own event and RaisePropertyChanged helper, since
' none derives from a shared base. DynamicDNSInformation reaches DynamicDNSInformationExtension
' through its Extension property. Both extension classes are plain containers whose Any array
' keeps whatever child elements arrive.
Namespace OnvifDevice
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class DynamicDNSInformationExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Holds every child element of the extension as raw XmlElement nodes, since no property
        ''' maps them. When it is Nothing, an extension that is present is written as an empty
        ''' element.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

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

        ''' <summary>
        ''' Each class in this file declares its own copy of this helper because none shares a base
        ''' class. The local copy on the next line keeps the call from seeing a handler list emptied
        ''' by another thread after the Nothing test.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Type, Name, TTL and Extension are written in Order 0 to 3. Type is an enum element with no
    ''' Specified flag, so it is always written. The string members and Extension are omitted when
    ''' Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class DynamicDNSInformation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private typeField As DynamicDNSType

        Private nameField As String

        Private tTLField As String

        Private extensionField As DynamicDNSInformationExtension

        Private anyAttrField() As System.Xml.XmlAttribute

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Type() As DynamicDNSType
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As DynamicDNSType)
                Me.typeField = value
                Me.RaisePropertyChanged("Type")
            End Set
        End Property

        ''' <summary>
        ''' DataType token marks the element as xs:token, a string without line breaks or tabs and
        ''' without leading, trailing or doubled spaces.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token", Order:=1)>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
                Me.RaisePropertyChanged("Name")
            End Set
        End Property

        ''' <summary>
        ''' Kept as a String with DataType duration, so it carries XML Schema duration text, for
        ''' example PT1H for one hour, rather than a TimeSpan. Converting the value is left to the
        ''' code that reads or sets it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="duration", Order:=2)>
        Public Property TTL() As String
            Get
                Return Me.tTLField
            End Get
            Set(ByVal value As String)
                Me.tTLField = value
                Me.RaisePropertyChanged("TTL")
            End Set
        End Property

        ''' <summary>
        ''' Left Nothing, no Extension element is written; when present, its content is whatever its
        ''' Any array holds.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property Extension() As DynamicDNSInformationExtension
            Get
                Return Me.extensionField
            End Get
            Set(ByVal value As DynamicDNSInformationExtension)
                Me.extensionField = value
                Me.RaisePropertyChanged("Extension")
            End Set
        End Property

        ''' <summary>
        ''' Catches attributes on the element that no property maps, so they are written back on the
        ''' next serialization.
        ''' </summary>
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

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Same shape as DynamicDNSInformationExtension: a single Any array for unmapped child
    ''' elements, plus its own notification helper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")>
    Public Class NTPInformationExtension
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private anyField() As System.Xml.XmlElement

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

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

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class


End Namespace
