' Holds the decompression-table choice: the table family, a fallback depth unit and the table
' name. From that choice it derives a family-detail object, the diving table data and, for DCIEM
' and Norwegian families, repetitive-group data, and it raises change notifications for binding.
' Every change runs UpdateModule_FamilyDetail before UpdateModule_SelectedTable, because the
' second reads the family's table list to validate the selection and to pick the matching table
' file. The permission flags are computed on demand from lists in FamilyDetail for the current
' table. The three inputs are saved to and restored from XML as child elements.
Imports SelbeTra
Imports SelbeTra.XmlUtilities

Public Class DecoTableManager
    Inherits ObservableObject
    Implements IXmlObject

#Region "Properties"
    ''' <summary>
    ''' Rebuilt by UpdateModule_SelectedTable for the current table, and set to Nothing while Family
    ''' is None.
    ''' </summary>
    Friend ReadOnly Property DivingTableData As DecoTableData
    ''' <summary>
    ''' Set only for the DCIEM feet and metre families and Nothing otherwise; written through its
    ''' backing field in UpdateModule_SelectedTable.
    ''' </summary>
    Friend ReadOnly Property TableData_DCIEMRepetitive As DecoTableData_DCIEMRepetitive
    ''' <summary>
    ''' Set only for the Norwegian family and Nothing otherwise.
    ''' </summary>
    Friend ReadOnly Property TableData_NorwegianRepetitive As DecoTableData_NorwegianRepetitive
    ''' <summary>
    ''' Replaced on every family or fallback-unit update. Both constructors build it and every
    ''' branch of UpdateModule_FamilyDetail assigns it, so the flag properties and table validation
    ''' can read it after construction.
    ''' </summary>
    Public ReadOnly Property FamilyDetail As IFamilyDetail
        Get
            Return _FamilyDetail
        End Get
    End Property
    Private _FamilyDetail As IFamilyDetail

    ''' <summary>
    ''' Rebuilds the family detail first and then re-validates the table, because the old table name
    ''' may not exist in the new family.
    ''' </summary>
    Public Property Family As TableFamily
        Get
            Return _family
        End Get
        Set(value As TableFamily)
            If _family <> value Then
                _family = value
                UpdateModule_FamilyDetail()
                UpdateModule_SelectedTable()
                NotifyPropertyChanged("Family")
                ' UnspecifiedTable is derived from Family, so it must be announced with it.
                NotifyPropertyChanged("UnspecifiedTable")
            End If
        End Set
    End Property
    Private _family As TableFamily = TableFamily.None

    Friend Event TableChanged As EventHandler
    ''' <summary>
    ''' True exactly when Family is None; in that case FamilyDetail comes from the fallback unit and
    ''' no diving table data is loaded.
    ''' </summary>
    Public ReadOnly Property UnspecifiedTable As Boolean
        Get
            If Family = TableFamily.None Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Property UnitIfUnspecified As DepthUnit
        Get
            Return _unitifunspecified
        End Get
        Set(value As DepthUnit)
            If _unitifunspecified <> value Then
                _unitifunspecified = value
                NotifyPropertyChanged("UnitIfUnspecified")
                ' The unit only chooses the family detail when no family is set, so for a named
                ' family nothing is rebuilt.
                If Family = TableFamily.None Then
                    UpdateModule_FamilyDetail()
                    UpdateModule_SelectedTable()
                End If
            End If
        End Set
    End Property
    Private _unitifunspecified As DepthUnit

    Public Property SelectedTable As String
        Get
            Return _selectedtable
        End Get
        Set(value As String)
            ' In VB, comparing a String to Nothing treats Nothing as empty, so both Nothing and an
            ' empty string are ignored here.
            If _selectedtable <> value = True And value <> Nothing Then
                _selectedtable = value
                ' May replace the value just stored with the family's first table if it is not in
                ' FamilyTables, so the stored name can differ from what was assigned.
                UpdateModule_SelectedTable()
                NotifyPropertyChanged("SelectedTable")
                NotifyPropertyChanged("NitroxAllowed")
                NotifyPropertyChanged("RiskFactorsAllowed")
                NotifyPropertyChanged("RepetitiveAllowed")
                NotifyPropertyChanged("BTIncrementsAllowed")
                NotifyPropertyChanged("MultiLevelAllowed")
                NotifyPropertyChanged("SurfaceStopAllowed")
                NotifyPropertyChanged("TreatmentTable")
                NotifyPropertyChanged("CustomSpeedAllowed")
            End If
        End Set
    End Property
    Private _selectedtable As String

    ''' <summary>
    ''' Wraps whichever list UpdateModule_SelectedTable assigned last; a wrapper taken before a
    ''' table change still views the previous list, hence the TableGroups notification raised there.
    ''' </summary>
    Public ReadOnly Property TableGroups As ObjectModel.ReadOnlyCollection(Of String)
        Get
            Return _tablegroups.AsReadOnly
        End Get
    End Property
    Private _tablegroups As New List(Of String)

    ''' <summary>
    ''' Each flag below is true only when SelectedTable appears in the matching list of
    ''' FamilyDetail; all of them are announced together whenever the table changes.
    ''' </summary>
    Public ReadOnly Property NitroxAllowed As Boolean
        Get
            If FamilyDetail.NitroxAccountedTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property RiskFactorsAllowed As Boolean
        Get
            If FamilyDetail.RiskFactorsAccountedTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property RepetitiveAllowed As Boolean
        Get
            If FamilyDetail.RepetitiveAccountedTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property BTIncrementsAllowed As Boolean
        Get
            If FamilyDetail.BTIncrementsAccountedTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property MultiLevelAllowed As Boolean
        Get
            If FamilyDetail.MultiLevelAccountedTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property SurfaceStopAllowed As Boolean
        Get
            If FamilyDetail.SurfaceStopAccountedTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property TreatmentTable As Boolean
        Get
            If FamilyDetail.TreatmentTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property CustomSpeedAllowed As Boolean
        Get
            If FamilyDetail.CustomSpeedAccountedTables.Contains(SelectedTable) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
#End Region 'Properties

#Region "Constructors"
    ''' <summary>
    ''' Fields are set directly so each module is built once; a table name the chosen family does
    ''' not list becomes that family's first table.
    ''' </summary>
    Friend Sub New(Optional ByVal family As TableFamily = TableFamily.None,
                   Optional ByVal depthunit As DepthUnit = DepthUnit.Ft,
                   Optional ByVal table As String = "")
        _family = family
        _unitifunspecified = depthunit
        _selectedtable = table
        UpdateModule_FamilyDetail()
        UpdateModule_SelectedTable()
    End Sub
    ''' <summary>
    ''' A missing or unparsable Family or unit keeps its field default, and the modules are then
    ''' built as in the other constructor, even when XmlLoadingFailed is set.
    ''' </summary>
    Friend Sub New(ByVal node As Xml.XmlNode)
        LoadFromXmlNode(node)
        UpdateModule_FamilyDetail()
        UpdateModule_SelectedTable()
    End Sub
#End Region 'Constructors

#Region "Methods General"
    ''' <summary>
    ''' Copies the three inputs without going through the setters, so the modules are rebuilt once
    ''' rather than once per property, then announces every dependent property because any of them
    ''' may have changed.
    ''' </summary>
    Friend Sub LoadInputs(ByVal source As DecoTableManager)
        _family = source.Family
        _unitifunspecified = source.UnitIfUnspecified
        _selectedtable = source.SelectedTable

        UpdateModule_FamilyDetail()
        UpdateModule_SelectedTable()

        NotifyPropertyChanged("Family")
        NotifyPropertyChanged("UnspecifiedTable")
        NotifyPropertyChanged("UnitIfUnspecified")
        NotifyPropertyChanged("SelectedTable")
        NotifyPropertyChanged("NitroxAllowed")
        NotifyPropertyChanged("RiskFactorsAllowed")
        NotifyPropertyChanged("RepetitiveAllowed")
        NotifyPropertyChanged("BTIncrementsAllowed")
        NotifyPropertyChanged("MultiLevelAllowed")
        NotifyPropertyChanged("SurfaceStopAllowed")
        NotifyPropertyChanged("TreatmentTable")
        NotifyPropertyChanged("CustomSpeedAllowed")
    End Sub
    ''' <summary>
    ''' Same sequence as the copy overload, taking explicit values instead of another manager.
    ''' </summary>
    Friend Sub LoadInputs(ByVal family As TableFamily, ByVal depthunit As DepthUnit, ByVal table As String)
        _family = family
        _unitifunspecified = depthunit
        _selectedtable = table

        UpdateModule_FamilyDetail()
        UpdateModule_SelectedTable()

        NotifyPropertyChanged("Family")
        NotifyPropertyChanged("UnspecifiedTable")
        NotifyPropertyChanged("UnitIfUnspecified")
        NotifyPropertyChanged("SelectedTable")
        NotifyPropertyChanged("NitroxAllowed")
        NotifyPropertyChanged("RiskFactorsAllowed")
        NotifyPropertyChanged("RepetitiveAllowed")
        NotifyPropertyChanged("BTIncrementsAllowed")
        NotifyPropertyChanged("MultiLevelAllowed")
        NotifyPropertyChanged("SurfaceStopAllowed")
        NotifyPropertyChanged("TreatmentTable")
        NotifyPropertyChanged("CustomSpeedAllowed")
    End Sub
#End Region 'Methods General

#Region "Methods FamilyDetail"
    ''' <summary>
    ''' Any family not named here, None included, falls to the fallback branch: M, MFW and MSW units
    ''' give the metric detail and every other unit gives the feet detail, each receiving the unit
    ''' itself.
    ''' </summary>
    Private Sub UpdateModule_FamilyDetail()
        Select Case Family
            Case TableFamily.DCIEM_Ft : _FamilyDetail = New FamilyDetail_DCIEM_Ft()
            Case TableFamily.DCIEM_M : _FamilyDetail = New FamilyDetail_DCIEM_M()
            Case TableFamily.MT92 : _FamilyDetail = New FamilyDetail_MT92()
            Case TableFamily.Norwegian : _FamilyDetail = New FamilyDetail_Norwegian()
            Case TableFamily.USN : _FamilyDetail = New FamilyDetail_USN()
            Case TableFamily.TelriNex : _FamilyDetail = New FamilyDetail_TelriNex()
            Case Else
                If UnitIfUnspecified = DepthUnit.M Or UnitIfUnspecified = DepthUnit.MFW Or UnitIfUnspecified = DepthUnit.MSW Then
                    _FamilyDetail = New FamilyDetail_None_M(UnitIfUnspecified)
                Else
                    _FamilyDetail = New FamilyDetail_None_Ft(UnitIfUnspecified)
                End If
        End Select

        NotifyPropertyChanged("FamilyDetail")
    End Sub
#End Region 'Methods FamilyDetail

#Region "Methods Table_Data"
    ''' <summary>
    ''' Needs FamilyDetail to be current. It normalises the selection, rebuilds the diving and
    ''' repetitive data for it, refreshes TableGroups and raises TableChanged on every call, even
    ''' when nothing differs.
    ''' </summary>
    Private Sub UpdateModule_SelectedTable()
        'If SelectedTable is not in the formerly selected Family, set it as the first from the new Table Family
        If FamilyDetail.FamilyTables.Contains(SelectedTable) = False Then
            ' Writes the field directly so the SelectedTable setter does not call back into this
            ' method.
            _selectedtable = FamilyDetail.FamilyTables(0)
            NotifyPropertyChanged("SelectedTable")
            NotifyPropertyChanged("NitroxAllowed")
            NotifyPropertyChanged("RiskFactorsAllowed")
            NotifyPropertyChanged("RepetitiveAllowed")
            NotifyPropertyChanged("BTIncrementsAllowed")
            NotifyPropertyChanged("MultiLevelAllowed")
            NotifyPropertyChanged("SurfaceStopAllowed")
            NotifyPropertyChanged("TreatmentTable")
            NotifyPropertyChanged("CustomSpeedAllowed")
        End If

        'Create associated Diving and Repetitive TableData Modules
        If Family <> TableFamily.None Then
            ' FamilyTables and FamilyTableFiles are used as parallel lists, so the table's index
            ' picks its file. DirectCast throws unless the detail of every named family implements
            ' IFamilyTableFiles.
            Dim i As Integer = FamilyDetail.FamilyTables.IndexOf(SelectedTable)
            _DivingTableData = New DecoTableData(DirectCast(FamilyDetail, IFamilyTableFiles).FamilyTableFiles(i), Family)
        Else
            _DivingTableData = Nothing
        End If

        Select Case Family
            Case TableFamily.DCIEM_Ft
                ' The argument is True for the feet variant and False for the metric one.
                _TableData_DCIEMRepetitive = New DecoTableData_DCIEMRepetitive(True)
                _TableData_NorwegianRepetitive = Nothing
                _tablegroups = TableData_DCIEMRepetitive.groups
            Case TableFamily.DCIEM_M
                _TableData_DCIEMRepetitive = New DecoTableData_DCIEMRepetitive(False)
                _TableData_NorwegianRepetitive = Nothing
                _tablegroups = TableData_DCIEMRepetitive.groups
            Case TableFamily.Norwegian
                _TableData_DCIEMRepetitive = Nothing
                _TableData_NorwegianRepetitive = New DecoTableData_NorwegianRepetitive
                _tablegroups = TableData_NorwegianRepetitive.groups
            Case Else
                _TableData_DCIEMRepetitive = Nothing
                _TableData_NorwegianRepetitive = Nothing

                ' Families without repetitive data get a fresh single-entry list holding "-", so a
                ' bound group list is never empty.
                _tablegroups = New List(Of String)
                _tablegroups.Add("-")
        End Select

        'Notifiy table selection change
        NotifyPropertyChanged("TableGroups")

        'Raise Table Changed event
        RaiseEvent TableChanged(Me, Nothing)
    End Sub
#End Region 'Methods Table_Data

#Region "IXmlObject"
    ''' <summary>
    ''' Written through its backing field by LoadFromXmlNode.
    ''' </summary>
    Friend ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

    ''' <summary>
    ''' Writes Family, UnitIfUnspecified and SelectedTable as child elements under the names
    ''' LoadFromXmlNode reads back.
    ''' </summary>
    Friend Function CreateXmlNode(ByVal xmlDoc As Xml.XmlDocument, ByVal nodename As String) As Xml.XmlElement Implements IXmlObject.CreateXmlNode
        Dim XmlElem_DecoTableSettings As Xml.XmlElement = xmlDoc.CreateElement(nodename)

        AppendChild(xmlDoc, XmlElem_DecoTableSettings, Family, "Family")
        AppendChild(xmlDoc, XmlElem_DecoTableSettings, UnitIfUnspecified, "UnitIfUnspecified")
        AppendChild(xmlDoc, XmlElem_DecoTableSettings, SelectedTable, "SelectedTable")

        Return XmlElem_DecoTableSettings
    End Function
    ''' <summary>
    ''' An enum node that is missing or fails Enum.TryParse leaves its field unchanged, so the load
    ''' is partial rather than all-or-nothing. The failure flag is set only when the node is missing
    ''' or the table name comes back Nothing.
    ''' </summary>
    Private Sub LoadFromXmlNode(ByVal node As Xml.XmlNode) Implements IXmlObject.LoadFromXmlNode
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If

        Dim node_family As Xml.XmlNode = node.SelectSingleNode("Family")
        Dim outputfamily As TableFamily
        If node_family IsNot Nothing AndAlso [Enum].TryParse(node_family.InnerText, outputfamily) Then _family = outputfamily

        Dim node_unitifunspecified As Xml.XmlNode = node.SelectSingleNode("UnitIfUnspecified")
        Dim outputdu As DepthUnit
        If node_unitifunspecified IsNot Nothing AndAlso [Enum].TryParse(node_unitifunspecified.InnerText, outputdu) Then _unitifunspecified = outputdu

        _selectedtable = LoadElement_String(node, {"SelectedTable", "DecoTable"}) 'Legacy: DecoTable

        'Check resulting values
        If SelectedTable Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If
    End Sub
#End Region 'IXmlObject

End Class
