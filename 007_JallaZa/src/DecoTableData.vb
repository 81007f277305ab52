Imports System.Xml

''' <summary>
''' The rows of one deco table, read from its embedded data file (Tables\&lt;file&gt;.xml, one
''' Schedule element per depth/bottom-time row with its group, flags and stops). Depths are in the
''' family's unit and times in minutes. The constructor never throws: a missing or unreadable file
''' leaves the table empty, so every lookup reports out of range or NaN.
''' </summary>
Friend Class DecoTableData

#Region "Properties"
    Friend ReadOnly Property File As String
    Friend ReadOnly Property Family As TableFamily
    ''' <summary>
    ''' True when the data file could not be found or read.
    ''' </summary>
    Friend ReadOnly Property LoadFailed As Boolean

    ''' <summary>
    ''' One schedule per table row, sorted by depth value then bottom-time value. These are never
    ''' handed out: FillSchedule copies their steps.
    ''' </summary>
    Private rows As New List(Of DecoSchedule)

    ''' <summary>
    ''' DecoTableManager builds a new instance on every table change, so parsed files are kept here.
    ''' </summary>
    Private Shared ReadOnly cache As New Dictionary(Of String, List(Of DecoSchedule))
#End Region 'Properties

#Region "Constructors"
    Friend Sub New(ByVal file As String, ByVal family As TableFamily)
        _File = file
        _Family = family
        Try
            SyncLock cache
                If Not cache.TryGetValue(file, rows) Then
                    rows = LoadRows(file)
                    cache.Add(file, rows)
                End If
            End SyncLock
        Catch ex As Exception
            rows = Nothing
            Trace.TraceError("Unable to load deco table " & file & ": " & ex.Message)
        End Try
        If rows Is Nothing Then
            rows = New List(Of DecoSchedule)
            _LoadFailed = True
        End If
    End Sub
#End Region 'Constructors

#Region "Methods Lookup"
    ''' <summary>
    ''' Smallest tabulated depth at or below depth + margin. lowerbound is the next shallower
    ''' tabulated depth (0 for the first), so the row serves the bracket (lowerbound, tabledepthval].
    ''' </summary>
    Friend Sub GetScheduleDepth(ByVal depth As Double, ByVal margin As Double, ByRef tabledepth As String, ByRef tabledepthval As Double, ByRef outofrange As Boolean, ByRef lowerbound As Double)
        Dim lower As Double = 0
        For Each row As DecoSchedule In rows
            If row.TableDepthVal >= depth + margin Then
                tabledepth = row.TableDepth
                tabledepthval = row.TableDepthVal
                lowerbound = lower
                outofrange = False
                Return
            End If
            lower = row.TableDepthVal
        Next
        tabledepth = ""
        tabledepthval = Double.NaN
        lowerbound = Double.NaN
        outofrange = True
    End Sub

    ''' <summary>
    ''' Smallest tabulated bottom time at or above bottomtime + margin among the rows of the table
    ''' depth (matched by its text). lowerbound is the previous row's bottom time, or 0.
    ''' </summary>
    Friend Sub GetScheduleBottomTime(ByVal tabledepth As String, ByVal bottomtime As Double, ByVal margin As Double, ByRef tablebt As String, ByRef tablebtval As Double, ByRef outofrange As Boolean, ByRef lowerbound As Double)
        Dim lower As Double = 0
        For Each row As DecoSchedule In RowsAtDepth(tabledepth)
            If row.TableBottomTimeVal >= bottomtime + margin Then
                tablebt = row.TableBottomTime
                tablebtval = row.TableBottomTimeVal
                lowerbound = lower
                outofrange = False
                Return
            End If
            lower = row.TableBottomTimeVal
        Next
        tablebt = ""
        tablebtval = Double.NaN
        lowerbound = Double.NaN
        outofrange = True
    End Sub

    ''' <summary>
    ''' Longest bottom time at the table depth whose schedule has no decompression, less the
    ''' margin. NaN when there is none.
    ''' </summary>
    Friend Function GetNoDLimit(ByVal tabledepth As String, ByVal margin As Double) As Double
        Dim limit As Double = Double.NaN
        For Each row As DecoSchedule In RowsAtDepth(tabledepth)
            If Not row.Decompression Then limit = row.TableBottomTimeVal - margin
        Next
        Return limit
    End Function

    ''' <summary>
    ''' Longest bottom time at the table depth that ends in the given repetition group (any case).
    ''' NaN for a blank group or when no row has it.
    ''' </summary>
    Friend Function GetScheduleBottomTimeValFromGroup(ByVal tabledepth As String, ByVal group As String) As Double
        Dim bt As Double = Double.NaN
        If String.IsNullOrWhiteSpace(group) Then Return bt
        For Each row As DecoSchedule In RowsAtDepth(tabledepth)
            If String.Equals(row.RepetitionGroup, group, StringComparison.OrdinalIgnoreCase) Then bt = row.TableBottomTimeVal
        Next
        Return bt
    End Function

    ''' <summary>
    ''' Repetition group of the row; "" when the row does not exist or has no group.
    ''' </summary>
    Friend Function GetScheduleGroup(ByVal tabledepth As String, ByVal tablebt As String) As String
        Dim row As DecoSchedule = FindRow(tabledepth, tablebt)
        If row Is Nothing Then Return ""
        Return row.RepetitionGroup
    End Function

    ''' <summary>
    ''' Replaces the target's steps with copies of the row's stops and sets its table keys, group
    ''' and three flags. An unknown row leaves no steps, the flags False and the keys as they were.
    ''' Limits are not set here, and no steps change is notified.
    ''' </summary>
    Friend Sub FillSchedule(ByVal tabledepth As String, ByVal tablebt As String, ByVal target As DecoSchedule)
        Dim row As DecoSchedule = FindRow(tabledepth, tablebt)
        target.Steps.Clear()
        If row Is Nothing Then
            target.BottomTimeRestriction = False
            target.ShouldBeAvoided = False
            target.IsStrenuous = False
            Return
        End If
        For Each st As DecoStep In row.Steps
            target.Steps.Add(DecoStep.CopyStep(st))
        Next
        target.TableDepth = row.TableDepth
        target.TableDepthVal = row.TableDepthVal
        target.TableBottomTime = row.TableBottomTime
        target.TableBottomTimeVal = row.TableBottomTimeVal
        target.RepetitionGroup = row.RepetitionGroup
        target.BottomTimeRestriction = row.BottomTimeRestriction
        target.ShouldBeAvoided = row.ShouldBeAvoided
        target.IsStrenuous = row.IsStrenuous
    End Sub

    ''' <summary>
    ''' The row n bottom-time rows longer than tablebt at the same depth. False, with "" and NaN,
    ''' when tablebt is unknown or the table has no such row.
    ''' </summary>
    Friend Function GetNextScheduleBottomTime(ByVal tabledepth As String, ByVal tablebt As String, ByVal n As Integer, ByRef nextbt As String, ByRef nextbtval As Double) As Boolean
        Dim atdepth As List(Of DecoSchedule) = RowsAtDepth(tabledepth)
        Dim i As Integer = atdepth.FindIndex(Function(r) r.TableBottomTime = tablebt)
        If i >= 0 AndAlso i + n >= 0 AndAlso i + n < atdepth.Count Then
            nextbt = atdepth(i + n).TableBottomTime
            nextbtval = atdepth(i + n).TableBottomTimeVal
            Return True
        End If
        nextbt = ""
        nextbtval = Double.NaN
        Return False
    End Function

    Private Function RowsAtDepth(ByVal tabledepth As String) As List(Of DecoSchedule)
        Return rows.FindAll(Function(r) r.TableDepth = tabledepth)
    End Function

    Private Function FindRow(ByVal tabledepth As String, ByVal tablebt As String) As DecoSchedule
        Return rows.Find(Function(r) r.TableDepth = tabledepth AndAlso r.TableBottomTime = tablebt)
    End Function
#End Region 'Methods Lookup

#Region "Methods Loading"
    ''' <summary>
    ''' Reads the embedded Tables\&lt;file&gt;.xml. Returns Nothing when it is not embedded. Depth and
    ''' BottomTime are the key texts; DepthVal and BottomTimeVal give the values when a key is not
    ''' a number. A row whose values do not parse is skipped.
    ''' </summary>
    Private Shared Function LoadRows(ByVal file As String) As List(Of DecoSchedule)
        Dim list As New List(Of DecoSchedule)
        Using s As IO.Stream = GetType(DecoTableData).Assembly.GetManifestResourceStream("JallaZa.Tables." & file & ".xml")
            If s Is Nothing Then
                Trace.TraceError("Deco table " & file & " is not embedded")
                Return Nothing
            End If
            Dim doc As New XmlDocument
            doc.Load(s)
            For Each n As XmlElement In doc.DocumentElement.SelectNodes("Schedule")
                Dim row As New DecoSchedule
                row.TableDepth = n.GetAttribute("Depth")
                row.TableDepthVal = DecoStringUtilities.StringToDouble(If(n.HasAttribute("DepthVal"), n.GetAttribute("DepthVal"), row.TableDepth))
                row.TableBottomTime = n.GetAttribute("BottomTime")
                row.TableBottomTimeVal = DecoStringUtilities.StringToDouble(If(n.HasAttribute("BottomTimeVal"), n.GetAttribute("BottomTimeVal"), row.TableBottomTime))
                row.RepetitionGroup = n.GetAttribute("Group")
                row.BottomTimeRestriction = AttributeFlag(n, "Restricted")
                row.ShouldBeAvoided = AttributeFlag(n, "Avoid")
                row.IsStrenuous = AttributeFlag(n, "Strenuous")
                For Each st As XmlElement In n.SelectNodes("Step")
                    row.Steps.Add(New DecoStep(st.GetAttribute("Name"),
                                               DecoStringUtilities.StringToDouble(st.GetAttribute("Depth")),
                                               DecoStringUtilities.StringToDouble(st.GetAttribute("Time")),
                                               st.GetAttribute("Gas"),
                                               AttributeFlag(st, "Surface")))
                Next
                If Double.IsNaN(row.TableDepthVal) Or Double.IsNaN(row.TableBottomTimeVal) Then
                    Trace.TraceWarning("Deco table " & file & ": row " & row.Name & " skipped")
                Else
                    list.Add(row)
                End If
            Next
        End Using
        Return list.OrderBy(Function(r) r.TableDepthVal).ThenBy(Function(r) r.TableBottomTimeVal).ToList()
    End Function

    Private Shared Function AttributeFlag(ByVal n As XmlElement, ByVal name As String) As Boolean
        Dim flag As Boolean
        Return Boolean.TryParse(n.GetAttribute(name), flag) AndAlso flag
    End Function
#End Region 'Methods Loading

End Class
