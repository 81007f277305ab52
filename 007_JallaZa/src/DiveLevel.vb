' Extends a dive step with values derived from the parent profile's oxygen level and deco table:
' equivalent air depth, oxygen partial pressure, and a split of the step's Time into descent, work
' and transfer to the next level, with a warning when these do not fit. Compute_EAD_PPO2 and
' UpdateTimeData both read the profile's DecoTableManager, so the parent given to the constructor
' must be set before either is called.
#Region "Imports"
Imports ZalviRio
#End Region 'Imports

Public Class DiveLevel
    Inherits DiveStep

#Region "Properties"
    ''' <summary>
    ''' These are auto-properties that the methods below write through their backing fields; VB
    ''' names are case-insensitive, so _worktime, _movetonexttime, _warning and _warningmessage
    ''' address these same fields.
    ''' </summary>
    Public ReadOnly Property EquivalentAirDepth As Double = 0
    Public ReadOnly Property PartialPressureOxygen As Double = 0
    Public ReadOnly Property DescentTime As Double = 0
    Public ReadOnly Property WorkTime As Double = 0
    Public ReadOnly Property MoveToNextTime As Double = 0
    Public ReadOnly Property Warning As Boolean = False
    Public ReadOnly Property WarningMessage As String = String.Empty
#End Region 'Properties

#Region "Methods Deco_Calculations"
    Friend Sub Compute_EAD_PPO2()
        _EquivalentAirDepth = DecoConversionUtilities.GetEquivalentAirDepth(Depth, parentprofile.OxygenLevel, parentprofile.DecoTableManager.FamilyDetail.DepthUnit)
        _PartialPressureOxygen = DecoConversionUtilities.GetPartialPressureOxygen(Depth, parentprofile.OxygenLevel, parentprofile.DecoTableManager.FamilyDetail.DepthUnit)

        NotifyPropertyChanged("EquivalentAirDepth")
        NotifyPropertyChanged("PartialPressureOxygen")
    End Sub

    ''' <summary>
    ''' Descent time is this level's Depth divided by the family descent speed on every call.
    ''' Example: Depth 30 and speed 18 give 1.67; with Time 20, a next level at 20 and ascentspeed
    ''' 9, the move time is 10/9 = 1.11 and WorkTime is 20 - 1.67 - 1.11 = 17.22. A deeper next
    ''' level is reached at the descent speed instead.
    ''' </summary>
    Friend Overridable Sub UpdateTimeData(ByVal nextlvl As MultiLevel, ByVal ascentspeed As Double)
        ' Treatment tables carry no time split, so every value is zeroed and the warning cleared.
        If parentprofile.DecoTableManager.TreatmentTable Then
            _DescentTime = 0
            _worktime = 0
            _movetonexttime = 0
            _warning = False
            _warningmessage = String.Empty
            NotifyPropertyChanged("DescentTime")
            NotifyPropertyChanged("WorkTime")
            NotifyPropertyChanged("MoveToNextTime")
            NotifyPropertyChanged("Warning")
            NotifyPropertyChanged("WarningMessage")
            Exit Sub
        End If

        'Default (First level)
        _DescentTime = Depth / parentprofile.DecoTableManager.FamilyDetail.DescentSpeed
        If DescentTime > Time Then
            'Descent Time at Recommended Max Speed is bigger than overall Time
            _warning = True
            _warningmessage = String.Format("Descent Time at Recommended Max. Speed is longer than Total Bottom Time")
            _DescentTime = 0
            _worktime = Time
            _movetonexttime = 0

        ElseIf nextlvl IsNot Nothing Then
            'Not last level
            Dim depthdiff As Double = Depth - nextlvl.Depth
            If depthdiff >= 0 Then
                _movetonexttime = depthdiff / ascentspeed
            Else
                _movetonexttime = Math.Abs(depthdiff) / parentprofile.DecoTableManager.FamilyDetail.DescentSpeed
            End If
            _worktime = Time - DescentTime - MoveToNextTime

            ' When descent and transfer together exceed Time, the whole Time counts as work and a
            ' warning is set, so no negative times are reported.
            If _worktime < 0 Then
                _DescentTime = 0
                _worktime = Time
                _movetonexttime = 0
                _warning = True
                _warningmessage = String.Format("Accounting descent to first level and displacement to next level, there is no time left for Bottom Work")
            Else
                _warning = False
                _warningmessage = String.Empty
            End If

        Else
            'Last level
            _warning = False
            _warningmessage = String.Empty
            _worktime = Time - DescentTime
            _movetonexttime = 0
        End If

        NotifyPropertyChanged("DescentTime")
        NotifyPropertyChanged("WorkTime")
        NotifyPropertyChanged("MoveToNextTime")
        NotifyPropertyChanged("Warning")
        NotifyPropertyChanged("WarningMessage")
    End Sub
#End Region 'Methods Deco_Calculations

#Region "Constructors"
    Friend Sub New(ByVal parent As DiveProfile)
        parentprofile = parent
    End Sub
#End Region 'Constructors

#Region "Data"
    Private parentprofile As DiveProfile = Nothing
#End Region 'Data
End Class
