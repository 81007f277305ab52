' Wraps an SKey built from the given key code and exposes its key code, Value2 as a device ID, and
' an expiration date parsed from Value1. The constructor fixes a list of key options, and
' GetLicenseOptions turns each one into a LicenseOption that carries its enabled flag and that
' shared expiration.
Imports SKeyLib

Friend Class SKeyReader

    Private skey As SKey
    Private options As List(Of KeyOption)

    Friend Sub New(key As String)
        skey = New SKey("MivaVo")
        ' A null or blank key leaves KeyCode unset, and any other key is upper-cased first.
        If Not String.IsNullOrWhiteSpace(key) Then
            skey.KeyCode = key.ToUpper
        End If

        options = New List(Of KeyOption)
        options.Add(AxDDMKeyOptions.CustomReport1)

        options.Add(AxDDMKeyOptions.Sensors_Analox)
        options.Add(AxDDMKeyOptions.Sensors_SatSystems)
        options.Add(AxDDMKeyOptions.Sensors_Cygnus)
        options.Add(AxDDMKeyOptions.Sensors_GPS)
        options.Add(AxDDMKeyOptions.Table_DCIEM)
        options.Add(AxDDMKeyOptions.Table_USN)
        options.Add(AxDDMKeyOptions.Table_TelriNex)
        options.Add(AxDDMKeyOptions.Table_MT92)
        options.Add(AxDDMKeyOptions.Table_Norwegian)
        options.Add(AxDDMKeyOptions.AxDDM3)

        Try
            Dim dte As String = skey.Value1.ToString
            ' Value1 is read as yyyyMMdd: characters 0-3 give the year, 4-5 the month and 6-7 the
            ' day, and anything past eight characters is ignored. Shorter text leaves the
            ' expiration at its default.
            If dte.Length >= 8 Then
                Dim newdte As String = dte.Substring(0, 4) & "-" & dte.Substring(4, 2) & "-" & dte.Substring(6, 2)
                _Expiration = DateTime.ParseExact(newdte, "yyyy-MM-dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            End If

        Catch ex As Exception
            ' Nothing for a DateTime is DateTime.MinValue, so a parse failure gives the same
            ' result as a short Value1.
            _Expiration = Nothing
        End Try

    End Sub

    Friend ReadOnly Property SerialKey() As String
        Get
            Return skey.KeyCode
        End Get
    End Property

    Friend ReadOnly Property DeviceID() As String
        Get
            Return skey.Value2.ToString
        End Get
    End Property


    Private _Expiration As DateTime
    Friend ReadOnly Property Expiration As DateTime
        Get
            Return _Expiration
        End Get
    End Property

    Friend Sub GetLicenseOptions(ByRef licenseoptions As List(Of LicenseOption))
        ' A null list is skipped rather than created, and the caller's reference is never
        ' reassigned.
        If licenseoptions IsNot Nothing Then
            For Each opt As KeyOption In options
                Dim lno As New LicenseOption(opt.Name, skey.OptionEnabled(opt.Index), Expiration)
                licenseoptions.Add(lno)
            Next
        End If
    End Sub


End Class
