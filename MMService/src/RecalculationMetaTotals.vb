''' <summary>
''' Recomputes summary rows for each table returned by SERVICE_TABLE_LIST. For each table,
''' RunMetaTotals removes the old totals and picks the VALUE, FLAGS and STATUS columns from the
''' column definitions. It loads those columns and, for each distinct time period and node number,
''' sums or counts them into one totals row keyed *META* plus the node number. The late-bound
''' objTables does all database work, and TransForItem is handed to the insert and table-definition
''' update calls and then to the execute call once per table.
''' </summary>
Module RecalculationMetaTotals

    ''' <summary>
    ''' Declared As Object, so every call on it is late-bound and checked only at run time.
    ''' </summary>
    Dim objTables As Object = New BrateZo.PseudoTables(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Dim TableList As DataTable
    Dim ColumnList As DataTable
    Dim MMDataDT As DataTable
    Dim TableDT As DataTable
    Dim UserDT As DataTable
    Dim TimePeriodDT As DataTable
    Dim NodeNoDT As DataTable
    Dim SubMMData() As DataRow
    Dim TransForItem As ArrayList


    Sub RunMetaTotals()
        Dim i As Integer
        Dim retCode As Integer
        TableList = objTables.SERVICE_TABLE_LIST()
        If (Not TableList Is Nothing) Then
            For i = 0 To TableList.Rows.Count - 1    'all metadata tables macrotype wise
                TransForItem = New ArrayList
                Dim ColArray As New ArrayList

                Dim totArray As New ArrayList
                objTables.SERVICE_DEL_MMDATA(TableList.Rows(i)(0))  'deleting metatotals from core-data

                ColumnList = objTables.SERVICE_COLUMN_MMCOLUMNDEF(TableList.Rows(i)(0))    'retrieving metavalues for multiplication in core-data
                If (Not ColumnList Is Nothing) Then
                    Dim chk As Boolean

                    Dim QualifyingColumn As String = ""
                    For j = 0 To ColumnList.Rows.Count - 1  'qualifyingcolumns
                        chk = False
                        ' The length test guards Substring(0, 6) for STATUS. It also means a
                        ' column named exactly VALUE or FLAGS is not selected, while VALUE1 or
                        ' FLAGS_A is.
                        If ColumnList.Rows(j)(0).ToString.Length >= 6 Then
                            If ColumnList.Rows(j)(0).ToString.Substring(0, 5) = "VALUE" Then
                                chk = True
                            ElseIf ColumnList.Rows(j)(0).ToString.Substring(0, 5) = "FLAGS" Then
                                chk = True
                            ElseIf ColumnList.Rows(j)(0).ToString.Substring(0, 6) = "STATUS" Then
                                chk = True
                            End If

                            If chk = True Then
                                If QualifyingColumn = "" Then
                                    QualifyingColumn = ColumnList.Rows(j)(0)
                                Else
                                    QualifyingColumn = QualifyingColumn & "," & ColumnList.Rows(j)(0)
                                End If

                                ' ColArray and totArray stay parallel: index L in one matches
                                ' index L in the other and the position of the name in
                                ' QualifyingColumn.
                                ColArray.Add(ColumnList.Rows(j)(0))
                                totArray.Add(0)
                            End If
                        End If
                    Next

                    MMDataDT = objTables.SERVICE_DATA_MMDATA(QualifyingColumn, TableList.Rows(i)(0))  'retrieving all records for metavalues columns
                    Dim Time_Hash As Hashtable = New Hashtable
                    TimePeriodDT = New DataTable
                    TimePeriodDT.Columns.Add("TIMEPERIOD")
                    ' Collects the distinct time periods in first-seen order, with the hashtable
                    ' doing the duplicate check.
                    For ii = 0 To MMDataDT.Rows.Count - 1 'timeperiod
                        If Not Time_Hash.Contains(MMDataDT.Rows(ii).Item("TIMEPERIOD")) Then
                            Time_Hash.Add(MMDataDT.Rows(ii).Item("TIMEPERIOD"), MMDataDT.Rows(ii).Item("TIMEPERIOD"))
                            Dim DRTimePeriod As DataRow = TimePeriodDT.NewRow
                            DRTimePeriod("TIMEPERIOD") = MMDataDT.Rows(ii).Item("TIMEPERIOD")
                            TimePeriodDT.Rows.Add(DRTimePeriod)
                        End If
                    Next
                    TimePeriodDT.AcceptChanges()

                    For jj = 0 To TimePeriodDT.Rows.Count - 1
                        Dim NodeNo_Hash As Hashtable = New Hashtable
                        NodeNoDT = New DataTable
                        NodeNoDT.Columns.Add("NODE_NO")

                        ' The scan covers every row of MMDataDT, not only the current period's, so
                        ' each period gets the same node list. Rows with a null NODE_NO are left
                        ' out.
                        For kk = 0 To MMDataDT.Rows.Count - 1   'nodeno under particular timeperiod
                            If Not (IsDBNull(MMDataDT.Rows(kk).Item("NODE_NO"))) Then
                                If Not NodeNo_Hash.Contains(MMDataDT.Rows(kk).Item("NODE_NO")) Then
                                    NodeNo_Hash.Add(MMDataDT.Rows(kk).Item("NODE_NO"), MMDataDT.Rows(kk).Item("NODE_NO"))
                                    Dim DRNodeNo As DataRow = NodeNoDT.NewRow
                                    DRNodeNo("NODE_NO") = MMDataDT.Rows(kk).Item("NODE_NO")
                                    NodeNoDT.Rows.Add(DRNodeNo)
                                End If
                            End If
                        Next

                        For xx = 0 To NodeNoDT.Rows.Count - 1
                            ' Totals restart from zero for each pair of period and node.
                            For L = 0 To totArray.Count - 1
                                totArray(L) = 0
                            Next

                            ' The period is quoted as text and the node number goes in bare, e.g.
                            ' TIMEPERIOD='P1' and NODE_NO=5. A pair that matches no rows still
                            ' produces an all-zero totals row.
                            SubMMData = MMDataDT.Select("TIMEPERIOD='" & TimePeriodDT.Rows(jj).Item("TIMEPERIOD") & "' and NODE_NO=" & NodeNoDT.Rows(xx).Item("NODE_NO"))
                            For Each MMDR In SubMMData
                                For L = 0 To ColArray.Count - 1
                                    ' VALUE columns are summed, FLAGS columns count cells equal to
                                    ' Y, and STATUS columns count non-null cells. A null adds
                                    ' nothing in every case.
                                    If ColArray(L).ToString.Substring(0, 5) = "VALUE" Then  'for value
                                        If Not IsDBNull(MMDR.Item(ColArray(L))) Then
                                            totArray(L) += MMDR.Item(ColArray(L))  'addition of value

                                        End If
                                    ElseIf ColArray(L).ToString.Substring(0, 5) = "FLAGS" Then  'for flags
                                        If Not IsDBNull(MMDR.Item(ColArray(L))) Then
                                            If MMDR.Item(ColArray(L)) = "Y" Then
                                                totArray(L) += 1
                                            End If
                                        End If
                                    ElseIf ColArray(L).ToString.Substring(0, 6) = "STATUS" Then        'for status
                                        If Not IsDBNull(MMDR.Item(ColArray(L))) Then
                                            totArray(L) += 1
                                        End If
                                    End If
                                Next
                            Next

                            Dim ColStr As String = ""   'total string for qualifying column
                            ' Totals are joined in ColArray order, so they line up with
                            ' QualifyingColumn; totals of 12.5, 3 and 0 give 12.5,3,0.
                            For j = 0 To totArray.Count - 1
                                If ColStr = "" Then
                                    ColStr = totArray(j)
                                Else
                                    ColStr = ColStr & "," & totArray(j)
                                End If
                            Next

                            ' The item key is *META* followed by the node number, e.g. *META*5.
                            objTables.SERVICE_INS_MMDATA(TransForItem, TableList.Rows(i)(0), "*META*" & NodeNoDT.Rows(xx).Item("NODE_NO"), TimePeriodDT.Rows(jj).Item("TIMEPERIOD"), NodeNoDT.Rows(xx).Item("NODE_NO"), QualifyingColumn, ColStr)  ' assigning colStr to totVal
                        Next
                    Next
                End If
                ' This call also runs when ColumnList is Nothing, in which case no insert calls
                ' come before it.
                objTables.SERVICE_UPD_MMTABLEDEF(TransForItem, TableList.Rows(i)(0))

                ' The execute call runs once per table with the list built for that table;
                ' TransForItem is recreated at the start of the next pass.
                retCode = objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
            Next
        End If
    End Sub

End Module
