' Stand-in for the maker's key library SKeyLib, which cannot be had here. It decodes no key:
' every key is refused, so no key names a device (Value2 = 0, read by the caller as no valid key),
' carries an expiry date (Value1 = 0) or enables an option. Nothing it is given can change that.

' A key of one product, given as text.
Public Class SKey

    Public Property KeyCode As String

    Public Sub New(ByVal productcode As String)
    End Sub

    ' Expiry date of the key as yyyyMMdd; 0 as no key is decoded here.
    Public ReadOnly Property Value1 As Long
        Get
            Return 0
        End Get
    End Property

    ' Device the key is bound to; 0 as no key is decoded here.
    Public ReadOnly Property Value2 As Long
        Get
            Return 0
        End Get
    End Property

    ' Whether the key enables the option at this index; never, as no key is decoded here.
    Public Function OptionEnabled(ByVal index As Integer) As Boolean
        Return False
    End Function

End Class

' An option a key can carry: its name and its place in the key.
Public Class KeyOption

    Public ReadOnly Property Name As String
    Public ReadOnly Property Index As Integer

    Public Sub New(ByVal name As String, ByVal index As Integer)
        Me.Name = name
        Me.Index = index
    End Sub

End Class
