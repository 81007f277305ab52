''' <summary>
''' Fixed, read-only family description for the "None" family. Every value comes from a field
''' initializer except the depth unit and its two display strings, which are derived from the
''' constructor argument. FamilyTables returns a new one-item list holding "None" on each call, and
''' FamilyTableFiles returns a new empty list, so callers that change either list do not affect this
''' object. "None" is the only nitrox-accounted table, and every other accounted-table list and the
''' treatment list are empty. Descent and both ascent speeds are 60, margins and bottom-time
''' increments are 0, and the safety stop is depth 10 with two times of 5.
''' </summary>
Public Class FamilyDetail_None_Ft
    Implements IFamilyDetail, IFamilyTableFiles
    Private _DepthUnit As DepthUnit
    Private _DepthUnitStr As String
    Private _SpeedUnitStr As String
    Private _DescentSpeed As Double = 60.0R 'feet per minute
    Private _WaterAscentSpeed As Double = 60.0R
    Private _ChamberAscentSpeed As Double = 60.0R
    Private _ScheduleDepthMargin As Double = 0.0R
    Private _ScheduleBottomTimeMargin As Double = 0.0R
    Private _NitroxAccountedTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({"None"})
    Private _RiskFactorsAccountedTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({})
    Private _RepetitiveAccountedTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({})
    Private _MultiLevelAccountedTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({})
    Private _SafetyStopDepth As Double = 10.0R
    Private _SafetyStopTime1 As Double = 5.0R
    Private _SafetyStopTime2 As Double = 5.0R
    Private _SurfaceStopAccountedTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({})
    Private _CustomSpeedAccountedTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({})
    Private _BTIncrementsAccountedTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({})
    Private _BTIncrements As Integer = 0
    Private _TreatmentTables As ObjectModel.ReadOnlyCollection(Of String) = New ObjectModel.ReadOnlyCollection(Of String)({})

    Public Sub New(unit As DepthUnit)
        _DepthUnit = unit
        _DepthUnitStr = DecoStringUtilities.GetDepthUnitStr(Me.DepthUnit)
        _SpeedUnitStr = DecoStringUtilities.GetSpeedUnitStr(Me.DepthUnit)
    End Sub

    Public ReadOnly Property FamilyTables As List(Of String) Implements IFamilyDetail.FamilyTables
        Get
            Return {"None"}.ToList
        End Get
    End Property

    Friend ReadOnly Property FamilyTableFiles As List(Of String) Implements IFamilyTableFiles.FamilyTableFiles
        Get
            Return New List(Of String)
        End Get
    End Property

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

    Public ReadOnly Property NitroxAccountedTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.NitroxAccountedTables
        Get
            Return _NitroxAccountedTables
        End Get
    End Property

    Public ReadOnly Property RiskFactorsAccountedTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.RiskFactorsAccountedTables
        Get
            Return _RiskFactorsAccountedTables
        End Get
    End Property

    Public ReadOnly Property RepetitiveAccountedTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.RepetitiveAccountedTables
        Get
            Return _RepetitiveAccountedTables
        End Get
    End Property

    Public ReadOnly Property MultiLevelAccountedTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.MultiLevelAccountedTables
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

    Public ReadOnly Property SurfaceStopAccountedTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.SurfaceStopAccountedTables
        Get
            Return _SurfaceStopAccountedTables
        End Get
    End Property

    Public ReadOnly Property CustomSpeedAccountedTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.CustomSpeedAccountedTables
        Get
            Return _CustomSpeedAccountedTables
        End Get
    End Property

    Public ReadOnly Property BTIncrementsAccountedTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.BTIncrementsAccountedTables
        Get
            Return _BTIncrementsAccountedTables
        End Get
    End Property

    Public ReadOnly Property BTIncrements As Integer Implements IFamilyDetail.BTIncrements
        Get
            Return _BTIncrements
        End Get
    End Property

    Public ReadOnly Property TreatmentTables As ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.TreatmentTables
        Get
            Return _TreatmentTables
        End Get
    End Property
End Class
