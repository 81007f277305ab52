' Supplies the fixed settings of one table family measured in metres of sea water. It holds the
' same five table names as the feet family, metric table file names, speeds, margins, safety-stop
' values, and the subsets of tables each option applies to. Everything is fixed by field
' initializers at construction and only read afterwards. Callers read it through IFamilyDetail, or
' through IFamilyTableFiles for the file names within the assembly. The unit strings depend on the
' field order below.
Imports System.Collections.ObjectModel

Public Class FamilyDetail_DCIEM_M
    Implements IFamilyDetail, IFamilyTableFiles
    ''' <summary>
    ''' Must stay the first field: the unit-string initializers read it through the DepthUnit
    ''' property, and initializers run in declaration order. If they ran earlier, they would see the
    ''' default 0, which is FSW. They would then produce feet strings for a family whose unit is
    ''' MSW.
    ''' </summary>
    Private _DepthUnit As DepthUnit = DepthUnit.MSW
    ''' <summary>
    ''' Evaluated once from MSW when the object is built; later reads return this stored string.
    ''' </summary>
    Private _DepthUnitStr As String = DecoStringUtilities.GetDepthUnitStr(DepthUnit)
    Private _SpeedUnitStr As String = DecoStringUtilities.GetSpeedUnitStr(DepthUnit)
    ''' <summary>
    ''' Descent, in-water ascent and chamber ascent are all 18 in the unit named by SpeedUnitStr.
    ''' </summary>
    Private _DescentSpeed As Double = 18.0
    Private _WaterAscentSpeed As Double = 18.0
    Private _ChamberAscentSpeed As Double = 18.0
    ''' <summary>
    ''' Zero for both the depth margin and the bottom-time margin in this family.
    ''' </summary>
    Private _ScheduleDepthMargin As Double = 0.0
    Private _ScheduleBottomTimeMargin As Double = 0.0
    ''' <summary>
    ''' Empty collections mean no table of this family is listed for risk factors or nitrox.
    ''' </summary>
    Private _RiskFactorsAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({})
    Private _NitroxAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({})
    ''' <summary>
    ''' Names must match FamilyTables character for character, since both repeat the same literals.
    ''' All five tables are listed here and in the custom-speed and bottom-time-increment lists.
    ''' </summary>
    Private _RepetitiveAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Table1", "Short Standard Air Table1S", "In-Water O2 Table2", "Short In-Water O2 Table2S", "SurD O2 Table3"})
    ''' <summary>
    ''' Only the short standard air table is listed for multi-level use.
    ''' </summary>
    Private _MultiLevelAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Short Standard Air Table1S"})
    ''' <summary>
    ''' Safety-stop depth 3.0 in MSW, with 5.0 for both stop times.
    ''' </summary>
    Private _SafetyStopDepth As Double = 3.0
    Private _SafetyStopTime1 As Double = 5.0
    Private _SafetyStopTime2 As Double = 5.0
    Private _SurfaceStopAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({})
    Private _CustomSpeedAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Table1", "Short Standard Air Table1S", "In-Water O2 Table2", "Short In-Water O2 Table2S", "SurD O2 Table3"})
    Private _BTIncrementsAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({"Standard Air Table1", "Short Standard Air Table1S", "In-Water O2 Table2", "Short In-Water O2 Table2S", "SurD O2 Table3"})
    Private _BTIncrements As Integer = 0
    Private _TreatmentTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)({})

    ''' <summary>
    ''' Return the family table available in database
    ''' </summary>
    Public ReadOnly Property FamilyTables As List(Of String) _
    Implements IFamilyDetail.FamilyTables
        Get
            ' A new List is created per call, so callers may modify it freely. Its order is the
            ' key used to find each table's file in FamilyTableFiles.
            Return New List(Of String)({"Standard Air Table1",
                                         "Short Standard Air Table1S",
                                         "In-Water O2 Table2",
                                         "Short In-Water O2 Table2S",
                                         "SurD O2 Table3"})
        End Get
    End Property
    ''' <summary>
    ''' Return Table's file name related to a theoretical family
    ''' </summary>
    Friend ReadOnly Property FamilyTableFiles As List(Of String) Implements IFamilyTableFiles.FamilyTableFiles
        Get
            ' Paired by index with FamilyTables, using the feet family's file names plus an "m".
            ' For example, index 1 "Short Standard Air Table1S" maps to "DCIEM_1sm", and index 4
            ' "SurD O2 Table3" maps to "DCIEM_3m". Both lists must change together and keep the
            ' same length.
            Return New List(Of String)({"DCIEM_1m",
                                         "DCIEM_1sm",
                                         "DCIEM_2m",
                                         "DCIEM_2sm",
                                         "DCIEM_3m"})
        End Get
    End Property
    ''' <summary>
    ''' The preferred depth Unit for that theoretical family
    ''' </summary>
    Public ReadOnly Property DepthUnit As DepthUnit _
               Implements IFamilyDetail.DepthUnit
        Get
            ' Read by the field initializers for the two unit strings while the object is still
            ' being built.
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
            ' Returns the speed-unit string computed once from MSW at construction.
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
    Public ReadOnly Property RiskFactorsAccountedTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.RiskFactorsAccountedTables
        Get
            ' Every collection getter hands out the same shared ReadOnlyCollection instance, which
            ' callers can read but not change through this reference.
            Return _RiskFactorsAccountedTables
        End Get
    End Property
    Public ReadOnly Property NitroxAccountedTables As ReadOnlyCollection(Of String) _
        Implements IFamilyDetail.NitroxAccountedTables
        Get
            Return _NitroxAccountedTables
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
            ' Returns 0 for this family, unchanged since construction.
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
