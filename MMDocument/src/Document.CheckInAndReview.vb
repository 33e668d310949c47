' Builds the database requests behind document check-in, check-out and review/approval, and runs
' them through the class's shared _Provider and _Helper. Most methods do not touch the database:
' each builds one DataRequest, binds its arguments, and appends it to a caller-owned ArrayList.
' ExecuteCheckInTransction or ExecuteTransactionsForDocApproveReview then passes that whole list
' to _Helper.ExecuteNonQueryTransactional in a single call. A check-in caller would typically
' queue the history snapshot, then the blob update, then the document update, and then execute the
' list. Check-out and the select methods run at once and return their result directly.
Imports PrivaNor
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.DBNull

Partial Public NotInheritable Class Document
    Implements IDisposable
#Region " Local Variables "

#End Region

    'BLOB UPDATES FOR CHECKIN
    Public Sub CopyMMdocumentToMmDocHistForCheckIn(ByVal DOC_NO As Integer, ByRef RequestObjList As ArrayList, Optional ByVal Version As String = Nothing)
        ' Queues an INS_MMDOCHIST request that copies the document's current metadata row and
        ' stored blob into history. Both reads run immediately, so the history row holds the
        ' values present when this method is called, even though the insert waits in
        ' RequestObjList. Call it before the check-in list is executed, or the snapshot will
        ' already hold the new content. Version is accepted but never bound.
        Dim DocRequest As DataRequest
        Dim dtDocument As DataTable
        Dim dt As DataTable
        Dim Node_num As Integer = 0
        Dim DOC_BLOB() As Byte = Nothing
        Dim RequestObj As DataRequest
        RequestObj = New DataRequest(_Provider)
        RequestObj.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)

        ' The metadata read runs immediately on its own, not as part of the queued batch.
        RequestObj.RequestTransactional = False
        ' Rows(0) is read below with no row-count check, so DOC_NO must match an existing
        ' document.
        dtDocument = _Helper.ExecuteDataTable(RequestObj)

        'get blob data
        RequestObj = Nothing
        RequestObj = New DataRequest(_Provider)
        RequestObj.RequestCommand = "SEL_DOC_IN_BLOB"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.RequestTransactional = False
        RequestObj.AddParameter("DOC_No", DOC_NO, DataRequest.datatype._Integer)
        ' The blob comes from a separate procedure, so a document can have metadata and no blob.
        dt = _Helper.ExecuteDataTable(RequestObj)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' A missing row or a DBNull blob leaves DOC_BLOB as Nothing, and it is then bound
                ' as Nothing below.
                DOC_BLOB = IIf(Not IsDBNull(dt.Rows(0).Item("DOC_BLOB")), dt.Rows(0).Item("DOC_BLOB"), Nothing)
            End If
        End If

        'insert record in mmdochist
        RequestObj = Nothing
        DocRequest = New DataRequest(_Provider)
        DocRequest.RequestCommand = "INS_MMDOCHIST"
        DocRequest.RequestCommandType = CommandType.StoredProcedure
        ' Each DBNull column is turned into Nothing before binding. IIf evaluates both branches,
        ' so Rows(0) is read twice per field. History CREATE_DATE is taken from the document's
        ' DOC_DATETIME column.
        DocRequest.AddParameter("DOC_NO", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_NO")), Nothing, dtDocument.Rows(0).Item("DOC_NO")), DataRequest.datatype._Integer)
        DocRequest.AddParameter("VERSION", IIf(IsDBNull(dtDocument.Rows(0).Item("VERSION")), Nothing, dtDocument.Rows(0).Item("VERSION")), DataRequest.datatype._varchar)
        DocRequest.AddParameter("DOC_REF", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_REF")), Nothing, dtDocument.Rows(0).Item("DOC_REF")), DataRequest.datatype._varchar)
        DocRequest.AddParameter("DOC_DESC", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_DESC")), Nothing, dtDocument.Rows(0).Item("DOC_DESC")), DataRequest.datatype._varchar)
        DocRequest.AddParameter("DOC_TYPE", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_TYPE")), Nothing, dtDocument.Rows(0).Item("DOC_TYPE")), DataRequest.datatype._Integer)
        DocRequest.AddParameter("SYNOPSIS", IIf(IsDBNull(dtDocument.Rows(0).Item("SYNOPSIS")), Nothing, dtDocument.Rows(0).Item("SYNOPSIS")), DataRequest.datatype._varchar)
        DocRequest.AddParameter("CREATE_DATE", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_DATETIME")), Nothing, dtDocument.Rows(0).Item("DOC_DATETIME")), DataRequest.datatype._datetime)
        DocRequest.AddParameter("CREATED_BY", IIf(IsDBNull(dtDocument.Rows(0).Item("CREATED_BY")), Nothing, dtDocument.Rows(0).Item("CREATED_BY")), DataRequest.datatype._varchar)
        DocRequest.AddParameter("SUBMISSION_URL", IIf(IsDBNull(dtDocument.Rows(0).Item("SUBMISSION_URL")), Nothing, dtDocument.Rows(0).Item("SUBMISSION_URL")), DataRequest.datatype._varchar)
        DocRequest.AddParameter("SUBMISSION_DATE", IIf(IsDBNull(dtDocument.Rows(0).Item("SUBMISSION_DATE")), Nothing, dtDocument.Rows(0).Item("SUBMISSION_DATE")), DataRequest.datatype._datetime)
        DocRequest.AddParameter("SUBMISSION_BY", IIf(IsDBNull(dtDocument.Rows(0).Item("SUBMISSION_BY")), Nothing, dtDocument.Rows(0).Item("SUBMISSION_BY")), DataRequest.datatype._varchar)
        ' NODE_NUM is passed through as read, with no DBNull test.
        DocRequest.AddParameter("NODE_NUM", dtDocument.Rows(0).Item("NODE_NUM"), DataRequest.datatype._Integer)
        DocRequest.AddParameter("DOC_BLOB", IIf(Not DOC_BLOB Is Nothing, DOC_BLOB, Nothing), DataRequest.datatype._Binary)
        ' Only queued here; nothing is written until the list is executed.
        RequestObjList.Add(DocRequest)

    End Sub
    ''' <summary>
    ''' Queues UPD_MMDOCBLOB to replace the stored content of DOC_NO with DOC_BLOB. It runs only
    ''' when the list is executed.
    ''' </summary>
    Public Sub UpdateMMDocBlobForCheckIn(ByRef RequestObjList As ArrayList, ByVal DOC_NO As Integer, ByVal DOC_BLOB() As Byte)
        Dim RowCount As Integer = 0
        Dim DocRequest As DataRequest = New DataRequest(_Provider)
        DocRequest.RequestCommand = "UPD_MMDOCBLOB"
        DocRequest.RequestCommandType = CommandType.StoredProcedure
        DocRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        DocRequest.AddParameter("DOC_BLOB", DOC_BLOB, DataRequest.datatype._Binary)
        RequestObjList.Add(DocRequest)
    End Sub
    ''' <summary>
    ''' Queues the check-in update of the document row. The DOC_DATETIME argument is accepted but
    ''' not bound.
    ''' </summary>
    Public Sub UpdateMMDocumentForCheckIn(ByRef RequestObjList As ArrayList, ByVal DOC_NO As Integer, Optional ByVal DOC_DATETIME As Object = Nothing, Optional ByVal SUBMISSION_DATE As Object = Nothing, Optional ByVal DOC_STATUS As Object = Nothing, Optional ByVal DOC_STATUS_BY As Object = Nothing, Optional ByVal SUBMISSION_BY As Object = Nothing, Optional ByVal SUBMISSION_URL As Object = Nothing, Optional ByVal VERSION As Object = Nothing, Optional ByVal SYNOPSIS As Object = Nothing)
        Dim RowCount As Integer = 0
        Dim DocRequest As DataRequest = New DataRequest(_Provider)
        DocRequest.RequestCommand = "UPD_DOCUMENT_FOR_CHECKIN"
        DocRequest.RequestCommandType = CommandType.StoredProcedure
        ' Unlike the review builders, this request always carries the transactional and commit
        ' flags.
        DocRequest.RequestTransactional = True
        DocRequest.RequestCommit = True
        DocRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        ' The stored DOC_DATETIME is the clock time when this request is built, not when the batch
        ' runs.
        DocRequest.AddParameter("DOC_DATETIME", Now, DataRequest.datatype._datetime)
        DocRequest.AddParameter("DOC_STATUS", DOC_STATUS, DataRequest.datatype._varchar)
        DocRequest.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype._varchar)
        DocRequest.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype._varchar)
        DocRequest.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype._datetime)
        DocRequest.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype._varchar)
        DocRequest.AddParameter("VERSION", VERSION, DataRequest.datatype._varchar)
        ' SYNOPSIS is bound as memo rather than varchar, unlike in the history copy.
        DocRequest.AddParameter("SYNOPSIS", SYNOPSIS, DataRequest.datatype._memo)
        ' For statuses I, R, A, H or D, the variant procedure UPD_DOCUMENT_FOR_CHECKIN_ANDRESET is
        ' used instead. For example, "R" switches the procedure while "C" keeps
        ' UPD_DOCUMENT_FOR_CHECKIN. Or evaluates every comparison.
        If DOC_STATUS = "I" Or DOC_STATUS = "R" Or DOC_STATUS = "A" Or DOC_STATUS = "H" Or DOC_STATUS = "D" Then
            DocRequest.RequestCommand = "UPD_DOCUMENT_FOR_CHECKIN_ANDRESET"
        End If
        RequestObjList.Add(DocRequest)
    End Sub
    ''' <summary>
    ''' Runs immediately rather than being queued, and returns the value of _Helper.ExecuteNonQuery.
    ''' </summary>
    Public Function UpdateMMDocumentForCheckOut(ByVal DOC_NO As Integer, ByVal DOC_STATUS As String, ByVal DOC_STATUS_BY As String, ByVal DOC_DATETIME As Date) As Integer
        Dim DocRequest As DataRequest = New DataRequest(_Provider)
        DocRequest.RequestCommand = "UPD_MMDOCUMENT_FOR_CHECKOUT"
        DocRequest.RequestCommandType = CommandType.StoredProcedure
        DocRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        DocRequest.AddParameter("DOC_STATUS", DOC_STATUS, DataRequest.datatype._varchar)
        DocRequest.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype._varchar)
        DocRequest.AddParameter("DOC_DATETIME", DOC_DATETIME, DataRequest.datatype._datetime)
        Return _Helper.ExecuteNonQuery(DocRequest)

    End Function
    ''' <summary>
    ''' Runs every queued check-in request in list order in one transactional call, and returns the
    ''' helper's integer result.
    ''' </summary>
    Public Function ExecuteCheckInTransction(ByRef RequestObjList As ArrayList) As Integer
        Return _Helper.ExecuteNonQueryTransactional(RequestObjList)
    End Function
    'BLOB UPDATES FOR CHECKIN

    'DOC_REVIEW_APPROVE
    'MM SERVER
    Public Function SEL_DOCREVIEW_FOR_DOC(ByVal DOC_NO As Integer) As DataSet
        ' Reads the review rows for one document at once.
        Dim RequestObj As DataRequest
        Dim ds As New DataSet
        RequestObj = New DataRequest(_Provider)
        RequestObj.RequestCommand = "SEL_MMDOCREVIEW_FOR_DOC"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        ds = _Helper.ExecuteDataSet(RequestObj)
        ' Both IIf branches yield ds, so the helper's result is returned unchanged, Nothing
        ' included.
        Return IIf(ds Is Nothing, Nothing, ds)
    End Function
    'CONTENT SERVER
    Public Sub INS_MMDOCREVIEW(ByRef TransactionList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As Integer, ByVal REVIEW As String, ByVal APPROVE As String, ByVal VERSION As String, ByVal ADDED_DATE As Object, ByVal STATUS As String, ByVal NEXT_ACTION As String, ByVal ACTION_DATE As Object, ByVal RESPONSE_DATE As Object, Optional ByVal TransactionCommit As Boolean = False)
        ' Queues one review row insert for a user on a document version.
        Dim RequestObj As New DataRequest(_Provider)
        RequestObj.RequestCommand = "INS_MMDOCREVIEW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        RequestObj.AddParameter("USER_ID", USER_ID, DataRequest.datatype._Integer)
        RequestObj.AddParameter("REVIEW", REVIEW, DataRequest.datatype._varchar)
        RequestObj.AddParameter("APPROVE", APPROVE, DataRequest.datatype._varchar)
        RequestObj.AddParameter("VERSION", VERSION, DataRequest.datatype._varchar)
        ' Any value IsDate rejects, such as Nothing or "abc", is bound as Nothing. A date or a
        ' parseable date string is bound as given.
        RequestObj.AddParameter("ADDED_DATE", IIf(IsDate(ADDED_DATE) = True, ADDED_DATE, Nothing), DataRequest.datatype._datetime)
        RequestObj.AddParameter("STATUS", STATUS, DataRequest.datatype._varchar)
        RequestObj.AddParameter("NEXT_ACTION", NEXT_ACTION, DataRequest.datatype._varchar)
        RequestObj.AddParameter("ACTION_DATE", IIf(IsDate(ACTION_DATE) = True, ACTION_DATE, Nothing), DataRequest.datatype._datetime)
        RequestObj.AddParameter("RESPONSE_DATE", IIf(IsDate(RESPONSE_DATE) = True, RESPONSE_DATE, Nothing), DataRequest.datatype._datetime)
        ' The transactional and commit flags are set only when the caller asks. Otherwise the
        ' request keeps DataRequest's defaults.
        If TransactionCommit = True Then
            RequestObj.RequestTransactional = True
            RequestObj.RequestCommit = True
        End If
        TransactionList.Add(RequestObj)
    End Sub
    Public Sub UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW(ByRef TransactionList As ArrayList, ByVal NEXT_ACTION As String, ByVal DOC_NO As Integer, Optional ByVal TransactionCommit As Boolean = False)
        ' Queues a plain-text UPDATE of the document status, built from NEXT_ACTION.
        Dim RequestObj As New DataRequest(_Provider)
        ' "R" and "A" map to themselves, and any other value, including Nothing, maps to 'I'. For
        ' example, NEXT_ACTION "X" with DOC_NO 42 yields "UPDATE MMDOCUMENT SET DOC_STATUS = 'I'
        ' WHERE DOC_NO = 42".
        If NEXT_ACTION = "R" Then
            RequestObj.RequestCommand = "UPDATE MMDOCUMENT SET DOC_STATUS = 'R' WHERE DOC_NO = " & DOC_NO
        ElseIf NEXT_ACTION = "A" Then
            RequestObj.RequestCommand = "UPDATE MMDOCUMENT SET DOC_STATUS = 'A' WHERE DOC_NO = " & DOC_NO
        Else
            RequestObj.RequestCommand = "UPDATE MMDOCUMENT SET DOC_STATUS = 'I' WHERE DOC_NO = " & DOC_NO
        End If
        ' The command is text, not a stored procedure, so no parameters are added.
        RequestObj.RequestCommandType = CommandType.Text
        If TransactionCommit = True Then
            RequestObj.RequestCommit = True
            RequestObj.RequestTransactional = True
        End If
        TransactionList.Add(RequestObj)
    End Sub
    Public Sub UPD_MMDOCREVIEW(ByRef TransactionList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As Integer, ByVal REVIEW As Object, ByVal APPROVE As Object, ByVal NEXT_ACTION As Object, ByVal ACTION_DATE As Object, ByVal RESPONSE_DATE As Object, Optional ByVal OLD_USER_ID As Object = Nothing, Optional ByVal TransactionCommit As Boolean = False)
        ' Queues an update of one user's review row. OLD_USER_ID is also sent to the procedure.
        Dim RequestObj As New DataRequest(_Provider)
        RequestObj.RequestCommand = "UPD_MMDOCREVIEW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        RequestObj.AddParameter("USER_ID", USER_ID, DataRequest.datatype._Integer)
        RequestObj.AddParameter("REVIEW", REVIEW, DataRequest.datatype._varchar)
        RequestObj.AddParameter("APPROVE", APPROVE, DataRequest.datatype._varchar)
        RequestObj.AddParameter("NEXT_ACTION", NEXT_ACTION, DataRequest.datatype._varchar)
        ' Unlike INS_MMDOCREVIEW, the date arguments are not checked with IsDate and are bound as
        ' given.
        RequestObj.AddParameter("ACTION_DATE", ACTION_DATE, DataRequest.datatype._datetime)
        RequestObj.AddParameter("RESPONSE_DATE", RESPONSE_DATE, DataRequest.datatype._datetime)
        ' -1 is sent as Nothing. When OLD_USER_ID is omitted it is already Nothing and is sent as
        ' Nothing.
        RequestObj.AddParameter("OLD_USER_ID", IIf(OLD_USER_ID = -1, Nothing, OLD_USER_ID), DataRequest.datatype._Integer)
        If TransactionCommit = True Then
            RequestObj.RequestCommit = True
            RequestObj.RequestTransactional = True
        End If
        TransactionList.Add(RequestObj)
    End Sub
    ''' <summary>
    ''' Runs the queued review, approval and status requests in one transactional helper call, in
    ''' list order.
    ''' </summary>
    Public Function ExecuteTransactionsForDocApproveReview(ByRef TransactionList As ArrayList) As Integer
        Return _Helper.ExecuteNonQueryTransactional(TransactionList)
    End Function
    Public Sub DEL_MMDOCREVIEW(ByRef TransactionList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As Integer, Optional ByVal TransactionCommit As Boolean = False)
        ' Queues removal of one user's review row for a document.
        Dim RequestObj As New DataRequest(_Provider)
        RequestObj.RequestCommand = "DEL_MMDOCREVIEW"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        RequestObj.AddParameter("USER_ID", USER_ID, DataRequest.datatype._Integer)
        If TransactionCommit = True Then
            RequestObj.RequestCommit = True
            RequestObj.RequestTransactional = True
        End If
        TransactionList.Add(RequestObj)
    End Sub
    'DOC_REVIEW_APPROVE

    Public Function SELECT_DOC_REVIEW_COMMENT_ALL(ByVal USER_ID As String, ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal MODE_TYPE As String) As DataSet
        ' Reads all review comments for a document version. USER_ID is bound as varchar here,
        ' although the insert and update methods use integer user ids.
        Dim RequestObj As New DataRequest(_Provider)
        Dim ds As DataSet = New DataSet
        RequestObj.RequestCommand = "SEL_DOC_REVIEW_COMMENT_ALL"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        RequestObj.AddParameter("USER_ID", USER_ID, DataRequest.datatype._varchar)
        RequestObj.AddParameter("VERSION", VERSION, DataRequest.datatype._varchar)
        RequestObj.AddParameter("MODE_TYPE", MODE_TYPE, DataRequest.datatype._varchar)
        ds = _Helper.ExecuteDataSet(RequestObj)
        Return IIf(ds Is Nothing, Nothing, ds)
    End Function

    ''' <summary>
    ''' Reads review blob rows for a document version. USER_ID is optional and is bound as Nothing
    ''' when omitted.
    ''' </summary>
    Public Function SELECT_DOC_REVIEW_BLOB(ByVal DOC_NO As Integer, ByVal VERSION As String, Optional ByVal USER_ID As Object = Nothing) As DataTable
        Dim RequestObj As New DataRequest(_Provider)
        Dim DtDocBlob As DataTable = Nothing
        RequestObj.RequestCommand = "SEL_DOC_REVIEW_BLOB"
        RequestObj.RequestCommandType = CommandType.StoredProcedure
        RequestObj.AddParameter("USER_ID", USER_ID, DataRequest.datatype._varchar)
        RequestObj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype._Integer)
        RequestObj.AddParameter("VERSION", VERSION, DataRequest.datatype._varchar)
        DtDocBlob = _Helper.ExecuteDataTable(RequestObj)
        ' Both branches return DtDocBlob's value, so a Nothing result from the helper is passed
        ' back to the caller.
        If DtDocBlob Is Nothing = False Then
            Return DtDocBlob
        Else
            Return Nothing
        End If
    End Function


End Class
