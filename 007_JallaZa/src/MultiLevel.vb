Imports SelbeTra
Imports System.Xml
Imports ZalviRio
Imports System.Collections.ObjectModel

''' <summary>
''' Defines a level with an ascent time requirement, defining that all the dive work before reaching this level
'''  should take place within <see cref="DiveStep.Time"/>, leaving "extra" time to reach the depth of this level.
''' </summary>
''' <remarks>Not intended for final uses. To be elaborated for specific purposes, like with ScheduleEditor_MultiLevel.</remarks>
Public Class MultiLevel
    Inherits DiveStep

    #Region "Check mechanism / parents"
    '''<summary>Reports the schedule editor currently associated to the dive offering this level.</summary>
    Friend ReadOnly Property schededitor As ScheduleEditor
        Get
            ' Exactly one of parentdive or parentplanning is set by the constructors; the dive
            ' takes precedence, otherwise the planning's defaults are used.
            If parentdive IsNot Nothing Then
                Return Me.parentdive.ScheduleEditor
            Else
                Return Me.parentplanning.ScheduleEditor
            End If
        End Get
    End Property

    '''<summary>Reports the table manager currently associated to the dive offering this level.</summary>
    Friend ReadOnly Property tablemanager As DecoTableManager
        Get
            If parentdive IsNot Nothing Then : Return Me.parentdive.DecoTableManager
            Else : Return Me.parentplanning.DecoTableManager
            End If
        End Get
    End Property

    Private ReadOnly Property MultiLevelDive_Targets As ReadOnlyCollection(Of MultiLevel)
        Get
            If Me.parentdive IsNot Nothing Then Return Me.parentdive.MultiLevelDive_Targets
            Return Me.parentplanning.MultiLevelDive_Targets
        End Get
    End Property

    Private parentdive As Dive = Nothing
	Private parentplanning As Planning = Nothing
	#End Region

	#Region "members"

    ''' <summary>
    ''' Reports the calculation sub-engine for this depth level.
    ''' </summary>
    Public ReadOnly Property Deco As ScheduleEditor_MultiLevel = New ScheduleEditor_MultiLevel(Me)

    ''' <summary>Table depth value, no-decompression limit and group-N limit found for this level by <see cref="Deco"/>.</summary>
    Public ReadOnly Property TableDepthVal As Double
        Get
            Return Me.Deco.TableDepthVal
        End Get
    End Property
    Public ReadOnly Property NoDLimit As Double
        Get
            Return Me.Deco.NoDLimit
        End Get
    End Property
    Public ReadOnly Property NGroupLimit As Double
        Get
            Return Me.Deco.NGroupLimit
        End Get
    End Property

    ''' <summary>
    ''' Reports the Equivalent Air Depth (EAD) for this depth level,
    ''' this value is the translation of the actual depth with the current selected mixture "as if" it was breathing air.
    ''' </summary>
    Public ReadOnly Property EquivalentAirDepth As Double

    ''' <summary>
    ''' Reports the Partial Pressure Oxygen (PPO2), of the calculated gas mixture.
    ''' </summary>
    Public ReadOnly Property PartialPressureOxygen As Double

    ''' <summary>
    ''' Reports the times during which work will be performed at this depth.
    ''' </summary>
    Public ReadOnly Property WorkTime As Double = 0.0
    ''' <summary>
    ''' Reports the time to reach the next deeper level, according to the <see cref="schededitor.CustomAscentSpeedValue"/>
    ''' </summary>
    Public ReadOnly Property MoveToNextTime As Double = 0.0

	''' <summary>
	''' Set only by UpdateTimeData, together with WarningMessage.
	''' </summary>
	Public ReadOnly Property Warning As Boolean
	Public ReadOnly Property WarningMessage As String


	Public Overrides ReadOnly Property Name As String
		Get
			' Built at each read so the name follows depth changes; the text stored in _name at
			' construction is not used here.
			Return "MultiLevel: " & Me.Depth.ToString("F0") & Me.tablemanager.FamilyDetail.DepthUnitStr
		End Get
	End Property

	#End Region

	#Region "User interaction"
	''' <summary>Depth of this level.</summary>
	Public Overloads Property Depth As Double
		Get
			Return Me._depth
		End Get
		Set(value As Double)
            ' An unchanged value skips the recomputation and notifications.
            If Me._depth = value Then Exit Property

			Me._depth = value
			' EAD and PPO2 depend only on depth and the mix, so they are refreshed before the
			' schedule is recomputed.
			Me.Compute_EAD_PPO2()
            'Considering the depth found within this level as the summons of previous upcomming depths. 
            Dim index As Integer = Me.MultiLevelDive_Targets.IndexOf(Me)
            ' The previous (shallower) level's travel time depends on this depth, so recomputation
            ' starts one index earlier; index 0, or -1 when not in the list, starts at 0.
            Dim previousindex As Integer = If(index > 0, index - 1, 0)
            'Make that change reflect on previous levels (shallower).
            Me.schededitor.ComputeOutputs_L3_FromMultilevelData(previousindex, True)
            'Notify on new depth assumed. 
            Me.NotifyPropertyChanged("Depth")
			Me.NotifyPropertyChanged("Name")
		End Set
	End Property

	''' <summary>Work time once this level is reached.</summary>
	Public Overloads Property Time As Double
		Get
			Return Me._time
		End Get
		Set(value As Double)
            If Me._time = value Then Exit Property

			Me._time = value
			Dim index As Integer = Me.MultiLevelDive_Targets.IndexOf(Me)
			' Unlike a depth change, only this level and the ones after it need recomputing.
			Me.schededitor.ComputeOutputs_L3_FromMultilevelData(index, True)
			Me.NotifyPropertyChanged("Time")
		End Set
	End Property

	''' <summary>Target time for this level.</summary>
	Public Overloads Property TargetTime As Double
		Get
			Return Me._targettime
		End Get
		Set(value As Double)
            _targettime = value
            Me.NotifyPropertyChanged("TargetTime")
        End Set
    End Property
    Private _targettime As Double

    ''' <summary>Reports if this is the first (deepest) level of the dive.</summary>
    Public ReadOnly Property FirstLevel As Boolean
        Get
            ' First throws InvalidOperationException when the target list is empty.
            If Me.MultiLevelDive_Targets.First Is Me Then Return True
            Return False
        End Get
    End Property
    #End Region

#Region "Creation"
    ''' <summary>Creates a new level and link it to the specified dive.</summary>
    ''' <param name="dive">Dive where the level belongs.</param>
    ''' <param name="d">Depth of this level.</param>
    ''' <param name="bt">Bottom time: time since previous level where actual work can occur.</param>
    ''' <remarks>Work time can be modified at a later moment if required.</remarks>
    Friend Sub New(dive As Dive, d As Double, bt As Double, Optional targettime As Double = Double.NaN)
		MyBase.New()
		Me.parentdive = dive
		Me._name = "MultiLevel: " & d.ToString("F0") & dive.DecoTableManager.FamilyDetail.DepthUnitStr
		Me._depth = d
        Me.Compute_EAD_PPO2()
        Me._time = bt
        ' NaN means no target was given, so the target defaults to the bottom time.
        If Double.IsNaN(targettime) Then Me._targettime = bt Else Me._targettime = targettime
    End Sub
	''' <summary>Creates a new level and link it to the specified planning.</summary>
	''' <param name="planning">Planning where the level belongs.</param>
	''' <param name="d">Depth of this level.</param>
	''' <param name="bt">Bottom time: time since previous level where actual work can occur.</param>
	''' <param name="targettime">Accumulated time to reach this level from the start of the dive.</param>
	Friend Sub New(planning As Planning, d As Double, bt As Double, Optional targettime As Double = Double.NaN)
		MyBase.New()
		Me.parentplanning = planning
		Me._name = "MultiLevel: " & d.ToString("F0") & planning.DecoTableManager.FamilyDetail.DepthUnitStr
		Me._depth = d
		Me.Compute_EAD_PPO2()
		Me._time = bt
		If Double.IsNaN(targettime) Then Me._targettime = bt Else Me._targettime = targettime
	End Sub
	''' <summary>
	''' Loads this level information from XML and link it to the specified dive.
	''' </summary>
	''' <param name="dive">Dive where the level belongs.</param>
	''' <param name="node">XML node to load values from.</param>
	Friend Sub New(dive As Dive, node As XmlNode)
		MyBase.New
		' The parent must be set before loading and computing, as both reach the table manager or
		' the mix through it.
		Me.parentdive = dive
		Me.LoadFromXmlNode(node)
		' Runs after loading because EAD and PPO2 are derived from the loaded depth.
		Me.Compute_EAD_PPO2()
    End Sub
    ''' <summary>
    ''' Loads this level information from XML and link it to the specified planning.
    ''' </summary>
    ''' <param name="planning">Planning where the level belongs.</param>
    ''' <param name="node">XML node to load values from.</param>
    Friend Sub New(planning As Planning, node As XmlNode)
        MyBase.New
        Me.parentplanning = planning
        Me.LoadFromXmlNode(node)
        Me.Compute_EAD_PPO2()
    End Sub
#End Region

	Friend Sub UpdateTimeData(nextlvl As MultiLevel)
		' Cleared on every call so a warning from an earlier layout does not stay set once the
		' times fit again.
		Me._Warning = False
		Me._WarningMessage = ""
		If nextlvl IsNot Nothing Then
            Dim diff As Double = Me.Depth - nextlvl.Depth
            ' Positive or zero difference means the next level is shallower, so travel uses the
            ' ascent speed; otherwise the descent speed applies. Example: 30 to 18 at an ascent
            ' speed of 9 gives 12 / 9 ≈ 1.33 time units; equal depths give 0.
            If diff >= 0 Then Me._MoveToNextTime = diff / Me.schededitor.CustomAscentSpeedValue Else Me._MoveToNextTime = Math.Abs(diff) / tablemanager.FamilyDetail.DescentSpeed

            Me._WorkTime = Me.Time - Me.MoveToNextTime
            ' When travel needs more than the level's time, work keeps the whole time, travel is
            ' shown as 0 and the warning is raised.
            If Me.WorkTime < 0 Then
                Me._WorkTime = Me.Time
                Me._MoveToNextTime = 0.0
                Me._Warning = True
                Me._WarningMessage = "Accounting time to next level, there is no time left for Work"
            End If
        Else
            Me._WorkTime = Me.Time
			Me._MoveToNextTime = 0
		End If

		' The backing fields were written directly, so bindings learn of the new values only
		' through these notifications.
		Me.NotifyPropertyChanged("WorkTime")
		Me.NotifyPropertyChanged("MoveToNextTime")
		Me.NotifyPropertyChanged("Warning")
		Me.NotifyPropertyChanged("WarningMessage")
	End Sub
	''' <summary>
	''' The oxygen level and depth unit come from the dive when one is linked, otherwise from the
	''' planning.
	''' </summary>
	Friend Sub Compute_EAD_PPO2()
		If Me.parentdive IsNot Nothing Then
			Me._EquivalentAirDepth = DecoConversionUtilities.GetEquivalentAirDepth(Me.Depth, Me.parentdive.OxygenLevel, Me.parentdive.DecoTableManager.FamilyDetail.DepthUnit)
			Me._PartialPressureOxygen = DecoConversionUtilities.GetPartialPressureOxygen(Me.Depth, Me.parentdive.OxygenLevel, Me.parentdive.DecoTableManager.FamilyDetail.DepthUnit)
		Else
			Me._EquivalentAirDepth = DecoConversionUtilities.GetEquivalentAirDepth(Me.Depth, Me.parentplanning.OxygenLevel, Me.parentplanning.DecoTableManager.FamilyDetail.DepthUnit)
			Me._PartialPressureOxygen = DecoConversionUtilities.GetPartialPressureOxygen(Me.Depth, Me.parentplanning.OxygenLevel, Me.parentplanning.DecoTableManager.FamilyDetail.DepthUnit)
		End If
		Me.NotifyPropertyChanged("EquivalentAirDepth")
		Me.NotifyPropertyChanged("PartialPressureOxygen")
	End Sub

	#Region "Xml"
	Friend Overrides Function CreateXmlNode(xmlDoc As System.Xml.XmlDocument, nodename As String) As System.Xml.XmlElement
		Dim node As XmlElement = MyBase.CreateXmlNode(xmlDoc, nodename)
		XmlUtilities.AppendChild(xmlDoc, node, Me.TargetTime, "TargetTime")
		Return node
	End Function
	Protected Overrides Sub LoadFromXmlNode(node As System.Xml.XmlNode)
		MyBase.LoadFromXmlNode(node)
		' A missing target defaults to the loaded time, as in the constructors.
		Me._targettime = XmlUtilities.LoadElement_Double(node, "TargetTime", Me._time)
	End Sub
	#End Region

End Class
