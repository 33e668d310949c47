' Wraps database calls on watches, alerts, node status, document review and document status in
' DataRequest objects built on the shared _Provider, and runs them through the shared _Helper.
' Some methods run their request at once. The ByRef TransactionList methods only append a request
' to a list the caller owns; the caller then passes that same list to
' SERVICE_WATCH_DOC_EXECUTE_TRANS or SERVICE_WATCH_NODE_EXECUTE_TRANS, which hand it to
' _Helper.ExecuteNonQueryTransactional in one call. Most select methods turn a missing or empty
' result into Nothing, so callers test for Nothing rather than counting rows.
Option Strict Off
Option Explicit On 

Imports PrivaNor.DataRequest

Imports PrivaNor
Imports System.Data
Imports MM_Oracle_DBConnection
Imports ValtaNix
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public NotInheritable Class Document
    Implements IDisposable

#Region "WatchDoc.vb functions"
    ''' <summary>
    ''' Deletes the alert at once, with no queueing, and returns the integer that
    ''' _Helper.ExecuteNonQuery yields. ALERT_TYPE is bound as nvchar here, while the insert methods
    ''' bind it as vchar.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_DEL_MMALERT(ByVal ALERT_REF As Integer, _
    ByVal USER_ID As Integer, _
    ByVal ALERT_TYPE As String) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_WATCH_DOC_DEL_MMALERT"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        objRequest.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.num)
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.num)
        objRequest.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.nvchar)

        SERVICE_WATCH_DOC_DEL_MMALERT = _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Queues the alert insert instead of running it. CREATE_DATE is read from Now when the request
    ''' is built, not when the list is later executed. Unlike the other queueing methods, this one
    ''' sets neither RequestTransactional nor RequestCommit on its request.
    ''' </summary>
    Public Sub SERVICE_WATCH_DOC_INS_MMALERT(ByRef TransactionList As ArrayList, _
    ByVal USER_ID As Integer, _
    ByVal ALERT_REF As Integer, _
    ByVal ALERT_DESC As String, _
    ByVal VERSION As String, _
    ByVal ALERT_TYPE As String)

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_MMALERTS"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.num)
        objRequest.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.vchar)
        objRequest.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.num)
        objRequest.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.vchar)
        objRequest.AddParameter("CREATE_DATE", Now, DataRequest.datatype.vdate)
        objRequest.AddParameter("VERSION", VERSION, DataRequest.datatype.nvchar)

        TransactionList.Add(objRequest)

    End Sub
    ''' <summary>
    ''' Returns Nothing both when the helper gives back no table and when the table has zero rows,
    ''' so a non-Nothing result always holds at least one row.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_SEL_MMUSER(ByVal USER_ID As Integer) As DataTable

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_MMUSER_FOR_USERID"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.num)
        Dim dtTable As DataTable = _Helper.ExecuteDataTable(objRequest)
        If Not (dtTable Is Nothing) Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Queues a request that is marked transactional and commit. It has no effect until the same
    ''' list reaches an EXECUTE_TRANS method.
    ''' </summary>
    Public Sub SERVICE_WATCH_DOC_UPD_MMDOC(ByRef TransactionList As ArrayList, _
    ByVal DOC_NO As Integer)
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_WATCH_DOC_UPD_MMDOC"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        objRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.num)
        objRequest.RequestTransactional = True
        objRequest.RequestCommit = True
        TransactionList.Add(objRequest)
    End Sub
    ''' <summary>
    ''' Runs every request queued so far in one transactional helper call. Nothing here clears
    ''' TransactionList, so reusing the list would include the earlier requests again.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_EXECUTE_TRANS(ByRef TransactionList As ArrayList) As Integer
        SERVICE_WATCH_DOC_EXECUTE_TRANS = _Helper.ExecuteNonQueryTransactional(TransactionList)
    End Function
#End Region
#Region "WatchNode.vb functions"
    ''' <summary>
    ''' Follows the same Nothing-on-empty rule as SERVICE_WATCH_DOC_SEL_MMUSER.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_SEL_MMDOC() As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_WATCH_NODE_SEL_MMDOC"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        Dim dtTable As DataTable = _Helper.ExecuteDataTable(objRequest)
        If Not (dtTable Is Nothing) Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Has the same body as SERVICE_WATCH_DOC_EXECUTE_TRANS, so either can run a list built by any
    ''' of the queueing methods.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_EXECUTE_TRANS(ByRef TransactionList As ArrayList) As Integer
        SERVICE_WATCH_NODE_EXECUTE_TRANS = _Helper.ExecuteNonQueryTransactional(TransactionList)
    End Function
    ''' <summary>
    ''' Queues a transactional, committing update keyed by TABLE_NO for later execution through an
    ''' EXECUTE_TRANS method.
    ''' </summary>
    Public Sub SERVICE_WATCH_NODE_UPD_MMTABDEF(ByRef TransactionList As ArrayList, _
    ByVal TABLE_NO As Integer)

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_WATCH_NODE_UPD_MMTABDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        objRequest.AddParameter("TABLE_NO", TABLE_NO, DataRequest.datatype.num)
        objRequest.RequestTransactional = True
        objRequest.RequestCommit = True

        TransactionList.Add(objRequest)
    End Sub
    ''' <summary>
    ''' Queues a transactional, committing update keyed by NODE_NUM, in the same way as
    ''' SERVICE_WATCH_NODE_UPD_MMTABDEF.
    ''' </summary>
    Public Sub SERVICE_WATCH_NODE_UPD_NODESTAT(ByRef TransactionList As ArrayList, _
    ByVal NODE_NUM As Integer)

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_WATCH_NODE_UPD_NODESTAT"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.num)
        objRequest.RequestTransactional = True
        objRequest.RequestCommit = True

        TransactionList.Add(objRequest)
    End Sub
    ''' <summary>
    ''' Returns Nothing for a missing table and for an empty one.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_SEL_TABDEF() As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_WATCH_NODE_SEL_TABDEF"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        Dim dtTable As DataTable = _Helper.ExecuteDataTable(objRequest)
        If Not (dtTable Is Nothing) Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the other selects here, it returns the helper's table unchanged, so a caller may
    ''' receive an empty table and must check the row count itself.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_SEL_NODESTAT() As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_WATCH_NODE_SEL_NODESTAT"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        Return _Helper.ExecuteDataTable(objRequest)
    End Function
#End Region
#Region "DB_Document"
    Public Function SERVICE_CHK_ITEM_HAS_WATCH(ByVal USER_ID As Integer, _
    ByVal WATCH_TYPE As String, _
    ByVal ITEM_NO As Integer) As Boolean
        ' This default is the result on the path where the table exists but has zero rows, because
        ' that branch has no Return of its own.
        SERVICE_CHK_ITEM_HAS_WATCH = False
        Dim dtTable As New DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_MMWATCHES_CHECK_WATCH"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.num)
        objRequest.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.chr)
        objRequest.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.num)
        objRequest.RequestTransactional = False
        dtTable = _Helper.ExecuteDataTable(objRequest)
        ' Any row at all counts as an existing watch; the row contents are never read.
        If Not (dtTable Is Nothing) Then
            If dtTable.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Yields Nothing for a missing or empty result and otherwise the table itself. The empty If
    ''' branch simply keeps the table.
    ''' </summary>
    Public Function SERVICE_DOC_APPROV_SEL_MMDOCREVIEW() As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_APPROV_DOC_SEL_DOCRVW"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        Dim dtTable As DataTable = _Helper.ExecuteDataTable(objRequest)
        If Not (dtTable Is Nothing) Then
            If dtTable.Rows.Count > 0 Then
            Else
                dtTable = Nothing
            End If
        Else
            dtTable = Nothing
        End If
        Return dtTable
    End Function

    ''' <summary>
    ''' Queues the review update for one user and document. The overload taking only DOC_NO runs a
    ''' different, text-based update at once.
    ''' </summary>
    Public Sub SERVICE_DOC_APPROV_UPD_MMDOCRVW(ByRef TransactionList As ArrayList, ByVal USER_ID As Integer, ByVal DOC_NO As Integer)
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SVR_APPROV_DOC_UPD_DOCRVW"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.num)
        objRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.num)
        objRequest.RequestTransactional = True
        objRequest.RequestCommit = True

        TransactionList.Add(objRequest)
    End Sub

    ''' <summary>
    ''' CONDITION chooses the columns to set: "DOC_STATUS" sets only the status, "SERVICE_DONE" sets
    ''' only that column, and "BOTH" sets both, each for the one DOC_NO.
    ''' </summary>
    Public Sub SERVICE_DOC_APPROV_UPD_MMDOCUMENT(ByVal DOC_NO As Integer, ByVal CONDITION As String, Optional ByVal STATUS As String = "", Optional ByVal SERVICE As String = "")
        Dim objRequest As New DataRequest(_Provider)
        Dim sSql As String = ""
        ' Doubles single quotes so STATUS stays inside its quoted literal. For example, O'K
        ' becomes O''K.
        Dim safeStatus As String = Replace(STATUS, "'", "''")

        Select Case CONDITION
            Case "DOC_STATUS"
                sSql = "UPDATE MMDOCUMENT SET DOC_STATUS='" & safeStatus & "' where DOC_NO=" & DOC_NO
            Case "SERVICE_DONE"
                ' SERVICE goes through ToSqlLiteral, so it can be written as a number, as a bare
                ' NULL or as quoted text.
                sSql = "UPDATE MMDOCUMENT SET SERVICE_DONE=" & ToSqlLiteral(SERVICE) & " where DOC_NO=" & DOC_NO
            Case "BOTH"
                sSql = "UPDATE MMDOCUMENT SET DOC_STATUS='" & safeStatus & "',SERVICE_DONE=" & ToSqlLiteral(SERVICE) & " where DOC_NO=" & DOC_NO

        End Select

        objRequest.RequestCommand = sSql
        objRequest.RequestCommandType = CommandType.Text
        objRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.num)

        _Helper.ExecuteNonQuery(objRequest)
    End Sub

    ''' <summary>
    ''' Turns free text into a SQL literal. Input that parses as an invariant-culture decimal is
    ''' written unquoted: " 1.50 " gives 1.50, and "1e3" gives 1000. Any casing of NULL gives NULL.
    ''' Everything else is quoted, and Nothing becomes ''.
    ''' </summary>
    Private Shared Function ToSqlLiteral(ByVal value As String) As String
        Dim text As String = If(value, "").Trim()
        Dim number As Decimal
        ' NumberStyles.Float accepts a sign, a decimal point and an exponent but no thousands
        ' separator, so "1,000" falls through and becomes the quoted text '1,000'.
        If Decimal.TryParse(text, Global.System.Globalization.NumberStyles.Float, Global.System.Globalization.CultureInfo.InvariantCulture, number) Then
            Return number.ToString(Global.System.Globalization.CultureInfo.InvariantCulture)
        End If
        If String.Equals(text, "NULL", StringComparison.OrdinalIgnoreCase) Then
            Return "NULL"
        End If
        If text.Length >= 2 AndAlso text.StartsWith("'") AndAlso text.EndsWith("'") Then
            text = text.Substring(1, text.Length - 2).Replace("''", "'")
        End If
        Return "'" & text.Replace("'", "''") & "'"
    End Function

    Public Sub SERVICE_DOC_APPROV_UPD_MMDOCRVW(ByVal DOC_NO As Integer)
        Dim objRequest As New DataRequest(_Provider)
        Dim sSql As String = ""


        ' Puts the review rows of this DOC_NO up for approval (STATUS 'P', NEXT_ACTION 'A', SERVICE_DONE
        ' cleared); the database keeps a row without APPROVE = 'Y' as it was. The update runs immediately,
        ' unlike the overload that only queues.
        sSql = "UPDATE MMDOCREVIEW SET STATUS='P',NEXT_ACTION='A',SERVICE_DONE=NULL where DOC_NO=" & DOC_NO

        objRequest.RequestCommand = sSql
        objRequest.RequestCommandType = CommandType.Text
        objRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.num)

        _Helper.ExecuteNonQuery(objRequest)
    End Sub
    ''' <summary>
    ''' Immediate counterpart of the queued alert insert: same procedure and parameters, run at once
    ''' through ExecuteNonQuery.
    ''' </summary>
    Public Sub SERVICE_WATCH_DOC_INS_MMALERT(ByVal USER_ID As Integer, _
    ByVal ALERT_REF As Integer, _
    ByVal ALERT_DESC As String, _
    ByVal VERSION As String, _
    ByVal ALERT_TYPE As String)

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_MMALERTS"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.num)
        objRequest.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.vchar)
        objRequest.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.num)
        objRequest.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.vchar)
        objRequest.AddParameter("CREATE_DATE", Now, DataRequest.datatype.vdate)
        objRequest.AddParameter("VERSION", VERSION, DataRequest.datatype.nvchar)

        _Helper.ExecuteNonQuery(objRequest)

    End Sub

   

    ''' <summary>
    ''' Sends DOC_STATUS and OLD_DOC_STATUS on every call; Old_Doc_Status is an empty string when
    ''' omitted. DocStatus may be Nothing and is still added as a parameter.
    ''' </summary>
    Public Function UPD_DOC_STATUS_BULK_CHANGE(ByVal DocNo As Integer, Optional ByVal DocStatus As String = Nothing, Optional ByVal DocStatusBy As String = Nothing, Optional ByVal Old_Doc_Status As String = "") As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "UPD_DOC_STATUS_BULK"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        'DOC_STATUS
        objRequest.AddParameter("DOC_STATUS", DocStatus, DataRequest.datatype.nvchar)
        'DOC_NO
        objRequest.AddParameter("DOC_NO", DocNo, DataRequest.datatype.num)
        'DOC_STATUS_BY
        If DocStatus IsNot Nothing AndAlso DocStatus.ToUpper = "A" Then
            ' Added only when DocStatus is "A" in any casing, so "a" qualifies and "R" does not.
            ' The IsNot Nothing test comes first so that ToUpper is never called on Nothing.
            objRequest.AddParameter("DOC_STATUS_BY", DocStatusBy, DataRequest.datatype.nvchar)
        End If
        objRequest.AddParameter("OLD_DOC_STATUS", Old_Doc_Status, DataRequest.datatype.nvchar)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

    ''' <summary>
    ''' Passes NodeOwned to the procedure as NODE_NUM, together with DOC_NO, and returns the
    ''' helper's integer result.
    ''' </summary>
    Public Function UPD_DOC_OWNED_NODE_BULK_CHANGE(ByVal NodeOwned As Integer, ByVal DocNo As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)

        objRequest.RequestCommand = "UPD_NODE_OWNED_DOC_BULK"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        'NODE_NUM
        objRequest.AddParameter("NODE_NUM", NodeOwned, DataRequest.datatype.num)
        'DOC_NO
        objRequest.AddParameter("DOC_NO", DocNo, DataRequest.datatype.num)


        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

#End Region

End Class
