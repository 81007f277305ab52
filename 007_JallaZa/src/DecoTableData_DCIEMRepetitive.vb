''' <summary>
''' Loads the DCIEM repetitive data (Tables\DCIEM_Repetitive_Ft.xml or _M.xml) into a
''' group-adjustment table and keeps the group names in row order. The penalty of a repetitive
''' dive comes from the diving table itself (the longest bottom time of the adjusted group at the
''' table depth), so no penalty table is held here.
''' </summary>
Friend Class DecoTableData_DCIEMRepetitive
    Private table_groupadjusment As DataTable
    Friend groups As New List(Of String)

    ''' <summary>
    ''' feet picks the feet or the metres data. A load failure is traced, not thrown, and leaves the
    ''' single group "-", so the group list is never empty.
    ''' </summary>
    Friend Sub New(ByVal feet As Boolean)
        Dim file As String = If(feet, "DCIEM_Repetitive_Ft", "DCIEM_Repetitive_M")
        Try
            Dim repetitivedataset As New DataSet()
            Using s As IO.Stream = GetType(DecoTableData_DCIEMRepetitive).Assembly.GetManifestResourceStream("JallaZa.Tables." & file & ".xml")
                repetitivedataset.ReadXml(s)
            End Using

            table_groupadjusment = repetitivedataset.Tables(0)
            For Each Datarow As DataRow In table_groupadjusment.Rows
                groups.Add(Datarow.Item("Group"))
            Next
        Catch ex As Exception
            Trace.TraceError("Unable to load " & file & ": " & ex.Message)
        End Try
        If groups.Count = 0 Then groups.Add("-")
    End Sub

    ''' <summary>
    ''' Same rule as the Norwegian data: in the row of the last dive's group, the first nonzero
    ''' cell (left to right) above the surface interval (minutes) names the adjusted group. "-" when
    ''' the interval passes every cell, "" for a blank or unknown group.
    ''' </summary>
    Friend Sub GetAjustedGroup(ByVal lastdivegroup As String, surfaceinterval As Double, ByRef result As String)
        result = ""
        If String.IsNullOrWhiteSpace(lastdivegroup) OrElse table_groupadjusment Is Nothing Then Return

        For Each Datarow As DataRow In table_groupadjusment.Rows
            If Datarow.Item("Group").ToString().ToLower() = lastdivegroup.ToLower() Then
                For interval = 1 To table_groupadjusment.Columns.Count - 1
                    Dim time As Double = DecoStringUtilities.StringToDouble(Datarow.Item(interval).ToString())
                    If time <> 0 AndAlso surfaceinterval < time Then
                        result = table_groupadjusment.Columns(interval).ColumnName
                        Return
                    End If
                Next
                result = "-"
                Return
            End If
        Next
    End Sub

End Class
