''' <summary>
''' Supplies a fixed, read-only description of one table family: sixteen table names with matching
''' resource file names, a fixed depth unit and its display strings, descent and ascent speeds,
''' safety-stop values and a set of table-name collections, all empty here. Every value is set by a
''' field initializer and never changed afterwards, so each instance reports the same data and the
''' class does nothing beyond returning it through its two interfaces. The two list properties build
''' a fresh list on each read, while the collection properties hand out the same read-only wrapper
''' every time.
''' </summary>
Public Class FamilyDetail_MT92
    Implements IFamilyDetail, IFamilyTableFiles

    ''' <summary>
    ''' Declared first on purpose: field initializers run top to bottom, and the two string fields
    ''' below read this value through the DepthUnit property, so moving it beneath them would make
    ''' them format the enum's default value instead.
    ''' </summary>
    Private _DepthUnit As DepthUnit = DepthUnit.M
    ''' <summary>
    ''' Computed once when the instance is built; since _DepthUnit never changes afterwards, this
    ''' string and the speed-unit string cannot drift away from it.
    ''' </summary>
    Private _DepthUnitStr As String = DecoStringUtilities.GetDepthUnitStr(DepthUnit)
    Private _SpeedUnitStr As String = DecoStringUtilities.GetSpeedUnitStr(DepthUnit)
    ''' <summary>
    ''' All three speeds share the value 12; they are bare numbers, and SpeedUnitStr is the only
    ''' place this class labels their unit.
    ''' </summary>
    Private _DescentSpeed As Double = 12
    Private _WaterAscentSpeed As Double = 12
    Private _ChamberAscentSpeed As Double = 12
    Private _ScheduleDepthMargin As Double = 0
    Private _ScheduleBottomTimeMargin As Double = 0
    ''' <summary>
    ''' Empty read-only collections: no table of this family is listed in any of them. Wrapping an
    ''' empty array gives callers something they can enumerate and test without a null check, and
    ''' the wrapper has no way to add entries.
    ''' </summary>
    Private _NitroxAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _RiskFactorsAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _RepetitiveAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _MultiLevelAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    ''' <summary>
    ''' Safety-stop depth in this family's depth unit, with the same value of 5 for both stop times.
    ''' </summary>
    Private _SafetyStopDepth As Double = 3
    Private _SafetyStopTime1 As Double = 5
    Private _SafetyStopTime2 As Double = 5
    Private _SurfaceStopAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _CustomSpeedAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _BTIncrementsAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    ''' <summary>
    ''' Zero, in step with the empty BTIncrementsAccountedTables collection above.
    ''' </summary>
    Private _BTIncrements As Integer = 0
    Private _TreatmentTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})

    ''' <summary>
    ''' Builds a new list on every read, so a caller that edits the returned list changes nothing
    ''' here and the next read again yields all sixteen names.
    ''' </summary>
    Public ReadOnly Property FamilyTables As List(Of String) Implements IFamilyDetail.FamilyTables
        Get
            ' Order matters: each name lines up by position with the entry at the same index in
            ' FamilyTableFiles, e.g. index 4 "Heliox17/18 Oxy12m" pairs with
            ' "MT92_Heliox17-18_Oxy12m"; add, remove or reorder entries in both lists together to
            ' keep that pairing.
            Return New List(Of String) From {
                        "Air",
                        "Air Oxy12m",
                        "Air Oxy6m",
                        "Air SurD",
                        "Heliox17/18 Oxy12m",
                        "Heliox18/20 Oxy12m",
                        "Heliox18/20 Oxy6m",
                        "Heliox20/22 Oxy12m",
                        "Heliox20/22 Oxy6m",
                        "Heliox22/24 Oxy12m",
                        "Heliox22/24 Oxy6m",
                        "Heliox24/26 Oxy12m",
                        "Heliox24/26 Oxy6m",
                        "Heliox26/28 Oxy12m",
                        "Heliox26/28 Oxy6m",
                        "Heliox28/30 Oxy6m"
                }
        End Get
    End Property

    ''' <summary>
    ''' Friend rather than Public, so the resource names are visible only inside this assembly; like
    ''' FamilyTables it returns a fresh list on each read.
    ''' </summary>
    Friend ReadOnly Property FamilyTableFiles As List(Of String) Implements IFamilyTableFiles.FamilyTableFiles
        'https://stackoverflow.com/questions/2695142/net-project-wont-recognize-an-existing-file-older-version-project-c-sh
        Get
            ' File names follow the display names with a prefix, spaces turned to underscores and
            ' slashes to hyphens, e.g. "Air SurD" becomes "MT92_Air_SurD"; nothing here derives
            ' one list from the other, so that rule is kept by hand.
            Return New List(Of String) From {
"MT92_Air",
"MT92_Air_Oxy12m",
"MT92_Air_Oxy6m",
"MT92_Air_SurD",
"MT92_Heliox17-18_Oxy12m",
"MT92_Heliox18-20_Oxy12m",
"MT92_Heliox18-20_Oxy6m",
"MT92_Heliox20-22_Oxy12m",
"MT92_Heliox20-22_Oxy6m",
"MT92_Heliox22-24_Oxy12m",
"MT92_Heliox22-24_Oxy6m",
"MT92_Heliox24-26_Oxy12m",
"MT92_Heliox24-26_Oxy6m",
"MT92_Heliox26-28_Oxy12m",
"MT92_Heliox26-28_Oxy6m",
"MT92_Heliox28-30_Oxy6m"
}
        End Get
    End Property

    ''' <summary>
    ''' Always reports the unit fixed by the initializer; there is no setter, so the unit strings
    ''' computed from it stay consistent with it.
    ''' </summary>
    Public ReadOnly Property DepthUnit As DepthUnit Implements IFamilyDetail.DepthUnit
        Get
            Return _DepthUnit
        End Get
    End Property

    Public ReadOnly Property DepthUnitStr As String Implements IFamilyDetail.DepthUnitStr
        Get
            Return _DepthUnitStr
        End Get
    End Property

    Public ReadOnly Property SpeedUnitStr As String Implements IFamilyDetail.SpeedUnitStr
        Get
            Return _SpeedUnitStr
        End Get
    End Property

    Public ReadOnly Property DescentSpeed As Double Implements IFamilyDetail.DescentSpeed
        Get
            Return _DescentSpeed
        End Get
    End Property

    Public ReadOnly Property WaterAscentSpeed As Double Implements IFamilyDetail.WaterAscentSpeed
        Get
            Return _WaterAscentSpeed
        End Get
    End Property

    Public ReadOnly Property ChamberAscentSpeed As Double Implements IFamilyDetail.ChamberAscentSpeed
        Get
            Return _ChamberAscentSpeed
        End Get
    End Property

    Public ReadOnly Property ScheduleDepthMargin As Double Implements IFamilyDetail.ScheduleDepthMargin
        Get
            Return _ScheduleDepthMargin
        End Get
    End Property

    Public ReadOnly Property ScheduleBottomTimeMargin As Double Implements IFamilyDetail.ScheduleBottomTimeMargin
        Get
            Return _ScheduleBottomTimeMargin
        End Get
    End Property

    ''' <summary>
    ''' Returns the same read-only wrapper on every call; nothing can be added or removed through
    ''' it.
    ''' </summary>
    Public ReadOnly Property NitroxAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.NitroxAccountedTables
        Get
            Return _NitroxAccountedTables
        End Get
    End Property

    Public ReadOnly Property RiskFactorsAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.RiskFactorsAccountedTables
        Get
            Return _RiskFactorsAccountedTables
        End Get
    End Property

    Public ReadOnly Property RepetitiveAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.RepetitiveAccountedTables
        Get
            Return _RepetitiveAccountedTables
        End Get
    End Property

    Public ReadOnly Property MultiLevelAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.MultiLevelAccountedTables
        Get
            Return _MultiLevelAccountedTables
        End Get
    End Property

    Public ReadOnly Property SafetyStopDepth As Double Implements IFamilyDetail.SafetyStopDepth
        Get
            Return _SafetyStopDepth
        End Get
    End Property

    Public ReadOnly Property SafetyStopTime1 As Double Implements IFamilyDetail.SafetyStopTime1
        Get
            Return _SafetyStopTime1
        End Get
    End Property

    Public ReadOnly Property SafetyStopTime2 As Double Implements IFamilyDetail.SafetyStopTime2
        Get
            Return _SafetyStopTime2
        End Get
    End Property

    Public ReadOnly Property SurfaceStopAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.SurfaceStopAccountedTables
        Get
            Return _SurfaceStopAccountedTables
        End Get
    End Property

    Public ReadOnly Property CustomSpeedAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.CustomSpeedAccountedTables
        Get
            Return _CustomSpeedAccountedTables
        End Get
    End Property

    Public ReadOnly Property BTIncrementsAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.BTIncrementsAccountedTables
        Get
            Return _BTIncrementsAccountedTables
        End Get
    End Property

    Public ReadOnly Property BTIncrements As Integer Implements IFamilyDetail.BTIncrements
        Get
            Return _BTIncrements
        End Get
    End Property

    ''' <summary>
    ''' Empty for this family, whereas FamilyDetail_USN lists one name here.
    ''' </summary>
    Public ReadOnly Property TreatmentTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.TreatmentTables
        Get
            Return _TreatmentTables
        End Get
    End Property
End Class
