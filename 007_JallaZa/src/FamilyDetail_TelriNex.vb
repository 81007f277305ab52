' Supplies fixed settings for one family of dive tables through read-only properties: the table
' names and their file names, feet as the depth unit with matching label strings, travel speeds,
' schedule margins, safety stop values and which tables support each optional feature. Apart from
' the two unit strings, nothing is computed, and no value changes after construction, so callers
' only read from it. An empty collection marks a feature that no table in this family accounts
' for. Bottom-time increments are the only feature whose collection lists tables.
Imports System.Collections.ObjectModel
Imports SelbeTra

Public Class FamilyDetail_TelriNex
    Implements IFamilyDetail, IFamilyTableFiles

    ''' <summary>
    ''' Builds a new list on every read, so a caller that edits the result does not change what
    ''' later reads return. The same three names are repeated verbatim in
    ''' BTIncrementsAccountedTables.
    ''' </summary>
    Public ReadOnly Property FamilyTables As List(Of String) Implements IFamilyDetail.FamilyTables
        Get
            Return New List(Of String) From {"Standard Air Rev.10 May2013", "SurD Air Rev.10 May2013", "SurD O2 Rev.10 May2013"}
        End Get
    End Property
    ''' <summary>
    ''' Three file names, matching FamilyTables in count and order. Like that property, it returns a
    ''' fresh list on each read, and it is visible only inside the assembly.
    ''' </summary>
    Friend ReadOnly Property FamilyTableFiles As List(Of String) Implements IFamilyTableFiles.FamilyTableFiles
        Get
            Return New List(Of String) From {"TelriNex_AIR",
                                             "TelriNex_SurD_AIR",
                                             "TelriNex_SurD_O2"}
        End Get
    End Property

    ''' <summary>
    ''' Must stay declared above DepthUnitStr and SpeedUnitStr. Auto-property initializers run in
    ''' declaration order, so moving it below them would pass the enumeration's default value to the
    ''' helpers instead of Ft.
    ''' </summary>
    Public ReadOnly Property DepthUnit As DepthUnit = JallaZa.DepthUnit.Ft Implements IFamilyDetail.DepthUnit

    Public ReadOnly Property DepthUnitStr As String = DecoStringUtilities.GetDepthUnitStr(DepthUnit) Implements IFamilyDetail.DepthUnitStr

    Public ReadOnly Property SpeedUnitStr As String = DecoStringUtilities.GetSpeedUnitStr(DepthUnit) Implements IFamilyDetail.SpeedUnitStr

    ''' <summary>
    ''' Descent, water ascent and chamber ascent all use 30, expressed in the unit named by
    ''' SpeedUnitStr.
    ''' </summary>
    Public ReadOnly Property DescentSpeed As Double = 30 Implements IFamilyDetail.DescentSpeed

    Public ReadOnly Property WaterAscentSpeed As Double = 30 Implements IFamilyDetail.WaterAscentSpeed

    Public ReadOnly Property ChamberAscentSpeed As Double = 30 Implements IFamilyDetail.ChamberAscentSpeed

    Public ReadOnly Property ScheduleDepthMargin As Double = 4 Implements IFamilyDetail.ScheduleDepthMargin

    Public ReadOnly Property ScheduleBottomTimeMargin As Double = 4 Implements IFamilyDetail.ScheduleBottomTimeMargin

    Public ReadOnly Property NitroxAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {}) Implements IFamilyDetail.NitroxAccountedTables

    Public ReadOnly Property RiskFactorsAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {}) Implements IFamilyDetail.RiskFactorsAccountedTables

    Public ReadOnly Property RepetitiveAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {}) Implements IFamilyDetail.RepetitiveAccountedTables

    Public ReadOnly Property MultiLevelAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {}) Implements IFamilyDetail.MultiLevelAccountedTables

    Public ReadOnly Property SafetyStopAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {})

    Public ReadOnly Property SafetyStopDepth As Double = 10 Implements IFamilyDetail.SafetyStopDepth

    Public ReadOnly Property SafetyStopTime1 As Double = 5 Implements IFamilyDetail.SafetyStopTime1

    Public ReadOnly Property SafetyStopTime2 As Double = 5 Implements IFamilyDetail.SafetyStopTime2

    Public ReadOnly Property SurfaceStopAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {}) Implements IFamilyDetail.SurfaceStopAccountedTables

    Public ReadOnly Property CustomSpeedAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {}) Implements IFamilyDetail.CustomSpeedAccountedTables

    Public ReadOnly Property BTIncrementsAccountedTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(
                New String() {"Standard Air Rev.10 May2013", "SurD Air Rev.10 May2013", "SurD O2 Rev.10 May2013"}) Implements IFamilyDetail.BTIncrementsAccountedTables

    ''' <summary>
    ''' Bottom-time step of 1, applying to the tables listed in BTIncrementsAccountedTables just
    ''' above.
    ''' </summary>
    Public ReadOnly Property BTIncrements As Integer = 1 Implements IFamilyDetail.BTIncrements

    Public ReadOnly Property TreatmentTables As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {}) Implements IFamilyDetail.TreatmentTables

End Class
