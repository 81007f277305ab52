Imports System.Net
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports SKeyLib

''' <summary>
''' Keeps the program's licensing state in one shared place: option states filled by
''' SKeyReader.GetLicenseOptions, stored licenses parsed from serial keys, and the serial numbers of
''' connected devices. LM_Init must run first, since UpdateActiveLicense returns early until it sets
''' isInit. Each add, delete or device reload that changes state reruns UpdateActiveLicense. That
''' method resets every option, reapplies options from licenses whose device is present and whose
''' days remain, then raises LM_Updated. The LM_Unlocked_ properties only read the resulting option
''' states, so callers should query them again after the event.
''' </summary>
Public Module LicenseModule
    Public Event LM_Updated As EventHandler

#Region "Public Interface"
    ''' <summary>
    ''' Read-only wrappers over the live lists, so they reflect later changes but cannot be used to
    ''' modify them.
    ''' </summary>
    Public ReadOnly Property LM_AppliedOptions As ReadOnlyCollection(Of LicenseOption)
        Get
            Return appliedoptions.AsReadOnly
        End Get
    End Property
    Public ReadOnly Property LM_StoredLicenses As ReadOnlyCollection(Of License)
        Get
            Return storedlicenses.AsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' True only when the named option exists and is active, meaning it is unlocked with an
    ''' expiration still in the future; each LM_Unlocked_ property below repeats this lookup for its
    ''' own option name.
    ''' </summary>
    Public ReadOnly Property LM_Unlocked_Base As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.AxDDM3.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_DCIEM As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_DCIEM.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_USN As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_USN.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_TelriNex As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_TelriNex.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_MT92 As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_MT92.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_Norwegian As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_Norwegian.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property LM_Unlocked_GPS As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_GPS.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_Analox As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_Analox.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_SatSystems As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_SatSystems.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property LM_Unlocked_Cygnus As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_Cygnus.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property LM_Unlocked_CustomReport1 As Boolean
        Get
            Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.CustomReport1.Name)
            If opt IsNot Nothing AndAlso opt.OptionActive Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


    ''' <summary>
    ''' Resolves the key through LM_GetLicenseFromSerialKey; an empty or unreadable key yields
    ''' Nothing, which the overload below ignores.
    ''' </summary>
    Public Sub LM_AddLicense(ByVal serialkey As String)
        'check if key and device id are valid try create license
        LM_AddLicense(LM_GetLicenseFromSerialKey(serialkey))
    End Sub
    ''' <summary>
    ''' Duplicates are caught by List.Contains, which uses License's own equality; a license already
    ''' stored is not added again, and no update runs.
    ''' </summary>
    Public Sub LM_AddLicense(ByVal lic As License)
        'check if lic is valid and does not already exist
        If lic IsNot Nothing Then
            If Not storedlicenses.Contains(lic) Then
                storedlicenses.Add(lic)
                'update
                UpdateActiveLicense()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resolves the key the same way as adding, so a key already stored returns the stored object
    ''' and can then be found and removed.
    ''' </summary>
    Public Sub LM_DeleteLicense(ByVal serialkey As String)
        'check if key and device id are valid try create license
        LM_DeleteLicense(LM_GetLicenseFromSerialKey(serialkey))
    End Sub
    Public Sub LM_DeleteLicense(ByVal lic As License)
        'check if lic is valid and exists
        If lic IsNot Nothing Then
            If storedlicenses.Contains(lic) Then
                storedlicenses.Remove(lic)
                'update
                UpdateActiveLicense()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the option list and device serials, then adds any given keys without a per-key
    ''' update; stored licenses from earlier calls are kept, not cleared.
    ''' </summary>
    Public Sub LM_Init(ByVal serials As List(Of String), Optional ByVal skeys As List(Of String) = Nothing)
        appliedoptions.Clear()
        Dim r As New SKeyReader("")
        r.GetLicenseOptions(appliedoptions)

        ' Device serial access is wrapped in deviceserialslock here, in LM_ReLoadPartnerDevices
        ' and in the matching loop of UpdateActiveLicense.
        SyncLock deviceserialslock
            deviceserials.Clear()


            For Each serial In serials
                deviceserials.Add(serial)
            Next
        End SyncLock
        If skeys IsNot Nothing Then
            For Each skey In skeys
                Dim lic = LM_GetLicenseFromSerialKey(skey)
                If lic IsNot Nothing AndAlso Not storedlicenses.Contains(lic) Then
                    storedlicenses.Add(lic)
                End If
            Next
        End If
        isInit = True
        ' Runs only after isInit is set, so this single call applies all licenses gathered above.
        UpdateActiveLicense()
    End Sub
    ''' <summary>
    ''' Replaces the device serial list and reapplies licenses; a license that matched earlier keeps
    ''' MatchFound even if its device is no longer listed.
    ''' </summary>
    Public Sub LM_ReLoadPartnerDevices(ByVal serials As List(Of String))
        SyncLock deviceserialslock
            deviceserials.Clear()
            For Each serial In serials
                deviceserials.Add(serial)
            Next
        End SyncLock
        UpdateActiveLicense()
    End Sub
    ''' <summary>
    ''' A stored license with the same key is returned before any parsing, so repeated calls with a
    ''' known key give the same object.
    ''' </summary>
    Public Function LM_GetLicenseFromSerialKey(ByVal serialkey As String) As License
        If String.IsNullOrWhiteSpace(serialkey) Then
            Return Nothing
        End If
        'check if license already exists
        For Each lic In storedlicenses
            If lic.SerialKey = serialkey Then
                Return lic
            End If
        Next
        Dim r As New SKeyReader(serialkey)
        ' A DeviceID of 0 is treated as a key that could not be read.
        If r.DeviceID = 0 Then
            Return Nothing
        End If
        Return New License(r)
    End Function
#End Region
    'private job
    Private Sub UpdateActiveLicense()
        ' Before LM_Init this does nothing, so adds and deletes made earlier only change the
        ' stored list.
        If Not isInit Then Return
        ' Every option is reset to locked with no expiration first, so the loop below rebuilds the
        ' state from scratch.
        For Each opt In appliedoptions
            opt.Update(False, Nothing)
        Next
        For Each lic In storedlicenses
            ' Matching is sticky: once a license matches a device serial it is never reset to
            ' unmatched here.
            If Not lic.MatchFound Then
                SyncLock deviceserialslock
                    For Each serial In deviceserials
                        If serial = lic.MatchingDevice Then
                            lic.SetMatchFound(True)
                        End If
                    Next
                End SyncLock

            End If
            ' When several licenses unlock the same option, the latest expiration wins, because an
            ' option is overwritten only if it has no expiration yet or an earlier one; licenses
            ' ending in March and June leave June, in either order.
            If lic.MatchFound AndAlso lic.DaysLeft > 0 Then
                For Each licopt In lic.Options
                    ' License options whose names are not among the applied options are skipped.
                    Dim opt = appliedoptions.Find(Function(c) c.Name = licopt.Name)
                    If opt IsNot Nothing Then
                        If licopt.Unlocked Then
                            If opt.Expiration = Nothing OrElse opt.Expiration < licopt.Expiration Then
                                opt.Update(licopt.Unlocked, licopt.Expiration)
                            End If
                        End If
                    End If

                Next
            End If
        Next
        'keep online licensed device from crippling
        RaiseEvent LM_Updated(Nothing, Nothing)
        ' After the license pass, the machine's public address is fetched with a three-second
        ' timeout and compared with a resolved host address and two fixed addresses. On a match,
        ' every listed option is unlocked with a fixed expiration. Any failure, such as no
        ' network, is swallowed and leaves the license-based state as it was.
        Try
            Dim s As String = (New WebClientTimed()).DownloadString("https://checkip.amazonaws.com").Trim
            ' Takes the first address the host name resolves to; a lookup error or an empty result
            ' throws and lands in the Catch.
            Dim deviceserial As String = Dns.GetHostAddresses("vpn.example")(0).ToString()
            For Each pserial In {deviceserial, "203.0.113.10", "203.0.113.11"}
                If pserial = s Then
                    Dim exp = New Date(2030, 1, 1)

                    Dim opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.AxDDM3.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.CustomReport1.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_GPS.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_Analox.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_Cygnus.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Sensors_SatSystems.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)

                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_DCIEM.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_TelriNex.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_MT92.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_Norwegian.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)
                    opt = appliedoptions.Find(Function(c) c.Name = AxDDMKeyOptions.Table_USN.Name)
                    If opt IsNot Nothing Then opt.Update(True, exp)

                End If
            Next
        Catch ex As Exception
            'no error needed
        Finally
            'keep online licensed device from crippling
            RaiseEvent LM_Updated(Nothing, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' WebClient whose requests use Timeout milliseconds, 3000 by default.
    ''' </summary>
    Public Class WebClientTimed : Inherits WebClient

        Public Property Timeout As Integer

        Public Sub New()
            MyClass.New(3000)
        End Sub

        Public Sub New(ByVal timeoutValue As Integer)
            MyClass.Timeout = timeoutValue
        End Sub

        ''' <summary>
        ''' The timeout is set on each request as it is created, because WebClient itself has no
        ''' timeout property.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal address As System.Uri) As System.Net.WebRequest
            Dim webRequest = MyBase.GetWebRequest(address)
            If webRequest IsNot Nothing Then
                webRequest.Timeout = Me.Timeout
            End If
            Return webRequest
        End Function

    End Class

    Private deviceserials As New List(Of String)
    Private deviceserialslock As New Object
    ''' <summary>
    ''' Lookups use List.Find by Name, so only the first entry with a given name is ever read or
    ''' updated.
    ''' </summary>
    Private appliedoptions As New List(Of LicenseOption)
    ''' <summary>
    ''' Membership checks rely on License equality; see LM_AddLicense and LM_DeleteLicense.
    ''' </summary>
    Private storedlicenses As New List(Of License)
    Private isInit As Boolean = False

    ''' <summary>
    ''' Serves SKeyLib from an embedded resource when normal assembly resolution fails; the Handles
    ''' clause depends on the WithEvents Domain field below.
    ''' </summary>
    Private Function DomainCheck(ByVal Sender As Object, ByVal e As ResolveEventArgs) As Assembly Handles Domain.AssemblyResolve
        If e.Name.Contains("SKeyLib") Then Return Assembly.Load(My.Resources.SKeyLib)
        Return Nothing
    End Function
    Private WithEvents Domain As AppDomain = AppDomain.CurrentDomain
End Module
