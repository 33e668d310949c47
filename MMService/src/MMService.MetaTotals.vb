' Rebuilds summary rows for each table returned by the service's table list. For each table, the
' column definitions decide which data columns are aggregated and which elements become x-axis
' dimensions, and one query reads that table's non-summary data rows. Three distinct lists
' (periods, nodes and x-axis entries) supply the indexes into a four-dimensional array, which is
' filled row by row and then written back. The delete, the inserts and a table-definition update
' are queued in one transaction list and executed together. The date helpers turn a date into
' year, quarter, month and week labels, and the same labels are used to build x-axis keys and to
' match rows against them.
Imports MM_CommonFunctions
Imports System.Security.AccessControl
Imports MM_Error_Log
Imports MM_Lock
Imports MM_LicenseKey
Imports MM_CommonApp
Imports MM_DateFunctions
Imports MM_CommonAppGlobal
Imports BrateZo
Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Rebuilds the META summary rows for every service table. Data rows are grouped by time
    ''' period, node and x-axis entry, each data column is aggregated, the old summary is deleted
    ''' and the new rows are written in one transaction per table.
    ''' </summary>
    Public Sub RecalculationMetaTotals()

        ' Rebuilt for every output row from ColArray, so its column order matches the value list
        ' in CreateStr.
        Dim strColHeader As String = ""
        Dim Flag As Integer
        Dim agg_ElementsStr As String
        ' Slots 1 to 99 hold the distinct x-axis element names for the current table, and slot 0
        ' is never used. The variable i counts the slots in use, so more than 99 distinct elements
        ' would overflow the array.
        Dim DataArray(99) As Object

        Dim strSCTH As String

        Dim iCount As Integer
        Dim ColArray As ArrayList
        Dim bArray As ArrayList

        ' Used as an integer counter of filled DataArray slots and reset to 0 for each table.
        Dim i As Object = 0

        Dim k As Integer

        ' Indexed as (time period, node, x-axis entry, summarised column), with each index being a
        ' row position in TimePeriodDT, NodesDT, XAxisDT and ColArray.
        Dim OutputValuesArray As Object(,,,)

        Dim iColCount As Short
        Dim CreateStr As String

        '----NODE------

        Dim strNodeNoTmp As String

        '-----TIMEPERIOD------

        Dim strTimePeriodTmp As String
        Dim NodeRow As DataRow
        '-------x-axis-------

        Dim TimePeriodRow As DataRow
        Dim XAxisRow As DataRow
        '-------values----------

        Dim TimePeriodHashTable As Hashtable
        Dim NodesHashTable As Hashtable
        Dim XAxisHashTable As Hashtable

        Dim iNodeIndex As Short
        Dim iTimeIndex As Short
        Dim iXAxisIndex As Short
        Dim strElement As String
        Dim strtp As String
        Dim strValue As String
        Dim strName As String
        Dim strType1 As String
        Dim strXKey As String
        Dim strCheckKey As String
        Dim strType As String
        Dim strKey As String

        Dim K1 As Integer

        Try

            ' objTables, TableList, ColumnList, TransForItem and the working DataTables are class
            ' members rather than locals, so their contents persist after this call.
            objTables = New PseudoTables(Service_DBProvider, Service_DBConnection)
            TableList = objTables.SERVICE_TABLE_LIST()
            If Not TableList Is Nothing Then
                If TableList.Rows.Count > 0 Then
                    ' Each table gets its own TransForItem list. A failed transaction is logged
                    ' and the loop moves on, but an exception ends the run for all remaining
                    ' tables.
                    For k = 0 To TableList.Rows.Count - 1
                        TransForItem = New ArrayList
                        ColArray = New ArrayList
                        bArray = New ArrayList

                        ' Clears the element slots left by the previous table, so the duplicate
                        ' check below sees only this table's elements.
                        i = 0
                        iColCount = 1
                        Do While (iColCount <= 99)
                            DataArray(iColCount) = ""
                            iColCount = iColCount + 1

                        Loop

                        ' In each definition row, Item(0) is used as the data column to aggregate
                        ' and Item(1) as the element that becomes an x-axis dimension.
                        ColumnList = objTables.SERVICE_COLUMN_MMCOLUMNDEF(TableList.Rows(k).Item(0))
                        agg_ElementsStr = ""
                        strSCTH = ""

                        If Not ColumnList Is Nothing Then
                            If ColumnList.Rows.Count > 0 Then
                                For K1 = 0 To ColumnList.Rows.Count - 1
                                    ' Columns whose name contains ID are not summarised and get no
                                    ' slot in ColArray or bArray.
                                    If ColumnList.Rows(K1).Item(0).ToString.ToUpper.IndexOf("ID") = "-1" Then
                                        ' Builds the select list. Each aggregated column is added
                                        ' here, and each element name is added only once by the
                                        ' check below.
                                        If agg_ElementsStr = "" Then
                                            agg_ElementsStr = ColumnList.Rows(K1).Item(0)
                                        Else
                                            agg_ElementsStr = agg_ElementsStr & "," & ColumnList.Rows(K1).Item(0)
                                        End If
                                        ' Linear scan of the slots filled so far, so an element
                                        ' shared by several columns becomes a single x-axis
                                        ' dimension.
                                        Dim blnFlag As Boolean = False
                                        For iColCount = 1 To i
                                            If DataArray(iColCount) = ColumnList.Rows(K1).Item(1) Then
                                                blnFlag = True
                                            End If
                                        Next
                                        If blnFlag = False Then
                                            ' NODE_NO is kept out of the select list because the
                                            ' query already selects T.NODE_NO. It is still stored
                                            ' in DataArray, so the node number also acts as an
                                            ' x-axis element read from that column.
                                            If ColumnList.Rows(K1).Item(1) <> "NODE_NO" Then
                                                If agg_ElementsStr = "" Then
                                                    agg_ElementsStr = ColumnList.Rows(K1).Item(1)
                                                Else
                                                    agg_ElementsStr = agg_ElementsStr & "," & ColumnList.Rows(K1).Item(1)
                                                End If
                                            End If
                                            i = i + 1
                                            DataArray(i) = ColumnList.Rows(K1).Item(1)
                                        End If
                                        ' The position in ColArray becomes the fourth array index,
                                        ' and later the column order of the inserted summary row.
                                        ColArray.Add(ColumnList.Rows(K1).Item(0))
                                        bArray.Add(0)
                                    End If

                                Next
                            End If

                            ' With no aggregated columns there is no query, delete or insert. The
                            ' definition update and the transaction still run for the table.
                            If agg_ElementsStr <> "" Then
                                ' Excluding IDs containing META keeps earlier summary rows out of
                                ' the new totals. The ordering makes the distinct period list
                                ' ascending, while nodes are listed in the order they are first
                                ' seen.
                                MMDataDT = objTables.SERVICE_DATA_MMDATA("SELECT D.TABLENO,D.TIMEPERIOD,D.ID,T.NODE_NO," & agg_ElementsStr & " FROM MMDATA D,MMTABLEDEF T WHERE D.TABLENO=T.TABLENO AND D.TABLENO=" & CInt(TableList.Rows(k).Item(0)) & " AND ID NOT LIKE '%META%' ORDER BY D.TIMEPERIOD,T.NODE_NO")

                                TimePeriodHashTable = New Hashtable
                                TimePeriodDT = New DataTable
                                TimePeriodDT.Columns.Add("TIMEPERIOD")

                                'By using hashtable unique rec we are adding to datatable
                                For S As Int32 = 0 To MMDataDT.Rows.Count - 1
                                    ' The Hashtable serves as a set for the membership test. The
                                    ' DataTable fixes each period's position, which becomes its
                                    ' array index.
                                    If TimePeriodHashTable.Contains(MMDataDT.Rows(S).Item("TIMEPERIOD")) = False Then
                                        TimePeriodHashTable.Add(MMDataDT.Rows(S).Item("TIMEPERIOD"), MMDataDT.Rows(S).Item("TIMEPERIOD"))
                                        TimePeriodRow = TimePeriodDT.NewRow()
                                        TimePeriodRow("TIMEPERIOD") = MMDataDT.Rows(S).Item("TIMEPERIOD")
                                        TimePeriodDT.Rows.Add(TimePeriodRow)
                                    End If
                                Next
                                TimePeriodDT.AcceptChanges()

                                NodesHashTable = New Hashtable
                                NodesDT = New DataTable
                                NodesDT.Columns.Add("NODE_NO")

                                'By using hashtable unique rec we are adding to datatable
                                For t As Int32 = 0 To MMDataDT.Rows.Count - 1
                                    If NodesHashTable.Contains(MMDataDT.Rows(t).Item("NODE_NO")) = False Then
                                        NodesHashTable.Add(MMDataDT.Rows(t).Item("NODE_NO"), MMDataDT.Rows(t).Item("NODE_NO"))
                                        NodeRow = NodesDT.NewRow()
                                        NodeRow("NODE_NO") = MMDataDT.Rows(t).Item("NODE_NO")
                                        NodesDT.Rows.Add(NodeRow)
                                    End If
                                Next
                                NodesDT.AcceptChanges()

                                XAxisHashTable = New Hashtable
                                XAxisDT = New DataTable
                                ' PART is the element's position in the row, KEY the grouping
                                ' value, NAME the element column and TYPE the date granularity
                                ' (empty for non-date elements).
                                XAxisDT.Columns.Add("PART")
                                XAxisDT.Columns.Add("KEY")
                                XAxisDT.Columns.Add("CHECKKEY")
                                XAxisDT.Columns.Add("NAME")
                                XAxisDT.Columns.Add("TYPE")

                                strElement = ""
                                iXAxisIndex = 0
                                strtp = ""
                                strXKey = ""
                                strCheckKey = ""
                                strName = ""
                                strType1 = ""
                                'By using hashtable unique rec we are adding to datatable
                                For S1 As Int32 = 0 To MMDataDT.Rows.Count - 1
                                    ' Restarting the part counter for each data row makes PART
                                    ' depend only on element order. For example, elements [date,
                                    ' other] give parts 1 to 4 for the date and part 5 for the
                                    ' other element.
                                    iXAxisIndex = 0
                                    For iColCount = 1 To i
                                        ' An element whose name starts with DATE expands into four
                                        ' entries: year, quarter, month and week.
                                        If Left(CStr(DataArray(iColCount)), 4) = "DATE" Then
                                            iTimeIndex = 1
                                            Do
                                                iXAxisIndex = iXAxisIndex + 1
                                                strtp = CStr(iXAxisIndex)
                                                strXKey = ""
                                                strCheckKey = ""
                                                strName = CStr(DataArray(iColCount))
                                                strType1 = ""
                                                ' A null date leaves the key and type empty. Such
                                                ' entries are still listed but are never matched or
                                                ' written, because write-back skips empty keys.
                                                If IsDBNull(MMDataDT.Rows(S1).Item(DataArray(iColCount))) = False Then
                                                    If iTimeIndex = 1 Then
                                                        strType1 = "Y"
                                                        strXKey = DateToYear(MMDataDT.Rows(S1).Item(DataArray(iColCount)))
                                                    ElseIf iTimeIndex = 2 Then
                                                        strType1 = "Q"
                                                        strXKey = DateToQuarter(MMDataDT.Rows(S1).Item(DataArray(iColCount)))
                                                    ElseIf iTimeIndex = 3 Then
                                                        strType1 = "M"
                                                        strXKey = DateToMonth(MMDataDT.Rows(S1).Item(DataArray(iColCount)))
                                                    ElseIf iTimeIndex = 4 Then
                                                        strType1 = "W"
                                                        strXKey = DateToWeek(MMDataDT.Rows(S1).Item(DataArray(iColCount)))
                                                    End If
                                                End If
                                                ' Combines part, key, name and type, e.g.
                                                ' "2*<year>-Q<n>*<name>*Q", so the same key under
                                                ' different granularities or elements stays
                                                ' distinct.
                                                strCheckKey = strtp & "*" & strXKey & "*" & strName & "*" & strType1
                                                If XAxisHashTable.Contains(strCheckKey) = False Then
                                                    XAxisHashTable.Add(strCheckKey, strCheckKey)
                                                    XAxisRow = XAxisDT.NewRow()
                                                    XAxisRow("PART") = strtp
                                                    XAxisRow("KEY") = strXKey
                                                    XAxisRow("CHECKKEY") = strCheckKey
                                                    XAxisRow("NAME") = strName
                                                    XAxisRow("TYPE") = strType1
                                                    XAxisDT.Rows.Add(XAxisRow)
                                                End If
                                                iTimeIndex = iTimeIndex + 1
                                            Loop While iTimeIndex <= 4
                                        Else
                                            iXAxisIndex = iXAxisIndex + 1
                                            strtp = CStr(iXAxisIndex)
                                            strXKey = ""
                                            strCheckKey = ""
                                            strName = CStr(DataArray(iColCount))
                                            strType1 = ""
                                            ' The non-date value is used as its own key, compared
                                            ' as text; a null value gives an empty key.
                                            strXKey = MMDataDT.Rows(S1).Item(DataArray(iColCount)).ToString
                                            strCheckKey = strtp & "*" & strXKey & "*" & strName & "*" & strType1
                                            If XAxisHashTable.Contains(strCheckKey) = False Then
                                                XAxisHashTable.Add(strCheckKey, strCheckKey)
                                                XAxisRow = XAxisDT.NewRow()
                                                XAxisRow("PART") = strtp
                                                XAxisRow("KEY") = strXKey
                                                XAxisRow("CHECKKEY") = strCheckKey
                                                XAxisRow("NAME") = strName
                                                XAxisRow("TYPE") = strType1
                                                XAxisDT.Rows.Add(XAxisRow)
                                            End If
                                        End If
                                    Next
                                Next
                                XAxisDT.AcceptChanges()

                                ' VB array bounds are upper bounds, so each dimension has one
                                ' unused extra slot. Cells start as Nothing, which late-bound
                                ' addition treats as zero.
                                OutputValuesArray = New Object(TimePeriodDT.Rows.Count, NodesDT.Rows.Count, XAxisDT.Rows.Count, ColArray.Count) {}

                                strNodeNoTmp = ""
                                strTimePeriodTmp = ""
                                strName = ""
                                strKey = ""
                                strValue = ""
                                strType = ""
                                'Gets NODeNo,TimePeriod under current loop ,get column type,key,colname from datatable and adds up data for each element in for qty and value and updates array
                                For S2 As Int32 = 0 To MMDataDT.Rows.Count - 1
                                    strNodeNoTmp = CStr(MMDataDT.Rows(S2).Item("NODE_NO"))
                                    strTimePeriodTmp = CStr(MMDataDT.Rows(S2).Item("TIMEPERIOD"))
                                    ' (iTimeIndex, iNodeIndex) lines up with the array's (period,
                                    ' node) dimensions. The write-back loops use the same pairing.
                                    For iNodeIndex = 0 To NodesDT.Rows.Count - 1
                                        ' Finds the row's node position. The match is a text
                                        ' comparison against the distinct list built above.
                                        If strNodeNoTmp = NodesDT.Rows(iNodeIndex).Item("NODE_NO") Then
                                            For iTimeIndex = 0 To TimePeriodDT.Rows.Count - 1
                                                If strTimePeriodTmp = TimePeriodDT.Rows(iTimeIndex).Item("TIMEPERIOD") Then
                                                    ' Each x-axis entry checks whether this row's
                                                    ' element value, converted with the entry's type,
                                                    ' equals the entry's key. A row therefore adds to
                                                    ' one entry per type of each element, which for a
                                                    ' date element means four entries.
                                                    For iXAxisIndex = 0 To XAxisDT.Rows.Count - 1
                                                        strName = CStr(XAxisDT.Rows(iXAxisIndex).Item("NAME"))
                                                        strType = CStr(XAxisDT.Rows(iXAxisIndex).Item("TYPE"))
                                                        strKey = CStr(XAxisDT.Rows(iXAxisIndex).Item("KEY"))
                                                        ' A null element value matches no entry, so the row
                                                        ' contributes nothing under that element.
                                                        If IsDBNull(MMDataDT.Rows(S2).Item(strName)) = False Then
                                                            strValue = MMDataDT.Rows(S2).Item(strName)
                                                            If strType = "Y" Then
                                                                strValue = DateToYear(CDate(MMDataDT.Rows(S2).Item(strName)))
                                                            ElseIf strType = "Q" Then
                                                                strValue = DateToQuarter(CDate(MMDataDT.Rows(S2).Item(strName)))
                                                            ElseIf strType = "M" Then
                                                                strValue = DateToMonth(CDate(MMDataDT.Rows(S2).Item(strName)))
                                                            ElseIf strType = "W" Then
                                                                strValue = DateToWeek(CDate(MMDataDT.Rows(S2).Item(strName)))
                                                            End If
                                                            If strValue = strKey Then
                                                                For iCount = 0 To ColArray.Count - 1
                                                                    ' The column name decides the aggregation. Names
                                                                    ' containing VALUE are summed, names containing
                                                                    ' FLAGS count "Y" values, a name containing both
                                                                    ' gets both, and any other column counts its
                                                                    ' non-empty values.
                                                                    If Not (ColArray(iCount).ToString.IndexOf("VALUE") = "-1") Or Not (ColArray(iCount).ToString.IndexOf("FLAGS") = -1) Then
                                                                        If ColArray(iCount).ToString.IndexOf("VALUE") <> "-1" Then
                                                                            If IsDBNull(MMDataDT.Rows(S2).Item(ColArray(iCount))) = False Then
                                                                                ' Adds the row's value to the cell, skipping nulls.
                                                                                ' For example, rows with 10, 5 and null in the same
                                                                                ' cell give 15.
                                                                                OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) = OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) + MMDataDT.Rows(S2).Item(ColArray(iCount))
                                                                            End If
                                                                        End If
                                                                        If ColArray(iCount).ToString.IndexOf("FLAGS") <> "-1" Then
                                                                            If IsDBNull(MMDataDT.Rows(S2).Item(ColArray(iCount))) = False Then
                                                                                If MMDataDT.Rows(S2).Item(ColArray(iCount)) = "Y" Then
                                                                                    OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) = OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) + 1
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    Else
                                                                        If IsDBNull(MMDataDT.Rows(S2).Item(ColArray(iCount))) = False Then
                                                                            ' Counts non-empty text values. For example, "a", ""
                                                                            ' and null give a count of 1.
                                                                            If MMDataDT.Rows(S2).Item(ColArray(iCount)) <> "" Then
                                                                                OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) = OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    Next iXAxisIndex
                                                    ' Setting the loop variable to its last index makes
                                                    ' Next end the loop, so the scan stops after the
                                                    ' single matching period.
                                                    iTimeIndex = TimePeriodDT.Rows.Count - 1
                                                End If
                                            Next iTimeIndex
                                            ' Ends the node scan early in the same way once the
                                            ' matching node has been handled.
                                            iNodeIndex = NodesDT.Rows.Count - 1
                                        End If
                                    Next iNodeIndex
                                Next S2

                                ' The delete of the table's existing summary rows is queued in
                                ' TransForItem before the new summary inserts, so it is committed or
                                ' rolled back with them.
                                objTables.SERVICE_DEL_MMDATA(TableList.Rows(k).Item(0), TransForItem)

                                'Writes back data from Array to Table
                                For iNodeIndex = 0 To NodesDT.Rows.Count - 1
                                    ' Write-back visits every node, period and entry combination.
                                    ' A row is inserted for each non-empty key even if no data row
                                    ' contributed to it.
                                    strNodeNoTmp = CStr(NodesDT.Rows(iNodeIndex).Item("NODE_NO"))
                                    For iTimeIndex = 0 To TimePeriodDT.Rows.Count - 1
                                        strTimePeriodTmp = CStr(TimePeriodDT.Rows(iTimeIndex).Item("TIMEPERIOD"))
                                        For iXAxisIndex = 0 To XAxisDT.Rows.Count - 1
                                            strName = CStr(XAxisDT.Rows(iXAxisIndex).Item("NAME"))
                                            strType = CStr(XAxisDT.Rows(iXAxisIndex).Item("TYPE"))
                                            strKey = CStr(XAxisDT.Rows(iXAxisIndex).Item("KEY"))
                                            strColHeader = ""
                                            CreateStr = ""
                                            ' Header and values are built in the same ColArray
                                            ' order, so each value lines up with its column.
                                            For iCount = 0 To ColArray.Count - 1
                                                If strColHeader = "" Then
                                                    strColHeader = ColArray(iCount)
                                                Else
                                                    strColHeader = strColHeader & "," & ColArray(iCount)
                                                End If
                                                If CreateStr = "" Then
                                                    ' Every value is quoted as text. An untouched
                                                    ' Nothing cell concatenates to an empty string and
                                                    ' is written as ''.
                                                    CreateStr = "'" & OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) & "'"
                                                Else
                                                    CreateStr = CreateStr & "," & "'" & OutputValuesArray(iTimeIndex, iNodeIndex, iXAxisIndex, iCount) & "'"
                                                End If
                                            Next
                                            ' Skips entries with an empty key, which come from
                                            ' null element values.
                                            If strKey.Length > 0 Then
                                                ' The ID has the form "*META*" & node & "*" & name &
                                                ' type & "=" & key. For example, node 7 with a
                                                ' non-date element REGION and key North gives
                                                ' "*META*7*REGION=North", and the quarter entry of a
                                                ' date element gives "*META*7*<name>Q=<year>-Q<n>".
                                                ' Because the ID contains META, the next run's query
                                                ' ignores these rows.
                                                objTables.SERVICE_INS_MMDATA_RECAL_META(TransForItem, TableList.Rows(k).Item(0), "*META*" & strNodeNoTmp & "*" & strName & strType & "=" & strKey, strTimePeriodTmp, CInt(strNodeNoTmp), strColHeader, CreateStr)
                                            End If
                                        Next
                                    Next
                                Next
                            End If
                            ' Queued after the inserts, so the definition update commits or rolls
                            ' back with them.
                            objTables.SERVICE_UPD_MMTABLEDEF_RECALC_META(TransForItem, TableList.Rows(k).Item(0))
                        End If
                        ' Executes every queued operation for this table. Only a return of -1 is
                        ' reported as a failure.
                        Flag = objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                        If Flag = -1 Then
                            EventLog.WriteEntry("Error while performing DB operation for RecalculationMetaTotals in Lanmetec Service")
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            ' An exception abandons the current table's queued operations and all remaining
            ' tables, and only the message text is logged.
            EventLog.WriteEntry("Exception raise for RecalculationMetaTotals : " & "Exception details " & ex.Message & " in Lanmetec service")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns the four-digit year as text, which is the KEY for type Y entries.
    ''' </summary>
    Private Function DateToYear(ByVal Passdate As Date) As String
        DateToYear = CStr(DatePart("yyyy", Passdate))
    End Function

    ''' <summary>
    ''' DatePart "q" returns 1 to 4, so keeping the last character gives a single digit, e.g. a
    ''' fourth-quarter date gives "&lt;year&gt;-Q4".
    ''' </summary>
    Private Function DateToQuarter(ByVal Passdate As Date) As String
        Dim QuarterStr As String = ""
        QuarterStr = CStr(DatePart("yyyy", Passdate))
        QuarterStr = QuarterStr + "-"
        QuarterStr = QuarterStr + "Q" + Right(CStr(DatePart("q", Passdate)), 1)
        DateToQuarter = QuarterStr
    End Function

    ''' <summary>
    ''' Pads the month to two digits. For example, month 3 gives "00003", keeping the right two
    ''' characters gives "03", and the result is "&lt;year&gt;-M03", so months order correctly as
    ''' text.
    ''' </summary>
    Private Function DateToMonth(ByVal Passdate As Date) As String
        Dim MonthStr As String = ""
        MonthStr = CStr(DatePart("yyyy", Passdate))
        MonthStr = MonthStr + "-"
        MonthStr = MonthStr + "M" + Right("0000" + CStr(DatePart("m", Passdate)), 2)
        DateToMonth = MonthStr
    End Function

    ''' <summary>
    ''' Uses DatePart "ww" with its default week settings, giving a week from 1 to 53, padded to two
    ''' digits like the month, e.g. "&lt;year&gt;-W07".
    ''' </summary>
    Private Function DateToWeek(ByVal Passdate As Date) As String
        Dim WeekStr As String = ""
        WeekStr = CStr(DatePart("yyyy", Passdate))
        WeekStr = WeekStr + "-"
        WeekStr = WeekStr + "W" + Right("0000" + CStr(DatePart("ww", Passdate)), 2)
        DateToWeek = WeekStr
    End Function

End Class
