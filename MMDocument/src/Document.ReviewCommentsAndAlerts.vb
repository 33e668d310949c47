' Builds the database requests for document review comments, review alerts, review status and
' document watch lookups, each as a DataRequest aimed at a stored procedure or at SQL text. Write
' methods come in two forms. Those that take TransList only configure a request and append it to
' the caller's list, without touching the database. The _BYAUTHOR variants and the blob upsert
' execute at once through _Helper. A caller queues several requests and then hands the list to
' ExecuteTransactionListForDOCRvw, which passes it to _Helper.ExecuteNonQueryTransactional in a
' single call, while read methods run immediately and return a DataTable, a flag or a computed
' number.
Imports System.Data.SqlClient
Imports MM_Oracle_DBConnection
Partial Public NotInheritable Class Document
    Implements IDisposable
    ''' <summary>
    ''' Queues, without executing, a call to INS_MMDOCREVIEWCOMMENT that carries every comment
    ''' column. COMMENT and STATUS_RESPONSE are bound with the blob datatype rather than str.
    ''' STATUS_DATE, STATUS_BY and STATUS_RESPONSE are typed Object, so a caller can pass
    ''' DBNull.Value as well as a real value.
    ''' </summary>
    Public Sub INSERT_MMDOCREVIEWCOMMENT(ByRef TransList As ArrayList, ByVal DOC_NO As Object, ByVal USER_ID As Object, _
                                         ByVal VERSION As String, ByVal TYPE As String, ByVal PAGE_SECTION As String, _
                                         ByVal COMMENT As String, ByVal STATUS As String, ByVal STATUS_DATE As Object, _
                                         ByVal STATUS_BY As Object, ByVal STATUS_RESPONSE As Object, _
                                         Optional ByVal TransactionCommit As Boolean = False)
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "INS_MMDOCREVIEWCOMMENT"
        RequestObj.RequestCommandType = CommandType.StoredProcedure

        RequestObj.AddParameter("DOC_NO", DOC_NO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("VERSION", VERSION, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("TYPE", TYPE, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("PAGE_SECTION", PAGE_SECTION, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("COMMENT", COMMENT, PrivaNor.DataRequest.datatype.blob)
        RequestObj.AddParameter("STATUS", STATUS, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("STATUS_DATE", STATUS_DATE, PrivaNor.DataRequest.datatype.datetime)
        RequestObj.AddParameter("STATUS_BY", STATUS_BY, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("STATUS_RESPONSE", STATUS_RESPONSE, PrivaNor.DataRequest.datatype.blob)
        ' Both transaction flags are set only on this one request and only when TransactionCommit
        ' is True; otherwise the request keeps whatever defaults DataRequest gives those
        ' properties.
        If TransactionCommit = True Then
            RequestObj.RequestTransactional = True
            RequestObj.RequestCommit = True
        End If
        ' Nothing reaches the database here. The request waits in TransList after any entries
        ' already added, until the list is executed, for example by
        ' ExecuteTransactionListForDOCRvw.
        TransList.Add(RequestObj)

    End Sub
    ''' <summary>
    ''' Queues the removal of one comment, identified by the four values DOC_NO, USER_ID, VERSION
    ''' and COMMENTNO. Unlike the insert and update methods, the key values here are typed Integer
    ''' and String rather than Object.
    ''' </summary>
    Public Sub DELETE_MMDOCREVIEWCOMMNET(ByRef TransList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As String, _
                                         ByVal VERSION As String, ByVal COMMENTNO As Integer, _
                                         Optional ByVal TransactionCommit As Boolean = False)
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "DEL_MMDOCREVIEWCOMMENT"
        RequestObj.RequestCommandType = CommandType.StoredProcedure

        RequestObj.AddParameter("DOC_NO", DOC_NO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("VERSION", VERSION, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("COMMENTNO", COMMENTNO, PrivaNor.DataRequest.datatype.number)
        If TransactionCommit = True Then
            RequestObj.RequestTransactional = True
            RequestObj.RequestCommit = True
        End If
        TransList.Add(RequestObj)

    End Sub
    ''' <summary>
    ''' Queues an update that takes the same columns as INSERT_MMDOCREVIEWCOMMENT plus COMMENTNO,
    ''' placed after the three key values. Parameters are added in the same order as in the insert,
    ''' with COMMENTNO fourth.
    ''' </summary>
    Public Sub UPDATE_MMDOCREVIEWCOMMENT(ByRef TransList As ArrayList, ByVal DOC_NO As Object, ByVal USER_ID As Object, _
                                         ByVal VERSION As String, ByVal COMMENTNO As Integer, ByVal TYPE As String, _
                                         ByVal PAGE_SECTION As String, ByVal COMMENT As String, ByVal STATUS As String, _
                                         ByVal STATUS_DATE As Object, ByVal STATUS_BY As Object, _
                                         ByVal STATUS_RESPONSE As Object, Optional ByVal TransactionCommit As Boolean = False)

        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "UPD_MMDOCREVIEWCOMMENT"
        RequestObj.RequestCommandType = CommandType.StoredProcedure

        RequestObj.AddParameter("DOC_NO", DOC_NO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("VERSION", VERSION, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("COMMENTNO", COMMENTNO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("TYPE", TYPE, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("PAGE_SECTION", PAGE_SECTION, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("COMMENT", COMMENT, PrivaNor.DataRequest.datatype.blob)
        RequestObj.AddParameter("STATUS", STATUS, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("STATUS_DATE", STATUS_DATE, PrivaNor.DataRequest.datatype.datetime)
        RequestObj.AddParameter("STATUS_BY", STATUS_BY, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("STATUS_RESPONSE", STATUS_RESPONSE, PrivaNor.DataRequest.datatype.blob)
        If TransactionCommit = True Then
            RequestObj.RequestTransactional = True
            RequestObj.RequestCommit = True
        End If
        TransList.Add(RequestObj)
    End Sub
    ''' <summary>
    ''' Executes INS_UPD_DOC_RVW_BLOB at once through _Helper.ExecuteNonQuery instead of queuing it,
    ''' and returns that call's integer result. The byte array is bound with the image datatype, and
    ''' MODE is passed through unchanged for the procedure to act on.
    ''' </summary>
    Public Function INSERT_UPDATE_MMDOCREVIEWBLOB(ByRef TransList As ArrayList, ByVal USER_ID As String, ByVal DOC_NO As Integer, _
                                                  ByVal VERSION As String, _
                                                  ByVal DOC_BLOB() As Byte, ByVal BLOB_NAME As String, ByVal MODE As String) As Integer
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "INS_UPD_DOC_RVW_BLOB"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("VERSION", VERSION, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("MODE", MODE, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("DOC_BLOB", DOC_BLOB, PrivaNor.DataRequest.datatype.image)
        RequestObj.AddParameter("BLOB_NAME", BLOB_NAME, PrivaNor.DataRequest.datatype.str)
        INSERT_UPDATE_MMDOCREVIEWBLOB = _Helper.ExecuteNonQuery(RequestObj)
    End Function

    ''' <summary>
    ''' Computes the next comment number for one reviewer's comments on one document version. For
    ''' example, if existing COMMENTNO values are 1, 2 and 5, the query yields 5 and the method
    ''' returns 6.
    ''' </summary>
    Public Function SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT(ByVal USER_ID As String, ByVal VERSION As String, ByVal DOC_NO As Integer) As Integer
        Dim RetData As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        ' Stays 0 only when the helper returns Nothing or a table with no rows, so a 0 result
        ' means the lookup itself produced nothing.
        SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT = 0
        ' The SQL text is built by concatenation. DOC_NO is an Integer, so it renders as plain
        ' digits. Each string is wrapped in single quotes with every embedded quote doubled, so
        ' ab'c becomes 'ab''c' and the literal stays closed.
        RequestObj.RequestCommand = "SELECT MAX(COMMENTNO) AS MAX_COMMENTNO " & _
                                    "FROM MMDOCREVIEWCOMMENT WHERE DOC_NO = " & DOC_NO & " AND USER_ID ='" & _
                                    Replace(USER_ID, "'", "''") & "' AND VERSION = '" & Replace(VERSION, "'", "''") & "'"
        RequestObj.RequestCommandType = CommandType.Text
        RetData = _Helper.ExecuteDataTable(RequestObj)
        If RetData IsNot Nothing Then
            If RetData.Rows.Count > 0 Then
                ' MAX over no matching rows still returns one row, holding NULL, so a reviewer's
                ' first comment on a version takes the Else branch and gets 1.
                If Not IsDBNull(RetData.Rows(0).Item("MAX_COMMENTNO")) Then
                    ' Item returns Object, so the +1 is late-bound and the sum is converted to
                    ' Integer on assignment.
                    SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT = RetData.Rows(0).Item("MAX_COMMENTNO") + 1
                Else
                    SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT = 1
                End If
            End If

        End If

    End Function
    ''' <summary>
    ''' Unlike most lookups in this class, USER_ID is an Integer here and is bound as a number.
    ''' </summary>
    Public Function SELECT_MMUSER_FOR_DOCRVW(ByVal USER_ID As Integer) As DataTable
        Dim RetData As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        RequestObj.RequestCommand = "SEL_MMUSER_FOR_USERID"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.number)
        RetData = _Helper.ExecuteDataTable(RequestObj)
        ' An empty table is turned into Nothing, so callers test only for Nothing rather than also
        ' checking Rows.Count.
        If RetData IsNot Nothing Then
            If RetData.Rows.Count > 0 Then
                Return RetData
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Reports whether SEL_MMALERT_FOR_DOC_RVW returns at least one row for the user, reference and
    ''' action type. The Boolean comes back boxed in Object because of the declared return type.
    ''' </summary>
    Public Function ALERT_EXISTS_FOR_DOC_REVIEW(ByVal USER_ID As String, ByVal ALERT_REF As String, ByVal ACTION_TYPE As String) As Object
        Dim RetData As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        Dim EXISTS As Boolean

        EXISTS = False

        RequestObj.RequestCommand = "SEL_MMALERT_FOR_DOC_RVW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ALERT_REF", ALERT_REF, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ACTION_TYPE", ACTION_TYPE, PrivaNor.DataRequest.datatype.str)

        RetData = _Helper.ExecuteDataTable(RequestObj)
        ' A Nothing result and an empty table both leave EXISTS False, so a failed lookup reads
        ' the same as "no alert".
        If RetData IsNot Nothing Then
            If RetData.Rows.Count > 0 Then
                EXISTS = True
            End If
        End If
        ALERT_EXISTS_FOR_DOC_REVIEW = EXISTS
    End Function
    ''' <summary>
    ''' Same existence test as ALERT_EXISTS_FOR_DOC_REVIEW, but keyed only on USER_ID and returned
    ''' as a plain Boolean.
    ''' </summary>
    Public Function ALERT_EXISTS_FOR_DOCRVW_NOPENDING(ByVal USER_ID As String) As Boolean
        Dim RetData As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        Dim EXISTS As Boolean

        EXISTS = False

        RequestObj.RequestCommand = "SEL_ALERT_FORDOCRVW_NOPENDING"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)

        RetData = _Helper.ExecuteDataTable(RequestObj)
        If RetData IsNot Nothing Then
            If RetData.Rows.Count > 0 Then
                EXISTS = True
            End If
        End If
        ALERT_EXISTS_FOR_DOCRVW_NOPENDING = EXISTS
    End Function
    Public Function SELECT_DOCRVWCOMMENT_FOR_REVIEWER(ByVal DOC_NO As Integer, ByVal VERSION As String) As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        ' This assignment is overridden by the Return below. The caller gets the helper's result
        ' as is, so an empty table is not converted to Nothing here, unlike
        ' SELECT_MMUSER_FOR_DOCRVW.
        SELECT_DOCRVWCOMMENT_FOR_REVIEWER = Nothing
        RequestObj.RequestCommand = "SEL_DOCRVWCOMNT_FOR_UNQ_RVWR"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("VERSION", VERSION, PrivaNor.DataRequest.datatype.str)

        Return _Helper.ExecuteDataTable(RequestObj)
    End Function
    ''' <summary>
    ''' Immediate counterpart of DELETE_MMALERT_FOR_DOC_REVIEW. It calls the same procedure with the
    ''' same three parameters, but executes through _Helper.ExecuteNonQuery and returns its integer.
    ''' </summary>
    Public Function DELETE_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(ByVal USER_ID As String, ByVal ALERT_REF As String, ByVal ACTION_TYPE As String, Optional ByVal TransactionCommit As Boolean = False) As Integer
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        RequestObj.RequestCommand = "DEL_MMALERT_FOR_DOC_RVW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure

        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ALERT_REF", ALERT_REF, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ACTION_TYPE", ACTION_TYPE, PrivaNor.DataRequest.datatype.str)
        DELETE_MMALERT_FOR_DOC_REVIEW_BYAUTHOR = _Helper.ExecuteNonQuery(RequestObj)
    End Function
    ''' <summary>
    ''' Queued form of the alert delete. It goes into TransList so it can run together with other
    ''' queued review changes.
    ''' </summary>
    Public Sub DELETE_MMALERT_FOR_DOC_REVIEW(ByRef TransList As ArrayList, _
                                             ByVal USER_ID As String, _
                                             ByVal ALERT_REF As String, _
                                             ByVal ACTION_TYPE As String, _
                                             Optional ByVal TransactionCommit As Boolean = False)

        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "DEL_MMALERT_FOR_DOC_RVW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure

        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ALERT_REF", ALERT_REF, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ACTION_TYPE", ACTION_TYPE, PrivaNor.DataRequest.datatype.str)

        If TransactionCommit = True Then
            RequestObj.RequestTransactional = True
            RequestObj.RequestCommit = True
        End If
        TransList.Add(RequestObj)
    End Sub
    ''' <summary>
    ''' Returns the helper's table directly; callers must handle both Nothing and an empty table.
    ''' </summary>
    Public Function SELECT_MMDOC_FOR_DOC_RVW(ByVal DOC_NO As Integer) As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        RequestObj.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, PrivaNor.DataRequest.datatype.number)
        Return _Helper.ExecuteDataTable(RequestObj)
    End Function
    ''' <summary>
    ''' DISTINCT yields each document number once, even when the user has several review rows for
    ''' the same document. USER_ID is quoted with embedded quotes doubled, as in
    ''' SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT.
    ''' </summary>
    Public Function SELECT_DOCRVW_FOR_USERID(ByVal USER_ID As String) As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        RequestObj.RequestCommand = "SELECT DISTINCT DOC_NO FROM MMDOCREVIEW WHERE USER_ID = '" & Replace(USER_ID, "'", "''") & "'"
        RequestObj.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteDataTable(RequestObj)
    End Function
    ''' <summary>
    ''' Queued form of the per-user delete through DEL_ALERT_FORDOCRVW_NOPENDING, which takes only
    ''' USER_ID.
    ''' </summary>
    Public Sub DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING(ByRef TransList As ArrayList, ByVal USER_ID As String, Optional ByVal TransactionCommit As Boolean = False)
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "DEL_ALERT_FORDOCRVW_NOPENDING"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)

        If TransactionCommit = True Then
            RequestObj.RequestTransactional = True
            RequestObj.RequestCommit = True
        End If
        TransList.Add(RequestObj)
    End Sub
    ''' <summary>
    ''' Runs the same procedure as DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING immediately and returns
    ''' the helper's integer.
    ''' </summary>
    Public Function DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING_BYAUTHOR(ByVal USER_ID As String, Optional ByVal TransactionCommit As Boolean = False) As Integer
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        RequestObj.RequestCommand = "DEL_ALERT_FORDOCRVW_NOPENDING"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.str)
        DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING_BYAUTHOR = _Helper.ExecuteNonQuery(RequestObj)
    End Function
    ''' <summary>
    ''' TransList is passed ByVal here, unlike the other queuing methods. ArrayList is a reference
    ''' type, so the Add below still lands in the caller's list; only reassigning the parameter
    ''' would be invisible to the caller.
    ''' </summary>
    Public Sub UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(ByVal TransList As ArrayList, ByVal DOC_NO As Integer, _
                                              ByVal USER_ID As String, ByVal STATUS As String, _
                                              Optional ByVal TransactionCommit As Boolean = False)
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "UPD_MMDOCREVIEW_FOR_DOC_RVW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("USER_ID ", USER_ID, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("STATUS", STATUS, PrivaNor.DataRequest.datatype.str)
        If TransactionCommit = True Then
            RequestObj.RequestTransactional = True
            RequestObj.RequestCommit = True
        End If
        TransList.Add(RequestObj)
    End Sub

    ''' <summary>
    ''' Executes INS_MMALERT_FOR_DOC_RVW at once and returns the helper's integer. USER_ID is an
    ''' Integer bound as a number, while the alert delete and exists methods take it as a string.
    ''' </summary>
    Public Function INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, _
                                                 ByVal ALERT_REF As String, ByVal ALERT_DESC As String, _
                                                 ByVal CREATE_DATE As DateTime, ByVal VERSION As String) As Integer
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "INS_MMALERT_FOR_DOC_RVW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("ALERT_TYPE", ALERT_TYPE, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ALERT_REF", ALERT_REF, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ALERT_DESC", ALERT_DESC, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("CREATE_DATE", CREATE_DATE, PrivaNor.DataRequest.datatype.datetime)
        RequestObj.AddParameter("VERSION", VERSION, PrivaNor.DataRequest.datatype.str)
        INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR = _Helper.ExecuteNonQuery(RequestObj)
    End Function
    ''' <summary>
    ''' Queued form of the alert insert, with the same six parameters in the same order as
    ''' INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR.
    ''' </summary>
    Public Sub INSERT_MMALERT_FOR_DOC_REVIEW(ByVal TransList As ArrayList, ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, _
                                                 ByVal ALERT_REF As String, ByVal ALERT_DESC As String, _
                                                 ByVal CREATE_DATE As DateTime, ByVal VERSION As String, _
                                                 Optional ByVal TransactionCommit As Boolean = False)

        Dim RequestObj As New PrivaNor.DataRequest(_Provider)
        RequestObj.RequestCommand = "INS_MMALERT_FOR_DOC_RVW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure

        RequestObj.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("ALERT_TYPE", ALERT_TYPE, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ALERT_REF", ALERT_REF, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("ALERT_DESC", ALERT_DESC, PrivaNor.DataRequest.datatype.str)
        RequestObj.AddParameter("CREATE_DATE", CREATE_DATE, PrivaNor.DataRequest.datatype.datetime)
        RequestObj.AddParameter("VERSION", VERSION, PrivaNor.DataRequest.datatype.str)
            If TransactionCommit = True Then
                RequestObj.RequestTransactional = True
                RequestObj.RequestCommit = True
            End If
            TransList.Add(RequestObj)

    End Sub
    ''' <summary>
    ''' Hands the whole list of queued requests to the helper in one call and returns its integer
    ''' result unchanged. The method reads the list and does not modify or clear it.
    ''' </summary>
    Public Function ExecuteTransactionListForDOCRvw(ByRef TransList As ArrayList) As Integer
        Dim RET_VAL As Integer
        RET_VAL = _Helper.ExecuteNonQueryTransactional(TransList)
        Return (RET_VAL)
    End Function
    ''' <summary>
    ''' Delegates cleanup to the Boolean Dispose overload with True, then tells the garbage
    ''' collector not to run the finalizer for this instance.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Takes no parameters and returns the helper's table as is, so the result may be Nothing or
    ''' empty.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_SEL_MMDOC() As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        RequestObj.RequestCommand = "SVR_WATCH_DOC_SEL_MMDOC"
        RequestObj.RequestCommandType = CommandType.StoredProcedure

        Return _Helper.ExecuteDataTable(RequestObj)
    End Function
    ''' <summary>
    ''' Looks up watch entries by item number and watch type. Like SELECT_MMUSER_FOR_DOCRVW, it
    ''' turns an empty table into Nothing, so callers need only one check.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_SEL_MMWATCH(ByVal ITEM_NO As Integer, ByVal WATCH_TYPE As String) As DataTable
        Dim RetData As DataTable
        Dim RequestObj As New PrivaNor.DataRequest(_Provider)

        RequestObj.RequestCommand = "SVR_WATCH_DOC_SEL_MMWATCH"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("ITEM_NO", ITEM_NO, PrivaNor.DataRequest.datatype.number)
        RequestObj.AddParameter("WATCH_TYPE", WATCH_TYPE, PrivaNor.DataRequest.datatype.str)
        RetData = _Helper.ExecuteDataTable(RequestObj)
        If RetData IsNot Nothing Then
            If RetData.Rows.Count > 0 Then
                Return RetData
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

End Class
