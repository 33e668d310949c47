Option Strict Off
Imports PrivaNor
Imports System.Data
Imports System.Globalization
''' <summary>
''' Wraps one database helper chosen by provider name and exposes data-grid queries and updates
''' against the MMDATA, MMCOLUMNDEF, MMTABLEDEF and node tables. Each method builds a
''' PrivaNor.DataRequest, either a stored-procedure name with typed parameters or a literal SQL
''' string, and hands it to the helper.
''' </summary>
Public Class Data_Grid_Data_Entry
    ''' <summary>
    ''' Typed as Object and used with Option Strict Off, so ConnectionString, ExecuteDataTable,
    ''' ExecuteNonQuery and the ExecuteAndRead calls are bound at run time against whichever helper
    ''' the constructor created.
    ''' </summary>
    Private _Helper As Object
    ''' <summary>
    ''' Holds the provider name exactly as given ("Oracle" or "SqlServer"); every DataRequest in
    ''' this class is built with it, so requests match the helper chosen in the constructor.
    ''' </summary>
    Private _Provider As String
    ''' <summary>
    ''' The connection string is assigned to the helper right after it is created; nothing else in
    ''' this class touches it.
    ''' </summary>
    Public Sub New(ByVal Provider As String, ByVal connection As String)
        MyBase.New()
        ' The match is exact and case-sensitive. Any other value, such as "oracle", leaves _Helper
        ' as Nothing and _Provider unset, so the first query method called afterwards fails on the
        ' late-bound call.
        Select Case Provider
            Case "Oracle"
                _Provider = Provider
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = Provider
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Releases only the reference to the helper; disposedValue guards against running the release
    ''' twice.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me._Helper = Nothing
            End If
        End If
        ' Set whether or not disposing was True, so a later call with disposing True will not
        ' clear _Helper again.
        Me.disposedValue = True
    End Sub

#End Region

    ''' <summary>
    ''' Returns whatever rows the SEL_CHILDNODES procedure yields for the table number, unchanged.
    ''' </summary>
    Public Function SelectChildNode(ByVal Table_No As Integer) As System.Data.DataTable
        Dim req As New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_CHILDNODES"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Return _Helper.ExecuteDataTable(req)
    End Function
    ''' <summary>
    ''' Passes both the table number and the column name to SEL_DOWNLINK_COLUMN and returns its rows
    ''' as they come back.
    ''' </summary>
    Public Function SubGridColumn(ByVal Table_No As Integer, ByVal Col_Name As String) As System.Data.DataTable
        Dim req2 As New PrivaNor.DataRequest(_Provider)
        req2.RequestCommand = "SEL_DOWNLINK_COLUMN"
        req2.RequestCommandType = CommandType.StoredProcedure
        req2.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        req2.AddParameter("COLUMN_NAME", Col_Name, DataRequest.datatype.VarChar)
        Return _Helper.ExecuteDataTable(req2)
    End Function
    ''' <summary>
    ''' strChildNode and strColumnList are pasted into the SQL text as given. The node list must
    ''' already be a comma-separated list of values valid inside IN( ), and the column list a valid
    ''' select list.
    ''' </summary>
    Public Function MMDATASUBGRID(ByVal Table_No As Integer, ByVal strChildNode As String, ByVal strColumnList As String, ByVal TimePeriod As String) As System.Data.DataTable
        Dim req3 As New PrivaNor.DataRequest(_Provider)
        ' The extra columns come back under the aliases TAB_ID and TAB_TPERIOD, which differ from
        ' the TAB_TIMEPERIOD alias used by SelMMData. Code reading these tables must use the alias
        ' of the method that produced them.
        Dim strSelMMData As String = "SELECT " & strColumnList & ",ID AS 'TAB_ID',TIMEPERIOD AS 'TAB_TPERIOD',NODE_NO FROM MMDATA WHERE TABLENO=" & Table_No & _
                "  AND NODE_NO in(" & strChildNode & ")"
        ' An empty TimePeriod returns rows for every period. Single quotes are doubled so a value
        ' like Q'1 stays inside the literal.
        If TimePeriod <> "" Then
            strSelMMData += " AND TIMEPERIOD='" & TimePeriod.Replace("'", "''") & "'"
        End If

        ' Sorting by NODE_NO keeps all rows of one child node together in the sub-grid.
        strSelMMData += " ORDER BY NODE_NO"
        req3.RequestCommand = strSelMMData
        req3.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(req3)
    End Function

    Public Function TIMEPERIOD_MMTABLEDEF(ByVal Table_No As Integer) As String
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_TIMEPERIOD_MMTABLEDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Dim dttimeperiod As DataTable = _Helper.ExecuteDataTable(req)
        ' Reads the first column of the first row as text. An empty result makes Rows(0) throw, so
        ' the procedure must return at least one row for this table.
        Return dttimeperiod.Rows(0).Item(0).ToString()
    End Function

    ''' <summary>
    ''' Only runs UPD_RECALC_NEEDED for the table; no result is read back.
    ''' </summary>
    Public Sub UPDATE_RECALC(ByVal Table_No As Integer)
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "UPD_RECALC_NEEDED"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        _Helper.ExecuteNonQuery(req)
    End Sub

    ''' <summary>
    ''' FilterList is appended verbatim straight after the other conditions, so it must begin with
    ''' its own connector, for example " AND STATUS='X'".
    ''' </summary>
    Public Function SelMMData(ByVal Table_No As Integer, ByVal ColumnList As String, ByVal TimePeriod As String, ByVal NodeNo As Integer, _
                              ByVal IncludeComplete As Integer, ByVal FilterList As String) As DataTable
        ' Rows whose ID contains the text *META* are always excluded here, so metadata rows never
        ' reach the grid through this overload.
        Dim strQry As String = "SELECT " & ColumnList & ",ID AS TAB_ID,TIMEPERIOD  AS TAB_TIMEPERIOD,NODE_NO FROM MMDATA WHERE TABLENO=" & _
                                   Table_No & " AND NOT ID like '%*META*%'"
        If TimePeriod <> "" Then
            strQry += " AND TIMEPERIOD='" & TimePeriod.Replace("'", "''") & "'"
        End If
        ' A NodeNo of 0 or below adds no node condition and returns rows for all nodes of the
        ' table.
        If NodeNo > 0 Then
            strQry += " AND NODE_NO=" & NodeNo
        End If
        If FilterList <> "" Then
            strQry += FilterList
        End If
        ' Any IncludeComplete other than 0 keeps finished rows. With 0, only rows whose
        ' DONE_MARKER is NULL or 'N' are returned.
        If IncludeComplete = 0 Then
            strQry += " AND (DONE_MARKER IS NULL OR DONE_MARKER='N' )"
        End If
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = strQry
        req.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(req)
    End Function
    ''' <summary>
    ''' Same query as the overload above, except that a comma list of node numbers can restrict
    ''' NODE_NO. Without that list the node is not narrowed at all.
    ''' </summary>
    Public Function SelMMData(ByVal Table_No As Integer, ByVal ColumnList As String, ByVal TimePeriod As String, ByVal NodeNo As Integer, _
                             ByVal IncludeComplete As Integer, ByVal FilterList As String, ByVal strNodeNoList As String) As DataTable
        Dim strQry As String
        Dim index As Integer
        ' Example: "3,5," has its last comma at index 3 and length 4, so 3+1=4 and the text
        ' becomes "3,5" before it goes into IN( ). A list with no trailing comma is left as it is.
        If Not (strNodeNoList = "") And strNodeNoList.Length > 0 Then
            index = strNodeNoList.LastIndexOf(",")
            If (index + 1 = strNodeNoList.Length) Then
                strNodeNoList = strNodeNoList.Substring(0, strNodeNoList.LastIndexOf(","))
            End If
            ' When the list is empty the else branch builds the query without any IN clause, which
            ' avoids sending an empty IN ( ).
            strQry = "SELECT " & ColumnList & ",ID AS TAB_ID,TIMEPERIOD  AS TAB_TIMEPERIOD,NODE_NO FROM MMDATA WHERE TABLENO=" & _
                                      Table_No & " AND NOT ID like '%*META*%' And NODE_No in (" & strNodeNoList & " )"
        Else
            strQry = "SELECT " & ColumnList & ",ID AS TAB_ID,TIMEPERIOD  AS TAB_TIMEPERIOD,NODE_NO FROM MMDATA WHERE TABLENO=" & _
                                  Table_No & " AND NOT ID like '%*META*%'"
        End If

        ' The remaining conditions are added in the same order and with the same rules as in the
        ' first SelMMData overload, so FilterList again needs its own leading AND.
        If TimePeriod <> "" Then
            strQry += " AND TIMEPERIOD='" & TimePeriod.Replace("'", "''") & "'"
        End If
        If NodeNo > 0 Then
        End If
        If FilterList <> "" Then
            strQry += FilterList
        End If
        If IncludeComplete = 0 Then
            strQry += " AND (DONE_MARKER IS NULL OR DONE_MARKER='N' )"
        End If
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = strQry
        req.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(req)
    End Function
    ''' <summary>
    ''' Executes the caller's SQL text exactly as passed, with no parameters and no changes, so the
    ''' caller must build a complete statement with quoting already done.
    ''' </summary>
    Public Sub UPDATE_MMDATA(ByVal strQry As String)
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = strQry
        req.RequestCommandType = CommandType.Text
        _Helper.ExecuteNonQuery(req)
    End Sub

    ''' <summary>
    ''' The new ID is the value of the ID column in the first row plus one. For example, a returned
    ''' 41 gives 42, and a NULL gives 1 for a table with no rows yet.
    ''' </summary>
    Public Function GenerateID(ByVal Table_No As Integer) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "NEWID_MMDATA"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Result = _Helper.ExecuteDataTable(req)

        ' If the helper returns Nothing, ReturnVal keeps its default and 0 is returned. An empty
        ' table, unlike Nothing, makes Rows(0) throw.
        If Result IsNot Nothing Then
            If Not IsDBNull(Result.Rows(0).Item("ID")) Then
                ReturnVal = CInt(Result.Rows(0).Item("ID")) + 1
            Else
                ReturnVal = 1
            End If
        End If
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Returns 1 when the column has no calculation text (no row, NULL, or an empty string) and 0
    ''' when it has some text. If the helper returns Nothing, the result is the default 0.
    ''' </summary>
    Public Function COLUMN_CALC_MMCOLUMNDEF(ByVal Table_No As Integer, ByVal ColumnName As String) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_COLUMN_CALC_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        req.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.VarChar)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            If Result.Rows.Count > 0 Then
                If Not IsDBNull(Result.Rows(0).Item("COLUMN_CALC")) Then
                    ' IIf evaluates both branches and returns Object; Option Strict Off converts
                    ' that to Integer. A value such as "A+B" gives 0.
                    ReturnVal = IIf(Result.Rows(0).Item("COLUMN_CALC").ToString = "", 1, 0)
                Else
                    ReturnVal = 1
                End If
            Else
                ReturnVal = 1
            End If

        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Returns the COUNT column from the first row. Option Strict Off converts the late-bound value
    ''' to Integer, and a Nothing result returns 0.
    ''' </summary>
    Public Function TOPNODE_MMNODESTRUCTURE(ByVal Table_No As Integer) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_TOPNODE_MMNODESTRUCTURE"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Result = _Helper.ExecuteDataTable(req)
        If Result IsNot Nothing Then
            If Result IsNot Nothing Then
                Return Result.Rows(0).Item("COUNT")
            End If
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Returns the COUNT from SEL_EXIST_METANAME_MMCOLUMNDEF for the table and column, converted to
    ''' Integer at run time. There is no row-count check, so the procedure must return a row.
    ''' </summary>
    Public Function EXIST_METANAME_MMCOLUMNDEF(ByVal Table_No As Integer, ByVal ColumnName As String) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_EXIST_METANAME_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        req.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.VarChar)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            Return Result.Rows(0).Item("COUNT")
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Same pattern with SEL_METANAME_TABLE: the first row's COUNT, or 0 when the helper returns
    ''' Nothing.
    ''' </summary>
    Public Function META_INTABLE(ByVal Table_No As Integer) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_METANAME_TABLE"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            Return Result.Rows(0).Item("COUNT")
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Runs UPD_RECALC_MMTABLEDEF. ReturnVal is never assigned, so this always returns 0 whatever
    ''' the procedure did.
    ''' </summary>
    Public Function SET_RECALC_MMTABLEDEF(ByVal Table_No As Integer) As Integer
        Dim req As PrivaNor.DataRequest
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "UPD_RECALC_MMTABLEDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        _Helper.ExecuteNonQuery(req)
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Follows the same rule as COLUMN_CALC_MMCOLUMNDEF: 1 for no row, NULL, or empty text in
    ''' LINK_COLUMN; 0 when a link column is named; 0 when the helper returns Nothing.
    ''' </summary>
    Public Function LINK_COLUMN_MMCOLUMNDEF(ByVal Table_No As Integer, ByVal ColumnName As String) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_LINK_COLUMN_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        req.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.VarChar)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            ' Rows.Count is checked before Rows(0) is read, so a column with no definition row
            ' yields 1 instead of throwing.
            If Result.Rows.Count = 0 Then
                ReturnVal = 1
            ElseIf Not IsDBNull(Result.Rows(0).Item("LINK_COLUMN")) Then
                ReturnVal = IIf(Result.Rows(0).Item("LINK_COLUMN").ToString = "", 1, 0)
            Else
                ReturnVal = 1
            End If
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Only an ACTIVE value equal to "N" yields 0. Any other value, including "Y" or "n", yields 1.
    ''' </summary>
    Public Function ACTIVE_MMTABLEDEF(ByVal Table_No As Integer) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_ACTIVE_MMTABLEDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            ' With Option Strict Off this compares an Object with a String at run time. A DBNull
            ' in ACTIVE is converted for that comparison rather than handled as a separate case.
            If Result.Rows(0).Item("ACTIVE") = "N" Then
                ReturnVal = 0
            Else
                ReturnVal = 1
            End If
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Passes ID and TimePeriod as NVarChar parameters, so their text is not pasted into SQL. The
    ''' helper's result is not used.
    ''' </summary>
    Public Function DeleteMMData(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String) As Integer
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "DEL_MMDATA"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", TableNo, DataRequest.datatype.Number)
        req.AddParameter("ID", ID, DataRequest.datatype.NVarChar)
        req.AddParameter("TIMEPERIOD", TimePeriod, DataRequest.datatype.NVarChar)
        _Helper.ExecuteNonQuery(req)
    End Function

    ''' <summary>
    ''' There is no Nothing check on Result. Zero rows give 0; otherwise EDIT_TYPE is converted to
    ''' Integer at run time.
    ''' </summary>
    Public Function EDIT_TYPE_MMTABLEDEF(ByVal Table_No As Integer) As Integer
        Dim ReturnVal As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_EDIT_TYPE_MMTABLEDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Result = _Helper.ExecuteDataTable(req)

        If Result.Rows.Count > 0 Then
            ReturnVal = Result.Rows(0).Item("EDIT_TYPE")
        Else
            ReturnVal = 0
        End If
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Returns the COLUMN_MANDATORY text of the first row, or "" when it is NULL or the helper
    ''' returns Nothing. An empty table makes Rows(0) throw.
    ''' </summary>
    Public Function MANDATORY_MMCOLUMNDEF(ByVal Table_No As Integer, ByVal ColumnName As String) As String
        Dim ReturnVal As String = ""
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_MANDATORY_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        req.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.VarChar)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            If Not IsDBNull(Result.Rows(0).Item("COLUMN_MANDATORY")) Then
                ReturnVal = Result.Rows(0).Item("COLUMN_MANDATORY")
            Else
                ReturnVal = ""
            End If
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Returns VALID_FORMAT for the column. No row, a NULL, or a Nothing result all give "".
    ''' </summary>
    Public Function FORMAT_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Dim ReturnVal As String = ""
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_FORMAT_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", TableNo, DataRequest.datatype.Number)
        req.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.VarChar)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            If Result.Rows.Count > 0 Then
                If Not IsDBNull(Result.Rows(0).Item("VALID_FORMAT")) Then
                    ReturnVal = Result.Rows(0).Item("VALID_FORMAT")
                Else
                    ReturnVal = ""
                End If
            Else
                ReturnVal = ""
            End If

        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Same shape as FORMAT_MMCOLUMNDEF but reads VALIDATION_LIST. No row, a NULL, or a Nothing
    ''' result all give "".
    ''' </summary>
    Public Function VALIDATIONLIST_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Dim ReturnVal As String = ""
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_VALIDATIONLIST_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", TableNo, DataRequest.datatype.Number)
        req.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.VarChar)
        Result = _Helper.ExecuteDataTable(req)

        If Result IsNot Nothing Then
            If Result.Rows.Count > 0 Then
                If Not IsDBNull(Result.Rows(0).Item("VALIDATION_LIST")) Then
                    ReturnVal = Result.Rows(0).Item("VALIDATION_LIST")
                Else
                    ReturnVal = ""
                End If
            Else
                ReturnVal = ""
            End If

        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Returns OWNED_BY from the first row, converted to Integer at run time. The procedure must
    ''' return a row with a numeric, non-NULL value.
    ''' </summary>
    Public Function OWNEDBY_MMNODES(ByVal Table_No As Integer) As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_OWNEDBY_MMNODES"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Result = _Helper.ExecuteDataTable(req)
        Return Result.Rows(0).Item("OWNED_BY")
    End Function
    ''' <summary>
    ''' Same as OWNEDBY_MMNODES but reads NODE_NO from SEL_NODENO_MMTABLEDEF.
    ''' </summary>
    Public Function NODENO_MMTABLEDEF(ByVal Table_No As Integer) As Integer
        Dim Result As DataTable = Nothing
        Dim req As PrivaNor.DataRequest
        req = New PrivaNor.DataRequest(_Provider)
        req.RequestCommand = "SEL_NODENO_MMTABLEDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Result = _Helper.ExecuteDataTable(req)
        Return Result.Rows(0).Item("NODE_NO")
    End Function
    ''' <summary>
    ''' Maps a column's display description to its stored COLUMN_NAME for the given table. The
    ''' helper's ExecuteAndReadString reads that column from the result.
    ''' </summary>
    Public Function COL_MMDATA(ByVal Table_No As Integer, ByVal colName As String) As String
        Dim req As New DataRequest(_Provider)
        ' Replace doubles single quotes, so a description such as O'Neil becomes O''Neil inside
        ' the literal.
        Dim strGetColNameQry As String = "SELECT COLUMN_NAME FROM MMCOLUMNDEF WHERE TABLENO=" & _
                                         Table_No & " AND COLUMN_DESC='" & Replace(colName, "'", "''") & "'"
        req.RequestCommand = strGetColNameQry
        req.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadString(req, "COLUMN_NAME")
    End Function


#Region "Lookup Grid"

    'First time when the lookup grid is populated for the first time, it will show all the subdayed values of the table associated with values of the current row and timeperiod of the main table row.
    Public Function LOOKUP_LIST(ByVal Row_TP As String, ByVal TimePeriod As String, ByVal VTPeriod As String, ByVal VTable_No As Integer, ByVal ColList As String) As DataTable
        ' TimePeriod is the period type of the current row's table and VTPeriod that of the lookup
        ' table (Y, Q, M or W). Their pair picks which TIMEPERIOD values of VTable_No match
        ' Row_TP. Any other type adds no period condition.
        Dim strDataQry As String = "SELECT " & ColList & " FROM MMDATA WHERE TABLENO=" & VTable_No
        Dim req As New DataRequest(_Provider)
        Dim ArrTP As Array

        ' Quotes are doubled once here, before any split, so every branch below uses the escaped
        ' text. The Q, M and W branches call Row_TP.Split, so they need a non-Nothing Row_TP.
        If Row_TP IsNot Nothing Then
            Row_TP = Row_TP.Replace("'", "''")
        End If

        If TimePeriod = "Y" Then
            If VTPeriod = "Y" Then
                strDataQry += " AND TIMEPERIOD='" & Row_TP & "'"
            ElseIf VTPeriod = "Q" Then
                ' For a yearly row "n", LIKE 'Q_-n' matches the quarter periods Q1-n to Q4-n.
                strDataQry += " AND TIMEPERIOD LIKE 'Q_-" & Row_TP & "'"
            ElseIf VTPeriod = "M" Then
                ' '__-n' matches any two-character prefix before "-n", so both month and week
                ' periods of that year are returned; the week branch below uses the same pattern.
                strDataQry += " AND TIMEPERIOD LIKE '__-" & Row_TP & "'"
            ElseIf VTPeriod = "W" Then
                strDataQry += " AND TIMEPERIOD LIKE '__-" & Row_TP & "'"
            End If
        ElseIf TimePeriod = "Q" Then
            ' Period text is split on the hyphen. For example, "Q2-n" gives ArrTP(0)="Q2" and
            ' ArrTP(1)="n", which are used as quarter and year below. A value without a hyphen
            ' makes ArrTP(1) throw.
            ArrTP = Row_TP.Split("-")
            If VTPeriod = "Y" Then
                strDataQry += " AND TIMEPERIOD ='" & ArrTP(1) & "'"
            ElseIf VTPeriod = "Q" Then

                strDataQry += " AND TIMEPERIOD='" & Row_TP & "'"
            ElseIf VTPeriod = "M" Then
                ' Each quarter expands to its three month codes. For example, "Q2-n" gives
                ' IN('04-n','05-n','06-n').
                If ArrTP(0) = "Q1" Then
                    strDataQry += " AND TIMEPERIOD IN('01-" & ArrTP(1) & "','02-" & ArrTP(1) & "','03-" & ArrTP(1) & "')"
                ElseIf ArrTP(0) = "Q2" Then
                    strDataQry += " AND TIMEPERIOD IN('04-" & ArrTP(1) & "','05-" & ArrTP(1) & "','06-" & ArrTP(1) & "')"
                ElseIf ArrTP(0) = "Q3" Then
                    strDataQry += " AND TIMEPERIOD IN('07-" & ArrTP(1) & "','08-" & ArrTP(1) & "','09-" & ArrTP(1) & "')"
                ElseIf ArrTP(0) = "Q4" Then
                    strDataQry += " AND TIMEPERIOD IN('10-" & ArrTP(1) & "','11-" & ArrTP(1) & "','12-" & ArrTP(1) & "')"
                End If

            ElseIf VTPeriod = "W" Then
                ' Quarters expand to thirteen week codes each: Q1 covers 01 to 13, Q2 14 to 26, Q3
                ' 27 to 39, and Q4 40 to 52.
                If ArrTP(0) = "Q1" Then
                    strDataQry += " AND TIMEPERIOD IN('01-" & ArrTP(1) & "','02-" & ArrTP(1) & "','03-" & ArrTP(1) & "','04-" & ArrTP(1) & "','05-" & ArrTP(1) & "','06-" & _
                    ArrTP(1) & "','07-" & ArrTP(1) & "','08-" & ArrTP(1) & "','09-" & ArrTP(1) & "','10-" & ArrTP(1) & "','11-" & ArrTP(1) & "','12-" & ArrTP(1) & _
                    "','13-" & ArrTP(1) & "')"

                ElseIf ArrTP(0) = "Q2" Then
                    strDataQry += " AND TIMEPERIOD IN('14-" & ArrTP(1) & "','15-" & ArrTP(1) & "','16-" & ArrTP(1) & "','17-" & ArrTP(1) & "','18-" & ArrTP(1) & "','19-" & _
                    ArrTP(1) & "','20-" & ArrTP(1) & "','21-" & ArrTP(1) & "','22-" & ArrTP(1) & "','23-" & ArrTP(1) & "','24-" & ArrTP(1) & "','25-" & ArrTP(1) & _
                    "','26-" & ArrTP(1) & "')"

                ElseIf ArrTP(0) = "Q3" Then
                    strDataQry += " AND TIMEPERIOD IN('27-" & ArrTP(1) & "','28-" & ArrTP(1) & "','29-" & ArrTP(1) & "','30-" & ArrTP(1) & "','31-" & ArrTP(1) & "','32-" & _
                    ArrTP(1) & "','33-" & ArrTP(1) & "','34-" & ArrTP(1) & "','35-" & ArrTP(1) & "','36-" & ArrTP(1) & "','37-" & ArrTP(1) & "','38-" & ArrTP(1) & _
                    "','39-" & ArrTP(1) & "')"
                ElseIf ArrTP(0) = "Q4" Then
                    strDataQry += " AND TIMEPERIOD IN('40-" & ArrTP(1) & "','41-" & ArrTP(1) & "','42-" & ArrTP(1) & "','43-" & ArrTP(1) & "','44-" & ArrTP(1) & "','45-" & _
                    ArrTP(1) & "','46-" & ArrTP(1) & "','47-" & ArrTP(1) & "','48-" & ArrTP(1) & "','49-" & ArrTP(1) & "','50-" & ArrTP(1) & "','51-" & ArrTP(1) & _
                    "','52-" & ArrTP(1) & "')"
                End If

            End If
        ElseIf TimePeriod = "M" Then
            ' For a monthly row "05-n", ArrTP(0) is the month "05" and ArrTP(1) the year "n".
            ArrTP = Row_TP.Split("-")
            If VTPeriod = "Y" Then
                strDataQry += " AND TIMEPERIOD='" & ArrTP(1) & "'"
            ElseIf VTPeriod = "Q" Then

                ' Month codes map to their quarter in groups of three. For example, "05-n" falls
                ' in the second group and gives TIMEPERIOD='Q2-n'.
                If ArrTP(0) = "01" Or ArrTP(0) = "02" Or ArrTP(0) = "03" Then
                    strDataQry += " AND TIMEPERIOD='Q1-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "04" Or ArrTP(0) = "05" Or ArrTP(0) = "06" Then
                    strDataQry += " AND TIMEPERIOD='Q2-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "07" Or ArrTP(0) = "08" Or ArrTP(0) = "09" Then
                    strDataQry += " AND TIMEPERIOD='Q3-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "10" Or ArrTP(0) = "11" Or ArrTP(0) = "12" Then
                    strDataQry += " AND TIMEPERIOD='Q4-" & ArrTP(1) & "'"
                End If
            ElseIf VTPeriod = "M" Then
                strDataQry += " AND TIMEPERIOD='" & Row_TP & "'"
            ElseIf VTPeriod = "W" Then
                ' ArrTP(0) is matched in groups of four codes, each group mapping to one target
                ' code. For example, "05" falls in the 05 to 08 group and gives TIMEPERIOD='02-n'.
                ' Codes matching no group add no period condition.
                If ArrTP(0) = "01" Or ArrTP(0) = "02" Or ArrTP(0) = "03" Or ArrTP(0) = "04" Then
                    strDataQry += " AND TIMEPERIOD='01-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "05" Or ArrTP(0) = "06" Or ArrTP(0) = "07" Or ArrTP(0) = "08" Then
                    strDataQry += " AND TIMEPERIOD='02-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "09" Or ArrTP(0) = "10" Or ArrTP(0) = "11" Or ArrTP(0) = "12" Then
                    strDataQry += " AND TIMEPERIOD='03-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "13" Or ArrTP(0) = "14" Or ArrTP(0) = "15" Or ArrTP(0) = "16" Then
                    strDataQry += " AND TIMEPERIOD='04-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "17" Or ArrTP(0) = "18" Or ArrTP(0) = "19" Or ArrTP(0) = "20" Then
                    strDataQry += " AND TIMEPERIOD='05-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "21" Or ArrTP(0) = "22" Or ArrTP(0) = "23" Or ArrTP(0) = "24" Then
                    strDataQry += " AND TIMEPERIOD='06-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "25" Or ArrTP(0) = "26" Or ArrTP(0) = "27" Or ArrTP(0) = "28" Then
                    strDataQry += " AND TIMEPERIOD='07-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "29" Or ArrTP(0) = "30" Or ArrTP(0) = "31" Or ArrTP(0) = "32" Then
                    strDataQry += " AND TIMEPERIOD='08-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "33" Or ArrTP(0) = "34" Or ArrTP(0) = "35" Or ArrTP(0) = "36" Then
                    strDataQry += " AND TIMEPERIOD='09-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "37" Or ArrTP(0) = "38" Or ArrTP(0) = "39" Or ArrTP(0) = "40" Then
                    strDataQry += " AND TIMEPERIOD='10-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "41" Or ArrTP(0) = "42" Or ArrTP(0) = "43" Or ArrTP(0) = "44" Then
                    strDataQry += " AND TIMEPERIOD='11-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "45" Or ArrTP(0) = "46" Or ArrTP(0) = "47" Or ArrTP(0) = "48" Then
                    strDataQry += " AND TIMEPERIOD='12-" & ArrTP(1) & "'"
                ElseIf ArrTP(0) = "49" Or ArrTP(0) = "50" Or ArrTP(0) = "51" Or ArrTP(0) = "52" Then
                    strDataQry += " AND TIMEPERIOD='04-" & ArrTP(1) & "'"
                End If
            End If
        ElseIf TimePeriod = "W" Then
            ' A weekly row is split the same way, so "07-n" gives the year "n" for the Y case.
            ArrTP = Row_TP.Split("-")
            If VTPeriod = "Y" Then
                strDataQry += " AND TIMEPERIOD='" & ArrTP(1) & "'"
            ElseIf VTPeriod = "Q" Then
            ElseIf VTPeriod = "M" Then
            ElseIf VTPeriod = "W" Then
                strDataQry += " AND TIMEPERIOD='" & Row_TP & "'"
            End If
        End If
        ' The query is plain text with VTable_No and ColList concatenated in, so ColList must be a
        ' valid select list for MMDATA.
        req.RequestCommand = strDataQry
        req.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(req)
    End Function
#End Region

    ''' <summary>
    ''' Returns the SEL_COLUMNS_MMCOLUMNDEF rows for the table as they come back.
    ''' </summary>
    Public Function SelColumnsMMColumndef(ByVal Table_No As Integer) As DataTable
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_COLUMNS_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Return _Helper.ExecuteDataTable(req)
    End Function

    ''' <summary>
    ''' Returns the COUNT column read back through the helper's ExecuteAndReadInteger for
    ''' SEL_TIMEPERIOD_MMCOLUMNDEF.
    ''' </summary>
    Public Function TIMEPERIOD_MMCOLUMNDEF(ByVal Table_No As Integer) As Integer
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_TIMEPERIOD_MMCOLUMNDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Return _Helper.ExecuteAndReadInteger(req, "COUNT")
    End Function

    ''' <summary>
    ''' Returns the TIME_PERIOD text for the table from SEL_TPERIOD_MMTABLEDEF through the helper's
    ''' ExecuteAndReadString.
    ''' </summary>
    Public Function TP_MMTABLEDEF(ByVal Table_No As Integer) As String
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_TPERIOD_MMTABLEDEF"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("TABLENO", Table_No, DataRequest.datatype.Number)
        Return _Helper.ExecuteAndReadString(req, "TIME_PERIOD")
    End Function

    Public Function GetTblNAme(ByVal TABLE_OWNER As String) As System.Data.DataTable
        Dim req As New PrivaNor.DataRequest(_Provider)
        ' The parse is culture-invariant, so "12.5" means twelve and a half on any machine. Text
        ' that is not a number throws FormatException before any query is sent.
        Dim ownerValue As Decimal = Decimal.Parse(TABLE_OWNER, NumberStyles.Float, CultureInfo.InvariantCulture)
        ' The parsed value is written back with the invariant culture, so the decimal separator in
        ' the SQL is always a dot. Only tables marked ACTIVE='Y' are listed.
        req.RequestCommand = "Select TABLENO,TABLE_NAME from MMTABLEDEF WHERE TABLE_OWNER=" & ownerValue.ToString(CultureInfo.InvariantCulture) & " AND ACTIVE='Y'"
        req.RequestCommandType = CommandType.Text
        ' This read is marked non-transactional on the request; the other methods leave that
        ' property at its default.
        req.RequestTransactional = False
        Return _Helper.ExecuteDataTable(req)
    End Function

End Class 'END class definition
