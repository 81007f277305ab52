' Declares the operations a camera back end offers to the rest of the program: opening and closing
' the device, preview, recording, local and online streaming, audio preview, snapshots, colour and
' overlay changes, and raw audio and video data. The interface is Friend, so only code in this
' assembly can implement or call it. Status is read from the CameraStatus property and from paired
' current and target Boolean queries covering five activities: previewing, recording, local
' streaming, online streaming and audio previewing.
Imports BraveVio.OnvifDevice

Friend Interface IVideoDevice

    ReadOnly Property CameraStatus() As CameraStatus

    Function GetCurrentStatus_Previewing() As Boolean
    Function GetCurrentStatus_Recording() As Boolean
    Function GetCurrentStatus_LocalStreaming() As Boolean
    Function GetCurrentStatus_OnlineStreaming() As Boolean
    Function GetCurrentStatus_AudioPreviewing() As Boolean

    Function GetTargetStatus_Previewing() As Boolean
    Function GetTargetStatus_Recording() As Boolean
    Function GetTargetStatus_LocalStreaming() As Boolean
    Function GetTargetStatus_OnlineStreaming() As Boolean
    Function GetTargetStatus_AudioPreviewing() As Boolean

    Sub InitializeDevice()
    Function GetDefaultSettings() As Camera.UserSettings
    Sub SetConfig(ByRef usersettings As Camera.UserSettings, ByRef br As Integer, ByRef ch As Byte, ByRef avde As Boolean)
    ''' <summary>
    ''' All four results come back through ByRef arguments rather than a return value. The two
    ''' resolutions are strings, and the input type is a VideoInputTypes value, which can also be
    ''' Unknown or NoSignal.
    ''' </summary>
    Sub GetInfo(ByRef inputtype As VideoInputTypes, ByRef res_prev As String, ByRef res_rec As String, ByRef validrecording As Boolean)
    Sub CloseDevice()

    Sub RebootDevice()
    Function FirmwareUpdate() As Boolean

    Sub StartPreview()
    ''' <summary>
    ''' Takes a native window handle and a System.Drawing rectangle, while TakeSnapshot returns a
    ''' WPF BitmapImage, so implementations work with both Win32 and WPF types.
    ''' </summary>
    Sub RedrawPreview(containerhandle As IntPtr, rect As System.Drawing.Rectangle)
    Sub StopPreview()
    Sub SetRecordPath(ByRef path As String)
    Sub SetStreamPath(ByRef path As String)

    Sub StartRecord(Optional ByVal muteaudio As Boolean = False)
    Sub StopRecord()

    Sub StartStreamLocal()
    Sub StopStreamLocal()

    Sub StartStreamOnline()
    Sub StopStreamOnline()

    Function TakeSnapshot(ByRef path As String) As System.Windows.Media.Imaging.BitmapImage

    Sub ApplyColor(ByVal clr As ColorParameter)
    Sub ApplyBlackAndWhite()
    Sub ApplyTextOverlay(ByVal overlays As Overlays, Optional ByVal errormsg As String = "")
    Sub ApplyImageOverlay(ByVal imageosd As Overlays.Image)

    Function GetAudioGain() As Byte
    Sub SetAudioGain(ByVal value As Byte)
    Sub GetAudioVisualData(ByRef bytesPerPoint As Byte, ByRef data() As Byte, ByRef size As Integer)
    Sub GetVideoData(ByRef count As UInteger, ByRef frame() As Byte, ByRef size As Integer)
    Sub StartAudioPreview()
    Sub StopAudioPreview()

End Interface
