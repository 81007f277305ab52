' Holds license data read once from an SKeyReader at construction: serial key, expiration date,
' device ID and the options the reader adds to a list. Two flags, match found and the AxDDM2 flag,
' start False and are set afterwards only through Friend setters. DaysLeft and Expired are
' recomputed from the current time on every read.
Imports SKeyLib

Public Class License

    Private _options As List(Of LicenseOption)
    Private _SerialKey As String
    Private _ExpirationDate As Date
    Private _MatchingDevice As String
    Private _MatchFound As Boolean
    Private _AxDDM2License As Boolean


    ReadOnly Property SerialKey As String
        Get
            Return _SerialKey
        End Get
    End Property

    ReadOnly Property ExpirationDate As Date
        Get
            Return _ExpirationDate
        End Get
    End Property

    ReadOnly Property MatchingDevice As String
        Get
            Return _MatchingDevice
        End Get
    End Property

    ReadOnly Property MatchFound As Boolean
        Get
            Return _MatchFound
        End Get
    End Property


    ReadOnly Property AxDDM2License As Boolean
        Get
            Return _AxDDM2License
        End Get
    End Property


    ReadOnly Property DaysLeft As Integer
        Get
            Dim result As Integer

            ' Partial days round up, so 2.1 days remaining gives 3; a past date gives a negative
            ' value, which is clamped to 0.
            result = CInt(Math.Ceiling(ExpirationDate.Subtract(Now).TotalDays))
            If result < 0 Then result = 0

            Return result
        End Get
    End Property

    ReadOnly Property Options As ObjectModel.ReadOnlyCollection(Of LicenseOption)
        Get
            ' Callers get a read-only wrapper over the internal list and cannot add or remove
            ' options.
            Return _options.AsReadOnly
        End Get
    End Property


    ReadOnly Property Expired As Boolean
        Get
            ' A fraction of a day left still counts as 1, so this becomes True only once the
            ' expiration time has passed.
            If DaysLeft > 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Friend Sub New(ByVal keyreader As SKeyReader)
        _SerialKey = keyreader.SerialKey
        _ExpirationDate = keyreader.Expiration
        _MatchingDevice = keyreader.DeviceID

        ' The list is created first because the reader fills it in place.
        _options = New List(Of LicenseOption)
        Call keyreader.GetLicenseOptions(_options)
    End Sub


    Friend Sub SetMatchFound(ByVal value As Boolean)
        _MatchFound = value
    End Sub


    Friend Sub SetAxDDM2License(ByVal value As Boolean)
        _AxDDM2License = value
    End Sub

End Class
