' Two observable, XML-persisted classes support a decompression schedule editor.
' ScheduleModifier_RiskFactors takes five inputs and turns them into a diver risk factor, a dive
' risk factor, a total and an English explanation of the adjustment. These outputs are non-zero
' only when the editor's table family is Norwegian. Its input setters recompute outputs and, when
' a factor actually changes, ask the owning ScheduleEditor to recompute the schedule. DecoSchedule
' holds one table row: depth, bottom time, no-decompression limits, flags and a list of steps. It
' derives whether that row needs in-water or surface decompression from the step names. Both
' classes load from XML by writing backing fields directly, so no change notifications are raised
' while loading.
Imports System.ComponentModel
Imports System.Windows.Controls
Imports SelbeTra
Imports System.Xml

''' <summary>
''' Inputs fall into two groups that recompute separately: AgeOver50, BMIOver30 and Sedentary feed
''' only the diver factor, while Workload and ThermalComfort feed only the dive factor.
''' </summary>
Public Class ScheduleModifier_RiskFactors
    Inherits ObservableObject
    Implements IXmlObject

#Region "Properties"

#Region "Root Objects"

    ''' <summary>
    ''' Set only by the constructor. It supplies the table family and the selected table name, and
    ''' receives the callback that recomputes the schedule, so every compute path depends on it
    ''' being non-null.
    ''' </summary>
    Friend ReadOnly Property scheduleeditor As ScheduleEditor

    ''' <summary>
    ''' Read afresh on each access, so outputs reflect the family current at the time of
    ''' computation. A family change alone does not recompute anything here.
    ''' </summary>
    Private ReadOnly Property family As TableFamily
        Get
            Return scheduleeditor.profile.DecoTableManager.Family
        End Get
    End Property

#End Region

#Region "Inputs"


    Public Property AgeOver50 As Boolean
        Get
            Return _ageover50
        End Get
        Set(ByVal value As Boolean)
            ' The equality guard keeps an unchanged value from triggering recomputation or the
            ' editor callback. Outputs are recomputed before this property's notification, so a
            ' listener reacting to it already sees updated factors.
            If _ageover50 <> value Then

                _ageover50 = value
                ComputeOutputs_FromDiverIO()
                NotifyPropertyChanged("AgeOver50")
            End If
        End Set
    End Property
    Private _ageover50 As Boolean = False

    Public Property BMIOver30 As Boolean
        Get
            Return _bmiover30
        End Get
        Set(ByVal value As Boolean)
            If _bmiover30 <> value Then

                _bmiover30 = value
                ComputeOutputs_FromDiverIO()
                NotifyPropertyChanged("BMIOver30")
            End If
        End Set
    End Property
    Private _bmiover30 As Boolean = False

    Public Property Sedentary As Boolean
        Get
            Return _sedentary
        End Get
        Set(ByVal value As Boolean)
            If _sedentary <> value Then

                _sedentary = value
                ComputeOutputs_FromDiverIO()
                NotifyPropertyChanged("Sedentary")
            End If
        End Set
    End Property
    Private _sedentary As Boolean = False

    Public Property Workload As Workloads
        Get
            Return _workload
        End Get
        Set(ByVal value As Workloads)
            ' Workload and ThermalComfort go through the dive path, so only the dive factor is
            ' re-derived before the total and the text.
            If _workload <> value Then

                _workload = value
                ComputeOutputs_FromDiveIO()
                NotifyPropertyChanged("Workload")
            End If
        End Set
    End Property
    Private _workload As Workloads = Workloads.Low

    Public Property ThermalComfort As ThermalComforts
        Get
            Return _thermalcomfort
        End Get
        Set(ByVal value As ThermalComforts)
            If _thermalcomfort <> value Then

                _thermalcomfort = value
                ComputeOutputs_FromDiveIO()
                NotifyPropertyChanged("ThermalComfort")
            End If
        End Set
    End Property
    Private _thermalcomfort As ThermalComforts = ThermalComforts.Neutral_Warm

#End Region

#Region "Outputs"

    ''' <summary>
    ''' Output backing fields start at 0 and are written only by the OutputUpdate methods. They have
    ''' no setters.
    ''' </summary>
    Public ReadOnly Property DiverRiskFactor As Integer
        Get
            Return _diverriskfactor
        End Get
    End Property
    Private _diverriskfactor As Integer

    Public ReadOnly Property DiveRiskFactor As Integer
        Get
            Return _diveriskfactor
        End Get
    End Property
    Private _diveriskfactor As Integer

    Public ReadOnly Property TotalRiskFactor As Integer
        Get
            Return _totalriskfactor
        End Get
    End Property
    Private _totalriskfactor As Integer

#End Region

    ''' <summary>
    ''' Remains Nothing until the first description update. Families other than Norwegian set it to
    ''' an empty string.
    ''' </summary>
    Public ReadOnly Property AdjustmentsDescription As String
        Get
            Return _adjustmentsdescription
        End Get
    End Property
    Private _adjustmentsdescription As String

#End Region

#Region "New"

    ''' <summary>
    ''' No outputs are computed here, so factors read 0 until ComputeOutputs_FromTable or an input
    ''' setter runs.
    ''' </summary>
    Friend Sub New(ByVal dse As ScheduleEditor)
        _scheduleeditor = dse
    End Sub

#End Region

#Region "Change"

    ''' <summary>
    ''' Diver data, when given, overrides the preset for the three diver flags. The preset always
    ''' supplies workload and thermal comfort. Fields are written directly instead of through the
    ''' setters, so nothing is recomputed and the editor is not called back. Outputs stay stale
    ''' until ComputeOutputs_FromTable runs. If both arguments are Nothing, no field changes but the
    ''' notifications below still fire.
    ''' </summary>
    Friend Sub ApplyNewInputs(ByVal preset As ScheduleModifier_RiskFactors,
                            ByVal diverriskfactors As DiverRiskFactorData)

        If preset IsNot Nothing Then
            _workload = preset.Workload
            _thermalcomfort = preset.ThermalComfort

            ' Preset diver flags are used only when no separate diver data is supplied.
            If diverriskfactors Is Nothing Then
                _ageover50 = preset.AgeOver50
                _bmiover30 = preset.BMIOver30
                _sedentary = preset.Sedentary
            End If
        End If

        If diverriskfactors IsNot Nothing Then
            _ageover50 = diverriskfactors.AgeOver50
            _bmiover30 = diverriskfactors.BmiOver30
            _sedentary = diverriskfactors.Sedentary
        End If

        ' Raised unconditionally so bound controls refresh even when a value ended up unchanged.
        NotifyPropertyChanged("Workload")
        NotifyPropertyChanged("ThermalComfort")

        NotifyPropertyChanged("AgeOver50")
        NotifyPropertyChanged("BMIOver30")
        NotifyPropertyChanged("Sedentary")

    End Sub

#Region "Compute Outputs"

    ''' <summary>
    ''' The order matters. The total reads both factor properties, and the description reads all
    ''' three numbers, so each must follow what it depends on. Unlike the input-driven paths, this
    ''' one never calls back into the schedule editor.
    ''' </summary>
    Friend Sub ComputeOutputs_FromTable()

        OutputUpdate_DiverRiskFactor()
        OutputUpdate_DiveRiskFactor()
        OutputUpdate_TotalRiskFactor()
        OutputUpdate_AdjustmentsDescription()
    End Sub

    ''' <summary>
    ''' If the diver factor did not change, the total cannot have changed, so only the text is
    ''' rebuilt, because it still names the flags. For example, with BMIOver30 and Sedentary false,
    ''' setting AgeOver50 gives a sum of 1. The factor stays 1 and the editor is not asked to
    ''' recompute.
    ''' </summary>
    Private Sub ComputeOutputs_FromDiverIO()

        If OutputUpdate_DiverRiskFactor() Then

            OutputUpdate_TotalRiskFactor()
            OutputUpdate_AdjustmentsDescription()
            scheduleeditor.ComputeOutputs_L1_FromFirstLevelDepth(True)
        Else
            OutputUpdate_AdjustmentsDescription()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the diver path, keyed on the dive factor.
    ''' </summary>
    Private Sub ComputeOutputs_FromDiveIO()

        If OutputUpdate_DiveRiskFactor() Then

            OutputUpdate_TotalRiskFactor()
            OutputUpdate_AdjustmentsDescription()
            scheduleeditor.ComputeOutputs_L1_FromFirstLevelDepth(True)
        Else
            OutputUpdate_AdjustmentsDescription()
        End If
    End Sub

#End Region

#Region "Update Outputs"

    ''' <summary>
    ''' Returns whether the value changed, while notifying regardless. For Norwegian tables, two or
    ''' three true flags give 2 and zero or one gives 1, so the range is 1 to 2. Any other family
    ''' gives 0.
    ''' </summary>
    Private Function OutputUpdate_DiverRiskFactor() As Boolean

        Dim previousvalue As Integer = _diverriskfactor

        Select Case family

            Case TableFamily.Norwegian
                Dim risksum As Integer = 0

                If AgeOver50 Then risksum += 1
                If BMIOver30 Then risksum += 1
                If Sedentary Then risksum += 1

                If risksum >= 2 Then
                    _diverriskfactor = 2
                Else
                    _diverriskfactor = 1
                End If

            Case Else
                _diverriskfactor = 0

        End Select

        NotifyPropertyChanged("DiverRiskFactor")

        If _diverriskfactor <> previousvalue Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Uses the enums' underlying integer values, each shifted by one. For example, a workload with
    ''' underlying value 1 and a thermal comfort with underlying value 0 give (1+1)+(0+1)=3. The
    ''' thermal term is dropped entirely when the selected table name contains "surd".
    ''' </summary>
    Private Function OutputUpdate_DiveRiskFactor() As Boolean

        Dim previousvalue As Integer = _diveriskfactor

        Select Case family

            Case TableFamily.Norwegian
                Dim risksum As Integer = 0

                ' Lowering first makes the match case-insensitive, because String.Contains
                ' compares ordinally. A Nothing SelectedTable would throw here.
                If Not scheduleeditor.profile.DecoTableManager.SelectedTable.ToLower _
                    .Contains("surd") Then _
                    risksum += ThermalComfort + 1

                risksum += Workload + 1
                _diveriskfactor = risksum

            Case Else
                _diveriskfactor = 0

        End Select

        NotifyPropertyChanged("DiveRiskFactor")

        If _diveriskfactor <> previousvalue Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Unlike the two factor updates, this does not report whether the total changed. Callers
    ''' decide on recomputation from the factor results instead.
    ''' </summary>
    Private Sub OutputUpdate_TotalRiskFactor()

        Select Case family

            Case TableFamily.Norwegian
                _totalriskfactor = DiverRiskFactor + DiveRiskFactor

            Case Else
                _totalriskfactor = 0
        End Select

        NotifyPropertyChanged("TotalRiskFactor")
    End Sub

    ''' <summary>
    ''' The temperature clause and the choice of adjustment rule both depend on SurfaceStopAllowed,
    ''' not on the table name used when computing the dive factor.
    ''' </summary>
    Private Sub OutputUpdate_AdjustmentsDescription()

        Select Case family

            Case TableFamily.Norwegian
                Dim sb As New System.Text.StringBuilder

                sb.Append("Since diver is ")
                If AgeOver50 Then sb.Append("over ") Else sb.Append("under ")
                sb.Append("50 years old, his Body Mass Index is ")
                If BMIOver30 Then sb.Append("over ") Else sb.Append("under ")
                sb.Append("30 and he is ")
                If Not Sedentary Then sb.Append("not ")
                sb.Append("sedentary, then his Diver Risk Factor is ")
                sb.Append(DiverRiskFactor.ToString)

                sb.Append(". Also, since the Workload is ")
                ' A workload outside these three values appends no word, leaving a double space in
                ' the text.
                Select Case Workload
                    Case Workloads.Low : sb.Append("Low ")
                    Case Workloads.Medium : sb.Append("Medium ")
                    Case Workloads.High : sb.Append("High ")
                End Select
                If Not scheduleeditor.profile.DecoTableManager.SurfaceStopAllowed Then
                    sb.Append("and the Temperature is ")
                    Select Case ThermalComfort
                        Case ThermalComforts.Neutral_Warm : sb.Append("Neutral or Warm ")
                        Case ThermalComforts.Cold : sb.Append("Cold ")
                    End Select
                End If
                sb.Append(", then his Dive Risk Factor is ")
                sb.Append(DiveRiskFactor.ToString)

                sb.Append(". This results in a Total Risk Factor of ")
                sb.Append(TotalRiskFactor.ToString)

                ' Without surface stops, a total of exactly 5 means one bottom-time step longer,
                ' above 5 means two steps, and below 5 means no change. For example, a diver
                ' factor of 2 and a dive factor of 3 give 5, so one step. With surface stops, 4 or
                ' more adds the oxygen-time sentence instead.
                If Not scheduleeditor.profile.DecoTableManager.SurfaceStopAllowed Then
                    If TotalRiskFactor = 5 Then
                        sb.Append(". To account this Risk Factor, the decompression should be adjusted to a bottom time one step longer than required.")
                    ElseIf TotalRiskFactor > 5 Then
                        sb.Append(". To account this Risk Factor, the decompression should be adjusted to a bottom time two steps longer than required.")
                    Else
                        sb.Append(". No adjustment is necessary to account this Risk Factor.")
                    End If
                Else
                    If TotalRiskFactor >= 4 Then
                        sb.Append(". To account this Risk Factor, 15 min of extra oxygen breathing time at 12m should be added.")
                    Else
                        sb.Append(". No adjustment is necessary to account this Risk Factor.")
                    End If
                End If

                _adjustmentsdescription = sb.ToString

            Case Else
                _adjustmentsdescription = ""
        End Select

        NotifyPropertyChanged("AdjustmentsDescription")
    End Sub

#End Region

#End Region

#Region "IXmlObject"

    ''' <summary>
    ''' Becomes True only when LoadFromXmlNode receives Nothing.
    ''' </summary>
    Friend ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

    ''' <summary>
    ''' Saves only the five inputs. The factors and description are derived and are rebuilt by a
    ''' later compute.
    ''' </summary>
    Friend Function CreateXmlNode(ByVal xmlDoc As XmlDocument, ByVal nodename As String) As XmlElement _
        Implements IXmlObject.CreateXmlNode

        Dim xmlRoot As XmlElement = xmlDoc.CreateElement(nodename)

        XmlUtilities.AppendChild(xmlDoc, xmlRoot, Workload, "Workload")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, AgeOver50, "AgeOver50")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, BMIOver30, "BMIOver30")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, Sedentary, "Sedentary")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, ThermalComfort, "ThermalComfort")

        Return xmlRoot
    End Function

    ''' <summary>
    ''' Writes backing fields without recomputing or notifying. A missing diver flag element loads
    ''' as False. A missing or unparsable Workload or ThermalComfort element leaves the current
    ''' value in place. Enum.TryParse accepts either a member name or a numeric string.
    ''' </summary>
    Friend Sub LoadFromXmlNode(ByVal node As XmlNode) Implements IXmlObject.LoadFromXmlNode

        _XmlLoadingFailed = False

        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If

        _ageover50 = XmlUtilities.LoadElement_Boolean(node, "AgeOver50", False)
        _bmiover30 = XmlUtilities.LoadElement_Boolean(node, "BMIOver30", False)
        _sedentary = XmlUtilities.LoadElement_Boolean(node, "Sedentary", False)

        Dim workloadnode = node.SelectSingleNode("Workload")
        Dim workloadvalue As Workloads
        If workloadnode IsNot Nothing Then
            If [Enum].TryParse(workloadnode.InnerText, workloadvalue) Then
                _workload = workloadvalue
            End If
        End If

        Dim thermalnode = node.SelectSingleNode("ThermalComfort")
        Dim thermalvalue As ThermalComforts
        If thermalnode IsNot Nothing Then
            If [Enum].TryParse(thermalnode.InnerText, thermalvalue) Then
                _thermalcomfort = thermalvalue
            End If
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Setters here have no equality guard, so every assignment raises its notification.
''' </summary>
Public Class DecoSchedule
    Inherits ObservableObject
    Implements IXmlObject

#Region "Properties"

#Region "Schedule"

    ''' <summary>
    ''' A plain List raises no change events. Code that changes it in place must call
    ''' NotifyDecoStepsChange so bindings and the step-derived flags refresh.
    ''' </summary>
    Public ReadOnly Property Steps As New List(Of DecoStep)

    ''' <summary>
    ''' Name is built from this value, so its notification is raised too.
    ''' </summary>
    Public Property TableDepth As String
        Get
            Return _tabledepth
        End Get
        Set(ByVal value As String)
            _tabledepth = value
            NotifyPropertyChanged("TableDepth")
            NotifyPropertyChanged("Name")
        End Set
    End Property
    Private _tabledepth As String

    Public Property TableDepthVal As Double
        Get
            Return _tabledepthval
        End Get
        Set(ByVal value As Double)
            _tabledepthval = value
            NotifyPropertyChanged("TableDepthVal")
        End Set
    End Property
    Private _tabledepthval As Double

    Public Property TableBottomTime As String
        Get
            Return _tablebottomtime
        End Get
        Set(ByVal value As String)
            _tablebottomtime = value
            NotifyPropertyChanged("TableBottomTime")
            NotifyPropertyChanged("Name")
        End Set
    End Property
    Private _tablebottomtime As String

    Public Property TableBottomTimeVal As Double
        Get
            Return _tablebottomtimeval
        End Get
        Set(ByVal value As Double)
            _tablebottomtimeval = value
            NotifyPropertyChanged("TableBottomTimeVal")
        End Set
    End Property
    Private _tablebottomtimeval As Double

    Public Property RepetitionGroup As String
        Get
            Return _repetitionGroup
        End Get
        Set(ByVal value As String)
            _repetitionGroup = value
            NotifyPropertyChanged("RepetitionGroup")
        End Set
    End Property
    Private _repetitionGroup As String

    ''' <summary>
    ''' Gives the smaller of the two limits, ignoring the second when it is NaN. The first limit
    ''' gates the result: first 20 and second 15 give 15, but first NaN and second 15 give NaN.
    ''' </summary>
    Public ReadOnly Property NoDLimit As Double
        Get
            If Double.IsNaN(NoDLimit1) Then
                Return Double.NaN
            Else
                If Not Double.IsNaN(NoDLimit2) AndAlso NoDLimit2 < NoDLimit1 Then Return NoDLimit2
                Return NoDLimit1
            End If
        End Get
    End Property

    Public Property NoDLimit1 As Double
        Get
            Return _nodlimit1
        End Get
        Set(ByVal value As Double)
            _nodlimit1 = value
            NotifyPropertyChanged("NoDLimit1")
            NotifyPropertyChanged("NoDLimit")
        End Set
    End Property
    Private _nodlimit1 As Double = Double.NaN

    Public Property NoDLimit2 As Double
        Get
            Return _nodlimit2
        End Get
        Set(ByVal value As Double)
            _nodlimit2 = value
            NotifyPropertyChanged("NoDLimit2")
            NotifyPropertyChanged("NoDLimit")
        End Set
    End Property
    Private _nodlimit2 As Double = Double.NaN

    Public Property BottomTimeRestriction As Boolean
        Get
            Return _bottomtimerestriction
        End Get
        Set(ByVal value As Boolean)
            _bottomtimerestriction = value
            NotifyPropertyChanged("BottomTimeRestriction")
        End Set
    End Property
    Private _bottomtimerestriction As Boolean

    Public Property ShouldBeAvoided As Boolean
        Get
            Return _shouldbeavoided
        End Get
        Set(ByVal value As Boolean)
            _shouldbeavoided = value
            NotifyPropertyChanged("ShouldBeAvoided")
        End Set
    End Property
    Private _shouldbeavoided As Boolean

    Public Property IsStrenuous As Boolean
        Get
            Return _isstrenuous
        End Get
        Set(ByVal value As Boolean)
            _isstrenuous = value
            NotifyPropertyChanged("IsStrenuous")
        End Set
    End Property
    Private _isstrenuous As Boolean

#End Region

    ''' <summary>
    ''' Depth text "18" and bottom time "40" give "18/40". The VB &amp; operator treats Nothing as
    ''' empty, so unset values give just "/".
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return TableDepth & "/" & TableBottomTime
        End Get
    End Property

    Public ReadOnly Property Decompression As Boolean
        Get
            If WaterDecompression Then Return True
            If SurfaceDecompression Then Return True

            Return False
        End Get
    End Property

    ''' <summary>
    ''' True when any step that is not surface decompression has a name without "travel", "safety"
    ''' or "move" in any case. An empty step list gives False.
    ''' </summary>
    Public ReadOnly Property WaterDecompression As Boolean
        Get
            For Each st In Steps
                If Not st.SurfaceDecompression Then

                    If Not st.Name.ToLower.Contains("travel") AndAlso
                        Not st.Name.ToLower.Contains("safety") AndAlso
                         Not st.Name.ToLower.Contains("move") Then

                        Return True
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Requires a surface-decompression step whose name contains "stop" in any case. The name is
    ''' lowered for every step, surface or not.
    ''' </summary>
    Public ReadOnly Property SurfaceDecompression As Boolean
        Get
            For Each st In Steps
                If st.SurfaceDecompression And st.Name.ToLower.Contains("stop") Then Return True
            Next
            Return False
        End Get
    End Property

#End Region

#Region "New"

    ''' <summary>
    ''' Leaves both limits NaN, the strings Nothing and the step list empty.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' If the node is Nothing, XmlLoadingFailed is set and the schedule keeps its defaults.
    ''' </summary>
    Sub New(ByVal node As XmlNode)
        LoadFromXmlNode(node)
    End Sub

#End Region

#Region "Change"

    ''' <summary>
    ''' Passing False keeps the depth text and value, clearing only the bottom-time and result data.
    ''' Strings become empty rather than Nothing. The computed step properties get explicit
    ''' notifications because no setter covers them.
    ''' </summary>
    Public Sub ResetDecoSchedule(Optional ByVal resetdepthdata As Boolean = True)

        If resetdepthdata Then
            TableDepth = ""
            TableDepthVal = Double.NaN
        End If

        TableBottomTime = ""
        TableBottomTimeVal = Double.NaN

        NoDLimit1 = Double.NaN
        NoDLimit2 = Double.NaN
        RepetitionGroup = ""

        BottomTimeRestriction = False
        ShouldBeAvoided = False
        IsStrenuous = False

        Steps.Clear()

        NotifyPropertyChanged("Steps")
        NotifyPropertyChanged("Decompression")
        NotifyPropertyChanged("WaterDecompression")
        NotifyPropertyChanged("SurfaceDecompression")

    End Sub

    ''' <summary>
    ''' Assigns through the setters, so each property notifies. Each source step goes through
    ''' DecoStep.CopyStep before being added. A Nothing argument changes nothing.
    ''' </summary>
    Public Sub UpdateFrom(ByVal ds As DecoSchedule)
        If ds IsNot Nothing Then

            TableDepth = ds.TableDepth
            TableDepthVal = ds.TableDepthVal

            NoDLimit1 = ds.NoDLimit1
            NoDLimit2 = ds.NoDLimit2

            TableBottomTime = ds.TableBottomTime
            TableBottomTimeVal = ds.TableBottomTimeVal

            RepetitionGroup = ds.RepetitionGroup

            BottomTimeRestriction = ds.BottomTimeRestriction
            ShouldBeAvoided = ds.ShouldBeAvoided
            IsStrenuous = ds.IsStrenuous

            Steps.Clear()

            For Each st In ds.Steps
                Steps.Add(DecoStep.CopyStep(st))
            Next

            NotifyPropertyChanged("Steps")
            NotifyPropertyChanged("Decompression")
            NotifyPropertyChanged("WaterDecompression")
            NotifyPropertyChanged("SurfaceDecompression")
        End If
    End Sub

    ''' <summary>
    ''' Raises the same four notifications as a reset or copy, for callers that edited Steps
    ''' directly.
    ''' </summary>
    Friend Sub NotifyDecoStepsChange()
        NotifyPropertyChanged("Steps")
        NotifyPropertyChanged("Decompression")
        NotifyPropertyChanged("WaterDecompression")
        NotifyPropertyChanged("SurfaceDecompression")
    End Sub

#End Region

#Region "IXmlObject"

    Friend ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

    ''' <summary>
    ''' Steps are nested as one "Step" child per step inside a "Steps" element. The flag elements
    ''' follow that element.
    ''' </summary>
    Public Function CreateXmlNode(ByVal xmlDoc As XmlDocument, ByVal nodename As String) As XmlElement _
        Implements IXmlObject.CreateXmlNode

        Dim xmlRoot As XmlElement = xmlDoc.CreateElement(nodename)

        XmlUtilities.AppendChild(xmlDoc, xmlRoot, TableDepth, "TableDepth")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, TableDepthVal, "TableDepthVal")

        XmlUtilities.AppendChild(xmlDoc, xmlRoot, TableBottomTime, "TableBottomTime")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, TableBottomTimeVal, "TableBottomTimeVal")

        XmlUtilities.AppendChild(xmlDoc, xmlRoot, RepetitionGroup, "RepetitionGroup")

        XmlUtilities.AppendChild(xmlDoc, xmlRoot, NoDLimit1, "NoDLimit1")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, NoDLimit2, "NoDLimit2")

        Dim xmlSteps As XmlElement = xmlDoc.CreateElement("Steps")

        For Each st In Steps
            xmlSteps.AppendChild(st.CreateXmlNode(xmlDoc, "Step"))
        Next

        xmlRoot.AppendChild(xmlSteps)

        XmlUtilities.AppendChild(xmlDoc, xmlRoot, BottomTimeRestriction, "BottomTimeRestriction")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, ShouldBeAvoided, "ShouldBeAvoided")
        XmlUtilities.AppendChild(xmlDoc, xmlRoot, IsStrenuous, "IsStrenuous")

        Return xmlRoot
    End Function

    ''' <summary>
    ''' Values go straight to backing fields with no notifications. The first limit accepts either
    ''' the "NoDLimit" or the "NoDLimit1" element name. The step list is not cleared first, so
    ''' loading into a non-empty schedule appends to it. A step whose own load failed is skipped.
    ''' </summary>
    Public Sub LoadFromXmlNode(ByVal node As XmlNode) Implements _
        IXmlObject.LoadFromXmlNode

        _XmlLoadingFailed = False

        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If

        _tabledepth = XmlUtilities.LoadElement_String(node, "TableDepth")
        _tabledepthval = XmlUtilities.LoadElement_Double(node, "TableDepthVal", Double.NaN)

        _tablebottomtime = XmlUtilities.LoadElement_String(node, "TableBottomTime")
        _tablebottomtimeval = XmlUtilities.LoadElement_Double(node, "TableBottomTimeVal", Double.NaN)

        _repetitionGroup = XmlUtilities.LoadElement_String(node, "RepetitionGroup")

        _nodlimit1 = XmlUtilities.LoadElement_Double(node, {"NoDLimit", "NoDLimit1"}, Double.NaN)
        _nodlimit2 = XmlUtilities.LoadElement_Double(node, "NoDLimit2", Double.NaN)

        Dim ssteps As XmlNode = node.SelectSingleNode("Steps")

        If ssteps IsNot Nothing Then
            Dim sstepsnodes As XmlNodeList = ssteps.SelectNodes("Step")
            If sstepsnodes IsNot Nothing Then
                For Each sn As XmlNode In sstepsnodes
                    Dim st As New DecoStep(sn)
                    If Not st.XmlLoadingFailed Then Steps.Add(st)
                Next
            End If
        End If

        _bottomtimerestriction = XmlUtilities.LoadElement_Boolean(node, "BottomTimeRestriction")
        _shouldbeavoided = XmlUtilities.LoadElement_Boolean(node, "ShouldBeAvoided")
        _isstrenuous = XmlUtilities.LoadElement_Boolean(node, "IsStrenuous")
    End Sub

#End Region

End Class
