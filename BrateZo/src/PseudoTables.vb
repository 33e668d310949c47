Imports PrivaNor
Partial Public Class PseudoTables
    Implements IDisposable
    ''' <summary>
    ''' Late-bound, so ExecuteDataTable, ExecuteNonQuery, ExecuteNonQueryTransactional,
    ''' ExecuteAndReadString and ExecuteDataSet are resolved at run time on whichever helper the
    ''' constructor created.
    ''' </summary>
    Private _Helper As Object
    ''' <summary>
    ''' Every method passes this name to each DataRequest it builds, so requests are created for the
    ''' same provider as the helper.
    ''' </summary>
    Private _Provider As String
    Private disposedValue As Boolean = False        ' To detect redundant calls

#Region "New Dispose"
    ''' <summary>
    ''' Only these two exact, case-sensitive names are recognised. Any other value leaves both
    ''' _Helper and _Provider unset, so every later data call on this instance fails.
    ''' </summary>
    Public Sub New(ByVal Provider As String, ByVal connection As String)
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                ' The connection string is handed to the helper unchecked; nothing here opens a
                ' connection, so a bad string only shows up on the first data call.
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes a second call a no-op, whatever disposing is on either call.
        If Not Me.disposedValue Then
            If disposing Then

                ' Disposal only drops the helper reference and calls nothing on the helper. After
                ' this, any data call on the instance fails.
                _Helper = Nothing

            End If
        End If
        ' Set even when disposing is False, so a later call with True would not clear the helper.
        Me.disposedValue = True
    End Sub
#End Region
#Region "TABLEDATA"
    ''' <summary>
    ''' A table with at least one row is returned as is. Both a missing result and an empty table
    ''' give Nothing, so callers cannot tell "no rows" from "no result" and must test for Nothing
    ''' before reading rows.
    ''' </summary>
    Public Function SERVICE_DATA_ITEM_SEL_MMDATA() As DataTable
        Try
            Dim objRequest As New PrivaNor.DataRequest(_Provider)
            objRequest.RequestCommand = "SVR_DATA_ITEM_SEL_MMDATA"
            objRequest.RequestCommandType = CommandType.StoredProcedure
            Dim dt As DataTable = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Return dt
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same procedure as the parameterless overload, plus SCHEDULED sent as the char parameter
    ''' FORCHECK. The same rule applies: an empty table becomes Nothing.
    ''' </summary>
    Public Function SERVICE_DATA_ITEM_SEL_MMDATA(ByVal SCHEDULED As String) As DataTable
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_DATA_ITEM_SEL_MMDATA"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("FORCHECK", SCHEDULED, DataRequest.datatype.datatypeChar)
        Dim dt As DataTable = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Calls a different procedure with no parameters, but applies the same zero-rows-to-Nothing
    ''' rule.
    ''' </summary>
    Public Function SERVICE_DATA_ITEM_SEL_MMDATA_REVISITED() As DataTable
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_SEL_MMDATA_FOR_REVISITED"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        Dim dt As DataTable = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' TABLENO has no declared type, so any value is accepted and goes to the helper as numeric.
    ''' The helper's ExecuteNonQuery result is returned unchanged.
    ''' </summary>
    Public Function DELETE_MMTABLEDEF(ByVal TABLENO) As Integer
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "DEL_MMTABLEDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.datatypeNumeric)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Filtered by table number; a table number with no definition rows gives Nothing, not an empty
    ''' table.
    ''' </summary>
    Public Function SERVICE_DATA_ITEM_SEL_MMTABLEDEF(ByVal TABLENO As Integer) As DataTable
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_DATA_ITEM_SEL_MMTABLEDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.datatypeNumeric)
        Dim dt As DataTable = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same empty-to-Nothing rule as the other selectors, with the user number sent as numeric.
    ''' </summary>
    Public Function SERVICE_DATA_ITEM_SEL_MMUSER(ByVal USER_ID As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        With objRequest
            .RequestCommand = "SEL_MMUSER_FOR_USERID"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("USER_ID", USER_ID, DataRequest.datatype.datatypeNumeric)
        End With
        Dim dt As DataTable = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Builds a request and appends it to the caller's list without running anything; the list is
    ''' run later through SERVICE_DATA_ITEM_EXECUTE_TRANS. This overload takes an integer ALERT_REF,
    ''' calls a different procedure from the string overload and never sets the transactional or
    ''' commit flags.
    ''' </summary>
    Public Sub SERVICE_DATA_ITEM_DEL_MMALERT(ByRef TransactionList As ArrayList, ByVal ALERT_REF As Integer, ByVal TABLE_OWNER As Integer, ByVal ALERT_TYPE As String)
        Dim objRequest As New DataRequest(_Provider)
        With objRequest
            .RequestCommand = "SVR_WATCH_DOC_DEL_MMALERT"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.datatypeNumeric)
            .AddParameter("USER_ID", TABLE_OWNER, DataRequest.datatype.datatypeNumeric)
            .AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.datatypeString)
        End With
        TransactionList.Add(objRequest)
    End Sub
    ''' <summary>
    ''' When TransEnd is True, the request carries both the transactional and commit flags. With
    ''' False it is queued with neither, so the caller decides which queued request carries them.
    ''' </summary>
    Public Sub SERVICE_DATA_ITEM_DEL_MMALERT(ByRef TransactionList As ArrayList, ByVal ALERT_REF As String, ByVal TABLE_OWNER As Integer, ByVal ALERT_TYPE As String, ByVal TransEnd As Boolean)
        Dim objRequest As New DataRequest(_Provider)
        With objRequest
            .RequestCommand = "SVR_ITEM_DATA_DEL_MMALERT"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.datatypeString)
            .AddParameter("USER_ID", TABLE_OWNER, DataRequest.datatype.datatypeNumeric)
            .AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.datatypeString)
            If TransEnd = True Then
                .RequestTransactional = True
                .RequestCommit = True
            End If
        End With
        TransactionList.Add(objRequest)
    End Sub
    ''' <summary>
    ''' CREATE_DATE is taken from Now() when the request is queued, not when the list is executed.
    ''' ALERT_TYPE goes as a long string here, while the delete overloads send it as a plain string.
    ''' </summary>
    Public Sub SERVICE_DATA_ITEM_INS_MMALERT(ByRef TransactionList As ArrayList, ByVal USER_ID As Integer, ByVal ALERT_REF As String, ByVal ALERT_DESC As String, ByVal VERSION As String, ByVal ALERT_TYPE As String, ByVal TransEnd As Boolean)
        Dim objRequest As New DataRequest(_Provider)
        With objRequest
            .RequestCommand = "INS_MMALERTS"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("USER_ID", USER_ID, DataRequest.datatype.datatypeNumeric)
            .AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.datatypeLongString)
            .AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.datatypeString)
            .AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.datatypeLongString)
            .AddParameter("CREATE_DATE", Now(), DataRequest.datatype.datatypeDateTime)
            .AddParameter("VERSION", VERSION, DataRequest.datatype.datatypeString)
            If TransEnd = True Then
                .RequestTransactional = True
                .RequestCommit = True
            End If
        End With
        TransactionList.Add(objRequest)
    End Sub
    ''' <summary>
    ''' Runs every request queued in the list through the helper in one call and returns the
    ''' helper's integer unchanged. Nothing runs until this is called.
    ''' </summary>
    Public Function SERVICE_DATA_ITEM_EXECUTE_TRANS(ByRef TransactionList As ArrayList) As Integer
        Return _Helper.ExecuteNonQueryTransactional(TransactionList)
    End Function
    ''' <summary>
    ''' Unlike the earlier selectors, the helper's table is returned directly, so an empty table
    ''' stays empty rather than becoming Nothing.
    ''' </summary>
    Public Function SERVICE_TABLE_LIST() As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_SEL_TABLE_MMTABLEDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Returns the helper's table for one table number directly, with no empty-to-Nothing
    ''' conversion.
    ''' </summary>
    Public Function SERVICE_COLUMN_MMCOLUMNDEF(ByVal Table_No As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_SEL_COLUMN_MMCOLUMNDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", Table_No, PrivaNor.DataRequest.datatype.datatypeNumeric)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' The text runs exactly as given, with no parameters, so the caller builds the complete
    ''' statement.
    ''' </summary>
    Public Function SERVICE_DATA_MMDATA(ByVal StrQry As String) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = StrQry
        objRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' No return type is declared, so the result is an Object and is 0 on every call. The request
    ''' is only queued, not executed.
    ''' </summary>
    Public Function SERVICE_INS_MMDATA_RECAL_META(ByRef TransactionList As ArrayList, ByVal Table_No As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal Node_No As Integer, ByVal ColList As String, ByVal ValList As String)
        Dim objRequest As New DataRequest(_Provider)
        ' TimePeriod and ID get their single quotes doubled so they stay string literals, while
        ' ColList and ValList are inserted verbatim. They must therefore be matching
        ' comma-separated lists, with ValList already formatted as SQL literals. Example: Table_No
        ' 5, TimePeriod "Q1", ID "O'Neil", Node_No 2, ColList "COL1,COL2" and ValList "10,'x'"
        ' give INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,NODE_NO,COL1,COL2
        ' )VALUES(5,'Q1','O''Neil',2,10,'x').
        objRequest.RequestCommand = "INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,NODE_NO," & ColList & " )VALUES(" & Table_No & ",'" & Replace(TimePeriod, "'", "''") & "','" & Replace(ID, "'", "''") & "'," & Node_No & "," & ValList & ") "
        objRequest.RequestCommandType = CommandType.Text
        TransactionList.Add(objRequest)

        Return 0
    End Function
    ''' <summary>
    ''' Builds the same statement as SERVICE_INS_MMDATA_RECAL_META but runs it at once through
    ''' ExecuteNonQuery. The affected-row count is discarded and 0 is returned.
    ''' </summary>
    Public Function SERVICE_INS_MMDATA(ByRef TransactionList As ArrayList, ByVal Table_No As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal Node_No As Integer, ByVal ColList As String, ByVal ValList As String)
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,NODE_NO," & ColList & " )VALUES(" & Table_No & ",'" & Replace(TimePeriod, "'", "''") & "','" & Replace(ID, "'", "''") & "'," & Node_No & "," & ValList & ") "
        objRequest.RequestCommandType = CommandType.Text
        _Helper.ExecuteNonQuery(objRequest)
        Return 0
    End Function
    ''' <summary>
    ''' Runs the update immediately and returns 0 whatever the helper reports.
    ''' </summary>
    Public Function SERVICE_UPD_MMTABLEDEF(ByRef TransactionList As ArrayList, ByVal Table_No As Integer)
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_UPD_MMTABLEDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", Table_No, DataRequest.datatype.datatypeNumeric)
        _Helper.ExecuteNonQuery(objRequest)
        Return 0
    End Function
    ''' <summary>
    ''' The queued counterpart of SERVICE_UPD_MMTABLEDEF: its request always carries the
    ''' transactional and commit flags.
    ''' </summary>
    Public Sub SERVICE_UPD_MMTABLEDEF_RECALC_META(ByRef TransactionList As ArrayList, ByVal Table_No As Integer)
        '--------------------------------------------------------------------------------------
        Dim objRequest1 As New DataRequest(_Provider)
        objRequest1.RequestCommand = "SVR_UPD_MMTABLEDEF"
        objRequest1.RequestCommandType = CommandType.StoredProcedure
        objRequest1.RequestTransactional = True
        objRequest1.RequestCommit = True
        objRequest1.AddParameter("TABLENO", Table_No, DataRequest.datatype.datatypeNumeric)
        TransactionList.Add(objRequest1)
    End Sub
    '--------------------------------------------------------------------------------------
    Public Function SERVICE_DEL_MMDATA(ByVal Table_No As Integer, Optional ByRef TransactionList As ArrayList = Nothing) As Integer
        ' Works both ways: queued as part of a transaction or run on its own.
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_DEL_MMDATA"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", Table_No, DataRequest.datatype.datatypeNumeric)
        ' With a list, the request is appended and 0 is returned without touching the database.
        ' With Nothing, it runs now and the helper's count is returned.
        If Not TransactionList Is Nothing Then
            TransactionList.Add(objRequest)
            Return 0
        End If
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    '--------------------------------------------------------------------------------------
    Public Function All_Record_MMCOLUMNDEF(ByVal Table_No As Integer) As DataSet
        ' This empty DataSet is replaced by whatever the helper returns.
        Dim ds As New DataSet
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_ALL_MMCOLUMNDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", Table_No, DataRequest.datatype.datatypeNumeric)
        ' Marked non-transactional, so it is run directly rather than joined to a queued list.
        objRequest.RequestTransactional = False
        ds = CType(_Helper.ExecuteDataSet(objRequest), DataSet)
        If Not ds Is Nothing Then
            Return ds
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Runs at once and discards the helper's result, so callers get no count of cleared rows.
    ''' </summary>
    Public Sub ClearConnectData(ByVal TableId As Integer)
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "CLEAR_CONNECTDATA"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TableId, PrivaNor.DataRequest.datatype.datatypeNumeric)
        objRequest.RequestTransactional = False
        _Helper.ExecuteNonQuery(objRequest)
    End Sub
    ''' <summary>
    ''' The count comes back as text, and a Nothing from the helper becomes "0". USER_ID is an
    ''' Integer, so only digits are concatenated; for example, 7 gives "...where TABLE_OWNER=7".
    ''' </summary>
    Public Function GetNumberOfUserTables(ByVal USER_ID As Integer) As String
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "select count(*) as USER_TABLE_NUMBER from MMTABLEDEF where TABLE_OWNER=" & USER_ID
        objRequest.RequestCommandType = CommandType.Text
        objRequest.RequestTransactional = False
        Dim tblCount As String = _Helper.ExecuteAndReadString(objRequest, "USER_TABLE_NUMBER")
        If tblCount Is Nothing Then
            Return "0"
        Else
            Return tblCount
        End If
    End Function
    ''' <summary>
    ''' With no WHERE clause, this counts every row in MMTABLEDEF, using the same Nothing-to-"0"
    ''' fallback.
    ''' </summary>
    Public Function GetNumberOfUserTables() As String
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "select count(*) as USER_TABLE_NUMBER from MMTABLEDEF "
        objRequest.RequestCommandType = CommandType.Text
        objRequest.RequestTransactional = False
        Dim tblCount As String = _Helper.ExecuteAndReadString(objRequest, "USER_TABLE_NUMBER")
        If tblCount Is Nothing Then
            Return "0"
        Else
            Return tblCount
        End If
    End Function
    ''' <summary>
    ''' Returns the helper's string unchanged, with no fallback, unlike the count methods.
    ''' </summary>
    Public Function GetTableDescription(ByVal TABLE_NO As Integer) As String
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "Select TABLE_NAME from MMTABLEDEF Where TABLENO = " & TABLE_NO
        objRequest.RequestCommandType = CommandType.Text
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteAndReadString(objRequest, "TABLE_NAME")
    End Function
    ''' <summary>
    ''' Reads one column of one table definition; the result is whatever the helper reads, with no
    ''' default.
    ''' </summary>
    Public Function GetTimePeriod(ByVal TABLE_NO As Integer) As String
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "Select TIME_PERIOD from MMTABLEDEF Where TABLENO = " & TABLE_NO
        objRequest.RequestCommandType = CommandType.Text
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteAndReadString(objRequest, "TIME_PERIOD")
    End Function
    ''' <summary>
    ''' Lists the owner's active tables other than TABLENO. Quotes in the owner are doubled; for
    ''' example, owner "12" and table 4 give WHERE TABLE_OWNER='12' AND ACTIVE='Y' AND TABLENO NOT
    ''' IN(4).
    ''' </summary>
    Public Function GetTblNAme(ByVal TABLE_OWNER As String, ByVal TABLENO As Integer) As DataTable
        Dim objRequest As New PrivaNor.DataRequest(_Provider)
        objRequest.RequestCommand = "Select TABLENO,TABLE_NAME from MMTABLEDEF WHERE TABLE_OWNER='" & Replace(TABLE_OWNER, "'", "''") & "' AND ACTIVE='Y' AND TABLENO NOT IN(" & TABLENO & ")"
        objRequest.RequestCommandType = CommandType.Text
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
#End Region

End Class
