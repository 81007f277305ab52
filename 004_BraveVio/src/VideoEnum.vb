' Declares the shared enumerations for camera type and status, rendering, decoding, input signal,
' aspect ratio, video standard, quality, overlay kind, colour parameter and preview size. None of
' them sets explicit values, so each member equals its position from zero, and reordering members
' changes the numbers behind them.
Imports System.Xml.Serialization

Public Enum CameraType
    unknown
    s2253
    s2263
    onvif
End Enum
Public Enum CameraStatus
    Inactive
    Active
    Lost
End Enum

Public Enum VideoRenderer
    VMR7
    VMR9
    EVR
End Enum

Public Enum VideoDecoder
    [Default]
    [DXVA2_Native]
    [DXVA2_Copyback]
    [Intel_QuickSync]
    [Broadcom_CrystalHD]
    [No_Acceleration]
End Enum

Public Enum VideoInputTypes
    CVBS
    CVI
    AHD
    TVI
    MJPEG
    MPEG4
    H264
    H265
    Unknown
    ''' <summary>
    ''' Unknown and NoSignal follow the eight signal and codec types, at values 8 and 9.
    ''' </summary>
    NoSignal
End Enum

Public Enum VideoRatio
    R4_3
    R16_9
End Enum

Public Enum VideoStandard
    NTSC
    PAL
End Enum

Public Enum VideoQuality
    Low
    Medium
    High
    VeryHigh
End Enum

Public Enum VideoOSDType
    OSD_Empty
    OSD_Date
    OSD_Company
    OSD_Diver
    OSD_Depth
    OSD_Temperature
    OSD_Gas
    OSD_Position
    OSD_Thickness
    OSD_Text
End Enum

Public Enum ColorParameters
    None
    Brightness
    Contrast
    Saturation
    Hue
End Enum

Public Enum VideoPreview
    NA
    SD
    HD
End Enum
