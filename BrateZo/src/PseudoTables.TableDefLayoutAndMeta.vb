' Builds requests against table, column and layout definition data, each over the shared
' _Provider, and runs them through the shared _Helper. Reads come back either as a DataTable or as
' one named result column read as a string or an integer. Direct writes run at once. The layout
' insert and delete methods run nothing themselves: they add a transactional request to a
' caller-owned list, and only the call made with blnEnd True also sets the commit flag. The caller
' then passes that list to ExecuteTransactionsForDocApproveReview, which executes the queued
' requests in one transactional call.
Imports MM_CommonFunctions.CommonFunctions
Imports PrivaNor.DataRequest
Imports System.Data
Imports ValtaNix
Imports MM_Oracle_DBConnection

Partial Public Class PseudoTables : Implements IDisposable

#Region " Declarations "

#End Region

    ''' <summary>
    ''' Removes one column definition, found by table number and column name, by executing
    ''' DEL_MMCOLUMNDEF at once rather than adding it to a transaction list.
    ''' </summary>
    Public Function DELETE_MMCOLUMNDEF(ByVal TABLENO, ByVal COLUMN_NAME) As Integer
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest
            .RequestCommand = "DEL_MMCOLUMNDEF"
            .RequestCommandType = CommandType.StoredProcedure

            ' required param
            .AddParameter("TABLENO", TABLENO, datatype.Number)
            .AddParameter("COLUMN_NAME", COLUMN_NAME, datatype.CharVar)
        End With
        _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Builds a layout-row delete without running it; the request only executes later, when
    ''' TransactionList is handed to ExecuteTransactionsForDocApproveReview.
    ''' </summary>
    Public Function DELETE_MMTABLELAYOUT(ByRef TransactionList As ArrayList, ByVal TABLENO As Object, ByVal COLUMN_NAME As Object, ByVal blnEnd As Boolean) As Integer
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest
            .RequestCommand = "DEL_MMTABLELAYOUT"
            .RequestCommandType = CommandType.StoredProcedure

            ' required param
            .AddParameter("TABLENO", TABLENO, datatype.Number)
            .AddParameter("COLUMN_NAME", COLUMN_NAME, datatype.CharVar)

        End With
        TransactionList.Add(objRequest)
        ' Every queued request is marked transactional, and only the one built with blnEnd True
        ' also gets RequestCommit, so a batch of three deletes would pass False, False, True to
        ' put the commit flag on the last request only.
        If blnEnd = False Then
            objRequest.RequestTransactional = True
        Else
            objRequest.RequestTransactional = True
            objRequest.RequestCommit = True
        End If
    End Function

    ''' <summary>
    ''' Inserts a complete table definition, including creation date, creator, service-done and
    ''' recalc values, which the update method below does not send.
    ''' </summary>
    Public Function Insert_MMTableDef(ByVal TABLE_NAME, ByVal SYNOPSIS, ByVal MULTI_REC, _
                                ByVal SHARABLE, ByVal NODE_NO, ByVal EDIT_TYPE, ByVal DATA_CONNECT_TYPE, ByVal DATA_CONNECT_PARAM, _
                                ByVal DATA_CONNECT_SELECT, ByVal DATA_CONNECT_REFRESH_TIME, ByVal DATA_CONNECT_LAST_REFRESH, _
                                ByVal DATA_CONNECT_REFRESH_TYPE, ByVal TIME_PERIOD, ByVal TIME_PERIOD_YEAR_START, ByVal ACTIVE, _
                                ByVal CREATE_DATE, ByVal CREATED_BY, ByVal TABLE_OWNER, ByVal DEFAULT_REVIEW, ByVal SERVICE_DONE, ByVal RECALC_NEEDED) As Integer

        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest
            .RequestCommand = "INS_MMTABLEDEF"
            .RequestCommandType = CommandType.StoredProcedure

            ' required param
            .AddParameter("TABLE_NAME", TABLE_NAME, datatype.CharVar)
            .AddParameter("SYNOPSIS", SYNOPSIS, datatype.VarChar2)
            .AddParameter("MULTI_REC", MULTI_REC, datatype.CharFix)
            .AddParameter("SHARABLE", SHARABLE, datatype.CharFix)
            .AddParameter("NODE_NO", NODE_NO, datatype.Number)
            .AddParameter("EDIT_TYPE", EDIT_TYPE, datatype.Number)
            .AddParameter("DATA_CONNECT_TYPE", DATA_CONNECT_TYPE, datatype.CharFix)
            .AddParameter("DATA_CONNECT_PARAM", DATA_CONNECT_PARAM, datatype.VarChar2)
            .AddParameter("DATA_CONNECT_SELECT", DATA_CONNECT_SELECT, datatype.VarChar2)
            .AddParameter("DATA_CONNECT_REFRESH_TIME", DATA_CONNECT_REFRESH_TIME, datatype.Number)
            .AddParameter("DATA_CONNECT_LAST_REFRESH", DATA_CONNECT_LAST_REFRESH, datatype.DateTime)
            .AddParameter("DATA_CONNECT_REFRESH_TYPE", DATA_CONNECT_REFRESH_TYPE, datatype.Number)
            .AddParameter("TIME_PERIOD", TIME_PERIOD, datatype.CharFix)
            .AddParameter("TIME_PERIOD_YEAR_START", TIME_PERIOD_YEAR_START, datatype.Number)
            .AddParameter("ACTIVE", ACTIVE, datatype.CharFix)
            .AddParameter("CREATE_DATE", CREATE_DATE, datatype.DateTime)
            .AddParameter("CREATED_BY", CREATED_BY, datatype.Number)
            .AddParameter("TABLE_OWNER", TABLE_OWNER, datatype.Number)
            .AddParameter("DEFAULT_REVIEW", DEFAULT_REVIEW, datatype.Number)
            .AddParameter("SERVICE_DONE", SERVICE_DONE, datatype.DateTime)
            .AddParameter("RECALC_NEEDED", RECALC_NEEDED, datatype.CharFix)
        End With
        ' The helper reads the TABLEID column from what INS_MMTABLEDEF returns, and that integer
        ' is this method's result for the caller to use as the table's identifier.
        Return _Helper.ExecuteAndReadInteger(objRequest, "TABLEID")
    End Function

    ''' <summary>
    ''' Queues a layout row that places a column in a named group with a group order and a prompt
    ''' order; it follows the same list-and-blnEnd commit rule as DELETE_MMTABLELAYOUT, so inserts
    ''' and deletes can share one list and one commit.
    ''' </summary>
    Public Function Insert_MMTABLELAYOUT(ByRef TransactionList As ArrayList, ByVal TABLENO As Object, ByVal COLUMN_NAME As Object, ByVal GROUP_NAME As Object, ByVal GROUP_ORDER As Object, _
                                        ByVal PROMPT_ORDER As Object, ByVal blnEnd As Boolean) As Integer
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest
            .RequestCommand = "INSERT_MMTABLELAYOUT"
            .RequestCommandType = CommandType.StoredProcedure

            ' required param
            .AddParameter("TABLENO", TABLENO, datatype.Number)
            .AddParameter("COLUMN_NAME", COLUMN_NAME, datatype.CharVar)
            .AddParameter("GROUP_NAME", GROUP_NAME, datatype.CharVar)
            .AddParameter("GROUP_ORDER", GROUP_ORDER, datatype.Number)
            .AddParameter("PROMPT_ORDER", PROMPT_ORDER, datatype.Number)

        End With
        TransactionList.Add(objRequest)
        If blnEnd = False Then
            objRequest.RequestTransactional = True
        Else
            objRequest.RequestTransactional = True
            objRequest.RequestCommit = True
        End If
    End Function


    ''' <summary>
    ''' Rewrites an existing definition chosen by TABLE_NO; CREATE_DATE, CREATED_BY, SERVICE_DONE
    ''' and RECALC_NEEDED are not among the parameters, so this call never passes values for them to
    ''' UPD_MMTABLEDEF.
    ''' </summary>
    Public Function Update_MMTableDef(ByVal TABLE_NO, ByVal TABLE_NAME, ByVal SYNOPSIS, ByVal MULTI_REC, _
                               ByVal SHARABLE, ByVal NODE_NO, ByVal EDIT_TYPE, ByVal DATA_CONNECT_TYPE, ByVal DATA_CONNECT_PARAM, _
                               ByVal DATA_CONNECT_SELECT, ByVal DATA_CONNECT_REFRESH_TIME, ByVal DATA_CONNECT_LAST_REFRESH, _
                               ByVal DATA_CONNECT_REFRESH_TYPE, ByVal TIME_PERIOD, ByVal TIME_PERIOD_YEAR_START, ByVal ACTIVE, _
                               ByVal TABLE_OWNER, ByVal DEFAULT_REVIEW) As Integer
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest
            .RequestCommand = "UPD_MMTABLEDEF"
            .RequestCommandType = CommandType.StoredProcedure


            ' required param
            .AddParameter("TABLE_NO", TABLE_NO, datatype.Number)
            .AddParameter("TABLE_NAME", TABLE_NAME, datatype.CharVar)
            .AddParameter("SYNOPSIS", SYNOPSIS, datatype.VarChar2)
            .AddParameter("MULTI_REC", MULTI_REC, datatype.CharFix)
            .AddParameter("SHARABLE", SHARABLE, datatype.CharFix)
            .AddParameter("NODE_NO", NODE_NO, datatype.Number)
            .AddParameter("EDIT_TYPE", EDIT_TYPE, datatype.Number)
            .AddParameter("DATA_CONNECT_TYPE", DATA_CONNECT_TYPE, datatype.CharFix)
            .AddParameter("DATA_CONNECT_PARAM", DATA_CONNECT_PARAM, datatype.VarChar2)
            .AddParameter("DATA_CONNECT_SELECT", DATA_CONNECT_SELECT, datatype.VarChar2)
            .AddParameter("DATA_CONNECT_REFRESH_TIME", DATA_CONNECT_REFRESH_TIME, datatype.Number)
            .AddParameter("DATA_CONNECT_LAST_REFRESH", DATA_CONNECT_LAST_REFRESH, datatype.DateTime)
            .AddParameter("DATA_CONNECT_REFRESH_TYPE", DATA_CONNECT_REFRESH_TYPE, datatype.Number)
            .AddParameter("TIME_PERIOD", TIME_PERIOD, datatype.CharFix)
            .AddParameter("TIME_PERIOD_YEAR_START", TIME_PERIOD_YEAR_START, datatype.Number)
            .AddParameter("ACTIVE", ACTIVE, datatype.CharFix)
            .AddParameter("TABLE_OWNER", TABLE_OWNER, datatype.Number)
            .AddParameter("DEFAULT_REVIEW", DEFAULT_REVIEW, datatype.Number)

        End With
        ' The result is whatever ExecuteNonQuery returns for the procedure call.
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

    ''' <summary>
    ''' Runs SEL_COLUMN_FROM_MMDATA for one table number and returns its rows as a DataTable.
    ''' </summary>
    Public Function GetAllFromColumns(ByVal TABLE_NO) As DataTable
        ' Construct the DataRequest object
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest

            ' required Param
            .RequestCommand = "SEL_COLUMN_FROM_MMDATA"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("TABLENO", TABLE_NO, datatype.Number)
        End With

        Return _Helper.ExecuteDataTable(objRequest)

    End Function
    ''' <summary>
    ''' Unlike the two SEL_COLUMN_FROM_MMDATA readers, this query is filtered by table owner as well
    ''' as table number, both sent as Number.
    ''' </summary>
    Public Function FillDDMetaUpLink(ByVal TABLE_NO, ByVal TABLE_OWNER) As DataTable

        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            'REQUIRED
            .RequestCommand = "SEL_META_MMCOLUMNDEF"
            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("TABLENO", TABLE_NO, datatype.Number)
            .AddParameter("TABLE_OWNER", TABLE_OWNER, datatype.Number)


        End With
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' Sends the same procedure and the same single parameter as GetAllFromColumns, so for one
    ''' table number both methods return the same rows.
    ''' </summary>
    Public Function FillDDMetaUpLinkID(ByVal TABLE_NO) As DataTable
        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            'REQUIRED
            .RequestCommand = "SEL_COLUMN_FROM_MMDATA"
            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("TABLENO", TABLE_NO, datatype.Number)

        End With
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' Reads the data-source settings of one table through SEL_DATASOURCE_MMTABLE; the Integer
    ''' argument is sent as a Number parameter.
    ''' </summary>
    Public Function GetExternalConType(ByVal Table_No As Integer) As System.Data.DataTable


        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            .RequestCommand = "SEL_DATASOURCE_MMTABLE"
            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("TABLENO", Table_No, datatype.Number)
        End With
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' Executes the requests queued by the layout insert and delete methods through
    ''' ExecuteNonQueryTransactional and returns its integer result; the list is taken ByRef but is
    ''' not reassigned here.
    ''' </summary>
    Public Function ExecuteTransactionsForDocApproveReview(ByRef TransactionList As ArrayList) As Integer

        Return _Helper.ExecuteNonQueryTransactional(TransactionList)

    End Function

    ''' <summary>
    ''' Looks up a user by numeric id and returns the USER_NAME column of the result as a string.
    ''' </summary>
    Public Function GetUserName(ByVal User_Id As Integer) As String

        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            .RequestCommand = "SEL_USER_NAME"
            .RequestCommandType = CommandType.StoredProcedure

            '----- begin parameters
            'required Param
            .AddParameter("User_Id", User_Id, datatype.Number)
        End With
        GetUserName = _Helper.ExecuteAndReadString(objRequest, "USER_NAME")
    End Function

    ''' <summary>
    ''' Returns the COUNT column as a string rather than a number, so a caller must convert it
    ''' before any numeric comparison.
    ''' </summary>
    Public Function RecoedInMmcolumndef(ByVal TABLE_NO) As String
        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            'REQUIRED
            .RequestCommand = "SEL_COUNT_MMCOLUMNDEF"
            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("TABLE_NO", TABLE_NO, datatype.Number)

        End With
        RecoedInMmcolumndef = _Helper.ExecuteAndReadString(objRequest, "COUNT")
    End Function
    ''' <summary>
    ''' Same shape as RecoedInMmcolumndef, but it counts through SEL_COUNT_META_MMCOLUMNDEF, and it
    ''' also hands back COUNT as a string.
    ''' </summary>
    Public Function MetaInMmcolumndef(ByVal TABLE_NO) As String
        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            'REQUIRED
            .RequestCommand = "SEL_COUNT_META_MMCOLUMNDEF"
            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("TABLE_NO", TABLE_NO, datatype.Number)

        End With

        MetaInMmcolumndef = _Helper.ExecuteAndReadString(objRequest, "COUNT")
    End Function

    Public Function TimePeriodOfTable(ByVal TABLE_NO) As String
        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            'REQUIRED
            .RequestCommand = "select TIME_PERIOD from MMTABLEDEF where TABLENO=" & Val(Convert.ToString(TABLE_NO))
            .RequestCommandType = CommandType.Text

        End With

        TimePeriodOfTable = _Helper.ExecuteAndReadString(objRequest, "TIME_PERIOD")
    End Function
    Public Function MetaNameExist(ByVal META_NAME) As DataTable

        Dim objRequest As New PrivaNor.DataRequest(_Provider)

        With objRequest
            'REQUIRED
            .RequestCommand = "select COLUMN_NAME,TABLENO from MMCOLUMNDEF where META_NAME='" & Replace(Convert.ToString(META_NAME), "'", "''") & "'"
            .RequestCommandType = CommandType.Text

        End With
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    Public Function GET_TABLE_SYNOPSIS_TAB(ByVal TABLENO As Integer) As String
        ' Starts from "No Synopsis", so no table, no row, a DBNull value or an empty string all
        ' produce that text instead of an empty answer.
        GET_TABLE_SYNOPSIS_TAB = "No Synopsis"

        ' Construct the DataRequest object
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest
            ' TABLENO is typed Integer, so the concatenated text is always a plain numeric
            ' literal.
            .RequestCommand = "SELECT SYNOPSIS FROM MMTABLEDEF WHERE TABLENO = " & TABLENO
            .RequestCommandType = CommandType.Text

        End With

        ' Get the Data Table from the Pseudotables DB
        Dim dtSynopsis As DataTable = _Helper.ExecuteDataTable(objRequest)
        ' AndAlso stops Rows from being read when the helper returns Nothing, and only the first
        ' row's SYNOPSIS is used.
        If Not dtSynopsis Is Nothing AndAlso dtSynopsis.Rows.Count > 0 Then
            ' Check for DBNull value also
            If Not IsDBNull(dtSynopsis.Rows(0)("SYNOPSIS")) Then
                GET_TABLE_SYNOPSIS_TAB = dtSynopsis.Rows(0)("SYNOPSIS").ToString
                If GET_TABLE_SYNOPSIS_TAB = "" Then
                    GET_TABLE_SYNOPSIS_TAB = "No Synopsis"
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Passes the table number and the group name to SEL_ALL_DATAENTRY and returns the rows it
    ''' produces as a DataTable.
    ''' </summary>
    Public Function Select_AllInfo_DataEntry(ByVal TABLENO As Integer, ByVal Group_Name As String) As System.Data.DataTable

        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        With objRequest
            .RequestCommand = "SEL_ALL_DATAENTRY"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("TABLENO", TABLENO, datatype.Number)
            .AddParameter("Group_Name", Group_Name, datatype.CharVar)
        End With

        Select_AllInfo_DataEntry = _Helper.ExecuteDataTable(objRequest)
    End Function

End Class
