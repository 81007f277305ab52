Imports System.Xml
Imports SelbeTra

''' <summary>
''' Decides whether a dive is repetitive and the penalty it carries. The last dive's group is
''' adjusted by the surface interval (the repetitive data of the Norwegian or DCIEM family); the
''' penalty in minutes is then read at the table depth and added to the bottom time by the
''' schedule editor. Only tables listed in RepetitiveAccountedTables are repetitive.
''' </summary>
Public Class ScheduleModifier_Repetitive
    Inherits ObservableObject
    Implements IXmlObject

#Region "Properties"

#Region "Root Objects"

    Friend ReadOnly Property scheduleeditor As ScheduleEditor

    ''' <summary>
    ''' Read on every access: the editor is built before its profile has a table manager.
    ''' </summary>
    Private ReadOnly Property tablemanager As DecoTableManager
        Get
            Return scheduleeditor.profile.DecoTableManager
        End Get
    End Property

#End Region

#Region "Inputs"

    ''' <summary>
    ''' Copied from the last dive's RepetitiveDiveData; "" when there was none.
    ''' </summary>
    Public ReadOnly Property LastGroup As String = ""
    Public ReadOnly Property LastSurfaceReached As Date
    ''' <summary>
    ''' Start of this dive. Date.MinValue or a year before 2020 means not started, and the
    ''' surface interval then runs to the time of the computation.
    ''' </summary>
    Public ReadOnly Property DiveStarted As Date

#End Region

#Region "Outputs"

    ''' <summary>
    ''' Minutes between the last surfacing and the start of this dive; NaN without a last dive.
    ''' </summary>
    Public ReadOnly Property SurfaceInterval As Double = Double.NaN
    ''' <summary>
    ''' The last group after the surface interval: "-" once the interval clears it, "" when there
    ''' is no last group or the table is not repetitive.
    ''' </summary>
    Public ReadOnly Property AdjustedGroup As String = ""
    Public ReadOnly Property DiveIsRepetitive As Boolean = False
    ''' <summary>
    ''' Minutes added to the bottom time. 0 when the dive is not repetitive, NaN when the table
    ''' has no penalty for the adjusted group at the table depth.
    ''' </summary>
    Public ReadOnly Property Penality As Double = 0

#End Region

#End Region

#Region "New"

    Friend Sub New(ByVal dse As ScheduleEditor)
        _scheduleeditor = dse
    End Sub

#End Region

#Region "Change"

    ''' <summary>
    ''' Copies the inputs only; the outputs follow at the next ComputeOutputs_FromTable. A given
    ''' lastdive wins over the preset; with neither, the last-dive values stay. divestarted is
    ''' always taken.
    ''' </summary>
    Friend Sub ApplyNewInputs(ByVal preset As ScheduleModifier_Repetitive, ByVal lastdive As RepetitiveDiveData, ByVal divestarted As Date)
        If lastdive IsNot Nothing Then
            _LastGroup = If(lastdive.LastGroup, "")
            _LastSurfaceReached = lastdive.LastSurfaceReached
        ElseIf preset IsNot Nothing Then
            _LastGroup = preset.LastGroup
            _LastSurfaceReached = preset.LastSurfaceReached
        End If
        _DiveStarted = divestarted

        NotifyPropertyChanged("LastGroup")
        NotifyPropertyChanged("LastSurfaceReached")
        NotifyPropertyChanged("DiveStarted")
    End Sub

#Region "Compute Outputs"

    ''' <summary>
    ''' Surface interval and adjusted group, for the current table. The penalty is reset: 0 when
    ''' not repetitive, otherwise NaN until ComputeOutputs_FromTableDepth reads it.
    ''' </summary>
    Friend Sub ComputeOutputs_FromTable()
        Dim grp As String = ""
        _SurfaceInterval = Double.NaN

        If tablemanager IsNot Nothing AndAlso tablemanager.RepetitiveAllowed AndAlso
            Not String.IsNullOrWhiteSpace(LastGroup) AndAlso LastSurfaceReached <> Date.MinValue Then

            Dim start As Date = DiveStarted
            If start = Date.MinValue OrElse start.Year < 2020 Then start = Now
            Dim si As Double = start.Subtract(LastSurfaceReached).TotalMinutes

            ' A last surfacing after the start is not a surface interval.
            If si >= 0 Then
                _SurfaceInterval = si
                Select Case tablemanager.Family
                    Case TableFamily.Norwegian
                        tablemanager.TableData_NorwegianRepetitive.GetAjustedGroup(LastGroup, si, grp)
                    Case TableFamily.DCIEM_Ft, TableFamily.DCIEM_M
                        tablemanager.TableData_DCIEMRepetitive.GetAjustedGroup(LastGroup, si, grp)
                End Select
            End If
        End If

        _AdjustedGroup = grp
        _DiveIsRepetitive = (grp <> "" And grp <> "-")
        _Penality = If(DiveIsRepetitive, Double.NaN, 0)

        NotifyPropertyChanged("SurfaceInterval")
        NotifyPropertyChanged("AdjustedGroup")
        NotifyPropertyChanged("DiveIsRepetitive")
        NotifyPropertyChanged("Penality")
    End Sub

    ''' <summary>
    ''' Reads the penalty of the adjusted group at the table depth: the Norwegian penalty table,
    ''' or for DCIEM the longest bottom time of that group at the depth. Returns False when the dive
    ''' is repetitive and no penalty is found (Penality is then NaN).
    ''' </summary>
    Friend Function ComputeOutputs_FromTableDepth(ByVal tabledepth As String) As Boolean
        If Not DiveIsRepetitive Then
            _Penality = 0
        ElseIf tablemanager.Family = TableFamily.Norwegian Then
            tablemanager.TableData_NorwegianRepetitive.GetPenality(tabledepth, AdjustedGroup, _Penality)
        Else
            _Penality = tablemanager.DivingTableData.GetScheduleBottomTimeValFromGroup(tabledepth, AdjustedGroup)
        End If
        NotifyPropertyChanged("Penality")

        Return Not Double.IsNaN(Penality)
    End Function

#End Region

#End Region

#Region "IXmlObject"

    Friend ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

    ''' <summary>
    ''' Only the inputs are saved; the outputs are rebuilt by the next computation.
    ''' </summary>
    Friend Function CreateXmlNode(ByVal xmlDoc As XmlDocument, ByVal nodename As String) As XmlElement _
        Implements IXmlObject.CreateXmlNode

        Dim xmlRoot As XmlElement = xmlDoc.CreateElement(nodename)

        XmlUtilities.AppendChild(xmlDoc, xmlRoot, LastGroup, "LastGroup")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, LastSurfaceReached, "LastSurfaceReached")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, DiveStarted, "DiveStarted")

        Return xmlRoot
    End Function

    ''' <summary>
    ''' Sets the fields directly, without recomputing outputs or raising notifications. A null
    ''' node only sets XmlLoadingFailed and changes nothing else.
    ''' </summary>
    Friend Sub LoadFromXmlNode(ByVal node As XmlNode) Implements IXmlObject.LoadFromXmlNode

        _XmlLoadingFailed = False

        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If

        _LastGroup = XmlUtilities.LoadElement_String(node, "LastGroup", "")
        _LastSurfaceReached = XmlUtilities.LoadElement_Date(node, "LastSurfaceReached")
        _DiveStarted = XmlUtilities.LoadElement_Date(node, "DiveStarted")
    End Sub

#End Region

End Class
