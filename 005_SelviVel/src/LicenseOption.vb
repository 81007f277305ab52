''' <summary>
''' Holds one option's name, unlock flag and expiration, changed only through Update inside the
''' assembly; OptionActive tells whether it currently applies.
''' </summary>
Public Class LicenseOption
    Public ReadOnly Property Name As String
    Public ReadOnly Property Unlocked As Boolean
    Public ReadOnly Property Expiration As Date
    Public ReadOnly Property OptionActive As Boolean
        Get
            ' A default expiration counts as inactive even when unlocked.
            If Unlocked And (Expiration <> Nothing AndAlso Expiration > Now) Then Return True
            Return False
        End Get
    End Property
    Friend Sub New(ByVal name As String, ByVal unlocked As Boolean, ByVal expiration As Date)
        Me.Name = name
        Me.Unlocked = unlocked
        Me.Expiration = expiration
    End Sub
    Friend Sub Update(ByVal unlocked As Boolean, ByVal expiration As Date)
        Me._Unlocked = unlocked
        Me._Expiration = expiration
    End Sub


End Class
