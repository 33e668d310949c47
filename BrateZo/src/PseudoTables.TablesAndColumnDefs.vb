' Wraps stored procedures and a few inline SQL statements that read and maintain table and column
' definitions, returning query results as DataTables and write results as integers. Every method
' follows the same sequence. It builds a DataRequest on the shared _Provider field, then sets the
' command text and type, then adds any typed parameters, and finally hands the request to the
' shared _Helper field. Nothing is cached between calls, so methods can be called in any order,
' and each call makes one database round trip.
Imports PrivaNor.DataRequest

Partial Public Class PseudoTables : Implements IDisposable

    ''' <summary>
    ''' Gets the sharable tables.
    ''' </summary>
    Public Function GetSharableTables() As DataTable

        ' The request is bound to _Provider, so every call in this class runs against whatever
        ' provider the instance was built with.
        Dim DataReq As New PrivaNor.DataRequest(_Provider)
        ' This procedure takes no parameters, so the result depends only on the procedure's own
        ' logic.
        DataReq.RequestCommand = "SEL_SHARABLE"
        DataReq.RequestCommandType = CommandType.StoredProcedure

        ' Returns the helper's DataTable as is, with no filtering or reshaping on this side.
        Return (_Helper.ExecuteDataTable(DataReq))

    End Function

    Public Function GetColNAme(ByVal TABLENO As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        ' The integer is concatenated straight into the SQL text, so no parameters are added. For
        ' example, TABLENO = 42 produces "...WHERE TABLENO=42", and the trailing & "" adds
        ' nothing.
        DataRequest.RequestCommand = "Select COLUMN_NAME from MMCOLUMNDEF WHERE TABLENO=" & TABLENO & ""
        DataRequest.RequestCommandType = CommandType.Text
        ' Transactional use is switched off explicitly here, as in the other lookups that set it.
        ' Methods that never set this flag run with the request's default.
        DataRequest.RequestTransactional = False
        Return _Helper.ExecuteDataTable(DataRequest)

    End Function

#Region "Defination"

    ''' <summary>
    ''' Returns the column layout for one table number, passed as a numeric TABLENO parameter.
    ''' </summary>
    Public Function GetLoadTableLayout(ByVal TABLENO As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)

        DataRequest.RequestCommand = "SEL_COLUMNS_TABLELAYOUT"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("TABLENO", TABLENO, PrivaNor.DataRequest.datatype.snumber)

        DataRequest.RequestTransactional = False

        Return _Helper.ExecuteDataTable(DataRequest)

    End Function


    ''' <summary>
    ''' Get all columns for selected table
    ''' </summary>
    ''' <param name="TABLENO">TABLENO</param>
    ''' <returns>DataTable</returns>
    Public Function GetAllColumnsDefinitionForTable(ByVal TABLENO As Integer) As DataTable
        ' Follows the same pattern as GetLoadTableLayout but calls a different procedure, so the
        ' two results may differ in which columns and rows they include.
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)

        DataRequest.RequestCommand = "SEL_COLUMNS_FOR_TABLE"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("TABLENO", TABLENO, PrivaNor.DataRequest.datatype.snumber)

        DataRequest.RequestTransactional = False

        Return _Helper.ExecuteDataTable(DataRequest)
    End Function

    ''' <summary>
    ''' Looks up nodes by owner and status. The status is a single Char sent as a character
    ''' parameter, and the owner is a number.
    ''' </summary>
    Public Function GetNodeFromMMTableDef(ByVal OWNED_BY As Integer, ByVal NODE_STATUS As Char) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "SEL_NODE_CONTROL_BY_USER"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("OWNED_BY", OWNED_BY, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("NODE_STATUS", NODE_STATUS, PrivaNor.DataRequest.datatype.schar)
        DataRequest.RequestTransactional = False
        Return _Helper.ExecuteDataTable(DataRequest)
    End Function

    ''' <summary>
    ''' This function returns GroupNameTableLayout.
    ''' </summary>
    ''' <param name="TABLENO">TABLENO</param>
    ''' <returns>DataTable</returns>
    Public Function SelGroupNameTableLayout(ByVal TABLENO As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)

        DataRequest.RequestCommand = "SEL_GROUPNAME_TABLELAYOUT"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("TABLENO", TABLENO, PrivaNor.DataRequest.datatype.snumber)

        DataRequest.RequestTransactional = False

        Return _Helper.ExecuteDataTable(DataRequest)
    End Function

    ''' <summary>
    ''' When TYPE is omitted it stays Nothing, and that value is still added as TIME_PERIOD. How it
    ''' reaches the procedure depends on the helper's handling of Nothing.
    ''' </summary>
    Public Function GetAllDataForNodal(ByVal NODE_NUM As Integer, Optional ByVal TYPE As String = Nothing) As DataTable

        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "SEL_TABLES_FOR_NODAL"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        ' The parameter is named NODE_NO even though the argument is NODE_NUM; the name given here
        ' must match the procedure's parameter name.
        DataRequest.AddParameter("NODE_NO", NODE_NUM, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("TIME_PERIOD", TYPE, PrivaNor.DataRequest.datatype.sstring)

        Return _Helper.ExecuteDataTable(DataRequest)

    End Function

    Public Function GetAllFevTableThatIControl(ByVal nodeid As Integer, ByVal USER_ID As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        ' Inline SQL turns stored codes into display labels. MULTI_REC 'Y'/'N' becomes Multi
        ' Record/Single Record, SHARABLE 'Y'/'N' becomes Yes/No, and TIME_PERIOD Y/Q/M/W/I becomes
        ' Yearly/Quarterly/Monthly/Weekly/Indefinite. The CASE expressions have no ELSE, so any
        ' other code yields NULL; for example, TIME_PERIOD 'D' comes back empty. Rows are limited
        ' to one owner and one node, both concatenated as integers.
        DataRequest.RequestCommand = "SELECT TABLE_NAME,TABLENO," & _
                                        "CASE WHEN MULTI_REC  =  'Y' THEN 'Multi Record' WHEN  MULTI_REC ='N' THEN 'Single Record' END MULTI_REC ," & _
                                        "CASE WHEN  SHARABLE ='Y' THEN 'Yes'WHEN SHARABLE  =  'N' THEN 'No'END SHARABLE," & _
                                        "CASE WHEN  TIME_PERIOD ='Y' THEN 'Yearly'WHEN TIME_PERIOD  =  'Q' THEN 'Quarterly'WHEN TIME_PERIOD  =  'M'" & _
                                        " THEN 'Monthly'WHEN TIME_PERIOD  =  'W' THEN 'Weekly'WHEN TIME_PERIOD  =  'I' THEN 'Indefinite'END TIME_PERIOD" & _
                                        " FROM  MMTABLEDEF  WHERE TABLE_OWNER=" & USER_ID & " and node_no=" & nodeid & ""
        ' No RequestTransactional setting is made here, so this text query uses the request's
        ' default.
        DataRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(DataRequest)

    End Function

    ''' <summary>
    ''' Lists the tables tied to one user id. GetAllTableThatIControlType narrows the same kind of
    ''' lookup by time period.
    ''' </summary>
    Public Function GetAllTableThatIControl(ByVal USER_ID As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "SEL_TABLES_I_CONTROL"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.snumber)
        Return _Helper.ExecuteDataTable(DataRequest)
    End Function

    ''' <summary>
    ''' Filters definitions by node number. The parameter is named NODE_NUM to match this procedure.
    ''' </summary>
    Public Function GetTableDefOnNodes(ByVal Node_Num As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "SEL_TABLEDEF_ON_NODE"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("NODE_NUM", Node_Num, PrivaNor.DataRequest.datatype.snumber)
        Return _Helper.ExecuteDataTable(DataRequest)
    End Function

    ''' <summary>
    ''' The parameter name is written "TableNo" in mixed case, unlike the "TABLENO" used by the
    ''' other methods. Names are passed exactly as written, so any match depends on how the provider
    ''' compares them.
    ''' </summary>
    Public Function GetTableDefOnTable(ByVal TableNo As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "SEL_TABLEDEF_ON_TABLENO"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("TableNo", TableNo, PrivaNor.DataRequest.datatype.snumber)
        Return _Helper.ExecuteDataTable(DataRequest)
    End Function

    ''' <summary>
    ''' Unlike its neighbours, this method returns a DataSet holding the single result table, for
    ''' callers that need a DataSet.
    ''' </summary>
    Public Function GetAllTableThatIControlType(ByVal USER_ID As Integer, ByVal Tperiod As String) As DataSet

        Dim ds As DataSet
        Dim DBTable As New DataTable
        ds = New DataSet
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "SEL_TABLES_I_CONTROL_TYPE"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.snumber)
        ' Tperiod is declared as a String but tagged as a character parameter, so callers pass a
        ' one-letter period code of the kind decoded in GetAllFevTableThatIControl.
        DataRequest.AddParameter("TIME_PERIOD", Tperiod, PrivaNor.DataRequest.datatype.schar)

        ' This replaces the empty DataTable created when DBTable was declared; that first instance
        ' is never used.
        DBTable = _Helper.ExecuteDataTable(DataRequest)

        ' DataTableCollection.Add throws if the table already belongs to another DataSet, so this
        ' line relies on the helper returning a table that is not attached to one.
        ds.Tables.Add(DBTable)

        Return ds

    End Function

    ''' <summary>
    ''' Reads from the procedure for one table number with transactional use off, following the same
    ''' pattern as the other single-table lookups.
    ''' </summary>
    Public Function Select_Column_MMTableDef(ByVal TABLENO As Integer) As DataTable
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)

        DataRequest.RequestCommand = "SEL_DATA_FROM_TABLE"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("TABLENO", TABLENO, PrivaNor.DataRequest.datatype.snumber)

        DataRequest.RequestTransactional = False

        Return _Helper.ExecuteDataTable(DataRequest)
    End Function

    ''' <summary>
    ''' The parameters have no declared types, so each arrives as Object and is passed through
    ''' unchanged. The datatype tag on each AddParameter call, not the argument's runtime type,
    ''' tells the helper which database type to use. The number is therefore checked when the
    ''' procedure runs, not when this code compiles.
    ''' </summary>
    Public Function INSERT_MMCOLUMNDEF( _
    ByVal TABLENO, _
    ByVal COLUMN_NAME, _
    ByVal COLUMN_DESC, _
    ByVal COLUMN_LABEL, _
    ByVal COLUMN_MAXLEN, _
    ByVal COLUMN_CALC, _
    ByVal META_NAME, _
    ByVal META_DESC, _
    ByVal META_GROUP, _
    ByVal META_SPREADABLE, _
    ByVal META_LINK_UP, _
    ByVal META_LINK_UP_ID, _
    ByVal META_LINK_DOWN, _
    ByVal META_LINK_DOWN_ID, _
    ByVal VALID_FORMAT, _
    ByVal VALIDATION_LIST, _
    ByVal LINK_COLUMN, _
    ByVal VALID_TABLE, _
    ByVal VALID_COLUMN, _
    ByVal VALID_DISPLAY, _
    ByVal SHOW_TYPE, _
    ByVal SHOW_X, _
    ByVal COLUMN_MANDATORY, _
    ByVal COLUMN_FILTER, _
    ByVal COLUMN_LIST _
    ) As Integer

        ' Builds one parameter for each argument, in declaration order. Each name must match the
        ' INS_MMCOLUMNDEF parameter it feeds.
        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "INS_MMCOLUMNDEF"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("TABLENO", TABLENO, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("COLUMN_NAME", COLUMN_NAME, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_DESC", COLUMN_DESC, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_LABEL", COLUMN_LABEL, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_MAXLEN", COLUMN_MAXLEN, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("COLUMN_CALC", COLUMN_CALC, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_NAME", META_NAME, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_DESC", META_DESC, PrivaNor.DataRequest.datatype.sstring)
        ' META_GROUP, VALID_TABLE, SHOW_TYPE and COLUMN_MAXLEN are the numeric fields; the rest
        ' are strings or single characters.
        DataRequest.AddParameter("META_GROUP", META_GROUP, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("META_SPREADABLE", META_SPREADABLE, PrivaNor.DataRequest.datatype.schar)
        DataRequest.AddParameter("META_LINK_UP", META_LINK_UP, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_LINK_UP_ID", META_LINK_UP_ID, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_LINK_DOWN", META_LINK_DOWN, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_LINK_DOWN_ID", META_LINK_DOWN_ID, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALID_FORMAT", VALID_FORMAT, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALIDATION_LIST", VALIDATION_LIST, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("LINK_COLUMN", LINK_COLUMN, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALID_TABLE", VALID_TABLE, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("VALID_COLUMN", VALID_COLUMN, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALID_DISPLAY", VALID_DISPLAY, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("SHOW_TYPE", SHOW_TYPE, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("SHOW_X", SHOW_X, PrivaNor.DataRequest.datatype.sstring)
        ' The mandatory, filter and list settings, along with META_SPREADABLE, travel as
        ' single-character values.
        DataRequest.AddParameter("COLUMN_MANDATORY", COLUMN_MANDATORY, PrivaNor.DataRequest.datatype.schar)
        DataRequest.AddParameter("COLUMN_FILTER", COLUMN_FILTER, PrivaNor.DataRequest.datatype.schar)
        DataRequest.AddParameter("COLUMN_LIST", COLUMN_LIST, PrivaNor.DataRequest.datatype.schar)
        ' Returns whatever integer ExecuteNonQuery reports for the procedure call, without
        ' checking it here.
        Return _Helper.ExecuteNonQuery(DataRequest)

    End Function

    ''' <summary>
    ''' Takes the same parameter list as INSERT_MMCOLUMNDEF plus ORG_COLUMN_NAME, which comes before
    ''' COLUMN_NAME. Callers therefore supply both the column's earlier name and its current name
    ''' along with the table number.
    ''' </summary>
    Public Function UPDATE_MMCOLUMNDEF( _
    ByVal TABLENO, _
    ByVal ORG_COLUMN_NAME, _
    ByVal COLUMN_NAME, _
    ByVal COLUMN_DESC, _
    ByVal COLUMN_LABEL, _
    ByVal COLUMN_MAXLEN, _
    ByVal COLUMN_CALC, _
    ByVal META_NAME, _
    ByVal META_DESC, _
    ByVal META_GROUP, _
    ByVal META_SPREADABLE, _
    ByVal META_LINK_UP, _
    ByVal META_LINK_UP_ID, _
    ByVal META_LINK_DOWN, _
    ByVal META_LINK_DOWN_ID, _
    ByVal VALID_FORMAT, _
    ByVal VALIDATION_LIST, _
    ByVal LINK_COLUMN, _
    ByVal VALID_TABLE, _
    ByVal VALID_COLUMN, _
    ByVal VALID_DISPLAY, _
    ByVal SHOW_TYPE, _
    ByVal SHOW_X, _
    ByVal COLUMN_MANDATORY, _
    ByVal COLUMN_FILTER, _
    ByVal COLUMN_LIST _
    ) As Integer

        Dim DataRequest As New PrivaNor.DataRequest(_Provider)
        DataRequest.RequestCommand = "UPDATE_MMCOLUMNDEF"
        DataRequest.RequestCommandType = CommandType.StoredProcedure
        DataRequest.AddParameter("TABLENO", TABLENO, PrivaNor.DataRequest.datatype.snumber)
        ' ORG_COLUMN_NAME is sent alongside COLUMN_NAME, so the procedure receives both names in
        ' one call. When they are equal, the two parameters carry the same string.
        DataRequest.AddParameter("ORG_COLUMN_NAME", ORG_COLUMN_NAME, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_NAME", COLUMN_NAME, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_DESC", COLUMN_DESC, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_LABEL", COLUMN_LABEL, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_MAXLEN", COLUMN_MAXLEN, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("COLUMN_CALC", COLUMN_CALC, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_NAME", META_NAME, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_DESC", META_DESC, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_GROUP", META_GROUP, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("META_SPREADABLE", META_SPREADABLE, PrivaNor.DataRequest.datatype.schar)
        DataRequest.AddParameter("META_LINK_UP", META_LINK_UP, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_LINK_UP_ID", META_LINK_UP_ID, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_LINK_DOWN", META_LINK_DOWN, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("META_LINK_DOWN_ID", META_LINK_DOWN_ID, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALID_FORMAT", VALID_FORMAT, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALIDATION_LIST", VALIDATION_LIST, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("LINK_COLUMN", LINK_COLUMN, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALID_TABLE", VALID_TABLE, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("VALID_COLUMN", VALID_COLUMN, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("VALID_DISPLAY", VALID_DISPLAY, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("SHOW_TYPE", SHOW_TYPE, PrivaNor.DataRequest.datatype.snumber)
        DataRequest.AddParameter("SHOW_X", SHOW_X, PrivaNor.DataRequest.datatype.sstring)
        DataRequest.AddParameter("COLUMN_MANDATORY", COLUMN_MANDATORY, PrivaNor.DataRequest.datatype.schar)
        DataRequest.AddParameter("COLUMN_FILTER", COLUMN_FILTER, PrivaNor.DataRequest.datatype.schar)
        DataRequest.AddParameter("COLUMN_LIST", COLUMN_LIST, PrivaNor.DataRequest.datatype.schar)
        ' Like the insert, this hands back the integer result of ExecuteNonQuery as is, so any
        ' check on how many rows changed is left to the caller.
        Return _Helper.ExecuteNonQuery(DataRequest)

    End Function

#End Region

End Class
