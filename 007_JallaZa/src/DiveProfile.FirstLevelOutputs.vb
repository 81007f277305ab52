' Works out the first-level outputs of a dive profile: equivalent air depth, oxygen partial
' pressure, and how the first level's bottom time splits into descent, work and travel to the next
' level. Each Compute or Update method writes the read-only properties' backing fields directly,
' then raises change notifications so bound views refresh. Inputs come from the profile's
' first-level depth, bottom time and oxygen level, plus the table manager's family details. A
' treatment table suppresses all travel-time results.
Imports System.Collections.ObjectModel
Imports SelbeTra

Partial Public MustInherit Class DiveProfile
    Inherits ObservableObject
    Implements IXmlObject
#Region " Events "
#End Region
#Region " UI Properties "
    Public Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

#End Region
#Region " Properties "
    ' DecoTableManager and IsNitroxDive are declared once, in DiveProfile.vb.
#End Region
#Region " Methods "
    ''' <summary>
    ''' Both values use the first-level depth and oxygen level in the depth unit of the current
    ''' table family. Notifications follow the assignments so listeners read the new values.
    ''' </summary>
    Friend Sub Compute_FirstLevel_EAD_PPO2()
        _FirstLevelEquivalentAirDepth = DecoConversionUtilities.GetEquivalentAirDepth(FirstLevelDepth, OxygenLevel, DecoTableManager.FamilyDetail.DepthUnit)
        _FirstLevelPartialPressureOxygen = DecoConversionUtilities.GetPartialPressureOxygen(FirstLevelDepth, OxygenLevel, DecoTableManager.
                                                                    FamilyDetail.DepthUnit)
        NotifyPropertyChanged(NameOf(FirstLevelEquivalentAirDepth))
        NotifyPropertyChanged(NameOf(FirstLevelPartialPressureOxygen))
    End Sub
#End Region
#Region " Output "
    Public ReadOnly Property FirstLevelEquivalentAirDepth As Double = 0
    Public ReadOnly Property FirstLevelPartialPressureOxygen As Double = 0

    Public ReadOnly Property FirstLevelDescentTime As Double = 0
    Public ReadOnly Property FirstLevelWorkTime As Double = 0
    Friend Sub Compute_PRT()
        ' PressureRootTime is set to NaN, so bound views see a non-number rather than its initial
        ' 0.
        _PressureRootTime = Double.NaN
        NotifyPropertyChanged(NameOf(PressureRootTime))
    End Sub
    Public ReadOnly Property PressureRootTime As Double = 0
    Public ReadOnly Property MoveToNextLevelTime As Double = 0
    Public ReadOnly Property Warning As Boolean
    Public ReadOnly Property WarningMessage As String
    Friend Sub UpdateProfileOutputs_TravelTimeData(multilevel As Boolean, levels As ReadOnlyCollection(Of DepthLevel), ascentspeed As Double)
        ' Treatment tables get no travel breakdown: all outputs are zeroed, the warning is
        ' cleared, and the method returns before any division.
        If DecoTableManager.TreatmentTable Then
            _FirstLevelDescentTime = 0
            _FirstLevelWorkTime = 0
            _MoveToNextLevelTime = 0
            _Warning = False
            _WarningMessage = ""
            NotifyPropertyChanged(NameOf(FirstLevelDescentTime))
            NotifyPropertyChanged(NameOf(FirstLevelWorkTime))
            NotifyPropertyChanged(NameOf(MoveToNextLevelTime))
            NotifyPropertyChanged(NameOf(Warning))
            NotifyPropertyChanged(NameOf(WarningMessage))
            Return
        End If

        ' Descent time is depth divided by descent speed, for example 30 / 10 = 3.
        _FirstLevelDescentTime = FirstLevelDepth / DecoTableManager.FamilyDetail.DescentSpeed

        ' When the descent alone exceeds the bottom time, the whole bottom time counts as work,
        ' travel times are zeroed, and a warning is raised.
        If (FirstLevelDescentTime > FirstLevelBottomTime) Then
            _Warning = True
            _WarningMessage = "Descent Time at Recommended Max. Speed is longer than Total Bottom Time"
            _FirstLevelDescentTime = 0
            _FirstLevelWorkTime = FirstLevelBottomTime
            _MoveToNextLevelTime = 0
        Else
            ' Compute Ascent or Descent Time from first level to subsequent levels (if any)
            If multilevel Then
                ' With multilevel set but no levels, work time, move time and the warning keep
                ' their earlier values. The notifications below still fire.
                If levels IsNot Nothing AndAlso levels.Count > 0 Then
                    Dim diff As Double = FirstLevelDepth - levels.First().Depth

                    ' A non-negative diff means the next level is no deeper, so the caller's
                    ' ascent speed applies. Equal depths give a move time of 0.
                    If diff >= 0 Then ' ascent to next level
                        _MoveToNextLevelTime = diff / ascentspeed
                    Else ' descent to next level
                        _MoveToNextLevelTime = Math.Abs(diff) / DecoTableManager.FamilyDetail.DescentSpeed
                    End If

                    ' Update Bottom Work Time
                    _FirstLevelWorkTime = FirstLevelBottomTime - FirstLevelDescentTime - MoveToNextLevelTime

                    ' Example: descent 3 and move time 1 (20 m up at speed 10 after 30 m) with
                    ' bottom time 20 give work time 16. A bottom time of 3.5 gives -0.5, so the
                    ' split falls back to all work time.
                    If FirstLevelWorkTime < 0 Then
                        _FirstLevelDescentTime = 0
                        _FirstLevelWorkTime = FirstLevelBottomTime
                        _MoveToNextLevelTime = 0

                        _Warning = True
                        _WarningMessage = "Accounting descent to first level and displacement to next level, there is no time left for Bottom Work"
                    Else
                        _Warning = False
                        _WarningMessage = ""
                    End If
                End If
            Else ' No Multilevel profile, no ascent to other levels
                _Warning = False
                _WarningMessage = ""
                _FirstLevelWorkTime = FirstLevelBottomTime - FirstLevelDescentTime
                _MoveToNextLevelTime = 0
            End If
        End If
        ' These notifications run after every non-treatment path, including the one where levels
        ' were empty.
        NotifyPropertyChanged(NameOf(FirstLevelDescentTime))
        NotifyPropertyChanged(NameOf(FirstLevelWorkTime))
        NotifyPropertyChanged(NameOf(MoveToNextLevelTime))
        NotifyPropertyChanged(NameOf(Warning))
        NotifyPropertyChanged(NameOf(WarningMessage))
    End Sub

#End Region
End Class
