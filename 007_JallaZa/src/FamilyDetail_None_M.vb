''' <summary>
''' Describes a family with one table name, "None", and no table files, whose depth unit is chosen
''' by the caller instead of being fixed. The constructor stores the unit and derives both unit
''' strings from it; every other value comes from a field initializer and stays constant. All
''' properties only return stored values or freshly built lists, so nothing about an instance
''' changes after construction.
''' </summary>
Public Class FamilyDetail_None_M
    Implements IFamilyDetail, IFamilyTableFiles

    ''' <summary>
    ''' These three fields get no initializer and are filled only by the constructor, which must
    ''' assign them in the order shown there.
    ''' </summary>
    Private _DepthUnit As DepthUnit
    Private _DepthUnitStr As String
    Private _SpeedUnitStr As String
    ''' <summary>
    ''' The speeds are constants, so they keep the same numbers whichever unit the constructor
    ''' receives: a caller passing a different unit gets 20, 20 and 10 relabelled by SpeedUnitStr,
    ''' not converted.
    ''' </summary>
    Private _DescentSpeed As Double = 20
    Private _WaterAscentSpeed As Double = 20
    Private _ChamberAscentSpeed As Double = 10
    Private _ScheduleDepthMargin As Double = 0
    Private _ScheduleBottomTimeMargin As Double = 0
    ''' <summary>
    ''' Holds the single name "None", the same string FamilyTables returns, so that one table is the
    ''' only entry here; every other collection in this class is empty.
    ''' </summary>
    Private _NitroxAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {"None"})
    Private _RiskFactorsAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _RepetitiveAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    Private _MultiLevelAccountedTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})
    ''' <summary>
    ''' Safety-stop depth and times are fixed too and are not scaled to the unit passed in.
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
    Private _BTIncrements As Integer = 0
    Private _TreatmentTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
        New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(New String() {})

    ''' <summary>
    ''' Takes the unit from the caller; nothing checks it, so any DepthUnit value is accepted.
    ''' </summary>
    Public Sub New(ByVal unit As DepthUnit)
        ' Must come first: the next two lines read the DepthUnit property, which returns this
        ' field, and would otherwise format the field's default value.
        _DepthUnit = unit
        _DepthUnitStr = DecoStringUtilities.GetDepthUnitStr(DepthUnit)
        _SpeedUnitStr = DecoStringUtilities.GetSpeedUnitStr(DepthUnit)
    End Sub

    Public ReadOnly Property FamilyTables As List(Of String) Implements IFamilyDetail.FamilyTables
        Get
            ' One entry, matching the single name in NitroxAccountedTables; a new list is built on
            ' each read, so callers cannot alter it here.
            Return New List(Of String) From {"None"}
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty list, so this family has no table files even though FamilyTables names one
    ''' table; the two lists are not paired by position here.
    ''' </summary>
    Friend ReadOnly Property FamilyTableFiles As List(Of String) Implements IFamilyTableFiles.FamilyTableFiles
        Get
            Return New List(Of String)
        End Get
    End Property

    ''' <summary>
    ''' Returns whatever the constructor stored, so unlike the fixed-unit families this value can
    ''' differ between instances.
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

    ''' <summary>
    ''' Zero, in step with the empty BTIncrementsAccountedTables collection.
    ''' </summary>
    Public ReadOnly Property BTIncrements As Integer Implements IFamilyDetail.BTIncrements
        Get
            Return _BTIncrements
        End Get
    End Property

    ''' <summary>
    ''' An empty wrapper rather than Nothing, so callers can enumerate it without a null check.
    ''' </summary>
    Public ReadOnly Property TreatmentTables As System.Collections.ObjectModel.ReadOnlyCollection(Of String) Implements IFamilyDetail.TreatmentTables
        Get
            Return _TreatmentTables
        End Get
    End Property
End Class
