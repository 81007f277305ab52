' Gives callers a typed client for the Device service contract, and every operation forwards to
' the channel that the ClientBase base class supplies, so the network exchange, serialization and
' fault reporting all happen there. An operation comes in up to four forms. The first is a member
' taking and returning request/response wrapper objects, marked Advanced so editors hide it. The
' second is a convenience overload that builds that wrapper from plain arguments, casts Me to
' Device and unpacks the result. The other two are the asynchronous counterparts of these.
' Synchronous convenience overloads return one unwrapped field and may fill ByRef outputs, while
' asynchronous ones return a task of the whole response wrapper. The class keeps no state of its
' own beyond what ClientBase holds, so call order matters only as the remote device and the
' channel's lifetime require.
Option Strict On
Option Explicit On


Namespace OnvifDevice
    
    ''' <summary>
    ''' Inherits ClientBase(Of Device) and also implements Device, so an instance can be passed
    ''' wherever the Device interface is expected. DebuggerStepThrough makes the debugger step over
    ''' these one-line forwarders instead of into them. The class declares no fields. Creating,
    ''' opening, closing and aborting the channel all belong to ClientBase, so Close, Abort or
    ''' Dispose on the base decide how long calls through this object can work.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class DeviceClient
        Inherits System.ServiceModel.ClientBase(Of Device)
        Implements Device
        
        ''' <summary>
        ''' Finds the endpoint for the Device contract in the application's configuration. With no
        ''' name given, ClientBase expects exactly one matching endpoint entry, so having none or
        ''' several makes construction fail instead of the first call.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the endpoint element with this name from configuration and takes its binding,
        ''' address and behaviors from that entry. A name that matches no entry makes construction
        ''' throw.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and behaviors from the named configuration entry but replaces its
        ''' address with remoteAddress. The base turns the string into an EndpointAddress, so a
        ''' string that is not a valid absolute URI fails here rather than at the first operation
        ''' call.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, but takes a ready EndpointAddress. An address built in code
        ''' can also carry identity or headers, which the string form cannot express.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code, with no configuration entry read. Settings such as
        ''' the security mode, message version and timeouts must therefore already be set on the
        ''' binding passed in.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Explicit implementation of Device.GetServices working on the message wrappers; the
        ''' Advanced attribute hides it from editor completion lists. Both the synchronous
        ''' convenience overload below and any caller holding the client as Device reach the channel
        ''' through this method.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetServices(ByVal request As GetServicesRequest) As GetServicesResponse Implements Device.GetServices
            ' MyBase.Channel gives the channel proxy that ClientBase manages; ClientBase opens it
            ' on first use if it is not already open, so the first operation call can also carry
            ' the connection setup cost. Any exception from the channel passes straight out, since
            ' nothing here catches or retries.
            Return MyBase.Channel.GetServices(request)
        End Function
        
        ''' <summary>
        ''' Convenience form: the caller supplies only the IncludeCapability flag, and the method
        ''' hides both wrappers, returning just the Service array from the response.
        ''' </summary>
        Public Function GetServices(ByVal IncludeCapability As Boolean) As Service()
            Dim inValue As GetServicesRequest = New GetServicesRequest()
            inValue.IncludeCapability = IncludeCapability
            ' Casting Me to Device dispatches through the interface mapping to the method that
            ' implements Device.GetServices, here OnvifDevice_Device_GetServices. That member's
            ' name differs from the public one, so the cast is how the convenience form reaches
            ' it. Every request therefore takes a single path to the channel.
            Dim retVal As GetServicesResponse = CType(Me,Device).GetServices(inValue)
            ' The array is returned exactly as the response holds it; there is no check for an
            ' empty or missing value, so callers should test it before indexing.
            Return retVal.Service
        End Function
        
        ''' <summary>
        ''' Asynchronous twin of the wrapper method. The channel's task is returned without being
        ''' awaited, so completion and any failure are only seen when the caller awaits or inspects
        ''' the task.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetServicesAsync(ByVal request As GetServicesRequest) As System.Threading.Tasks.Task(Of GetServicesResponse) Implements Device.GetServicesAsync
            Return MyBase.Channel.GetServicesAsync(request)
        End Function
        
        ''' <summary>
        ''' Unlike the synchronous overload, this returns a task of the whole GetServicesResponse
        ''' rather than the Service array. For example, after Dim r = Await
        ''' client.GetServicesAsync(True), the services are in r.Service.
        ''' </summary>
        Public Function GetServicesAsync(ByVal IncludeCapability As Boolean) As System.Threading.Tasks.Task(Of GetServicesResponse)
            Dim inValue As GetServicesRequest = New GetServicesRequest()
            inValue.IncludeCapability = IncludeCapability
            Return CType(Me,Device).GetServicesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Operations whose contract already uses plain parameters and return types are implemented
        ''' directly and publicly. They have no wrapper class and no convenience overload, so this
        ''' is the only synchronous entry point for the operation.
        ''' </summary>
        Public Function GetServiceCapabilities() As DeviceServiceCapabilities Implements Device.GetServiceCapabilities
            Return MyBase.Channel.GetServiceCapabilities
        End Function
        
        Public Function GetServiceCapabilitiesAsync() As System.Threading.Tasks.Task(Of DeviceServiceCapabilities) Implements Device.GetServiceCapabilitiesAsync
            Return MyBase.Channel.GetServiceCapabilitiesAsync
        End Function
        
        ''' <summary>
        ''' Here the wrapper member keeps the plain operation name and is still the Implements
        ''' target. It sits beside the ByRef overload below, and overload resolution picks this one
        ''' whenever a GetDeviceInformationRequest is the argument.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetDeviceInformation(ByVal request As GetDeviceInformationRequest) As GetDeviceInformationResponse Implements Device.GetDeviceInformation
            Return MyBase.Channel.GetDeviceInformation(request)
        End Function
        
        ''' <summary>
        ''' Returns the manufacturer and writes the model, firmware version, serial number and
        ''' hardware id into the four ByRef arguments. The Out attributes only describe these as
        ''' outputs to other .NET languages; Visual Basic still passes them by reference. If the
        ''' channel call throws, none of them is assigned, so the caller's variables keep their
        ''' earlier values.
        ''' </summary>
        Public Function GetDeviceInformation(<System.Runtime.InteropServices.Out()> ByRef Model As String, <System.Runtime.InteropServices.Out()> ByRef FirmwareVersion As String, <System.Runtime.InteropServices.Out()> ByRef SerialNumber As String, <System.Runtime.InteropServices.Out()> ByRef HardwareId As String) As String
            Dim inValue As GetDeviceInformationRequest = New GetDeviceInformationRequest()
            ' The request object carries no fields, but an empty GetDeviceInformationRequest must
            ' still be built because the Device method takes one.
            Dim retVal As GetDeviceInformationResponse = CType(Me,Device).GetDeviceInformation(inValue)
            ' The outputs are copied from the response only after the call has returned, and all
            ' four are set before the manufacturer string is handed back as the function result.
            Model = retVal.Model
            FirmwareVersion = retVal.FirmwareVersion
            SerialNumber = retVal.SerialNumber
            HardwareId = retVal.HardwareId
            Return retVal.Manufacturer
        End Function
        
        ''' <summary>
        ''' This async operation has no plain-argument overload, so async callers build the empty
        ''' request themselves and read all five strings, Manufacturer included, from the awaited
        ''' response.
        ''' </summary>
        Public Function GetDeviceInformationAsync(ByVal request As GetDeviceInformationRequest) As System.Threading.Tasks.Task(Of GetDeviceInformationResponse) Implements Device.GetDeviceInformationAsync
            Return MyBase.Channel.GetDeviceInformationAsync(request)
        End Function
        
        ''' <summary>
        ''' All four arguments go to the channel unchanged. UTCDateTime is sent as given and nothing
        ''' here converts a local time to UTC, so its value and Kind are the caller's
        ''' responsibility.
        ''' </summary>
        Public Sub SetSystemDateAndTime(ByVal DateTimeType As SetDateTimeType, ByVal DaylightSavings As Boolean, ByVal TimeZone As TimeZone, ByVal UTCDateTime As Date) Implements Device.SetSystemDateAndTime
            MyBase.Channel.SetSystemDateAndTime(DateTimeType, DaylightSavings, TimeZone, UTCDateTime)
        End Sub
        
        ''' <summary>
        ''' Returns a plain Task because the operation has no result; awaiting it only signals
        ''' completion or rethrows the failure.
        ''' </summary>
        Public Function SetSystemDateAndTimeAsync(ByVal DateTimeType As SetDateTimeType, ByVal DaylightSavings As Boolean, ByVal TimeZone As TimeZone, ByVal UTCDateTime As Date) As System.Threading.Tasks.Task Implements Device.SetSystemDateAndTimeAsync
            Return MyBase.Channel.SetSystemDateAndTimeAsync(DateTimeType, DaylightSavings, TimeZone, UTCDateTime)
        End Function
        
        ''' <summary>
        ''' Returns the SystemDateTime object the channel produces, with no adjustment for the local
        ''' clock or time zone.
        ''' </summary>
        Public Function GetSystemDateAndTime() As SystemDateTime Implements Device.GetSystemDateAndTime
            Return MyBase.Channel.GetSystemDateAndTime
        End Function
        
        Public Function GetSystemDateAndTimeAsync() As System.Threading.Tasks.Task(Of SystemDateTime) Implements Device.GetSystemDateAndTimeAsync
            Return MyBase.Channel.GetSystemDateAndTimeAsync
        End Function
        
        ''' <summary>
        ''' Forwards the FactoryDefaultType value as given. The operation returns nothing, so a
        ''' normal return only means the call raised no error, not what the device did afterwards.
        ''' </summary>
        Public Sub SetSystemFactoryDefault(ByVal FactoryDefault As FactoryDefaultType) Implements Device.SetSystemFactoryDefault
            MyBase.Channel.SetSystemFactoryDefault(FactoryDefault)
        End Sub
        
        Public Function SetSystemFactoryDefaultAsync(ByVal FactoryDefault As FactoryDefaultType) As System.Threading.Tasks.Task Implements Device.SetSystemFactoryDefaultAsync
            Return MyBase.Channel.SetSystemFactoryDefaultAsync(FactoryDefault)
        End Function
        
        ''' <summary>
        ''' Passes the firmware attachment straight to the channel and returns the string the device
        ''' replies with; the string is not parsed or checked here.
        ''' </summary>
        Public Function UpgradeSystemFirmware(ByVal Firmware As AttachmentData) As String Implements Device.UpgradeSystemFirmware
            Return MyBase.Channel.UpgradeSystemFirmware(Firmware)
        End Function
        
        Public Function UpgradeSystemFirmwareAsync(ByVal Firmware As AttachmentData) As System.Threading.Tasks.Task(Of String) Implements Device.UpgradeSystemFirmwareAsync
            Return MyBase.Channel.UpgradeSystemFirmwareAsync(Firmware)
        End Function
        
        ''' <summary>
        ''' Returns the device's reply string. The method neither waits for nor tracks the reboot,
        ''' so any later call on this client depends on the device being reachable again.
        ''' </summary>
        Public Function SystemReboot() As String Implements Device.SystemReboot
            Return MyBase.Channel.SystemReboot
        End Function
        
        Public Function SystemRebootAsync() As System.Threading.Tasks.Task(Of String) Implements Device.SystemRebootAsync
            Return MyBase.Channel.SystemRebootAsync
        End Function
        
        ''' <summary>
        ''' Wrapper-level implementation of Device.RestoreSystem, reached from the BackupFile
        ''' overload below through the interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_RestoreSystem(ByVal request As RestoreSystemRequest) As RestoreSystemResponse Implements Device.RestoreSystem
            Return MyBase.Channel.RestoreSystem(request)
        End Function
        
        ''' <summary>
        ''' Puts the caller's BackupFile array into a RestoreSystemRequest and sends it. The
        ''' response wrapper from the interface call is ignored because this form is a Sub. The
        ''' array is passed by reference, not copied.
        ''' </summary>
        Public Sub RestoreSystem(ByVal BackupFiles() As BackupFile)
            Dim inValue As RestoreSystemRequest = New RestoreSystemRequest()
            inValue.BackupFiles = BackupFiles
            CType(Me,Device).RestoreSystem(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_RestoreSystemAsync(ByVal request As RestoreSystemRequest) As System.Threading.Tasks.Task(Of RestoreSystemResponse) Implements Device.RestoreSystemAsync
            Return MyBase.Channel.RestoreSystemAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns a task of the RestoreSystemResponse wrapper rather than a plain Task, so callers
        ''' can await it like the other wrapper-based async forms.
        ''' </summary>
        Public Function RestoreSystemAsync(ByVal BackupFiles() As BackupFile) As System.Threading.Tasks.Task(Of RestoreSystemResponse)
            Dim inValue As RestoreSystemRequest = New RestoreSystemRequest()
            inValue.BackupFiles = BackupFiles
            Return CType(Me,Device).RestoreSystemAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain name; it coexists with the parameterless overload below,
        ''' and the two are told apart by their argument lists.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetSystemBackup(ByVal request As GetSystemBackupRequest) As GetSystemBackupResponse Implements Device.GetSystemBackup
            Return MyBase.Channel.GetSystemBackup(request)
        End Function
        
        ''' <summary>
        ''' A round trip with an empty request: build it, dispatch through the interface and return
        ''' only BackupFiles. The result has the same BackupFile array type that RestoreSystem
        ''' takes, so it can be passed back there unchanged.
        ''' </summary>
        Public Function GetSystemBackup() As BackupFile()
            Dim inValue As GetSystemBackupRequest = New GetSystemBackupRequest()
            Dim retVal As GetSystemBackupResponse = CType(Me,Device).GetSystemBackup(inValue)
            Return retVal.BackupFiles
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetSystemBackupAsync(ByVal request As GetSystemBackupRequest) As System.Threading.Tasks.Task(Of GetSystemBackupResponse) Implements Device.GetSystemBackupAsync
            Return MyBase.Channel.GetSystemBackupAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the task of the full GetSystemBackupResponse; the BackupFiles array is read from
        ''' the awaited result.
        ''' </summary>
        Public Function GetSystemBackupAsync() As System.Threading.Tasks.Task(Of GetSystemBackupResponse)
            Dim inValue As GetSystemBackupRequest = New GetSystemBackupRequest()
            Return CType(Me,Device).GetSystemBackupAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Forwarded directly; the SystemLogType argument selects which log the channel asks for,
        ''' and the SystemLog object comes back unchanged.
        ''' </summary>
        Public Function GetSystemLog(ByVal LogType As SystemLogType) As SystemLog Implements Device.GetSystemLog
            Return MyBase.Channel.GetSystemLog(LogType)
        End Function
        
        Public Function GetSystemLogAsync(ByVal LogType As SystemLogType) As System.Threading.Tasks.Task(Of SystemLog) Implements Device.GetSystemLogAsync
            Return MyBase.Channel.GetSystemLogAsync(LogType)
        End Function
        
        ''' <summary>
        ''' Returns the SupportInformation object exactly as the channel yields it, with no
        ''' processing here.
        ''' </summary>
        Public Function GetSystemSupportInformation() As SupportInformation Implements Device.GetSystemSupportInformation
            Return MyBase.Channel.GetSystemSupportInformation
        End Function
        
        Public Function GetSystemSupportInformationAsync() As System.Threading.Tasks.Task(Of SupportInformation) Implements Device.GetSystemSupportInformationAsync
            Return MyBase.Channel.GetSystemSupportInformationAsync
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetScopes name, the Implements target that the
        ''' parameterless overload reaches through the interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetScopes(ByVal request As GetScopesRequest) As GetScopesResponse Implements Device.GetScopes
            Return MyBase.Channel.GetScopes(request)
        End Function
        
        ''' <summary>
        ''' The request carries no fields; only the Scopes array of the response is returned, as
        ''' received.
        ''' </summary>
        Public Function GetScopes() As Scope()
            Dim inValue As GetScopesRequest = New GetScopesRequest()
            Dim retVal As GetScopesResponse = CType(Me,Device).GetScopes(inValue)
            Return retVal.Scopes
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetScopesAsync(ByVal request As GetScopesRequest) As System.Threading.Tasks.Task(Of GetScopesResponse) Implements Device.GetScopesAsync
            Return MyBase.Channel.GetScopesAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form returns the whole GetScopesResponse task, so callers read Scopes after
        ''' awaiting.
        ''' </summary>
        Public Function GetScopesAsync() As System.Threading.Tasks.Task(Of GetScopesResponse)
            Dim inValue As GetScopesRequest = New GetScopesRequest()
            Return CType(Me,Device).GetScopesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.SetScopes on the wrappers; the String-array overload below is the
        ''' usual entry point.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetScopes(ByVal request As SetScopesRequest) As SetScopesResponse Implements Device.SetScopes
            Return MyBase.Channel.SetScopes(request)
        End Function
        
        ''' <summary>
        ''' The array goes into SetScopesRequest.Scopes. AddScopes and RemoveScopes below use a
        ''' field named ScopeItem instead, so the three request types are not interchangeable even
        ''' though all carry String arrays.
        ''' </summary>
        Public Sub SetScopes(ByVal Scopes() As String)
            Dim inValue As SetScopesRequest = New SetScopesRequest()
            inValue.Scopes = Scopes
            CType(Me,Device).SetScopes(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetScopesAsync(ByVal request As SetScopesRequest) As System.Threading.Tasks.Task(Of SetScopesResponse) Implements Device.SetScopesAsync
            Return MyBase.Channel.SetScopesAsync(request)
        End Function
        
        ''' <summary>
        ''' The request holds a reference to the caller's array, not a copy, so the array should
        ''' stay unchanged until the returned task completes.
        ''' </summary>
        Public Function SetScopesAsync(ByVal Scopes() As String) As System.Threading.Tasks.Task(Of SetScopesResponse)
            Dim inValue As SetScopesRequest = New SetScopesRequest()
            inValue.Scopes = Scopes
            Return CType(Me,Device).SetScopesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.AddScopes; reached from the String-array overload below through the
        ''' interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_AddScopes(ByVal request As AddScopesRequest) As AddScopesResponse Implements Device.AddScopes
            Return MyBase.Channel.AddScopes(request)
        End Function
        
        ''' <summary>
        ''' Wraps the items into AddScopesRequest.ScopeItem and sends them; the response wrapper is
        ''' discarded because this form is a Sub.
        ''' </summary>
        Public Sub AddScopes(ByVal ScopeItem() As String)
            Dim inValue As AddScopesRequest = New AddScopesRequest()
            inValue.ScopeItem = ScopeItem
            CType(Me,Device).AddScopes(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_AddScopesAsync(ByVal request As AddScopesRequest) As System.Threading.Tasks.Task(Of AddScopesResponse) Implements Device.AddScopesAsync
            Return MyBase.Channel.AddScopesAsync(request)
        End Function
        
        ''' <summary>
        ''' Same wrapping as the synchronous form, but returns the task of the AddScopesResponse
        ''' instead of discarding it.
        ''' </summary>
        Public Function AddScopesAsync(ByVal ScopeItem() As String) As System.Threading.Tasks.Task(Of AddScopesResponse)
            Dim inValue As AddScopesRequest = New AddScopesRequest()
            inValue.ScopeItem = ScopeItem
            Return CType(Me,Device).AddScopesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.RemoveScopes; unlike the other scope setters, its response carries
        ''' data that the overload below hands back.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_RemoveScopes(ByVal request As RemoveScopesRequest) As RemoveScopesResponse Implements Device.RemoveScopes
            Return MyBase.Channel.RemoveScopes(request)
        End Function
        
        ''' <summary>
        ''' The only convenience method here whose input is ByRef: ScopeItem is sent in the request
        ''' and then replaced with the response's ScopeItem array. For example, a variable holding
        ''' an array of two strings afterwards refers to the array the response carried, which is a
        ''' different object from the one passed in.
        ''' </summary>
        Public Sub RemoveScopes(ByRef ScopeItem() As String)
            Dim inValue As RemoveScopesRequest = New RemoveScopesRequest()
            inValue.ScopeItem = ScopeItem
            Dim retVal As RemoveScopesResponse = CType(Me,Device).RemoveScopes(inValue)
            ' Runs only after the call returns. If the call throws, this assignment never happens
            ' and the caller's variable still refers to the original array.
            ScopeItem = retVal.ScopeItem
        End Sub
        
        ''' <summary>
        ''' The async form takes the request wrapper directly and has no plain-argument overload, so
        ''' callers read the returned ScopeItem array from the awaited response.
        ''' </summary>
        Public Function RemoveScopesAsync(ByVal request As RemoveScopesRequest) As System.Threading.Tasks.Task(Of RemoveScopesResponse) Implements Device.RemoveScopesAsync
            Return MyBase.Channel.RemoveScopesAsync(request)
        End Function
        
        ''' <summary>
        ''' The discovery mode has a getter and a setter here and a separate Remote pair below; the
        ''' two pairs are different operations on the channel even though both use the DiscoveryMode
        ''' type.
        ''' </summary>
        Public Function GetDiscoveryMode() As DiscoveryMode Implements Device.GetDiscoveryMode
            Return MyBase.Channel.GetDiscoveryMode
        End Function
        
        Public Function GetDiscoveryModeAsync() As System.Threading.Tasks.Task(Of DiscoveryMode) Implements Device.GetDiscoveryModeAsync
            Return MyBase.Channel.GetDiscoveryModeAsync
        End Function
        
        ''' <summary>
        ''' Forwards the DiscoveryMode value unchanged. Reading it back with GetDiscoveryMode is the
        ''' only way this client offers to confirm the change.
        ''' </summary>
        Public Sub SetDiscoveryMode(ByVal DiscoveryMode As DiscoveryMode) Implements Device.SetDiscoveryMode
            MyBase.Channel.SetDiscoveryMode(DiscoveryMode)
        End Sub
        
        Public Function SetDiscoveryModeAsync(ByVal DiscoveryMode As DiscoveryMode) As System.Threading.Tasks.Task Implements Device.SetDiscoveryModeAsync
            Return MyBase.Channel.SetDiscoveryModeAsync(DiscoveryMode)
        End Function
        
        ''' <summary>
        ''' Distinct from GetDiscoveryMode: this calls the channel's GetRemoteDiscoveryMode
        ''' operation, even though it returns the same DiscoveryMode type.
        ''' </summary>
        Public Function GetRemoteDiscoveryMode() As DiscoveryMode Implements Device.GetRemoteDiscoveryMode
            Return MyBase.Channel.GetRemoteDiscoveryMode
        End Function
        
        Public Function GetRemoteDiscoveryModeAsync() As System.Threading.Tasks.Task(Of DiscoveryMode) Implements Device.GetRemoteDiscoveryModeAsync
            Return MyBase.Channel.GetRemoteDiscoveryModeAsync
        End Function
        
        ''' <summary>
        ''' Sends the value through the remote variant of the operation; SetDiscoveryMode above is
        ''' not affected by this call on the client side.
        ''' </summary>
        Public Sub SetRemoteDiscoveryMode(ByVal RemoteDiscoveryMode As DiscoveryMode) Implements Device.SetRemoteDiscoveryMode
            MyBase.Channel.SetRemoteDiscoveryMode(RemoteDiscoveryMode)
        End Sub
        
        Public Function SetRemoteDiscoveryModeAsync(ByVal RemoteDiscoveryMode As DiscoveryMode) As System.Threading.Tasks.Task Implements Device.SetRemoteDiscoveryModeAsync
            Return MyBase.Channel.SetRemoteDiscoveryModeAsync(RemoteDiscoveryMode)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain name, reached from the parameterless overload below
        ''' through the interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetDPAddresses(ByVal request As GetDPAddressesRequest) As GetDPAddressesResponse Implements Device.GetDPAddresses
            Return MyBase.Channel.GetDPAddresses(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request and returns only the DPAddress array of NetworkHost values, in
        ''' the same type SetDPAddresses accepts.
        ''' </summary>
        Public Function GetDPAddresses() As NetworkHost()
            Dim inValue As GetDPAddressesRequest = New GetDPAddressesRequest()
            Dim retVal As GetDPAddressesResponse = CType(Me,Device).GetDPAddresses(inValue)
            Return retVal.DPAddress
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetDPAddressesAsync(ByVal request As GetDPAddressesRequest) As System.Threading.Tasks.Task(Of GetDPAddressesResponse) Implements Device.GetDPAddressesAsync
            Return MyBase.Channel.GetDPAddressesAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the full response task; the DPAddress array is read from the awaited result.
        ''' </summary>
        Public Function GetDPAddressesAsync() As System.Threading.Tasks.Task(Of GetDPAddressesResponse)
            Dim inValue As GetDPAddressesRequest = New GetDPAddressesRequest()
            Return CType(Me,Device).GetDPAddressesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.SetDPAddresses; the NetworkHost-array overload below builds the
        ''' request for it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetDPAddresses(ByVal request As SetDPAddressesRequest) As SetDPAddressesResponse Implements Device.SetDPAddresses
            Return MyBase.Channel.SetDPAddresses(request)
        End Function
        
        ''' <summary>
        ''' Places the caller's NetworkHost array in SetDPAddressesRequest.DPAddress and sends it;
        ''' an array read from GetDPAddresses can be passed back after editing.
        ''' </summary>
        Public Sub SetDPAddresses(ByVal DPAddress() As NetworkHost)
            Dim inValue As SetDPAddressesRequest = New SetDPAddressesRequest()
            inValue.DPAddress = DPAddress
            CType(Me,Device).SetDPAddresses(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetDPAddressesAsync(ByVal request As SetDPAddressesRequest) As System.Threading.Tasks.Task(Of SetDPAddressesResponse) Implements Device.SetDPAddressesAsync
            Return MyBase.Channel.SetDPAddressesAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form returns the SetDPAddressesResponse task rather than a plain Task.
        ''' </summary>
        Public Function SetDPAddressesAsync(ByVal DPAddress() As NetworkHost) As System.Threading.Tasks.Task(Of SetDPAddressesResponse)
            Dim inValue As SetDPAddressesRequest = New SetDPAddressesRequest()
            inValue.DPAddress = DPAddress
            Return CType(Me,Device).SetDPAddressesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.GetEndpointReference on the wrappers; the ByRef overload below unpacks
        ''' its two fields.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetEndpointReference(ByVal request As GetEndpointReferenceRequest) As GetEndpointReferenceResponse Implements Device.GetEndpointReference
            Return MyBase.Channel.GetEndpointReference(request)
        End Function
        
        ''' <summary>
        ''' Returns the GUID string and writes the response's Any array of raw XML elements to the
        ''' ByRef argument. The elements are passed on untouched, so interpreting them is left to
        ''' the caller.
        ''' </summary>
        Public Function GetEndpointReference(<System.Runtime.InteropServices.Out()> ByRef Any() As System.Xml.XmlElement) As String
            Dim inValue As GetEndpointReferenceRequest = New GetEndpointReferenceRequest()
            Dim retVal As GetEndpointReferenceResponse = CType(Me,Device).GetEndpointReference(inValue)
            Any = retVal.Any
            Return retVal.GUID
        End Function
        
        ''' <summary>
        ''' No plain-argument async overload exists; callers build the empty request and read GUID
        ''' and Any from the awaited response.
        ''' </summary>
        Public Function GetEndpointReferenceAsync(ByVal request As GetEndpointReferenceRequest) As System.Threading.Tasks.Task(Of GetEndpointReferenceResponse) Implements Device.GetEndpointReferenceAsync
            Return MyBase.Channel.GetEndpointReferenceAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the RemoteUser object from the channel unchanged; SetRemoteUser below sends the
        ''' same type.
        ''' </summary>
        Public Function GetRemoteUser() As RemoteUser Implements Device.GetRemoteUser
            Return MyBase.Channel.GetRemoteUser
        End Function
        
        Public Function GetRemoteUserAsync() As System.Threading.Tasks.Task(Of RemoteUser) Implements Device.GetRemoteUserAsync
            Return MyBase.Channel.GetRemoteUserAsync
        End Function
        
        ''' <summary>
        ''' Forwards the RemoteUser object as given; nothing here copies or checks it before
        ''' sending.
        ''' </summary>
        Public Sub SetRemoteUser(ByVal RemoteUser As RemoteUser) Implements Device.SetRemoteUser
            MyBase.Channel.SetRemoteUser(RemoteUser)
        End Sub
        
        Public Function SetRemoteUserAsync(ByVal RemoteUser As RemoteUser) As System.Threading.Tasks.Task Implements Device.SetRemoteUserAsync
            Return MyBase.Channel.SetRemoteUserAsync(RemoteUser)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetUsers name, the Implements target for the parameterless
        ''' overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetUsers(ByVal request As GetUsersRequest) As GetUsersResponse Implements Device.GetUsers
            Return MyBase.Channel.GetUsers(request)
        End Function
        
        ''' <summary>
        ''' Returns only the User array from the response; the request has no fields to fill.
        ''' </summary>
        Public Function GetUsers() As User()
            Dim inValue As GetUsersRequest = New GetUsersRequest()
            Dim retVal As GetUsersResponse = CType(Me,Device).GetUsers(inValue)
            Return retVal.User
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetUsersAsync(ByVal request As GetUsersRequest) As System.Threading.Tasks.Task(Of GetUsersResponse) Implements Device.GetUsersAsync
            Return MyBase.Channel.GetUsersAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the task of the full GetUsersResponse; the User array is its User field.
        ''' </summary>
        Public Function GetUsersAsync() As System.Threading.Tasks.Task(Of GetUsersResponse)
            Dim inValue As GetUsersRequest = New GetUsersRequest()
            Return CType(Me,Device).GetUsersAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.CreateUsers on the wrappers; the overload below is the plain entry
        ''' point.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_CreateUsers(ByVal request As CreateUsersRequest) As CreateUsersResponse Implements Device.CreateUsers
            Return MyBase.Channel.CreateUsers(request)
        End Function
        
        ''' <summary>
        ''' Places the User array into CreateUsersRequest.User; all users travel in one request and
        ''' one channel call.
        ''' </summary>
        Public Sub CreateUsers(ByVal User() As User)
            Dim inValue As CreateUsersRequest = New CreateUsersRequest()
            inValue.User = User
            CType(Me,Device).CreateUsers(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_CreateUsersAsync(ByVal request As CreateUsersRequest) As System.Threading.Tasks.Task(Of CreateUsersResponse) Implements Device.CreateUsersAsync
            Return MyBase.Channel.CreateUsersAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the CreateUsersResponse task. The array is referenced, not copied, so it should
        ''' stay unchanged until the task completes.
        ''' </summary>
        Public Function CreateUsersAsync(ByVal User() As User) As System.Threading.Tasks.Task(Of CreateUsersResponse)
            Dim inValue As CreateUsersRequest = New CreateUsersRequest()
            inValue.User = User
            Return CType(Me,Device).CreateUsersAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.DeleteUsers, reached from the String-array overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteUsers(ByVal request As DeleteUsersRequest) As DeleteUsersResponse Implements Device.DeleteUsers
            Return MyBase.Channel.DeleteUsers(request)
        End Function
        
        ''' <summary>
        ''' Users are identified here by name strings, not User objects, and all names go in a
        ''' single request.
        ''' </summary>
        Public Sub DeleteUsers(ByVal Username() As String)
            Dim inValue As DeleteUsersRequest = New DeleteUsersRequest()
            inValue.Username = Username
            CType(Me,Device).DeleteUsers(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteUsersAsync(ByVal request As DeleteUsersRequest) As System.Threading.Tasks.Task(Of DeleteUsersResponse) Implements Device.DeleteUsersAsync
            Return MyBase.Channel.DeleteUsersAsync(request)
        End Function
        
        ''' <summary>
        ''' Async version of the name-based delete, returning the response wrapper's task.
        ''' </summary>
        Public Function DeleteUsersAsync(ByVal Username() As String) As System.Threading.Tasks.Task(Of DeleteUsersResponse)
            Dim inValue As DeleteUsersRequest = New DeleteUsersRequest()
            inValue.Username = Username
            Return CType(Me,Device).DeleteUsersAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.SetUser on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetUser(ByVal request As SetUserRequest) As SetUserResponse Implements Device.SetUser
            Return MyBase.Channel.SetUser(request)
        End Function
        
        ''' <summary>
        ''' Takes an array of User, the same shape CreateUsers sends, and puts it in
        ''' SetUserRequest.User for one channel call.
        ''' </summary>
        Public Sub SetUser(ByVal User() As User)
            Dim inValue As SetUserRequest = New SetUserRequest()
            inValue.User = User
            CType(Me,Device).SetUser(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetUserAsync(ByVal request As SetUserRequest) As System.Threading.Tasks.Task(Of SetUserResponse) Implements Device.SetUserAsync
            Return MyBase.Channel.SetUserAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the SetUserResponse task built from the same User array wrapping.
        ''' </summary>
        Public Function SetUserAsync(ByVal User() As User) As System.Threading.Tasks.Task(Of SetUserResponse)
            Dim inValue As SetUserRequest = New SetUserRequest()
            inValue.User = User
            Return CType(Me,Device).SetUserAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain name; the parameterless overload below unwraps WsdlUrl
        ''' from it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetWsdlUrl(ByVal request As GetWsdlUrlRequest) As GetWsdlUrlResponse Implements Device.GetWsdlUrl
            Return MyBase.Channel.GetWsdlUrl(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request and returns the WsdlUrl string as received, with no URI parsing.
        ''' </summary>
        Public Function GetWsdlUrl() As String
            Dim inValue As GetWsdlUrlRequest = New GetWsdlUrlRequest()
            Dim retVal As GetWsdlUrlResponse = CType(Me,Device).GetWsdlUrl(inValue)
            Return retVal.WsdlUrl
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetWsdlUrlAsync(ByVal request As GetWsdlUrlRequest) As System.Threading.Tasks.Task(Of GetWsdlUrlResponse) Implements Device.GetWsdlUrlAsync
            Return MyBase.Channel.GetWsdlUrlAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the full response task; read WsdlUrl after awaiting.
        ''' </summary>
        Public Function GetWsdlUrlAsync() As System.Threading.Tasks.Task(Of GetWsdlUrlResponse)
            Dim inValue As GetWsdlUrlRequest = New GetWsdlUrlRequest()
            Return CType(Me,Device).GetWsdlUrlAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member for the password complexity options; the ByRef overload below spreads its
        ''' six fields across a return value and five outputs.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetPasswordComplexityOptions(ByVal request As GetPasswordComplexityOptionsRequest) As GetPasswordComplexityOptionsResponse Implements Device.GetPasswordComplexityOptions
            Return MyBase.Channel.GetPasswordComplexityOptions(request)
        End Function
        
        ''' <summary>
        ''' Returns MinLenRange and writes the uppercase, number and special-character ranges and
        ''' the two support flags to the ByRef arguments. These ranges bound the values that
        ''' SetPasswordComplexityConfiguration sends. For example, the minimum length passed there
        ''' would be expected to fall inside the returned MinLenRange, although nothing here
        ''' enforces that.
        ''' </summary>
        Public Function GetPasswordComplexityOptions(<System.Runtime.InteropServices.Out()> ByRef UppercaseRange As IntRange, <System.Runtime.InteropServices.Out()> ByRef NumberRange As IntRange, <System.Runtime.InteropServices.Out()> ByRef SpecialCharsRange As IntRange, <System.Runtime.InteropServices.Out()> ByRef BlockUsernameOccurrenceSupported As Boolean, <System.Runtime.InteropServices.Out()> ByRef PolicyConfigurationLockSupported As Boolean) As IntRange
            Dim inValue As GetPasswordComplexityOptionsRequest = New GetPasswordComplexityOptionsRequest()
            ' All five outputs are assigned only after this call returns; an exception leaves the
            ' caller's variables untouched.
            Dim retVal As GetPasswordComplexityOptionsResponse = CType(Me,Device).GetPasswordComplexityOptions(inValue)
            UppercaseRange = retVal.UppercaseRange
            NumberRange = retVal.NumberRange
            SpecialCharsRange = retVal.SpecialCharsRange
            BlockUsernameOccurrenceSupported = retVal.BlockUsernameOccurrenceSupported
            PolicyConfigurationLockSupported = retVal.PolicyConfigurationLockSupported
            Return retVal.MinLenRange
        End Function
        
        ''' <summary>
        ''' No plain-argument async overload; async callers read all six fields from the awaited
        ''' response.
        ''' </summary>
        Public Function GetPasswordComplexityOptionsAsync(ByVal request As GetPasswordComplexityOptionsRequest) As System.Threading.Tasks.Task(Of GetPasswordComplexityOptionsResponse) Implements Device.GetPasswordComplexityOptionsAsync
            Return MyBase.Channel.GetPasswordComplexityOptionsAsync(request)
        End Function
        
        ''' <summary>
        ''' Wrapper member for the current password complexity settings, unpacked by the ByRef
        ''' overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetPasswordComplexityConfiguration(ByVal request As GetPasswordComplexityConfigurationRequest) As GetPasswordComplexityConfigurationResponse Implements Device.GetPasswordComplexityConfiguration
            Return MyBase.Channel.GetPasswordComplexityConfiguration(request)
        End Function
        
        ''' <summary>
        ''' Returns MinLen and writes the other five settings to ByRef arguments. These are the same
        ''' six values, in the same order, that SetPasswordComplexityConfiguration takes. For
        ''' example, if this returns 8 with Uppercase 1, Number 1, SpecialChars 0 and both flags
        ''' False, then SetPasswordComplexityConfiguration(8, 1, 1, 0, False, False) sends that
        ''' configuration back unchanged.
        ''' </summary>
        Public Function GetPasswordComplexityConfiguration(<System.Runtime.InteropServices.Out()> ByRef Uppercase As Integer, <System.Runtime.InteropServices.Out()> ByRef Number As Integer, <System.Runtime.InteropServices.Out()> ByRef SpecialChars As Integer, <System.Runtime.InteropServices.Out()> ByRef BlockUsernameOccurrence As Boolean, <System.Runtime.InteropServices.Out()> ByRef PolicyConfigurationLocked As Boolean) As Integer
            Dim inValue As GetPasswordComplexityConfigurationRequest = New GetPasswordComplexityConfigurationRequest()
            Dim retVal As GetPasswordComplexityConfigurationResponse = CType(Me,Device).GetPasswordComplexityConfiguration(inValue)
            Uppercase = retVal.Uppercase
            Number = retVal.Number
            SpecialChars = retVal.SpecialChars
            BlockUsernameOccurrence = retVal.BlockUsernameOccurrence
            PolicyConfigurationLocked = retVal.PolicyConfigurationLocked
            Return retVal.MinLen
        End Function
        
        ''' <summary>
        ''' The async form takes the request wrapper and returns the whole response, so the six
        ''' values are read from its fields.
        ''' </summary>
        Public Function GetPasswordComplexityConfigurationAsync(ByVal request As GetPasswordComplexityConfigurationRequest) As System.Threading.Tasks.Task(Of GetPasswordComplexityConfigurationResponse) Implements Device.GetPasswordComplexityConfigurationAsync
            Return MyBase.Channel.GetPasswordComplexityConfigurationAsync(request)
        End Function
        
        ''' <summary>
        ''' All six values go to the channel positionally and unchanged. Swapping two Integer
        ''' arguments still compiles and would be sent as given, because nothing here checks them
        ''' against the ranges from GetPasswordComplexityOptions.
        ''' </summary>
        Public Sub SetPasswordComplexityConfiguration(ByVal MinLen As Integer, ByVal Uppercase As Integer, ByVal Number As Integer, ByVal SpecialChars As Integer, ByVal BlockUsernameOccurrence As Boolean, ByVal PolicyConfigurationLocked As Boolean) Implements Device.SetPasswordComplexityConfiguration
            MyBase.Channel.SetPasswordComplexityConfiguration(MinLen, Uppercase, Number, SpecialChars, BlockUsernameOccurrence, PolicyConfigurationLocked)
        End Sub
        
        Public Function SetPasswordComplexityConfigurationAsync(ByVal MinLen As Integer, ByVal Uppercase As Integer, ByVal Number As Integer, ByVal SpecialChars As Integer, ByVal BlockUsernameOccurrence As Boolean, ByVal PolicyConfigurationLocked As Boolean) As System.Threading.Tasks.Task Implements Device.SetPasswordComplexityConfigurationAsync
            Return MyBase.Channel.SetPasswordComplexityConfigurationAsync(MinLen, Uppercase, Number, SpecialChars, BlockUsernameOccurrence, PolicyConfigurationLocked)
        End Function
        
        ''' <summary>
        ''' Implements Device.GetPasswordHistoryConfiguration; the overload below splits its two
        ''' fields.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetPasswordHistoryConfiguration(ByVal request As GetPasswordHistoryConfigurationRequest) As GetPasswordHistoryConfigurationResponse Implements Device.GetPasswordHistoryConfiguration
            Return MyBase.Channel.GetPasswordHistoryConfiguration(request)
        End Function
        
        ''' <summary>
        ''' Returns Enabled and writes Length to the ByRef argument. The pair matches
        ''' SetPasswordHistoryConfiguration's parameter order, Enabled first and Length second.
        ''' </summary>
        Public Function GetPasswordHistoryConfiguration(<System.Runtime.InteropServices.Out()> ByRef Length As Integer) As Boolean
            Dim inValue As GetPasswordHistoryConfigurationRequest = New GetPasswordHistoryConfigurationRequest()
            Dim retVal As GetPasswordHistoryConfigurationResponse = CType(Me,Device).GetPasswordHistoryConfiguration(inValue)
            Length = retVal.Length
            Return retVal.Enabled
        End Function
        
        Public Function GetPasswordHistoryConfigurationAsync(ByVal request As GetPasswordHistoryConfigurationRequest) As System.Threading.Tasks.Task(Of GetPasswordHistoryConfigurationResponse) Implements Device.GetPasswordHistoryConfigurationAsync
            Return MyBase.Channel.GetPasswordHistoryConfigurationAsync(request)
        End Function
        
        ''' <summary>
        ''' Sends Enabled and Length as given. Length is forwarded even when Enabled is False, since
        ''' no logic here depends on the flag.
        ''' </summary>
        Public Sub SetPasswordHistoryConfiguration(ByVal Enabled As Boolean, ByVal Length As Integer) Implements Device.SetPasswordHistoryConfiguration
            MyBase.Channel.SetPasswordHistoryConfiguration(Enabled, Length)
        End Sub
        
        Public Function SetPasswordHistoryConfigurationAsync(ByVal Enabled As Boolean, ByVal Length As Integer) As System.Threading.Tasks.Task Implements Device.SetPasswordHistoryConfigurationAsync
            Return MyBase.Channel.SetPasswordHistoryConfigurationAsync(Enabled, Length)
        End Function
        
        ''' <summary>
        ''' Implements Device.GetAuthFailureWarningOptions on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetAuthFailureWarningOptions(ByVal request As GetAuthFailureWarningOptionsRequest) As GetAuthFailureWarningOptionsResponse Implements Device.GetAuthFailureWarningOptions
            Return MyBase.Channel.GetAuthFailureWarningOptions(request)
        End Function
        
        ''' <summary>
        ''' Returns MonitorPeriodRange and writes AuthFailureRange to the ByRef argument. These are
        ''' the bounds for the MonitorPeriod and MaxAuthFailures values that
        ''' SetAuthFailureWarningConfiguration sends.
        ''' </summary>
        Public Function GetAuthFailureWarningOptions(<System.Runtime.InteropServices.Out()> ByRef AuthFailureRange As IntRange) As IntRange
            Dim inValue As GetAuthFailureWarningOptionsRequest = New GetAuthFailureWarningOptionsRequest()
            Dim retVal As GetAuthFailureWarningOptionsResponse = CType(Me,Device).GetAuthFailureWarningOptions(inValue)
            AuthFailureRange = retVal.AuthFailureRange
            Return retVal.MonitorPeriodRange
        End Function
        
        Public Function GetAuthFailureWarningOptionsAsync(ByVal request As GetAuthFailureWarningOptionsRequest) As System.Threading.Tasks.Task(Of GetAuthFailureWarningOptionsResponse) Implements Device.GetAuthFailureWarningOptionsAsync
            Return MyBase.Channel.GetAuthFailureWarningOptionsAsync(request)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain name, the Implements target for the ByRef overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetAuthFailureWarningConfiguration(ByVal request As GetAuthFailureWarningConfigurationRequest) As GetAuthFailureWarningConfigurationResponse Implements Device.GetAuthFailureWarningConfiguration
            Return MyBase.Channel.GetAuthFailureWarningConfiguration(request)
        End Function
        
        ''' <summary>
        ''' Returns Enabled and writes MonitorPeriod and MaxAuthFailures to ByRef arguments. For
        ''' example, a result of True with 60 and 5 can be sent back as
        ''' SetAuthFailureWarningConfiguration(True, 60, 5), since the setter takes the same three
        ''' values in that order.
        ''' </summary>
        Public Function GetAuthFailureWarningConfiguration(<System.Runtime.InteropServices.Out()> ByRef MonitorPeriod As Integer, <System.Runtime.InteropServices.Out()> ByRef MaxAuthFailures As Integer) As Boolean
            Dim inValue As GetAuthFailureWarningConfigurationRequest = New GetAuthFailureWarningConfigurationRequest()
            Dim retVal As GetAuthFailureWarningConfigurationResponse = CType(Me,Device).GetAuthFailureWarningConfiguration(inValue)
            MonitorPeriod = retVal.MonitorPeriod
            MaxAuthFailures = retVal.MaxAuthFailures
            Return retVal.Enabled
        End Function
        
        Public Function GetAuthFailureWarningConfigurationAsync(ByVal request As GetAuthFailureWarningConfigurationRequest) As System.Threading.Tasks.Task(Of GetAuthFailureWarningConfigurationResponse) Implements Device.GetAuthFailureWarningConfigurationAsync
            Return MyBase.Channel.GetAuthFailureWarningConfigurationAsync(request)
        End Function
        
        ''' <summary>
        ''' Forwards the three values positionally. The two Integers share a type, so their order
        ''' must match the parameter list; nothing checks them against the ranges from
        ''' GetAuthFailureWarningOptions.
        ''' </summary>
        Public Sub SetAuthFailureWarningConfiguration(ByVal Enabled As Boolean, ByVal MonitorPeriod As Integer, ByVal MaxAuthFailures As Integer) Implements Device.SetAuthFailureWarningConfiguration
            MyBase.Channel.SetAuthFailureWarningConfiguration(Enabled, MonitorPeriod, MaxAuthFailures)
        End Sub
        
        Public Function SetAuthFailureWarningConfigurationAsync(ByVal Enabled As Boolean, ByVal MonitorPeriod As Integer, ByVal MaxAuthFailures As Integer) As System.Threading.Tasks.Task Implements Device.SetAuthFailureWarningConfigurationAsync
            Return MyBase.Channel.SetAuthFailureWarningConfigurationAsync(Enabled, MonitorPeriod, MaxAuthFailures)
        End Function
        
        ''' <summary>
        ''' Implements Device.GetCapabilities; the CapabilityCategory-array overload below fills its
        ''' request.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetCapabilities(ByVal request As GetCapabilitiesRequest) As GetCapabilitiesResponse Implements Device.GetCapabilities
            Return MyBase.Channel.GetCapabilities(request)
        End Function
        
        ''' <summary>
        ''' Sends the requested categories and returns only the Capabilities object. The category
        ''' array is forwarded as given, with no filtering or checking for empty input here.
        ''' </summary>
        Public Function GetCapabilities(ByVal Category() As CapabilityCategory) As Capabilities
            Dim inValue As GetCapabilitiesRequest = New GetCapabilitiesRequest()
            inValue.Category = Category
            Dim retVal As GetCapabilitiesResponse = CType(Me,Device).GetCapabilities(inValue)
            Return retVal.Capabilities
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetCapabilitiesAsync(ByVal request As GetCapabilitiesRequest) As System.Threading.Tasks.Task(Of GetCapabilitiesResponse) Implements Device.GetCapabilitiesAsync
            Return MyBase.Channel.GetCapabilitiesAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form returns the GetCapabilitiesResponse task; Capabilities is read from the
        ''' awaited result.
        ''' </summary>
        Public Function GetCapabilitiesAsync(ByVal Category() As CapabilityCategory) As System.Threading.Tasks.Task(Of GetCapabilitiesResponse)
            Dim inValue As GetCapabilitiesRequest = New GetCapabilitiesRequest()
            inValue.Category = Category
            Return CType(Me,Device).GetCapabilitiesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Returns the HostnameInformation object unchanged from the channel.
        ''' </summary>
        Public Function GetHostname() As HostnameInformation Implements Device.GetHostname
            Return MyBase.Channel.GetHostname
        End Function
        
        Public Function GetHostnameAsync() As System.Threading.Tasks.Task(Of HostnameInformation) Implements Device.GetHostnameAsync
            Return MyBase.Channel.GetHostnameAsync
        End Function
        
        ''' <summary>
        ''' Implements Device.SetHostname on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetHostname(ByVal request As SetHostnameRequest) As SetHostnameResponse Implements Device.SetHostname
            Return MyBase.Channel.SetHostname(request)
        End Function
        
        ''' <summary>
        ''' Wraps the single Name string into SetHostnameRequest and sends it. The name is not
        ''' validated here, so any string, Nothing included, is passed to the request as is.
        ''' </summary>
        Public Sub SetHostname(ByVal Name As String)
            Dim inValue As SetHostnameRequest = New SetHostnameRequest()
            inValue.Name = Name
            CType(Me,Device).SetHostname(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetHostnameAsync(ByVal request As SetHostnameRequest) As System.Threading.Tasks.Task(Of SetHostnameResponse) Implements Device.SetHostnameAsync
            Return MyBase.Channel.SetHostnameAsync(request)
        End Function
        
        Public Function SetHostnameAsync(ByVal Name As String) As System.Threading.Tasks.Task(Of SetHostnameResponse)
            Dim inValue As SetHostnameRequest = New SetHostnameRequest()
            inValue.Name = Name
            Return CType(Me,Device).SetHostnameAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Forwards the FromDHCP flag and returns the Boolean the channel reports back, unlike
        ''' SetHostname, whose response is discarded.
        ''' </summary>
        Public Function SetHostnameFromDHCP(ByVal FromDHCP As Boolean) As Boolean Implements Device.SetHostnameFromDHCP
            Return MyBase.Channel.SetHostnameFromDHCP(FromDHCP)
        End Function
        
        Public Function SetHostnameFromDHCPAsync(ByVal FromDHCP As Boolean) As System.Threading.Tasks.Task(Of Boolean) Implements Device.SetHostnameFromDHCPAsync
            Return MyBase.Channel.SetHostnameFromDHCPAsync(FromDHCP)
        End Function
        
        ''' <summary>
        ''' Returns DNSInformation from the channel; SetDNS below sends the matching settings as
        ''' three separate arguments.
        ''' </summary>
        Public Function GetDNS() As DNSInformation Implements Device.GetDNS
            Return MyBase.Channel.GetDNS
        End Function
        
        Public Function GetDNSAsync() As System.Threading.Tasks.Task(Of DNSInformation) Implements Device.GetDNSAsync
            Return MyBase.Channel.GetDNSAsync
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain SetDNS name; the three-argument overload reaches it
        ''' through the interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetDNS(ByVal request As SetDNSRequest) As SetDNSResponse Implements Device.SetDNS
            Return MyBase.Channel.SetDNS(request)
        End Function
        
        ''' <summary>
        ''' Copies FromDHCP, the search domains and the manual DNS addresses into one request. All
        ''' three are sent whatever FromDHCP is, so passing True does not clear the manual lists
        ''' here.
        ''' </summary>
        Public Sub SetDNS(ByVal FromDHCP As Boolean, ByVal SearchDomain() As String, ByVal DNSManual() As IPAddress)
            Dim inValue As SetDNSRequest = New SetDNSRequest()
            inValue.FromDHCP = FromDHCP
            inValue.SearchDomain = SearchDomain
            inValue.DNSManual = DNSManual
            CType(Me,Device).SetDNS(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetDNSAsync(ByVal request As SetDNSRequest) As System.Threading.Tasks.Task(Of SetDNSResponse) Implements Device.SetDNSAsync
            Return MyBase.Channel.SetDNSAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form builds the same three-field request and returns the SetDNSResponse task.
        ''' </summary>
        Public Function SetDNSAsync(ByVal FromDHCP As Boolean, ByVal SearchDomain() As String, ByVal DNSManual() As IPAddress) As System.Threading.Tasks.Task(Of SetDNSResponse)
            Dim inValue As SetDNSRequest = New SetDNSRequest()
            inValue.FromDHCP = FromDHCP
            inValue.SearchDomain = SearchDomain
            inValue.DNSManual = DNSManual
            Return CType(Me,Device).SetDNSAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Returns NTPInformation from the channel; SetNTP below takes its settings as a flag and a
        ''' NetworkHost array.
        ''' </summary>
        Public Function GetNTP() As NTPInformation Implements Device.GetNTP
            Return MyBase.Channel.GetNTP
        End Function
        
        Public Function GetNTPAsync() As System.Threading.Tasks.Task(Of NTPInformation) Implements Device.GetNTPAsync
            Return MyBase.Channel.GetNTPAsync
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain SetNTP name, the Implements target for the two-argument
        ''' overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetNTP(ByVal request As SetNTPRequest) As SetNTPResponse Implements Device.SetNTP
            Return MyBase.Channel.SetNTP(request)
        End Function
        
        ''' <summary>
        ''' Sends FromDHCP and the manual NTP hosts together in one request; the host array is
        ''' forwarded even when FromDHCP is True.
        ''' </summary>
        Public Sub SetNTP(ByVal FromDHCP As Boolean, ByVal NTPManual() As NetworkHost)
            Dim inValue As SetNTPRequest = New SetNTPRequest()
            inValue.FromDHCP = FromDHCP
            inValue.NTPManual = NTPManual
            CType(Me,Device).SetNTP(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetNTPAsync(ByVal request As SetNTPRequest) As System.Threading.Tasks.Task(Of SetNTPResponse) Implements Device.SetNTPAsync
            Return MyBase.Channel.SetNTPAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form of the same two-field request, returning the SetNTPResponse task.
        ''' </summary>
        Public Function SetNTPAsync(ByVal FromDHCP As Boolean, ByVal NTPManual() As NetworkHost) As System.Threading.Tasks.Task(Of SetNTPResponse)
            Dim inValue As SetNTPRequest = New SetNTPRequest()
            inValue.FromDHCP = FromDHCP
            inValue.NTPManual = NTPManual
            Return CType(Me,Device).SetNTPAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Returns DynamicDNSInformation unchanged; the setter below takes type, name and TTL
        ''' separately.
        ''' </summary>
        Public Function GetDynamicDNS() As DynamicDNSInformation Implements Device.GetDynamicDNS
            Return MyBase.Channel.GetDynamicDNS
        End Function
        
        Public Function GetDynamicDNSAsync() As System.Threading.Tasks.Task(Of DynamicDNSInformation) Implements Device.GetDynamicDNSAsync
            Return MyBase.Channel.GetDynamicDNSAsync
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain SetDynamicDNS name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetDynamicDNS(ByVal request As SetDynamicDNSRequest) As SetDynamicDNSResponse Implements Device.SetDynamicDNS
            Return MyBase.Channel.SetDynamicDNS(request)
        End Function
        
        ''' <summary>
        ''' Fills type, name and TTL into the request. TTL is a String and is forwarded without
        ''' parsing, so its format is whatever the caller supplies.
        ''' </summary>
        Public Sub SetDynamicDNS(ByVal Type As DynamicDNSType, ByVal Name As String, ByVal TTL As String)
            Dim inValue As SetDynamicDNSRequest = New SetDynamicDNSRequest()
            inValue.Type = Type
            inValue.Name = Name
            inValue.TTL = TTL
            CType(Me,Device).SetDynamicDNS(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetDynamicDNSAsync(ByVal request As SetDynamicDNSRequest) As System.Threading.Tasks.Task(Of SetDynamicDNSResponse) Implements Device.SetDynamicDNSAsync
            Return MyBase.Channel.SetDynamicDNSAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form of the three-field request; returns the SetDynamicDNSResponse task.
        ''' </summary>
        Public Function SetDynamicDNSAsync(ByVal Type As DynamicDNSType, ByVal Name As String, ByVal TTL As String) As System.Threading.Tasks.Task(Of SetDynamicDNSResponse)
            Dim inValue As SetDynamicDNSRequest = New SetDynamicDNSRequest()
            inValue.Type = Type
            inValue.Name = Name
            inValue.TTL = TTL
            Return CType(Me,Device).SetDynamicDNSAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetNetworkInterfaces name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetNetworkInterfaces(ByVal request As GetNetworkInterfacesRequest) As GetNetworkInterfacesResponse Implements Device.GetNetworkInterfaces
            Return MyBase.Channel.GetNetworkInterfaces(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request and returns only the NetworkInterfaces array, as received.
        ''' </summary>
        Public Function GetNetworkInterfaces() As NetworkInterface()
            Dim inValue As GetNetworkInterfacesRequest = New GetNetworkInterfacesRequest()
            Dim retVal As GetNetworkInterfacesResponse = CType(Me,Device).GetNetworkInterfaces(inValue)
            Return retVal.NetworkInterfaces
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetNetworkInterfacesAsync(ByVal request As GetNetworkInterfacesRequest) As System.Threading.Tasks.Task(Of GetNetworkInterfacesResponse) Implements Device.GetNetworkInterfacesAsync
            Return MyBase.Channel.GetNetworkInterfacesAsync(request)
        End Function
        
        Public Function GetNetworkInterfacesAsync() As System.Threading.Tasks.Task(Of GetNetworkInterfacesResponse)
            Dim inValue As GetNetworkInterfacesRequest = New GetNetworkInterfacesRequest()
            Return CType(Me,Device).GetNetworkInterfacesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Takes an interface token and the new configuration and returns the Boolean the channel
        ''' reports. The token is sent as given, with no lookup against GetNetworkInterfaces here.
        ''' </summary>
        Public Function SetNetworkInterfaces(ByVal InterfaceToken As String, ByVal NetworkInterface As NetworkInterfaceSetConfiguration) As Boolean Implements Device.SetNetworkInterfaces
            Return MyBase.Channel.SetNetworkInterfaces(InterfaceToken, NetworkInterface)
        End Function
        
        Public Function SetNetworkInterfacesAsync(ByVal InterfaceToken As String, ByVal NetworkInterface As NetworkInterfaceSetConfiguration) As System.Threading.Tasks.Task(Of Boolean) Implements Device.SetNetworkInterfacesAsync
            Return MyBase.Channel.SetNetworkInterfacesAsync(InterfaceToken, NetworkInterface)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetNetworkProtocols name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetNetworkProtocols(ByVal request As GetNetworkProtocolsRequest) As GetNetworkProtocolsResponse Implements Device.GetNetworkProtocols
            Return MyBase.Channel.GetNetworkProtocols(request)
        End Function
        
        ''' <summary>
        ''' Returns the NetworkProtocol array, the same element type SetNetworkProtocols sends, so a
        ''' caller can read the array, change an element and pass it back.
        ''' </summary>
        Public Function GetNetworkProtocols() As NetworkProtocol()
            Dim inValue As GetNetworkProtocolsRequest = New GetNetworkProtocolsRequest()
            Dim retVal As GetNetworkProtocolsResponse = CType(Me,Device).GetNetworkProtocols(inValue)
            Return retVal.NetworkProtocols
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetNetworkProtocolsAsync(ByVal request As GetNetworkProtocolsRequest) As System.Threading.Tasks.Task(Of GetNetworkProtocolsResponse) Implements Device.GetNetworkProtocolsAsync
            Return MyBase.Channel.GetNetworkProtocolsAsync(request)
        End Function
        
        Public Function GetNetworkProtocolsAsync() As System.Threading.Tasks.Task(Of GetNetworkProtocolsResponse)
            Dim inValue As GetNetworkProtocolsRequest = New GetNetworkProtocolsRequest()
            Return CType(Me,Device).GetNetworkProtocolsAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.SetNetworkProtocols on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetNetworkProtocols(ByVal request As SetNetworkProtocolsRequest) As SetNetworkProtocolsResponse Implements Device.SetNetworkProtocols
            Return MyBase.Channel.SetNetworkProtocols(request)
        End Function
        
        ''' <summary>
        ''' Sends the whole NetworkProtocol array in one request, with no merging against the
        ''' current settings here.
        ''' </summary>
        Public Sub SetNetworkProtocols(ByVal NetworkProtocols() As NetworkProtocol)
            Dim inValue As SetNetworkProtocolsRequest = New SetNetworkProtocolsRequest()
            inValue.NetworkProtocols = NetworkProtocols
            CType(Me,Device).SetNetworkProtocols(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetNetworkProtocolsAsync(ByVal request As SetNetworkProtocolsRequest) As System.Threading.Tasks.Task(Of SetNetworkProtocolsResponse) Implements Device.SetNetworkProtocolsAsync
            Return MyBase.Channel.SetNetworkProtocolsAsync(request)
        End Function
        
        Public Function SetNetworkProtocolsAsync(ByVal NetworkProtocols() As NetworkProtocol) As System.Threading.Tasks.Task(Of SetNetworkProtocolsResponse)
            Dim inValue As SetNetworkProtocolsRequest = New SetNetworkProtocolsRequest()
            inValue.NetworkProtocols = NetworkProtocols
            Return CType(Me,Device).SetNetworkProtocolsAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Returns the NetworkGateway object from the channel unchanged.
        ''' </summary>
        Public Function GetNetworkDefaultGateway() As NetworkGateway Implements Device.GetNetworkDefaultGateway
            Return MyBase.Channel.GetNetworkDefaultGateway
        End Function
        
        Public Function GetNetworkDefaultGatewayAsync() As System.Threading.Tasks.Task(Of NetworkGateway) Implements Device.GetNetworkDefaultGatewayAsync
            Return MyBase.Channel.GetNetworkDefaultGatewayAsync
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain SetNetworkDefaultGateway name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetNetworkDefaultGateway(ByVal request As SetNetworkDefaultGatewayRequest) As SetNetworkDefaultGatewayResponse Implements Device.SetNetworkDefaultGateway
            Return MyBase.Channel.SetNetworkDefaultGateway(request)
        End Function
        
        ''' <summary>
        ''' Both address arrays are set on the request even if one is Nothing or empty; this method
        ''' does not read the current gateway to keep the family that was left out.
        ''' </summary>
        Public Sub SetNetworkDefaultGateway(ByVal IPv4Address() As String, ByVal IPv6Address() As String)
            Dim inValue As SetNetworkDefaultGatewayRequest = New SetNetworkDefaultGatewayRequest()
            inValue.IPv4Address = IPv4Address
            inValue.IPv6Address = IPv6Address
            CType(Me,Device).SetNetworkDefaultGateway(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SetNetworkDefaultGatewayAsync(ByVal request As SetNetworkDefaultGatewayRequest) As System.Threading.Tasks.Task(Of SetNetworkDefaultGatewayResponse) Implements Device.SetNetworkDefaultGatewayAsync
            Return MyBase.Channel.SetNetworkDefaultGatewayAsync(request)
        End Function
        
        Public Function SetNetworkDefaultGatewayAsync(ByVal IPv4Address() As String, ByVal IPv6Address() As String) As System.Threading.Tasks.Task(Of SetNetworkDefaultGatewayResponse)
            Dim inValue As SetNetworkDefaultGatewayRequest = New SetNetworkDefaultGatewayRequest()
            inValue.IPv4Address = IPv4Address
            inValue.IPv6Address = IPv6Address
            Return CType(Me,Device).SetNetworkDefaultGatewayAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Returns the NetworkZeroConfiguration object unchanged from the channel.
        ''' </summary>
        Public Function GetZeroConfiguration() As NetworkZeroConfiguration Implements Device.GetZeroConfiguration
            Return MyBase.Channel.GetZeroConfiguration
        End Function
        
        Public Function GetZeroConfigurationAsync() As System.Threading.Tasks.Task(Of NetworkZeroConfiguration) Implements Device.GetZeroConfigurationAsync
            Return MyBase.Channel.GetZeroConfigurationAsync
        End Function
        
        ''' <summary>
        ''' Takes the interface token and the Enabled flag and forwards both positionally; nothing
        ''' is returned.
        ''' </summary>
        Public Sub SetZeroConfiguration(ByVal InterfaceToken As String, ByVal Enabled As Boolean) Implements Device.SetZeroConfiguration
            MyBase.Channel.SetZeroConfiguration(InterfaceToken, Enabled)
        End Sub
        
        Public Function SetZeroConfigurationAsync(ByVal InterfaceToken As String, ByVal Enabled As Boolean) As System.Threading.Tasks.Task Implements Device.SetZeroConfigurationAsync
            Return MyBase.Channel.SetZeroConfigurationAsync(InterfaceToken, Enabled)
        End Function
        
        ''' <summary>
        ''' Returns the IPAddressFilter object; the three operations below take the same type, as a
        ''' whole replacement, an addition or a removal.
        ''' </summary>
        Public Function GetIPAddressFilter() As IPAddressFilter Implements Device.GetIPAddressFilter
            Return MyBase.Channel.GetIPAddressFilter
        End Function
        
        Public Function GetIPAddressFilterAsync() As System.Threading.Tasks.Task(Of IPAddressFilter) Implements Device.GetIPAddressFilterAsync
            Return MyBase.Channel.GetIPAddressFilterAsync
        End Function
        
        ''' <summary>
        ''' Sends the filter object as given to the channel's Set operation; Add and Remove below
        ''' are separate channel operations.
        ''' </summary>
        Public Sub SetIPAddressFilter(ByVal IPAddressFilter As IPAddressFilter) Implements Device.SetIPAddressFilter
            MyBase.Channel.SetIPAddressFilter(IPAddressFilter)
        End Sub
        
        Public Function SetIPAddressFilterAsync(ByVal IPAddressFilter As IPAddressFilter) As System.Threading.Tasks.Task Implements Device.SetIPAddressFilterAsync
            Return MyBase.Channel.SetIPAddressFilterAsync(IPAddressFilter)
        End Function
        
        ''' <summary>
        ''' Forwards the filter to the Add operation unchanged; no merging with GetIPAddressFilter's
        ''' result happens on this side.
        ''' </summary>
        Public Sub AddIPAddressFilter(ByVal IPAddressFilter As IPAddressFilter) Implements Device.AddIPAddressFilter
            MyBase.Channel.AddIPAddressFilter(IPAddressFilter)
        End Sub
        
        Public Function AddIPAddressFilterAsync(ByVal IPAddressFilter As IPAddressFilter) As System.Threading.Tasks.Task Implements Device.AddIPAddressFilterAsync
            Return MyBase.Channel.AddIPAddressFilterAsync(IPAddressFilter)
        End Function
        
        ''' <summary>
        ''' Forwards the filter to the Remove operation unchanged, using the same IPAddressFilter
        ''' type as Set and Add.
        ''' </summary>
        Public Sub RemoveIPAddressFilter(ByVal IPAddressFilter As IPAddressFilter) Implements Device.RemoveIPAddressFilter
            MyBase.Channel.RemoveIPAddressFilter(IPAddressFilter)
        End Sub
        
        Public Function RemoveIPAddressFilterAsync(ByVal IPAddressFilter As IPAddressFilter) As System.Threading.Tasks.Task Implements Device.RemoveIPAddressFilterAsync
            Return MyBase.Channel.RemoveIPAddressFilterAsync(IPAddressFilter)
        End Function
        
        ''' <summary>
        ''' Returns the access policy as a BinaryData object; SetAccessPolicy below sends the same
        ''' type, so a read policy can be written back unchanged.
        ''' </summary>
        Public Function GetAccessPolicy() As BinaryData Implements Device.GetAccessPolicy
            Return MyBase.Channel.GetAccessPolicy
        End Function
        
        Public Function GetAccessPolicyAsync() As System.Threading.Tasks.Task(Of BinaryData) Implements Device.GetAccessPolicyAsync
            Return MyBase.Channel.GetAccessPolicyAsync
        End Function
        
        ''' <summary>
        ''' Forwards the policy file object unchanged; there is no validation of its contents in
        ''' this client.
        ''' </summary>
        Public Sub SetAccessPolicy(ByVal PolicyFile As BinaryData) Implements Device.SetAccessPolicy
            MyBase.Channel.SetAccessPolicy(PolicyFile)
        End Sub
        
        Public Function SetAccessPolicyAsync(ByVal PolicyFile As BinaryData) As System.Threading.Tasks.Task Implements Device.SetAccessPolicyAsync
            Return MyBase.Channel.SetAccessPolicyAsync(PolicyFile)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetRelayOutputs name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetRelayOutputs(ByVal request As GetRelayOutputsRequest) As GetRelayOutputsResponse Implements Device.GetRelayOutputs
            Return MyBase.Channel.GetRelayOutputs(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request and returns only the RelayOutputs array.
        ''' </summary>
        Public Function GetRelayOutputs() As RelayOutput()
            Dim inValue As GetRelayOutputsRequest = New GetRelayOutputsRequest()
            Dim retVal As GetRelayOutputsResponse = CType(Me,Device).GetRelayOutputs(inValue)
            Return retVal.RelayOutputs
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetRelayOutputsAsync(ByVal request As GetRelayOutputsRequest) As System.Threading.Tasks.Task(Of GetRelayOutputsResponse) Implements Device.GetRelayOutputsAsync
            Return MyBase.Channel.GetRelayOutputsAsync(request)
        End Function
        
        Public Function GetRelayOutputsAsync() As System.Threading.Tasks.Task(Of GetRelayOutputsResponse)
            Dim inValue As GetRelayOutputsRequest = New GetRelayOutputsRequest()
            Return CType(Me,Device).GetRelayOutputsAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Sends the relay token and its new settings positionally; the token is not checked
        ''' against GetRelayOutputs here.
        ''' </summary>
        Public Sub SetRelayOutputSettings(ByVal RelayOutputToken As String, ByVal Properties As RelayOutputSettings) Implements Device.SetRelayOutputSettings
            MyBase.Channel.SetRelayOutputSettings(RelayOutputToken, Properties)
        End Sub
        
        Public Function SetRelayOutputSettingsAsync(ByVal RelayOutputToken As String, ByVal Properties As RelayOutputSettings) As System.Threading.Tasks.Task Implements Device.SetRelayOutputSettingsAsync
            Return MyBase.Channel.SetRelayOutputSettingsAsync(RelayOutputToken, Properties)
        End Function
        
        ''' <summary>
        ''' Sends the token and the RelayLogicalState value unchanged; this is a different channel
        ''' operation from SetRelayOutputSettings, although both take a token first.
        ''' </summary>
        Public Sub SetRelayOutputState(ByVal RelayOutputToken As String, ByVal LogicalState As RelayLogicalState) Implements Device.SetRelayOutputState
            MyBase.Channel.SetRelayOutputState(RelayOutputToken, LogicalState)
        End Sub
        
        Public Function SetRelayOutputStateAsync(ByVal RelayOutputToken As String, ByVal LogicalState As RelayLogicalState) As System.Threading.Tasks.Task Implements Device.SetRelayOutputStateAsync
            Return MyBase.Channel.SetRelayOutputStateAsync(RelayOutputToken, LogicalState)
        End Function
        
        ''' <summary>
        ''' Passes the command string through and returns the reply string. Neither is parsed here,
        ''' so the command syntax is whatever the caller and the device agree on.
        ''' </summary>
        Public Function SendAuxiliaryCommand(ByVal AuxiliaryCommand As String) As String Implements Device.SendAuxiliaryCommand
            Return MyBase.Channel.SendAuxiliaryCommand(AuxiliaryCommand)
        End Function
        
        Public Function SendAuxiliaryCommandAsync(ByVal AuxiliaryCommand As String) As System.Threading.Tasks.Task(Of String) Implements Device.SendAuxiliaryCommandAsync
            Return MyBase.Channel.SendAuxiliaryCommandAsync(AuxiliaryCommand)
        End Function
        
        ''' <summary>
        ''' Implements Device.GetDot11Capabilities on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetDot11Capabilities(ByVal request As GetDot11CapabilitiesRequest) As GetDot11CapabilitiesResponse Implements Device.GetDot11Capabilities
            Return MyBase.Channel.GetDot11Capabilities(request)
        End Function
        
        ''' <summary>
        ''' Puts the caller's XmlElement array into the request's Any field and returns only the
        ''' Capabilities object. Passing Nothing or an empty array is forwarded as is.
        ''' </summary>
        Public Function GetDot11Capabilities(ByVal Any() As System.Xml.XmlElement) As Dot11Capabilities
            Dim inValue As GetDot11CapabilitiesRequest = New GetDot11CapabilitiesRequest()
            inValue.Any = Any
            Dim retVal As GetDot11CapabilitiesResponse = CType(Me,Device).GetDot11Capabilities(inValue)
            Return retVal.Capabilities
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetDot11CapabilitiesAsync(ByVal request As GetDot11CapabilitiesRequest) As System.Threading.Tasks.Task(Of GetDot11CapabilitiesResponse) Implements Device.GetDot11CapabilitiesAsync
            Return MyBase.Channel.GetDot11CapabilitiesAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form with the same Any wrapping; returns the GetDot11CapabilitiesResponse task.
        ''' </summary>
        Public Function GetDot11CapabilitiesAsync(ByVal Any() As System.Xml.XmlElement) As System.Threading.Tasks.Task(Of GetDot11CapabilitiesResponse)
            Dim inValue As GetDot11CapabilitiesRequest = New GetDot11CapabilitiesRequest()
            inValue.Any = Any
            Return CType(Me,Device).GetDot11CapabilitiesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Forwards the interface token and returns the Dot11Status object unchanged.
        ''' </summary>
        Public Function GetDot11Status(ByVal InterfaceToken As String) As Dot11Status Implements Device.GetDot11Status
            Return MyBase.Channel.GetDot11Status(InterfaceToken)
        End Function
        
        Public Function GetDot11StatusAsync(ByVal InterfaceToken As String) As System.Threading.Tasks.Task(Of Dot11Status) Implements Device.GetDot11StatusAsync
            Return MyBase.Channel.GetDot11StatusAsync(InterfaceToken)
        End Function
        
        ''' <summary>
        ''' Implements Device.ScanAvailableDot11Networks; the token overload below builds its
        ''' request.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_ScanAvailableDot11Networks(ByVal request As ScanAvailableDot11NetworksRequest) As ScanAvailableDot11NetworksResponse Implements Device.ScanAvailableDot11Networks
            Return MyBase.Channel.ScanAvailableDot11Networks(request)
        End Function
        
        ''' <summary>
        ''' Sends the interface token and returns the Networks array from the response. The call
        ''' blocks until the channel returns, so the scan's duration is spent inside it.
        ''' </summary>
        Public Function ScanAvailableDot11Networks(ByVal InterfaceToken As String) As Dot11AvailableNetworks()
            Dim inValue As ScanAvailableDot11NetworksRequest = New ScanAvailableDot11NetworksRequest()
            inValue.InterfaceToken = InterfaceToken
            Dim retVal As ScanAvailableDot11NetworksResponse = CType(Me,Device).ScanAvailableDot11Networks(inValue)
            Return retVal.Networks
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_ScanAvailableDot11NetworksAsync(ByVal request As ScanAvailableDot11NetworksRequest) As System.Threading.Tasks.Task(Of ScanAvailableDot11NetworksResponse) Implements Device.ScanAvailableDot11NetworksAsync
            Return MyBase.Channel.ScanAvailableDot11NetworksAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form of the scan; the task yields the whole response, whose Networks field holds
        ''' the results.
        ''' </summary>
        Public Function ScanAvailableDot11NetworksAsync(ByVal InterfaceToken As String) As System.Threading.Tasks.Task(Of ScanAvailableDot11NetworksResponse)
            Dim inValue As ScanAvailableDot11NetworksRequest = New ScanAvailableDot11NetworksRequest()
            inValue.InterfaceToken = InterfaceToken
            Return CType(Me,Device).ScanAvailableDot11NetworksAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetSystemUris name, unpacked by the ByRef overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetSystemUris(ByVal request As GetSystemUrisRequest) As GetSystemUrisResponse Implements Device.GetSystemUris
            Return MyBase.Channel.GetSystemUris(request)
        End Function
        
        ''' <summary>
        ''' Returns SystemLogUris and writes SupportInfoUri, SystemBackupUri and Extension to ByRef
        ''' arguments. The URI values are strings copied from the response without parsing.
        ''' </summary>
        Public Function GetSystemUris(<System.Runtime.InteropServices.Out()> ByRef SupportInfoUri As String, <System.Runtime.InteropServices.Out()> ByRef SystemBackupUri As String, <System.Runtime.InteropServices.Out()> ByRef Extension As GetSystemUrisResponseExtension) As SystemLogUri()
            Dim inValue As GetSystemUrisRequest = New GetSystemUrisRequest()
            Dim retVal As GetSystemUrisResponse = CType(Me,Device).GetSystemUris(inValue)
            SupportInfoUri = retVal.SupportInfoUri
            SystemBackupUri = retVal.SystemBackupUri
            Extension = retVal.Extension
            Return retVal.SystemLogUris
        End Function
        
        ''' <summary>
        ''' No plain-argument async overload; callers read all four fields from the awaited
        ''' response.
        ''' </summary>
        Public Function GetSystemUrisAsync(ByVal request As GetSystemUrisRequest) As System.Threading.Tasks.Task(Of GetSystemUrisResponse) Implements Device.GetSystemUrisAsync
            Return MyBase.Channel.GetSystemUrisAsync(request)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain StartFirmwareUpgrade name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function StartFirmwareUpgrade(ByVal request As StartFirmwareUpgradeRequest) As StartFirmwareUpgradeResponse Implements Device.StartFirmwareUpgrade
            Return MyBase.Channel.StartFirmwareUpgrade(request)
        End Function
        
        ''' <summary>
        ''' Returns UploadUri and writes UploadDelay and ExpectedDownTime to ByRef arguments. Both
        ''' durations arrive as Strings and are not converted to TimeSpan here, so callers must
        ''' parse them themselves.
        ''' </summary>
        Public Function StartFirmwareUpgrade(<System.Runtime.InteropServices.Out()> ByRef UploadDelay As String, <System.Runtime.InteropServices.Out()> ByRef ExpectedDownTime As String) As String
            Dim inValue As StartFirmwareUpgradeRequest = New StartFirmwareUpgradeRequest()
            Dim retVal As StartFirmwareUpgradeResponse = CType(Me,Device).StartFirmwareUpgrade(inValue)
            UploadDelay = retVal.UploadDelay
            ExpectedDownTime = retVal.ExpectedDownTime
            Return retVal.UploadUri
        End Function
        
        ''' <summary>
        ''' Async form takes the request wrapper; UploadUri, UploadDelay and ExpectedDownTime are
        ''' read from the awaited response.
        ''' </summary>
        Public Function StartFirmwareUpgradeAsync(ByVal request As StartFirmwareUpgradeRequest) As System.Threading.Tasks.Task(Of StartFirmwareUpgradeResponse) Implements Device.StartFirmwareUpgradeAsync
            Return MyBase.Channel.StartFirmwareUpgradeAsync(request)
        End Function
        
        ''' <summary>
        ''' Implements Device.StartSystemRestore on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_StartSystemRestore(ByVal request As StartSystemRestoreRequest) As StartSystemRestoreResponse Implements Device.StartSystemRestore
            Return MyBase.Channel.StartSystemRestore(request)
        End Function
        
        ''' <summary>
        ''' Returns UploadUri and writes ExpectedDownTime to the ByRef argument, the same two string
        ''' fields StartFirmwareUpgrade returns, without UploadDelay.
        ''' </summary>
        Public Function StartSystemRestore(<System.Runtime.InteropServices.Out()> ByRef ExpectedDownTime As String) As String
            Dim inValue As StartSystemRestoreRequest = New StartSystemRestoreRequest()
            Dim retVal As StartSystemRestoreResponse = CType(Me,Device).StartSystemRestore(inValue)
            ExpectedDownTime = retVal.ExpectedDownTime
            Return retVal.UploadUri
        End Function
        
        ''' <summary>
        ''' No plain-argument async overload; callers build the empty request and read both fields
        ''' from the response.
        ''' </summary>
        Public Function StartSystemRestoreAsync(ByVal request As StartSystemRestoreRequest) As System.Threading.Tasks.Task(Of StartSystemRestoreResponse) Implements Device.StartSystemRestoreAsync
            Return MyBase.Channel.StartSystemRestoreAsync(request)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetStorageConfigurations name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetStorageConfigurations(ByVal request As GetStorageConfigurationsRequest) As GetStorageConfigurationsResponse Implements Device.GetStorageConfigurations
            Return MyBase.Channel.GetStorageConfigurations(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request and returns only the StorageConfigurations array.
        ''' </summary>
        Public Function GetStorageConfigurations() As StorageConfiguration()
            Dim inValue As GetStorageConfigurationsRequest = New GetStorageConfigurationsRequest()
            Dim retVal As GetStorageConfigurationsResponse = CType(Me,Device).GetStorageConfigurations(inValue)
            Return retVal.StorageConfigurations
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetStorageConfigurationsAsync(ByVal request As GetStorageConfigurationsRequest) As System.Threading.Tasks.Task(Of GetStorageConfigurationsResponse) Implements Device.GetStorageConfigurationsAsync
            Return MyBase.Channel.GetStorageConfigurationsAsync(request)
        End Function
        
        Public Function GetStorageConfigurationsAsync() As System.Threading.Tasks.Task(Of GetStorageConfigurationsResponse)
            Dim inValue As GetStorageConfigurationsRequest = New GetStorageConfigurationsRequest()
            Return CType(Me,Device).GetStorageConfigurationsAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Sends a StorageConfigurationData object and returns the string from the channel. The
        ''' other storage operations identify a configuration by a Token string.
        ''' </summary>
        Public Function CreateStorageConfiguration(ByVal StorageConfiguration As StorageConfigurationData) As String Implements Device.CreateStorageConfiguration
            Return MyBase.Channel.CreateStorageConfiguration(StorageConfiguration)
        End Function
        
        Public Function CreateStorageConfigurationAsync(ByVal StorageConfiguration As StorageConfigurationData) As System.Threading.Tasks.Task(Of String) Implements Device.CreateStorageConfigurationAsync
            Return MyBase.Channel.CreateStorageConfigurationAsync(StorageConfiguration)
        End Function
        
        ''' <summary>
        ''' Looks up one configuration by its Token string; the token is forwarded as given.
        ''' </summary>
        Public Function GetStorageConfiguration(ByVal Token As String) As StorageConfiguration Implements Device.GetStorageConfiguration
            Return MyBase.Channel.GetStorageConfiguration(Token)
        End Function
        
        Public Function GetStorageConfigurationAsync(ByVal Token As String) As System.Threading.Tasks.Task(Of StorageConfiguration) Implements Device.GetStorageConfigurationAsync
            Return MyBase.Channel.GetStorageConfigurationAsync(Token)
        End Function
        
        ''' <summary>
        ''' Takes a full StorageConfiguration rather than the StorageConfigurationData that
        ''' CreateStorageConfiguration uses, and forwards it unchanged.
        ''' </summary>
        Public Sub SetStorageConfiguration(ByVal StorageConfiguration As StorageConfiguration) Implements Device.SetStorageConfiguration
            MyBase.Channel.SetStorageConfiguration(StorageConfiguration)
        End Sub
        
        Public Function SetStorageConfigurationAsync(ByVal StorageConfiguration As StorageConfiguration) As System.Threading.Tasks.Task Implements Device.SetStorageConfigurationAsync
            Return MyBase.Channel.SetStorageConfigurationAsync(StorageConfiguration)
        End Function
        
        ''' <summary>
        ''' Deletes by Token string; the operation returns nothing, so a normal return only means no
        ''' error was raised.
        ''' </summary>
        Public Sub DeleteStorageConfiguration(ByVal Token As String) Implements Device.DeleteStorageConfiguration
            MyBase.Channel.DeleteStorageConfiguration(Token)
        End Sub
        
        Public Function DeleteStorageConfigurationAsync(ByVal Token As String) As System.Threading.Tasks.Task Implements Device.DeleteStorageConfigurationAsync
            Return MyBase.Channel.DeleteStorageConfigurationAsync(Token)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetGeoLocation name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetGeoLocation(ByVal request As GetGeoLocationRequest) As GetGeoLocationResponse Implements Device.GetGeoLocation
            Return MyBase.Channel.GetGeoLocation(request)
        End Function
        
        ''' <summary>
        ''' Returns the Location array of LocationEntity values, the same type SetGeoLocation and
        ''' DeleteGeoLocation send.
        ''' </summary>
        Public Function GetGeoLocation() As LocationEntity()
            Dim inValue As GetGeoLocationRequest = New GetGeoLocationRequest()
            Dim retVal As GetGeoLocationResponse = CType(Me,Device).GetGeoLocation(inValue)
            Return retVal.Location
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetGeoLocationAsync(ByVal request As GetGeoLocationRequest) As System.Threading.Tasks.Task(Of GetGeoLocationResponse) Implements Device.GetGeoLocationAsync
            Return MyBase.Channel.GetGeoLocationAsync(request)
        End Function
        
        Public Function GetGeoLocationAsync() As System.Threading.Tasks.Task(Of GetGeoLocationResponse)
            Dim inValue As GetGeoLocationRequest = New GetGeoLocationRequest()
            Return CType(Me,Device).GetGeoLocationAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.SetGeoLocation on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetGeoLocation(ByVal request As SetGeoLocationRequest) As SetGeoLocationResponse Implements Device.SetGeoLocation
            Return MyBase.Channel.SetGeoLocation(request)
        End Function
        
        ''' <summary>
        ''' Wraps the LocationEntity array into SetGeoLocationRequest.Location and sends it; the
        ''' response is discarded.
        ''' </summary>
        Public Sub SetGeoLocation(ByVal Location() As LocationEntity)
            Dim inValue As SetGeoLocationRequest = New SetGeoLocationRequest()
            inValue.Location = Location
            CType(Me,Device).SetGeoLocation(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetGeoLocationAsync(ByVal request As SetGeoLocationRequest) As System.Threading.Tasks.Task(Of SetGeoLocationResponse) Implements Device.SetGeoLocationAsync
            Return MyBase.Channel.SetGeoLocationAsync(request)
        End Function
        
        Public Function SetGeoLocationAsync(ByVal Location() As LocationEntity) As System.Threading.Tasks.Task(Of SetGeoLocationResponse)
            Dim inValue As SetGeoLocationRequest = New SetGeoLocationRequest()
            inValue.Location = Location
            Return CType(Me,Device).SetGeoLocationAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.DeleteGeoLocation on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteGeoLocation(ByVal request As DeleteGeoLocationRequest) As DeleteGeoLocationResponse Implements Device.DeleteGeoLocation
            Return MyBase.Channel.DeleteGeoLocation(request)
        End Function
        
        ''' <summary>
        ''' Deletion is requested with whole LocationEntity objects, not tokens, wrapped the same
        ''' way as SetGeoLocation.
        ''' </summary>
        Public Sub DeleteGeoLocation(ByVal Location() As LocationEntity)
            Dim inValue As DeleteGeoLocationRequest = New DeleteGeoLocationRequest()
            inValue.Location = Location
            CType(Me,Device).DeleteGeoLocation(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteGeoLocationAsync(ByVal request As DeleteGeoLocationRequest) As System.Threading.Tasks.Task(Of DeleteGeoLocationResponse) Implements Device.DeleteGeoLocationAsync
            Return MyBase.Channel.DeleteGeoLocationAsync(request)
        End Function
        
        Public Function DeleteGeoLocationAsync(ByVal Location() As LocationEntity) As System.Threading.Tasks.Task(Of DeleteGeoLocationResponse)
            Dim inValue As DeleteGeoLocationRequest = New DeleteGeoLocationRequest()
            inValue.Location = Location
            Return CType(Me,Device).DeleteGeoLocationAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Forwards the algorithm name string unchanged; no list of accepted names is checked here.
        ''' </summary>
        Public Sub SetHashingAlgorithm(ByVal Algorithm As String) Implements Device.SetHashingAlgorithm
            MyBase.Channel.SetHashingAlgorithm(Algorithm)
        End Sub
        
        Public Function SetHashingAlgorithmAsync(ByVal Algorithm As String) As System.Threading.Tasks.Task Implements Device.SetHashingAlgorithmAsync
            Return MyBase.Channel.SetHashingAlgorithmAsync(Algorithm)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain CreateCertificate name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CreateCertificate(ByVal request As CreateCertificateRequest) As CreateCertificateResponse Implements Device.CreateCertificate
            Return MyBase.Channel.CreateCertificate(request)
        End Function
        
        ''' <summary>
        ''' Fills ID, subject and validity dates into the request and returns the NvtCertificate
        ''' field. The dates are sent as given, so this method does not check that ValidNotBefore is
        ''' earlier than ValidNotAfter.
        ''' </summary>
        Public Function CreateCertificate(ByVal CertificateID As String, ByVal Subject As String, ByVal ValidNotBefore As Date, ByVal ValidNotAfter As Date) As Certificate
            Dim inValue As CreateCertificateRequest = New CreateCertificateRequest()
            inValue.CertificateID = CertificateID
            inValue.Subject = Subject
            inValue.ValidNotBefore = ValidNotBefore
            inValue.ValidNotAfter = ValidNotAfter
            Dim retVal As CreateCertificateResponse = CType(Me,Device).CreateCertificate(inValue)
            Return retVal.NvtCertificate
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CreateCertificateAsync(ByVal request As CreateCertificateRequest) As System.Threading.Tasks.Task(Of CreateCertificateResponse) Implements Device.CreateCertificateAsync
            Return MyBase.Channel.CreateCertificateAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form of the same four-field request; the created certificate is in NvtCertificate
        ''' of the awaited response.
        ''' </summary>
        Public Function CreateCertificateAsync(ByVal CertificateID As String, ByVal Subject As String, ByVal ValidNotBefore As Date, ByVal ValidNotAfter As Date) As System.Threading.Tasks.Task(Of CreateCertificateResponse)
            Dim inValue As CreateCertificateRequest = New CreateCertificateRequest()
            inValue.CertificateID = CertificateID
            inValue.Subject = Subject
            inValue.ValidNotBefore = ValidNotBefore
            inValue.ValidNotAfter = ValidNotAfter
            Return CType(Me,Device).CreateCertificateAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetCertificates name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetCertificates(ByVal request As GetCertificatesRequest) As GetCertificatesResponse Implements Device.GetCertificates
            Return MyBase.Channel.GetCertificates(request)
        End Function
        
        ''' <summary>
        ''' Returns NvtCertificate, here an array of Certificate, whereas
        ''' CreateCertificateResponse's field of the same name holds a single certificate.
        ''' </summary>
        Public Function GetCertificates() As Certificate()
            Dim inValue As GetCertificatesRequest = New GetCertificatesRequest()
            Dim retVal As GetCertificatesResponse = CType(Me,Device).GetCertificates(inValue)
            Return retVal.NvtCertificate
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetCertificatesAsync(ByVal request As GetCertificatesRequest) As System.Threading.Tasks.Task(Of GetCertificatesResponse) Implements Device.GetCertificatesAsync
            Return MyBase.Channel.GetCertificatesAsync(request)
        End Function
        
        Public Function GetCertificatesAsync() As System.Threading.Tasks.Task(Of GetCertificatesResponse)
            Dim inValue As GetCertificatesRequest = New GetCertificatesRequest()
            Return CType(Me,Device).GetCertificatesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetCertificatesStatus name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetCertificatesStatus(ByVal request As GetCertificatesStatusRequest) As GetCertificatesStatusResponse Implements Device.GetCertificatesStatus
            Return MyBase.Channel.GetCertificatesStatus(request)
        End Function
        
        ''' <summary>
        ''' Returns the CertificateStatus array, the same element type SetCertificatesStatus sends
        ''' back.
        ''' </summary>
        Public Function GetCertificatesStatus() As CertificateStatus()
            Dim inValue As GetCertificatesStatusRequest = New GetCertificatesStatusRequest()
            Dim retVal As GetCertificatesStatusResponse = CType(Me,Device).GetCertificatesStatus(inValue)
            Return retVal.CertificateStatus
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetCertificatesStatusAsync(ByVal request As GetCertificatesStatusRequest) As System.Threading.Tasks.Task(Of GetCertificatesStatusResponse) Implements Device.GetCertificatesStatusAsync
            Return MyBase.Channel.GetCertificatesStatusAsync(request)
        End Function
        
        Public Function GetCertificatesStatusAsync() As System.Threading.Tasks.Task(Of GetCertificatesStatusResponse)
            Dim inValue As GetCertificatesStatusRequest = New GetCertificatesStatusRequest()
            Return CType(Me,Device).GetCertificatesStatusAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.SetCertificatesStatus on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetCertificatesStatus(ByVal request As SetCertificatesStatusRequest) As SetCertificatesStatusResponse Implements Device.SetCertificatesStatus
            Return MyBase.Channel.SetCertificatesStatus(request)
        End Function
        
        ''' <summary>
        ''' Sends the whole CertificateStatus array in one request; a list read with
        ''' GetCertificatesStatus can be edited and passed back.
        ''' </summary>
        Public Sub SetCertificatesStatus(ByVal CertificateStatus() As CertificateStatus)
            Dim inValue As SetCertificatesStatusRequest = New SetCertificatesStatusRequest()
            inValue.CertificateStatus = CertificateStatus
            CType(Me,Device).SetCertificatesStatus(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_SetCertificatesStatusAsync(ByVal request As SetCertificatesStatusRequest) As System.Threading.Tasks.Task(Of SetCertificatesStatusResponse) Implements Device.SetCertificatesStatusAsync
            Return MyBase.Channel.SetCertificatesStatusAsync(request)
        End Function
        
        Public Function SetCertificatesStatusAsync(ByVal CertificateStatus() As CertificateStatus) As System.Threading.Tasks.Task(Of SetCertificatesStatusResponse)
            Dim inValue As SetCertificatesStatusRequest = New SetCertificatesStatusRequest()
            inValue.CertificateStatus = CertificateStatus
            Return CType(Me,Device).SetCertificatesStatusAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.DeleteCertificates on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteCertificates(ByVal request As DeleteCertificatesRequest) As DeleteCertificatesResponse Implements Device.DeleteCertificates
            Return MyBase.Channel.DeleteCertificates(request)
        End Function
        
        ''' <summary>
        ''' Certificates are identified by ID strings, the same IDs CreateCertificate and
        ''' GetCertificateInformation take, all deleted through one request.
        ''' </summary>
        Public Sub DeleteCertificates(ByVal CertificateID() As String)
            Dim inValue As DeleteCertificatesRequest = New DeleteCertificatesRequest()
            inValue.CertificateID = CertificateID
            CType(Me,Device).DeleteCertificates(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteCertificatesAsync(ByVal request As DeleteCertificatesRequest) As System.Threading.Tasks.Task(Of DeleteCertificatesResponse) Implements Device.DeleteCertificatesAsync
            Return MyBase.Channel.DeleteCertificatesAsync(request)
        End Function
        
        Public Function DeleteCertificatesAsync(ByVal CertificateID() As String) As System.Threading.Tasks.Task(Of DeleteCertificatesResponse)
            Dim inValue As DeleteCertificatesRequest = New DeleteCertificatesRequest()
            inValue.CertificateID = CertificateID
            Return CType(Me,Device).DeleteCertificatesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetPkcs10Request name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetPkcs10Request(ByVal request As GetPkcs10RequestRequest) As GetPkcs10RequestResponse Implements Device.GetPkcs10Request
            Return MyBase.Channel.GetPkcs10Request(request)
        End Function
        
        ''' <summary>
        ''' Sends the certificate ID, subject and attribute data and returns the Pkcs10Request
        ''' BinaryData. The bytes are returned untouched, so encoding or saving them is up to the
        ''' caller.
        ''' </summary>
        Public Function GetPkcs10Request(ByVal CertificateID As String, ByVal Subject As String, ByVal Attributes As BinaryData) As BinaryData
            Dim inValue As GetPkcs10RequestRequest = New GetPkcs10RequestRequest()
            inValue.CertificateID = CertificateID
            inValue.Subject = Subject
            inValue.Attributes = Attributes
            Dim retVal As GetPkcs10RequestResponse = CType(Me,Device).GetPkcs10Request(inValue)
            Return retVal.Pkcs10Request
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetPkcs10RequestAsync(ByVal request As GetPkcs10RequestRequest) As System.Threading.Tasks.Task(Of GetPkcs10RequestResponse) Implements Device.GetPkcs10RequestAsync
            Return MyBase.Channel.GetPkcs10RequestAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form of the three-field request; the Pkcs10Request field is read from the awaited
        ''' response.
        ''' </summary>
        Public Function GetPkcs10RequestAsync(ByVal CertificateID As String, ByVal Subject As String, ByVal Attributes As BinaryData) As System.Threading.Tasks.Task(Of GetPkcs10RequestResponse)
            Dim inValue As GetPkcs10RequestRequest = New GetPkcs10RequestRequest()
            inValue.CertificateID = CertificateID
            inValue.Subject = Subject
            inValue.Attributes = Attributes
            Return CType(Me,Device).GetPkcs10RequestAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.LoadCertificates on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_LoadCertificates(ByVal request As LoadCertificatesRequest) As LoadCertificatesResponse Implements Device.LoadCertificates
            Return MyBase.Channel.LoadCertificates(request)
        End Function
        
        ''' <summary>
        ''' Wraps the Certificate array into the request's NVTCertificate field; the capitalization
        ''' differs from the NvtCertificate field read by GetCertificates.
        ''' </summary>
        Public Sub LoadCertificates(ByVal NVTCertificate() As Certificate)
            Dim inValue As LoadCertificatesRequest = New LoadCertificatesRequest()
            inValue.NVTCertificate = NVTCertificate
            CType(Me,Device).LoadCertificates(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_LoadCertificatesAsync(ByVal request As LoadCertificatesRequest) As System.Threading.Tasks.Task(Of LoadCertificatesResponse) Implements Device.LoadCertificatesAsync
            Return MyBase.Channel.LoadCertificatesAsync(request)
        End Function
        
        Public Function LoadCertificatesAsync(ByVal NVTCertificate() As Certificate) As System.Threading.Tasks.Task(Of LoadCertificatesResponse)
            Dim inValue As LoadCertificatesRequest = New LoadCertificatesRequest()
            inValue.NVTCertificate = NVTCertificate
            Return CType(Me,Device).LoadCertificatesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean mode flag from the channel; SetClientCertificateMode below sends the
        ''' same flag.
        ''' </summary>
        Public Function GetClientCertificateMode() As Boolean Implements Device.GetClientCertificateMode
            Return MyBase.Channel.GetClientCertificateMode
        End Function
        
        Public Function GetClientCertificateModeAsync() As System.Threading.Tasks.Task(Of Boolean) Implements Device.GetClientCertificateModeAsync
            Return MyBase.Channel.GetClientCertificateModeAsync
        End Function
        
        ''' <summary>
        ''' Forwards the Enabled flag unchanged; read it back with GetClientCertificateMode to see
        ''' the device's value.
        ''' </summary>
        Public Sub SetClientCertificateMode(ByVal Enabled As Boolean) Implements Device.SetClientCertificateMode
            MyBase.Channel.SetClientCertificateMode(Enabled)
        End Sub
        
        Public Function SetClientCertificateModeAsync(ByVal Enabled As Boolean) As System.Threading.Tasks.Task Implements Device.SetClientCertificateModeAsync
            Return MyBase.Channel.SetClientCertificateModeAsync(Enabled)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetCACertificates name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetCACertificates(ByVal request As GetCACertificatesRequest) As GetCACertificatesResponse Implements Device.GetCACertificates
            Return MyBase.Channel.GetCACertificates(request)
        End Function
        
        ''' <summary>
        ''' Returns the CACertificate array, the field that LoadCACertificates also fills when
        ''' sending.
        ''' </summary>
        Public Function GetCACertificates() As Certificate()
            Dim inValue As GetCACertificatesRequest = New GetCACertificatesRequest()
            Dim retVal As GetCACertificatesResponse = CType(Me,Device).GetCACertificates(inValue)
            Return retVal.CACertificate
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetCACertificatesAsync(ByVal request As GetCACertificatesRequest) As System.Threading.Tasks.Task(Of GetCACertificatesResponse) Implements Device.GetCACertificatesAsync
            Return MyBase.Channel.GetCACertificatesAsync(request)
        End Function
        
        Public Function GetCACertificatesAsync() As System.Threading.Tasks.Task(Of GetCACertificatesResponse)
            Dim inValue As GetCACertificatesRequest = New GetCACertificatesRequest()
            Return CType(Me,Device).GetCACertificatesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.LoadCertificateWithPrivateKey on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_LoadCertificateWithPrivateKey(ByVal request As LoadCertificateWithPrivateKeyRequest) As LoadCertificateWithPrivateKeyResponse Implements Device.LoadCertificateWithPrivateKey
            Return MyBase.Channel.LoadCertificateWithPrivateKey(request)
        End Function
        
        ''' <summary>
        ''' Sends the CertificateWithPrivateKey array as given. The key material sits in the request
        ''' object until it is serialized, and this method does not clear it afterwards.
        ''' </summary>
        Public Sub LoadCertificateWithPrivateKey(ByVal CertificateWithPrivateKey() As CertificateWithPrivateKey)
            Dim inValue As LoadCertificateWithPrivateKeyRequest = New LoadCertificateWithPrivateKeyRequest()
            inValue.CertificateWithPrivateKey = CertificateWithPrivateKey
            CType(Me,Device).LoadCertificateWithPrivateKey(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_LoadCertificateWithPrivateKeyAsync(ByVal request As LoadCertificateWithPrivateKeyRequest) As System.Threading.Tasks.Task(Of LoadCertificateWithPrivateKeyResponse) Implements Device.LoadCertificateWithPrivateKeyAsync
            Return MyBase.Channel.LoadCertificateWithPrivateKeyAsync(request)
        End Function
        
        Public Function LoadCertificateWithPrivateKeyAsync(ByVal CertificateWithPrivateKey() As CertificateWithPrivateKey) As System.Threading.Tasks.Task(Of LoadCertificateWithPrivateKeyResponse)
            Dim inValue As LoadCertificateWithPrivateKeyRequest = New LoadCertificateWithPrivateKeyRequest()
            inValue.CertificateWithPrivateKey = CertificateWithPrivateKey
            Return CType(Me,Device).LoadCertificateWithPrivateKeyAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.GetCertificateInformation on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetCertificateInformation(ByVal request As GetCertificateInformationRequest) As GetCertificateInformationResponse Implements Device.GetCertificateInformation
            Return MyBase.Channel.GetCertificateInformation(request)
        End Function
        
        ''' <summary>
        ''' Sends one certificate ID and returns only the CertificateInformation object from the
        ''' response.
        ''' </summary>
        Public Function GetCertificateInformation(ByVal CertificateID As String) As CertificateInformation
            Dim inValue As GetCertificateInformationRequest = New GetCertificateInformationRequest()
            inValue.CertificateID = CertificateID
            Dim retVal As GetCertificateInformationResponse = CType(Me,Device).GetCertificateInformation(inValue)
            Return retVal.CertificateInformation
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_GetCertificateInformationAsync(ByVal request As GetCertificateInformationRequest) As System.Threading.Tasks.Task(Of GetCertificateInformationResponse) Implements Device.GetCertificateInformationAsync
            Return MyBase.Channel.GetCertificateInformationAsync(request)
        End Function
        
        Public Function GetCertificateInformationAsync(ByVal CertificateID As String) As System.Threading.Tasks.Task(Of GetCertificateInformationResponse)
            Dim inValue As GetCertificateInformationRequest = New GetCertificateInformationRequest()
            inValue.CertificateID = CertificateID
            Return CType(Me,Device).GetCertificateInformationAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.LoadCACertificates on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_LoadCACertificates(ByVal request As LoadCACertificatesRequest) As LoadCACertificatesResponse Implements Device.LoadCACertificates
            Return MyBase.Channel.LoadCACertificates(request)
        End Function
        
        ''' <summary>
        ''' Wraps the Certificate array into LoadCACertificatesRequest.CACertificate and sends it;
        ''' the response is discarded.
        ''' </summary>
        Public Sub LoadCACertificates(ByVal CACertificate() As Certificate)
            Dim inValue As LoadCACertificatesRequest = New LoadCACertificatesRequest()
            inValue.CACertificate = CACertificate
            CType(Me,Device).LoadCACertificates(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_LoadCACertificatesAsync(ByVal request As LoadCACertificatesRequest) As System.Threading.Tasks.Task(Of LoadCACertificatesResponse) Implements Device.LoadCACertificatesAsync
            Return MyBase.Channel.LoadCACertificatesAsync(request)
        End Function
        
        Public Function LoadCACertificatesAsync(ByVal CACertificate() As Certificate) As System.Threading.Tasks.Task(Of LoadCACertificatesResponse)
            Dim inValue As LoadCACertificatesRequest = New LoadCACertificatesRequest()
            inValue.CACertificate = CACertificate
            Return CType(Me,Device).LoadCACertificatesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Sends a new Dot1XConfiguration unchanged; SetDot1XConfiguration below takes the same
        ''' type through a different channel operation.
        ''' </summary>
        Public Sub CreateDot1XConfiguration(ByVal Dot1XConfiguration As Dot1XConfiguration) Implements Device.CreateDot1XConfiguration
            MyBase.Channel.CreateDot1XConfiguration(Dot1XConfiguration)
        End Sub
        
        Public Function CreateDot1XConfigurationAsync(ByVal Dot1XConfiguration As Dot1XConfiguration) As System.Threading.Tasks.Task Implements Device.CreateDot1XConfigurationAsync
            Return MyBase.Channel.CreateDot1XConfigurationAsync(Dot1XConfiguration)
        End Function
        
        Public Sub SetDot1XConfiguration(ByVal Dot1XConfiguration As Dot1XConfiguration) Implements Device.SetDot1XConfiguration
            MyBase.Channel.SetDot1XConfiguration(Dot1XConfiguration)
        End Sub
        
        Public Function SetDot1XConfigurationAsync(ByVal Dot1XConfiguration As Dot1XConfiguration) As System.Threading.Tasks.Task Implements Device.SetDot1XConfigurationAsync
            Return MyBase.Channel.SetDot1XConfigurationAsync(Dot1XConfiguration)
        End Function
        
        ''' <summary>
        ''' Looks up one configuration by its token string, which is forwarded as given.
        ''' </summary>
        Public Function GetDot1XConfiguration(ByVal Dot1XConfigurationToken As String) As Dot1XConfiguration Implements Device.GetDot1XConfiguration
            Return MyBase.Channel.GetDot1XConfiguration(Dot1XConfigurationToken)
        End Function
        
        Public Function GetDot1XConfigurationAsync(ByVal Dot1XConfigurationToken As String) As System.Threading.Tasks.Task(Of Dot1XConfiguration) Implements Device.GetDot1XConfigurationAsync
            Return MyBase.Channel.GetDot1XConfigurationAsync(Dot1XConfigurationToken)
        End Function
        
        ''' <summary>
        ''' Wrapper member with the plain GetDot1XConfigurations name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetDot1XConfigurations(ByVal request As GetDot1XConfigurationsRequest) As GetDot1XConfigurationsResponse Implements Device.GetDot1XConfigurations
            Return MyBase.Channel.GetDot1XConfigurations(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request and returns the Dot1XConfiguration array, whose field name is
        ''' singular though it holds an array.
        ''' </summary>
        Public Function GetDot1XConfigurations() As Dot1XConfiguration()
            Dim inValue As GetDot1XConfigurationsRequest = New GetDot1XConfigurationsRequest()
            Dim retVal As GetDot1XConfigurationsResponse = CType(Me,Device).GetDot1XConfigurations(inValue)
            Return retVal.Dot1XConfiguration
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetDot1XConfigurationsAsync(ByVal request As GetDot1XConfigurationsRequest) As System.Threading.Tasks.Task(Of GetDot1XConfigurationsResponse) Implements Device.GetDot1XConfigurationsAsync
            Return MyBase.Channel.GetDot1XConfigurationsAsync(request)
        End Function
        
        Public Function GetDot1XConfigurationsAsync() As System.Threading.Tasks.Task(Of GetDot1XConfigurationsResponse)
            Dim inValue As GetDot1XConfigurationsRequest = New GetDot1XConfigurationsRequest()
            Return CType(Me,Device).GetDot1XConfigurationsAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Implements Device.DeleteDot1XConfiguration on the wrappers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteDot1XConfiguration(ByVal request As DeleteDot1XConfigurationRequest) As DeleteDot1XConfigurationResponse Implements Device.DeleteDot1XConfiguration
            Return MyBase.Channel.DeleteDot1XConfiguration(request)
        End Function
        
        ''' <summary>
        ''' Takes an array of tokens, unlike GetDot1XConfiguration's single token, so several
        ''' configurations go in one request.
        ''' </summary>
        Public Sub DeleteDot1XConfiguration(ByVal Dot1XConfigurationToken() As String)
            Dim inValue As DeleteDot1XConfigurationRequest = New DeleteDot1XConfigurationRequest()
            inValue.Dot1XConfigurationToken = Dot1XConfigurationToken
            CType(Me,Device).DeleteDot1XConfiguration(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function OnvifDevice_Device_DeleteDot1XConfigurationAsync(ByVal request As DeleteDot1XConfigurationRequest) As System.Threading.Tasks.Task(Of DeleteDot1XConfigurationResponse) Implements Device.DeleteDot1XConfigurationAsync
            Return MyBase.Channel.DeleteDot1XConfigurationAsync(request)
        End Function
        
        ''' <summary>
        ''' Async form of the token-array delete; returns the DeleteDot1XConfigurationResponse task.
        ''' </summary>
        Public Function DeleteDot1XConfigurationAsync(ByVal Dot1XConfigurationToken() As String) As System.Threading.Tasks.Task(Of DeleteDot1XConfigurationResponse)
            Dim inValue As DeleteDot1XConfigurationRequest = New DeleteDot1XConfigurationRequest()
            inValue.Dot1XConfigurationToken = Dot1XConfigurationToken
            Return CType(Me,Device).DeleteDot1XConfigurationAsync(inValue)
        End Function
    End Class
End Namespace
