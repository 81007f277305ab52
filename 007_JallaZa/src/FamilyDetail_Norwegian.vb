' Supplies the fixed settings of a two-table family measured in metres. It holds the table names,
' the file names paired with them by position, speeds, margins, safety-stop values, and which of
' the two tables each option applies to. Values come from field initializers at construction and
' are only read afterwards, through IFamilyDetail or, inside the assembly, through
' IFamilyTableFiles. The unit strings rely on _DepthUnit being declared before them.
Imports System.Collections.ObjectModel

Public Class FamilyDetail_Norwegian
    Implements IFamilyDetail, IFamilyTableFiles
    ''' <summary>
    ''' Declared before the unit strings, whose initializers read it through the DepthUnit property.
    ''' Moved after them, they would see the default 0 (FSW) instead of M.
    ''' </summary>
    Private _DepthUnit As DepthUnit = DepthUnit.M
    ''' <summary>
    ''' Computed once from M at construction and stored.
    ''' </summary>
    Private _DepthUnitStr As String = DecoStringUtilities.GetDepthUnitStr(DepthUnit)
    Private _SpeedUnitStr As String = DecoStringUtilities.GetSpeedUnitStr(DepthUnit)
    ''' <summary>
    ''' Descent is 20 while both ascent speeds are 10, all in the unit named by SpeedUnitStr.
    ''' </summary>
    Private _DescentSpeed As Double = 20.0
    Private _WaterAscentSpeed As Double = 10.0
    Private _ChamberAscentSpeed As Double = 10.0
    Private _ScheduleDepthMargin As Double = 0.0
    Private _ScheduleBottomTimeMargin As Double = 0.0
    ''' <summary>
    ''' Both tables count for nitrox and risk factors. The declaration order of these two fields
    ''' differs from the other families, but that has no effect, since each property is bound to the
    ''' interface by its Implements clause.
    ''' </summary>
    Private _NitroxAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Rev.5", "SurD O2 Rev.5"})
    Private _RiskFactorsAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Rev.5", "SurD O2 Rev.5"})
    ''' <summary>
    ''' Repetitive and multi-level use list only the air table; each entry must match a FamilyTables
    ''' name exactly.
    ''' </summary>
    Private _RepetitiveAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Rev.5"})
    Private _MultiLevelAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Rev.5"})
    ''' <summary>
    ''' Safety-stop depth 5.0 in metres; the two stop times differ here, 3.0 and 5.0.
    ''' </summary>
    Private _SafetyStopDepth As Double = 5.0
    Private _SafetyStopTime1 As Double = 3.0
    Private _SafetyStopTime2 As Double = 5.0
    ''' <summary>
    ''' Only the surface-oxygen table is listed for surface stops.
    ''' </summary>
    Private _SurfaceStopAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"SurD O2 Rev.5"})
    ''' <summary>
    ''' Empty, so no table of this family is listed for custom speeds.
    ''' </summary>
    Private _CustomSpeedAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({})
    Private _BTIncrementsAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Rev.5", "SurD O2 Rev.5"})
    Private _BTIncrements As Integer = 0
    Private _TreatmentTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({})

    ''' <summary>
    ''' Return the family table available in database
    ''' </summary>
    Public ReadOnly Property FamilyTables As List(Of String) _
    Implements IFamilyDetail.FamilyTables
        Get
            ' Returns a new List per call; its order is the index key for FamilyTableFiles.
            Return New List(Of String)({"Standard Air Rev.5",
                                        "SurD O2 Rev.5"})
        End Get
    End Property
    ''' <summary>
    ''' Return Table's file name related to a theoretical family
    ''' </summary>
    Friend ReadOnly Property FamilyTableFiles As List(Of String) Implements IFamilyTableFiles.FamilyTableFiles
        Get
            ' Index-aligned with FamilyTables: 0 "Standard Air Rev.5" pairs with "Norwegian_Air",
            ' and 1 "SurD O2 Rev.5" pairs with "Norwegian_SurDO2". Adding a table means inserting
            ' at the same position in both lists.
            Return New List(Of String)({"Norwegian_Air", "Norwegian_SurDO2"})
        End Get
    End Property
    ''' <summary>
    ''' The preferred depth Unit for that theoretical family
    ''' </summary>
    Public ReadOnly Property DepthUnit As DepthUnit _
               Implements IFamilyDetail.DepthUnit
        Get
            ' The unit-string initializers call this during construction, so it must keep
            ' returning the field.
            Return _DepthUnit
        End Get
    End Property
    ''' <summary>
    ''' Depth Unit for that theoretical family
    ''' </summary>
    Public ReadOnly Property DepthUnitStr As String _
            Implements IFamilyDetail.DepthUnitStr
        Get
            Return _DepthUnitStr
        End Get
    End Property
    ''' <summary>
    ''' Speed Unit for that theoretical family
    ''' </summary>
    Public ReadOnly Property SpeedUnitStr As String _
        Implements IFamilyDetail.SpeedUnitStr
        Get
            ' Returns the speed-unit string computed once from M.
            Return _SpeedUnitStr
        End Get
    End Property
    Public ReadOnly Property DescentSpeed As Double _
    Implements IFamilyDetail.DescentSpeed
        Get
            Return _DescentSpeed
        End Get
    End Property
    Public ReadOnly Property WaterAscentSpeed As Double _
    Implements IFamilyDetail.WaterAscentSpeed
        Get
            Return _WaterAscentSpeed
        End Get
    End Property
    Public ReadOnly Property ChamberAscentSpeed As Double _
    Implements IFamilyDetail.ChamberAscentSpeed
        Get
            Return _ChamberAscentSpeed
        End Get
    End Property
    Public ReadOnly Property ScheduleDepthMargin As Double _
    Implements IFamilyDetail.ScheduleDepthMargin
        Get
            Return _ScheduleDepthMargin
        End Get
    End Property
    Public ReadOnly Property ScheduleBottomTimeMargin As Double _
    Implements IFamilyDetail.ScheduleBottomTimeMargin
        Get
            Return _ScheduleBottomTimeMargin
        End Get
    End Property
    Public ReadOnly Property NitroxAccountedTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.NitroxAccountedTables
        Get
            ' Each collection getter returns one shared ReadOnlyCollection instance that callers
            ' can read but not modify through it.
            Return _NitroxAccountedTables
        End Get
    End Property
    Public ReadOnly Property RiskFactorsAccountedTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.RiskFactorsAccountedTables
        Get
            Return _RiskFactorsAccountedTables
        End Get
    End Property
    Public ReadOnly Property RepetitiveAccountedTables As ReadOnlyCollection(Of String) _
       Implements IFamilyDetail.RepetitiveAccountedTables
        Get
            Return _RepetitiveAccountedTables
        End Get
    End Property
    Public ReadOnly Property MultiLevelAccountedTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.MultiLevelAccountedTables
        Get
            Return _MultiLevelAccountedTables
        End Get
    End Property
    Public ReadOnly Property SafetyStopDepth As Double _
        Implements IFamilyDetail.SafetyStopDepth
        Get
            Return _SafetyStopDepth
        End Get
    End Property
    Public ReadOnly Property SafetyStopTime1 As Double _
        Implements IFamilyDetail.SafetyStopTime1
        Get
            Return _SafetyStopTime1
        End Get
    End Property
    Public ReadOnly Property SafetyStopTime2 As Double _
        Implements IFamilyDetail.SafetyStopTime2
        Get
            Return _SafetyStopTime2
        End Get
    End Property
    Public ReadOnly Property SurfaceStopAccountedTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.SurfaceStopAccountedTables
        Get
            Return _SurfaceStopAccountedTables
        End Get
    End Property
    Public ReadOnly Property CustomSpeedAccountedTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.CustomSpeedAccountedTables
        Get
            Return _CustomSpeedAccountedTables
        End Get
    End Property
    Public ReadOnly Property BTIncrementsAccountedTables As ReadOnlyCollection(Of String) _
    Implements IFamilyDetail.BTIncrementsAccountedTables
        Get
            Return _BTIncrementsAccountedTables
        End Get
    End Property
    Public ReadOnly Property BTIncrements As Integer _
    Implements IFamilyDetail.BTIncrements
        Get
            ' Returns 0 for this family.
            Return _BTIncrements
        End Get
    End Property
    Public ReadOnly Property TreatmentTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.TreatmentTables
        Get
            ' Empty, so no treatment tables are offered for this family.
            Return _TreatmentTables
        End Get
    End Property
End Class
