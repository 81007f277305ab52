Imports System.Xml
Imports SelbeTra
''' <summary>
''' Class used to store and compute Risk Factors (see online help).
''' </summary>
Public Class ScheduleModifier_RiskFactors
    Inherits ObservableObject
    Implements IXmlObject

#Region "Constructor"
    ''' <summary>
    ''' The table family is read through this editor on every output update, so its profile and
    ''' DecoTableManager must be set before any input setter or ComputeOutputs_FromTable runs.
    ''' </summary>
    Friend Sub New(ByVal dse As ScheduleEditor)
        scheduleeditor = dse
    End Sub

#End Region

#Region "Public properties = user inputs & outputs"

    ''' <summary>
    ''' Returns or set if diver age >= 50
    ''' </summary>
    Public Property AgeOver50() As Boolean
        Get
            Return _ageover50
        End Get
        Set(ByVal value As Boolean)
            ' Assigning the current value does nothing: no recompute, no deco recalculation and no
            ' notification.
            If _ageover50 <> value Then
                _ageover50 = value
                ' Outputs and the deco recalculation finish before this input change is announced,
                ' so listeners see consistent values.
                ComputeOutputs_FromDiverIO()
                NotifyPropertyChanged("AgeOver50")
            End If
        End Set
    End Property
    Private _ageover50 As Boolean = False

    ''' <summary>
    ''' Returns or set if diver BMI >= 30
    ''' </summary>
    Public Property BMIOver30() As Boolean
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

    ''' <summary>
    ''' Returns or set if diver is sedentary and/or out of shape
    ''' </summary>
    Public Property Sedentary() As Boolean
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

    ''' <summary>
    ''' Returns or set the diver workload during the dive
    ''' </summary>
    Public Property Workload() As Workloads
        Get
            Return _workload
        End Get
        Set(ByVal value As Workloads)
            If _workload <> value Then
                _workload = value
                ' Workload and ThermalComfort feed only the dive risk factor, so they take the
                ' dive path instead of the diver path.
                ComputeOutputs_FromDiveIO()
                NotifyPropertyChanged("Workload")
            End If
        End Set
    End Property
    Private _workload As Workloads = Workloads.Low

    ''' <summary>
    ''' Returns or set the diver thermal comfort during the dive
    ''' </summary>
    Public Property ThermalComfort() As ThermalComforts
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

#Region "Public properties = outputs"

    ''' <summary>
    ''' Returns the DiverRiskFactor (0,1 or 2) based on the diver characteristics (if AgeOver50, BMIOver30 & Sedentary)
    ''' </summary>
    Public ReadOnly Property DiverRiskFactor() As Integer
        Get
            Return _diverriskfactor
        End Get
    End Property
    Private _diverriskfactor As Integer

    ''' <summary>
    ''' Returns the DiveRiskFactor (from 1 up to 6) based on the dive characteristics/environmement (workload & thermal confort)
    ''' </summary>
    Public ReadOnly Property DiveRiskFactor() As Integer
        Get
            Return _diveriskfactor
        End Get
    End Property
    Private _diveriskfactor As Integer

    ''' <summary>
    ''' Returns the TotalRiskFactor (0 to 8) from DiverRiskFactor and DiveRiskFactor
    ''' </summary>
    Public ReadOnly Property TotalRiskFactor() As Integer
        Get
            Return _totalriskfactor
        End Get
    End Property
    Private _totalriskfactor As Integer

    ''' <summary>
    ''' Returns the AdjustmentsDescription based on the TotalRiskFactor
    ''' </summary>
    Public ReadOnly Property AdjustmentsDescription() As String
        Get
            Return _adjustmentsdescription
        End Get
    End Property
    Private _adjustmentsdescription As String

#End Region

#Region "Internals properties"

    Friend ReadOnly Property scheduleeditor() As ScheduleEditor
    Private ReadOnly Property family() As TableFamily
        Get
            Return scheduleeditor.profile.DecoTableManager.Family
        End Get
    End Property

#End Region
    

#Region "Methods"

    ''' <summary>
    ''' Apply new input data (and set output)
    ''' </summary>
    Friend Sub ApplyNewInputs(ByVal preset As ScheduleModifier_RiskFactors, ByVal diverriskfactors As DiverRiskFactorData)

        ' Fields are written directly, not through the setters, so nothing is recomputed here.
        ' ComputeOutputs_FromTable must follow.
        If preset IsNot Nothing Then
            'apply user presets
            'values are not validated since presets are already validated
            _workload = preset.Workload
            _thermalcomfort = preset.ThermalComfort

            'default behavior (if DRF is not activated)
            If diverriskfactors Is Nothing Then
                _ageover50 = preset.AgeOver50
                _bmiover30 = preset.BMIOver30
                _sedentary = preset.Sedentary
            End If
        End If

        ' When given, these three flags override the preset. Workload and thermal comfort still
        ' come only from the preset.
        If diverriskfactors IsNot Nothing Then
            'Designed Risk Factors overwrites presets
            _ageover50 = diverriskfactors.AgeOver50
            _bmiover30 = diverriskfactors.BmiOver30
            _sedentary = diverriskfactors.Sedentary
        End If

        'outputs are not directly computed here since it depends on deco table used (will be done with ComputeOutputs_FromTable)
        NotifyPropertyChanged("Workload")
        NotifyPropertyChanged("ThermalComfort")
        NotifyPropertyChanged("AgeOver50")
        NotifyPropertyChanged("BMIOver30")
        NotifyPropertyChanged("Sedentary")
    End Sub

    ''' <summary>
    ''' Compute RF outputs based on DecoTable (inputs should already be set)
    ''' </summary>
    Friend Sub ComputeOutputs_FromTable()
        ' Order matters: the total reads both factors, and the description reads the total.
        OutputUpdate_DiverRiskFactor()
        OutputUpdate_DiveRiskFactor()
        OutputUpdate_TotalRiskFactor()
        OutputUpdate_AdjustmentsDescription()
    End Sub

    ''' <summary>
    ''' Compute Outputs from Diver input data
    ''' </summary>
    Private Sub ComputeOutputs_FromDiverIO()
        ' Total, description and deco recalculation run only if the diver factor changed. For
        ' example, going from zero to one criterion keeps the factor at 1 and triggers nothing.
        If OutputUpdate_DiverRiskFactor() = True Then
            OutputUpdate_TotalRiskFactor()
            OutputUpdate_AdjustmentsDescription()

            'report deco calc
            scheduleeditor.ComputeOutputs_L1_FromFirstLevelDepth(True)
        End If
    End Sub

    ''' <summary>
    ''' Compute Outputs from Dive input data
    ''' </summary>
    Private Sub ComputeOutputs_FromDiveIO()
        If OutputUpdate_DiveRiskFactor() = True Then
            OutputUpdate_TotalRiskFactor()
            OutputUpdate_AdjustmentsDescription()

            'report deco calc
            scheduleeditor.ComputeOutputs_L1_FromFirstLevelDepth(True)
        End If
    End Sub

    Private Function OutputUpdate_DiverRiskFactor() As Boolean
        ' The previous value is kept only to report a change. The notification below is raised
        ' either way.
        Dim diverriskfactor_previous As Integer = _diverriskfactor

        Select Case family
            Case TableFamily.Norwegian
                Dim number_of_criterias As Integer = 0
                If AgeOver50 Then number_of_criterias += 1
                If BMIOver30 Then number_of_criterias += 1
                If Sedentary Then number_of_criterias += 1
                ' Two or more criteria give 2, so age over 50 plus sedentary gives 2. One or none
                ' gives 1. The value 0 occurs only for other families.
                If number_of_criterias >= 2 Then
                    _diverriskfactor = 2
                Else
                    _diverriskfactor = 1
                End If
            Case Else
                _diverriskfactor = 0
        End Select

        NotifyPropertyChanged("DiverRiskFactor")
        ' True tells the caller to cascade to the total, the description and the deco
        ' recalculation.
        If _diverriskfactor <> diverriskfactor_previous Then Return True Else Return False
    End Function

    Private Function OutputUpdate_DiveRiskFactor() As Boolean
        Dim diveriskfactor_previous As Integer = _diveriskfactor

        Select Case family
            Case TableFamily.Norwegian
                'TC score
                Dim ts_score As Integer = 0
                ' SelectedTable must not be Nothing, since ToLower is called on it. Tables whose
                ' name contains "surd" (any case) add no thermal comfort score.
                If scheduleeditor.profile.DecoTableManager.SelectedTable.ToLower.Contains("surd") = False Then
                    ' This uses the enum's underlying integer plus 1. A member with value 1 adds
                    ' 2.
                    ts_score = ts_score + ThermalComfort + 1
                End If

                'Workload score
                Dim wl_score As Integer = Workload + 1

                ' Example: workload value 2 and thermal value 1 give (2+1)+(1+1) = 5. A "surd"
                ' table with workload 2 gives 3.
                _diveriskfactor = ts_score + wl_score
            Case Else
                _diveriskfactor = 0
        End Select

        NotifyPropertyChanged("DiveRiskFactor")
        If _diveriskfactor <> diveriskfactor_previous Then Return True Else Return False
    End Function

    Private Sub OutputUpdate_TotalRiskFactor()
        Select Case family
            Case TableFamily.Norwegian
                ' Example: diver factor 2 plus dive factor 5 gives 7.
                _totalriskfactor = DiverRiskFactor + DiveRiskFactor
            Case Else
                _totalriskfactor = 0
        End Select
        NotifyPropertyChanged("TotalRiskFactor")
    End Sub

    Private Sub OutputUpdate_AdjustmentsDescription()
        Select Case family
            Case TableFamily.Norwegian
                Dim strb As New System.Text.StringBuilder
                ' The two table kinds use different thresholds: 4 and above when a surface stop is
                ' allowed, otherwise 5 for one step and 6 and above for two.
                If scheduleeditor.profile.DecoTableManager.SurfaceStopAllowed Then
                    If TotalRiskFactor >= 4 Then
                        strb.Append("To account these Risk Factors, 15 min of extra oxygen breathing time at 12m should be added.")
                    Else
                        strb.Append("No adjustment is necessary to account these Risk Factors.")
                    End If
                Else
                    If TotalRiskFactor = 5 Then
                        strb.Append("To account these Risk Factors, the decompression should be adjusted to a bottom time one step longer than required.")
                    ElseIf TotalRiskFactor > 5 Then
                        strb.Append("To account these Risk Factors, the decompression should be adjusted to a bottom time two steps longer than required.")
                    Else
                        strb.Append("No adjustment is necessary to account these Risk Factors.")
                    End If
                End If
                _adjustmentsdescription = strb.ToString
            Case Else
                ' Other families get an empty description, not Nothing.
                _adjustmentsdescription = ""
        End Select
        NotifyPropertyChanged("AdjustmentsDescription")
    End Sub

#End Region

#Region "Xml Serialization"
    ''' <summary>
    ''' Returns True if any XmlNode failed to load when using LoadFromXmlNode.
    ''' </summary>
    Friend ReadOnly Property XmlLoadingFailed() As Boolean
        Get
            Return _XmlLoadingFailed
        End Get
    End Property
    Private _XmlLoadingFailed As Boolean

    ''' <summary>
    ''' Create a new Xml Node from this object with the specify node name.
    ''' </summary>
    Friend Function CreateXmlNode(ByVal xmlDoc As XmlDocument, ByVal nodename As String) As XmlElement Implements IXmlObject.CreateXmlNode
        ' The loader looks up children by name, so their order here is free.
        Dim elm As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, elm, Workload, "Workload")
        XmlUtilities.AppendChild(xmlDoc, elm, AgeOver50, "AgeOver50")
        XmlUtilities.AppendChild(xmlDoc, elm, BMIOver30, "BMIOver30")
        XmlUtilities.AppendChild(xmlDoc, elm, Sedentary, "Sedentary")
        XmlUtilities.AppendChild(xmlDoc, elm, ThermalComfort, "ThermalComfort")
        Return elm
    End Function

    ''' <summary>
    ''' Load this object properties from a specific xml Node.
    ''' </summary>
    Friend Sub LoadFromXmlNode(ByVal node As XmlNode) Implements IXmlObject.LoadFromXmlNode
        ' On a Nothing node, every field keeps its previous value.
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If

        ' A missing element resets the flag to False. A missing Workload or ThermalComfort instead
        ' keeps the current value.
        _ageover50 = XmlUtilities.LoadElement_Boolean(node, "AgeOver50", False)
        _bmiover30 = XmlUtilities.LoadElement_Boolean(node, "BMIOver30", False)
        _sedentary = XmlUtilities.LoadElement_Boolean(node, "Sedentary", False)

        Dim n As XmlNode
        ' Fields are set without recomputing or notifying, so the outputs stay stale until
        ' ComputeOutputs_FromTable runs.
        n = node.SelectSingleNode("Workload")
        If n IsNot Nothing Then
            Dim val As Workloads
            ' Text that does not parse leaves _workload unchanged.
            If [Enum].TryParse(n.InnerText, val) = True Then
                _workload = val
            End If
        End If

        n = node.SelectSingleNode("ThermalComfort")
        If n IsNot Nothing Then
            Dim val As ThermalComforts
            If [Enum].TryParse(n.InnerText, val) = True Then
                _thermalcomfort = val
            End If
        End If
    End Sub
#End Region

End Class
