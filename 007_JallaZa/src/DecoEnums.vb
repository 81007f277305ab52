''' <summary>
''' Diving theoretical family
''' </summary>
Public Enum TableFamily
    'WARNING : CHANGING VALUES WILL BREAK COMPATIBILITY WITH MASTER FILES !!!
    'This value is used for indexing master Access Database, so it has to remains the same for each family
    DCIEM_Ft = 0
    ''' <summary>
    ''' Only TableFamily carries a compatibility rule: master database indexes rely on these
    ''' exact values, so a family keeps its number even if entries are reordered.
    ''' </summary>
    DCIEM_M = 1
    TelriNex = 2
    MT92 = 3
    Norwegian = 4
    USN = 5
    ''' <summary>
    ''' None keeps value 6 as well; a new family needs a new number rather than taking 6, since
    ''' stored indexes must not shift.
    ''' </summary>
    None = 6
End Enum
''' <summary>
''' Diving work load estimation
''' </summary>
Public Enum Workloads
    Low = 0
    Medium = 1
    High = 2
End Enum
''' <summary>
''' Diving thermal comfort estimation
''' </summary>
Public Enum ThermalComforts
    Neutral_Warm = 0
    Cold = 1
End Enum
''' <summary>
''' Source of repetitive data used by Seawolf model
''' </summary>
Public Enum RepetitiveDataSource
    Custom = 0
    FromData = 1
End Enum
''' <summary>
''' State of a dive
''' </summary>
Public Enum DiveStatus
    ''' <summary>
    ''' Values follow the order of a dive, from configuring depthmeters through to archiving.
    ''' </summary>
    ConfiguringDepthmeters = 0
    ReadyToDive = 1
    Descent = 2
    BottomWork = 3
    Ascent = 4
    WaterDecompression = 5
    SurfaceDecompression = 6
    Completed = 7
    Archived = 8
End Enum
''' <summary>
''' Depth unit
''' </summary>
Public Enum DepthUnit
    ''' <summary>
    ''' Each family picks one of these as its preferred unit, and its depth and speed unit
    ''' strings are derived from it.
    ''' </summary>
    FSW = 0
    FFW = 1
    MSW = 2
    MFW = 3
    M = 4
    Ft = 5
End Enum
