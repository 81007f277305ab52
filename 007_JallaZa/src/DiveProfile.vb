' Abstract base for dive profiles. It creates its first dive level in the constructor with this
' profile as owner, and it exposes the table manager held in a protected field that derived
' classes assign. Derived classes supply the oxygen level, multi-level settings and schedule
' editor. IsNitroxDive is true whenever the oxygen level differs from exactly 21.0, including when
' it is NaN.
Partial Public MustInherit Class DiveProfile
    Inherits ObservableObject

    Protected Sub New()
        _FirstLevel = New DiveLevel(Me)
    End Sub

    Public ReadOnly Property DecoTableManager As DecoTableManager
        Get
            Return _decotablemanager
        End Get
    End Property

    Public ReadOnly Property IsNitroxDive As Boolean
        Get
            Return Me.OxygenLevel <> 21.0R
        End Get
    End Property

    Public ReadOnly Property FirstLevel As DiveLevel
        Get
            Return _FirstLevel
        End Get
    End Property

    Public MustOverride Property OxygenLevel As Double
    Public MustOverride Property MultiLevelDive As Boolean
    Public MustOverride ReadOnly Property ScheduleEditor As ScheduleEditor
    Public MustOverride ReadOnly Property MultiLevelDive_Targets As ObjectModel.ReadOnlyCollection(Of MultiLevel)

    Protected _decotablemanager As DecoTableManager
    Protected _ScheduleEditor As ScheduleEditor
    Private _FirstLevel As DiveLevel

End Class
