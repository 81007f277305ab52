Imports System.IO

''' <summary>
''' Loads the repetitive-dive resource into a group-adjustment table and a penalty table, and keeps
''' the group names in row order.
''' </summary>
Friend Class DecoTableData_NorwegianRepetitive
    Private table_groupadjusment As DataTable
    Private table_penalities As DataTable
    Friend groups As New List(Of String)


    Friend Sub New()
        Try
            Dim xmlstr As String = My.Resources.Norwegian_Repetitive

            'https://www.vbforums.com/showthread.php?113062-Read-write-XML-to-dataset-dataset-to-XML
            Dim reader As New StringReader(xmlstr)

            'oponění  dataset pro xml
            Dim repetitivedataset As New DataSet()

            'Naplnění dataset
            repetitivedataset.ReadXml(reader)

            ' Tables are taken by position, so the resource must hold the group-adjustment table
            ' first and the penalty table second.
            table_groupadjusment = repetitivedataset.Tables(0)
            table_penalities = repetitivedataset.Tables(1)
            'Get the different groups
            For Each Datarow As DataRow In table_groupadjusment.Rows
                groups.Add(Datarow.Item("Group"))
            Next
        Catch ex As Exception
            ' A load failure is shown to the user instead of thrown, so construction still
            ' finishes.
            ShowLoadError()

        End Try

    End Sub

    ''' <summary>
    ''' Kept out of the constructor: a method that names WPF cannot be compiled where WPF is
    ''' missing, and the constructor must still run there.
    ''' </summary>
    Private Sub ShowLoadError()
        System.Windows.MessageBox.Show("Unable to load RepetitiveTable from JallaZa.RepetitiveTable_Penality")
    End Sub

    Friend Sub GetAjustedGroup(ByVal lastdivegroup As String, surfaceinterval As Double, ByRef result As String)

        ' A blank group gives an empty result and leaves the tables untouched.
        If String.IsNullOrWhiteSpace(lastdivegroup) Then
            result = ""
            Return
        End If
        'Catch internal exception
        Try

            For Each Datarow As DataRow In table_groupadjusment.Rows

                ' Group names are matched without regard to case.
                If Datarow.Item("Group").ToLower() = lastdivegroup.ToLower() Then
                    ' Column 0 holds the group name. Each later column is named after the adjusted
                    ' group. Example: with cells 30 and 90 under columns X and Y, an interval of
                    ' 45 gives Y.
                    For interval = 1 To table_groupadjusment.Columns.Count - 1
                        Dim time As Double = DecoStringUtilities.StringToDouble(Datarow.Item(interval).ToString())
                        'Starting from the left, when the value on the table > surface interval
                        'take the first string as group adjustment
                        If time <> 0 AndAlso surfaceinterval < time Then
                            result = table_groupadjusment.Columns(interval).ColumnName
                            Return

                            'In fact, the code should never end here....
                        End If
                    Next

                    ' The group was found, but the interval is not below any nonzero cell, so the
                    ' result is "-".
                    result = "-"
                    Return

                End If

            Next
        Catch
        End Try

        ' An unknown group or an exception gives an empty result.
        result = ""
    End Sub

    Friend Sub GetPenality(tabledepth As String, adjustedgroup As String, ByRef result As Double)

        Dim valuestr As String = ""
        Try

            ' uses a query to locate the first record

            Dim rowresult = table_penalities.Select("Depth = '" + If(tabledepth, "").Replace("'", "''") + "'").FirstOrDefault()

            If rowresult IsNot Nothing Then
                valuestr = rowresult.Item(adjustedgroup)
            End If
        Catch ex As Exception
            valuestr = ""
        End Try


        ' An unknown depth, an unknown group column or an exception all reach this line with an
        ' empty string.
        result = DecoStringUtilities.StringToDouble(valuestr)


    End Sub

End Class
