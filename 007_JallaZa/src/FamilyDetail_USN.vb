''' <summary>
''' Supplies fixed settings for a family of three tables and their resource file names, with a fixed
''' depth unit set by field initializers. Speeds, safety-stop values and margins are constants, and
''' one table name appears both in the table list and in the treatment-table collection. The list
''' properties build new lists on each read, while the collection properties return the same
''' read-only wrappers every time.
''' </summary>
Public Class FamilyDetail_USN
    Implements IFamilyDetail, IFamilyTableFiles

    ''' <summary>
    ''' Declared before the two string fields because their initializers read it through the
    ''' DepthUnit property, and initializers run top to bottom.
    ''' </summary>
    Private _DepthUnit As DepthUnit = DepthUnit.FSW
    Private _DepthUnitStr As String = DecoStringUtilities.GetDepthUnitStr(DepthUnit)
    Private _SpeedUnitStr As String = DecoStringUtilities.GetSpeedUnitStr(DepthUnit)
    ''' <summary>
    ''' Unlike the other families the three speeds differ: descent 60, water ascent 30, chamber
    ''' ascent 40, all bare numbers labelled only by SpeedUnitStr.
    ''' </summary>
    Private _DescentSpeed As Double = 60
    Private _WaterAscentSpeed As Double = 30
    Private _ChamberAscentSpeed As Double = 40
    Private _ScheduleDepthMargin As Double = 0
    Private _ScheduleBottomTimeMargin As Double = 0
    Private _NitroxAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _RiskFactorsAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _RepetitiveAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _MultiLevelAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    ''' <summary>
    ''' Safety-stop depth of 10 in this family's unit; both stop times stay 5.
    ''' </summary>
    Private _SafetyStopDepth As Double = 10
    Private _SafetyStopTime1 As Double = 5
    Private _SafetyStopTime2 As Double = 5
    Private _SurfaceStopAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _CustomSpeedAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _BTIncrementsAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _BTIncrements As Integer = 0
    ''' <summary>
    ''' Lists "Treatment 9", the third entry of FamilyTables; a Contains check against this
    ''' collection uses ordinal string equality, so only that exact spelling and case match.
    ''' </summary>
    Private _TreatmentTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {"Treatment 9"})

    ''' <summary>
    ''' Three names paired by index with FamilyTableFiles: "Air Table" with "USN_AIR", "SurD O2
    ''' Table" with "USN_SurD_O2", "Treatment 9" with "USN_Treatment9"; keep both lists in step.
    ''' </summary>
    Public ReadOnly Property FamilyTables As List(Of String) Implements IFamilyDetail.FamilyTables
        Get
            Return New List(Of String) From {"Air Table", "SurD O2 Table", "Treatment 9"}
        End Get
    End Property

    ''' <summary>
    ''' These file names do not follow the display names by a fixed rule (compare "Air Table" with
    ''' "USN_AIR"), so the pairing rests only on position; a fresh list is built on each read.
    ''' </summary>
    Friend ReadOnly Property FamilyTableFiles As List(Of String) Implements IFamilyTableFiles.FamilyTableFiles
        Get
            Return New List(Of String) From {"USN_AIR", "USN_SurD_O2", "USN_Treatment9"}
        End Get
    End Property

    ''' <summary>
    ''' Fixed unit, so every instance reports the same unit strings.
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
    ''' Same wrapper instance on each read; it offers no way to add or remove names.
    ''' </summary>
    Public ReadOnly Property TreatmentTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.TreatmentTables
        Get
            Return _TreatmentTables
        End Get
    End Property
End Class
