Imports System.Collections.ObjectModel

''' <summary>
''' Read-only description of one table family. FamilyTableFiles is not part of it and stays
''' Friend on each class, reached through IFamilyTableFiles.
''' </summary>
Public Interface IFamilyDetail
    ReadOnly Property FamilyTables As List(Of String)
    ReadOnly Property DepthUnit As DepthUnit
    ReadOnly Property DepthUnitStr() As String
    ''' <summary>
    ''' Speed unit for that theoretical family
    ''' </summary>
    ReadOnly Property SpeedUnitStr As String

    ''' <summary>
    ''' Speeds and depths are in the family's own units, named by DepthUnitStr and SpeedUnitStr.
    ''' </summary>
    ReadOnly Property DescentSpeed As Double
    ReadOnly Property WaterAscentSpeed As Double
    ReadOnly Property ChamberAscentSpeed As Double
    ReadOnly Property ScheduleDepthMargin As Double
    ReadOnly Property ScheduleBottomTimeMargin As Double
    ''' <summary>
    ''' Each list names tables from FamilyTables. An empty list means no table of the family has
    ''' that capability, and the shown implementations never return Nothing.
    ''' </summary>
    ReadOnly Property NitroxAccountedTables As ReadOnlyCollection(Of String)
    ReadOnly Property RiskFactorsAccountedTables As ReadOnlyCollection(Of String)
    ReadOnly Property RepetitiveAccountedTables As ReadOnlyCollection(Of String)
    ReadOnly Property MultiLevelAccountedTables As ReadOnlyCollection(Of String)
    ReadOnly Property SafetyStopDepth As Double
    ReadOnly Property SafetyStopTime1 As Double
    ReadOnly Property SafetyStopTime2 As Double
    ReadOnly Property SurfaceStopAccountedTables As ReadOnlyCollection(Of String)
    ReadOnly Property CustomSpeedAccountedTables As ReadOnlyCollection(Of String)
    ReadOnly Property BTIncrementsAccountedTables As ReadOnlyCollection(Of String)
    ReadOnly Property BTIncrements As Integer
    ReadOnly Property TreatmentTables As ReadOnlyCollection(Of String)
End Interface

''' <summary>
''' The table file names of a family, in step with FamilyTables. Friend, so that they stay out of
''' IFamilyDetail's public surface.
''' </summary>
Friend Interface IFamilyTableFiles
    ReadOnly Property FamilyTableFiles As List(Of String)
End Interface
