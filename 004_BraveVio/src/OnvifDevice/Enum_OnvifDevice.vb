Imports System.Xml.Serialization

Namespace OnvifDevice
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")> _
    Public Enum AutoFocusMode

        '''<remarks/>
        [AUTO]

        '''<remarks/>
        MANUAL
    End Enum


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")> _
    Public Enum BacklightCompensationMode

        '''<remarks/>
        OFF

        '''<remarks/>
        [ON]
    End Enum


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.onvif.org/ver10/schema")> _
    Public Enum CapabilityCategory

        '''<remarks/>
        All

        '''<remarks/>
        Analytics

        '''<remarks/>
        Device

        '''<remarks/>
        Events

        '''<remarks/>
        Imaging

        '''<remarks/>
        Media

        '''<remarks/>
        PTZ
    End Enum

End Namespace
