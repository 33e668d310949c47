Imports PrivaNor
''' <summary>
''' Each public method builds a DataRequest for the current provider name and hands it to _Helper,
''' so every call depends on the constructor having recognised the provider.
''' </summary>
Public NotInheritable Class Audit
    Implements IDisposable

    ''' <summary>
    ''' Declared without a type, so it is Object, and every ConnectionString and Execute call on it
    ''' is resolved at run time against whichever helper the constructor created.
    ''' </summary>
    Private _Helper
    Private _Provider As String

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        MyBase.New()
        ' Only the two exact names "Oracle" and "SqlServer" are matched; any other value leaves
        ' both _Provider and _Helper as Nothing.
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper()
                _Helper.ConnectionString = Connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper()
                _Helper.ConnectionString = Connection
        End Select
    End Sub

    Public Property Provider()
        Get
            Return _Provider
        End Get
        Set(ByVal value)
            ' Changing this afterwards affects only the provider name given to new DataRequest
            ' objects; _Helper stays the one chosen in the constructor.
            _Provider = CStr(value)
        End Set
    End Property
    Public Property Connection()
        Get
            ' Reads straight from the helper, so there is no separate copy to keep in step.
            Return _Helper.ConnectionString
        End Get
        Set(ByVal value)
            _Helper.ConnectionString = value
        End Set
    End Property
    Public Function INSERT_AUDIT(ByVal AUDIT_USER_ID As Integer, _
    ByVal AUDIT_DATETIME As Date, _
    ByVal AUDIT_TYPE As String, _
    ByVal AUDIT_ITEM_REF As String, _
    ByVal AUDIT_DESCRIPTION As String, _
    ByVal AUDIT_REC_ID As String, _
    ByVal AUDIT_TIMEPERIOD As String, _
    ByVal AUDIT_VERSION As String, _
    ByVal AUDIT_EVENT As String) As Integer

        ' The 0 is overwritten by whatever ExecuteNonQuery returns; it remains only if that call
        ' throws before assigning.
        INSERT_AUDIT = 0
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "INS_MMAUDIT"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("USER_ID", AUDIT_USER_ID, DataRequest.datatype.int_)
        req.AddParameter("DATETIME", AUDIT_DATETIME, DataRequest.datatype.date_)
        req.AddParameter("AUDIT_TYPE", AUDIT_TYPE, DataRequest.datatype.varchar)
        req.AddParameter("ITEM_REF", AUDIT_ITEM_REF, DataRequest.datatype.varchar)
        ' Description goes as a clob, unlike the varchar description sent by INSERT_MMFORUM, so
        ' long audit text is passed in that form.
        req.AddParameter("DESCRIPTION", AUDIT_DESCRIPTION, DataRequest.datatype.clob)
        req.AddParameter("REC_ID", AUDIT_REC_ID, DataRequest.datatype.varchar)
        req.AddParameter("TIMEPERIOD", AUDIT_TIMEPERIOD, DataRequest.datatype.varchar)
        req.AddParameter("VERSION", AUDIT_VERSION, DataRequest.datatype.varchar)
        req.AddParameter("EVENT", AUDIT_EVENT, DataRequest.datatype.varchar)
        ' Set explicitly to False, unlike the forum and raw-query calls, which leave it at its
        ' DataRequest default.
        req.RequestTransactional = False
        INSERT_AUDIT = _Helper.ExecuteNonQuery(req)
    End Function

    Public Function Get_Audit(ByVal SEARCH_USER_ID As String, _
    ByVal SEARCH_DATETIME_FROM As String, _
    ByVal SEARCH_DATETIME_TO As String, _
    ByVal SEARCH_TYPE As String, _
    ByVal SEARCH_REF As String, _
    ByVal SEARCH_VERSION As String, _
    ByVal SEARCH_EVENT As String, _
    ByVal SEARCH_ITEM_REF As String) As DataTable

        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_MMAUDIT"
        req.RequestCommandType = CommandType.StoredProcedure
        ' The date bounds are passed as strings, not dates, so their format is left to the
        ' SEL_MMAUDIT procedure; parameters are added in this order, not in the signature's order.
        req.AddParameter("SEARCH_FROM_DATETIME", SEARCH_DATETIME_FROM, DataRequest.datatype.varchar)
        req.AddParameter("SEARCH_TO_DATETIME", SEARCH_DATETIME_TO, DataRequest.datatype.varchar)
        ' The user id arrives as a String but is declared as an int_ parameter.
        req.AddParameter("SEARCH_USER", SEARCH_USER_ID, DataRequest.datatype.int_)
        req.AddParameter("SEARCH_TYPE", SEARCH_TYPE, DataRequest.datatype.varchar)
        req.AddParameter("SEARCH_REF", SEARCH_REF, DataRequest.datatype.varchar)
        req.AddParameter("SEARCH_EVENT", SEARCH_EVENT, DataRequest.datatype.varchar)
        req.AddParameter("SEARCH_ITEM_REF", SEARCH_ITEM_REF, DataRequest.datatype.varchar)
        req.AddParameter("SEARCH_VERSION", SEARCH_VERSION, DataRequest.datatype.varchar)
        req.RequestTransactional = False
        Get_Audit = _Helper.ExecuteDataTable(req)
    End Function

    Public Function Del_Audit(ByVal SEARCH_USER_ID As String, _
   ByVal SEARCH_DATETIME_FROM As String, _
   ByVal SEARCH_DATETIME_TO As String, _
   ByVal SEARCH_TYPE As String, _
   ByVal SEARCH_REF As String, _
   ByVal SEARCH_VERSION As String, _
   ByVal SEARCH_EVENT As String, _
   ByVal SEARCH_ITEM_REF As String) As Integer

        Dim result As String = ""
        ' Both bounds go through SQL Server style 103 (day/month/year), and the To value has
        ' 23:59:59 appended so the whole end day is included; e.g. To = X gives "<= 'X 23:59:59'".
        ' Doubling each single quote keeps values inside their literals, so a'b becomes 'a''b'.
        result = "DELETE from MMAUDIT WHERE convert(datetime,DATETIME,103) <='" & Replace(SEARCH_DATETIME_TO, "'", "''") & " 23:59:59' and convert(datetime,DATETIME,103) >= '" & Replace(SEARCH_DATETIME_FROM, "'", "''") & "'"
        ' Each optional filter is appended only when its argument is non-empty, so with all of
        ' them empty every row in the date range is deleted.
        If (SEARCH_TYPE <> "") Then result = result & "and AUDIT_TYPE = '" & Replace(SEARCH_TYPE, "'", "''") & "'"
        If (SEARCH_EVENT <> "") Then result = result & "and EVENT = '" & Replace(SEARCH_EVENT, "'", "''") & "'"
        If (SEARCH_VERSION <> "") Then result = result & "and VERSION = '" & Replace(SEARCH_VERSION, "'", "''") & "'"
        If (SEARCH_USER_ID <> "") Then result = result & "and USER_ID = '" & Replace(SEARCH_USER_ID, "'", "''") & "'"
        If (SEARCH_ITEM_REF <> "") Then result = result & "and ITEM_REF = '" & Replace(SEARCH_ITEM_REF, "'", "''") & "'"
        ' SEARCH_REF is a substring match on DESCRIPTION via LIKE with % on both sides; any % or _
        ' inside the value still act as wildcards.
        If (SEARCH_REF <> "") Then result = result & " and DESCRIPTION LIKE '%" & Replace(SEARCH_REF, "'", "''") & "%'"
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = result
        req.RequestCommandType = CommandType.Text
        req.RequestTransactional = False
        ' Returns the helper's ExecuteNonQuery result for the text command.
        Del_Audit = _Helper.ExecuteNonQuery(req)
    End Function

    Public Function SELECT_NODE_DESCRIPTION(ByVal articleId As Integer) As DataTable


        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_NODE_DESC"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("NODE_NUM", articleId, DataRequest.datatype.int_)

        SELECT_NODE_DESCRIPTION = _Helper.ExecuteDataTable(req)

    End Function

    Public Function SELECT_GETFORUM(ByVal articleId As Integer, ByVal id As Integer) As DataTable


        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_GETFORUM"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("ArticleId", articleId, DataRequest.datatype.int_)
        req.AddParameter("ID", id, DataRequest.datatype.int_)

        SELECT_GETFORUM = _Helper.ExecuteDataTable(req)

    End Function
    Public Function SELECT_SHOWFORUM(ByVal articleId As Integer, ByVal root As Integer) As DataTable


        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_SHOWFORUM"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("ArticleId", articleId, DataRequest.datatype.int_)
        req.AddParameter("Root", root, DataRequest.datatype.int_)
        ' Only the Oracle path sends a third integer parameter, fixed at 0.
        If _Provider = "Oracle" Then
            req.AddParameter("bk", 0, DataRequest.datatype.int_)
        End If

        SELECT_SHOWFORUM = _Helper.ExecuteDataTable(req)

    End Function


    Public Function DeleteForumData(ByVal ArticleId As Integer, ByVal root As Integer) As Boolean

        DeleteForumData = False
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "DEL_FORUM"
        req.RequestCommandType = CommandType.StoredProcedure
        req.AddParameter("ArticleId", ArticleId, DataRequest.datatype.int_)
        req.AddParameter("Root", root, DataRequest.datatype.int_)
        ' The helper's ExecuteNonQuery result decides the outcome.
        Dim iRet As Integer = _Helper.ExecuteNonQuery(req)
        ' Success means exactly 0 is returned: 0 gives True, and any other value, such as 3, gives
        ' False.
        If iRet = 0 Then
            DeleteForumData = True
        Else
            DeleteForumData = False
        End If
    End Function

    Public Function getTablenames() As DataTable

        Dim req As New DataRequest(_Provider)
        ' Reads the standard INFORMATION_SCHEMA.TABLES view and keeps only BASE TABLE rows, so
        ' views are left out.
        req.RequestCommand = "SELECT * FROM Information_Schema.Tables where Table_Type = 'BASE TABLE'"
        req.RequestCommandType = CommandType.Text
        getTablenames = _Helper.ExecuteDataTable(req)
    End Function

    ''' <summary>
    ''' TableWrite, saveData, saveNewData and DeleteData run the given text unchanged and return the
    ''' helper's ExecuteNonQuery result; they differ only in name.
    ''' </summary>
    Public Function TableWrite(ByVal query As String) As Integer
        TableWrite = 0
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        TableWrite = _Helper.ExecuteNonQuery(req)
    End Function

    ''' <summary>
    ''' The reader is returned open and the class keeps no reference to it, so only the caller can
    ''' close it.
    ''' </summary>
    Public Function SELECT_USER_INFO(ByVal userid As String) As IDataReader
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "SEL_MMUSER_FOR_USERID"
        req.RequestCommandType = CommandType.StoredProcedure
        ' Unlike the audit methods, the user id is sent as varchar here.
        req.AddParameter("USER_ID", userid, DataRequest.datatype.varchar)
        SELECT_USER_INFO = _Helper.ExecuteReader(req)

    End Function

    ''' <summary>
    ''' getValue and getData both run the text as given and return an open reader the caller must
    ''' close.
    ''' </summary>
    Public Function getValue(ByVal query As String) As IDataReader
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        getValue = _Helper.ExecuteReader(req)
    End Function

    Public Function getData(ByVal query As String) As IDataReader
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        getData = _Helper.ExecuteReader(req)
    End Function

    Public Function saveData(ByVal query As String) As Integer
        saveData = 0
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        saveData = _Helper.ExecuteNonQuery(req)
    End Function

    Public Function saveNewData(ByVal query As String) As Integer
        saveNewData = 0
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        saveNewData = _Helper.ExecuteNonQuery(req)
    End Function

    Public Function DeleteData(ByVal query As String) As Integer
        DeleteData = 0
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        DeleteData = _Helper.ExecuteNonQuery(req)
    End Function

    ''' <summary>
    ''' Returns a DataSet, so a query yielding several result sets keeps each one as a separate
    ''' table.
    ''' </summary>
    Public Function getDatabyPaging(ByVal query As String) As DataSet
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        getDatabyPaging = _Helper.ExecuteDataSet(req)
    End Function

    Public Function getCheck(ByVal query As String) As Integer
        getCheck = 0
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = query
        req.RequestCommandType = CommandType.Text
        ' The scalar result is converted to Integer through late binding, so the query's first
        ' column of the first row must be convertible to a number.
        getCheck = _Helper.ExecuteScalar(req)
    End Function

    ''' <summary>
    ''' Argument order here matches the order in which parameters are added below.
    ''' </summary>
    Public Function INSERT_MMFORUM(ByVal mParentId As Integer, _
    ByVal mArticleId As Integer, _
    ByVal mTitle As String, _
    ByVal userid As Integer, _
    ByVal mDescription As String, _
    ByVal mIndent As Integer, _
    ByVal mCommentType As Integer) As Integer

        INSERT_MMFORUM = 0
        Dim req As New DataRequest(_Provider)
        req.RequestCommand = "INS_MMFORUM"
        req.RequestCommandType = CommandType.StoredProcedure

        req.AddParameter("PARENTID", mParentId, DataRequest.datatype.int_)
        req.AddParameter("ARTICLEID", mArticleId, DataRequest.datatype.int_)
        req.AddParameter("TITLE", mTitle, DataRequest.datatype.varchar)
        req.AddParameter("USERID", userid, DataRequest.datatype.int_)
        ' Sent as varchar, not clob as in INSERT_AUDIT.
        req.AddParameter("DESCRIPTION", mDescription, DataRequest.datatype.varchar)
        req.AddParameter("INDENT", mIndent, DataRequest.datatype.int_)
        req.AddParameter("COMMENTTYPE", mCommentType, DataRequest.datatype.int_)

        INSERT_MMFORUM = _Helper.ExecuteNonQuery(req)
    End Function
#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Sub Dispose(ByVal disposing As Boolean)
        ' On the first call with disposing True the reference to the helper is dropped; any method
        ' called afterwards dereferences Nothing and fails.
        If Not Me.disposedValue Then
            If disposing Then
                _Helper = Nothing
            End If
        End If
        ' Set regardless of the disposing flag, so later calls do nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
