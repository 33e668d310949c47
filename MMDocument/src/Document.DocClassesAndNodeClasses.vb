' Wraps stored procedures for document classes, node-class assignments, check-in lookup and
' document history as public functions of the Document class. Each function builds a fresh
' DataRequest over the shared _Provider, sets a stored procedure name and typed parameters, then
' hands it to _Helper for a single execution. Writes go through ExecuteNonQuery, and reads go
' through ExecuteDataTable, ExecuteReader or ExecuteAndReadInteger. No state is kept between
' calls, and most requests are marked non-transactional. Callers get back affected-row results,
' tables, a reader, booleans or formatted creation text.
Imports System.Data
Imports System.Data.OleDb
Imports PrivaNor

Partial Public NotInheritable Class Document
    Implements IDisposable

#Region " Private Variables "
#End Region

#Region "Document Class Details"
    ''' <summary>
    ''' Returns whatever ExecuteNonQuery reports for this procedure; all four values are passed as
    ''' given, with CLASS_ACTIVE typed Char while the others are VarChar.
    ''' </summary>
    Public Function UPDATE_MMDOCUMENTCLASS(ByVal DOC_CLASS As String, ByVal CLASS_DESC As String, ByVal CLASS_ACTIVE As String, _
                                ByVal DOC_TYPE As String) As Integer
        Dim DR As New DataRequest(Me._Provider)


        DR.RequestCommand = "UPD_MMDOCCLASS"
        DR.RequestCommandType = CommandType.StoredProcedure
        DR.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)
        DR.AddParameter("CLASS_DESC", CLASS_DESC, DataRequest.datatype.VarChar)
        DR.AddParameter("CLASS_ACTIVE", CLASS_ACTIVE, DataRequest.datatype.Char)
        DR.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.VarChar)

        DR.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(DR)
    End Function

    ''' <summary>
    ''' Passes only DOC_CLASS to the procedure named below and returns the helper's non-query result
    ''' unchanged; unlike the node-class functions, it has no Try, so helper exceptions reach the
    ''' caller.
    ''' </summary>
    Public Function DELETE_MMDOCUMENTCLASS(ByVal DOC_CLASS As String) As Integer
        Dim DR As New DataRequest(Me._Provider)


        DR.RequestCommand = "UPD_MMDOCLASS"
        DR.RequestCommandType = CommandType.StoredProcedure
        DR.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)

        DR.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(DR)
    End Function

    ''' <summary>
    ''' Relies on the procedure returning a column named DocClassCount; any count above zero gives
    ''' True, so a code stored twice still reports True, while zero or a negative count gives False.
    ''' </summary>
    Public Function DocumentClassCodeExists(ByVal DOC_CLASS As String) As Boolean
        Dim DocClassCount As Integer = 0
        Dim cmd As New DataRequest(Me._Provider)
        cmd.RequestCommand = "SEL_DOCCLASS_FOR_CODE"
        cmd.RequestCommandType = CommandType.StoredProcedure
        cmd.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)
        cmd.RequestTransactional = False

        ' For example, a returned DocClassCount of 1 makes the test below true, and 0 falls
        ' through to False.
        DocClassCount = _Helper.ExecuteAndReadInteger(cmd, "DocClassCount")
        If DocClassCount > 0 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Reads only the first returned row, so extra rows are ignored.
    ''' </summary>
    Public Function GetDocClassCreationDetails(ByVal DOC_CLASS As String) As String
        Dim result As String = ""
        Dim dt As New data.DataTable

        Dim dr As New DataRequest(Me._Provider)
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestCommand = "SEL_DOCCLASS_CREATION_DETAIL"

        dr.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)

        dr.RequestTransactional = False
        dt = _Helper.ExecuteDataTable(dr)

        If dt.Rows.Count > 0 Then
            ' A row with USER_NAME u1 and CREATION_DETAIL d1 yields "Created by u1 on d1".
            result = "Created by " & dt.Rows(0).Item("USER_NAME") & " on " & dt.Rows(0).Item("CREATION_DETAIL")
        Else
            result = ""
        End If
        Return result

    End Function

    ''' <summary>
    ''' Hands back the open reader produced by ExecuteReader, so the caller owns it and must close
    ''' it; RequestTransactional is left at the DataRequest default here.
    ''' </summary>
    Public Function GetDocClassDataForClassCode(ByVal DOC_CLASS As String) As IDataReader
        Dim cmd As New DataRequest(Me._Provider)
        cmd.RequestCommand = "SEL_DOCCLASS_FOR_CLASS"
        cmd.RequestCommandType = CommandType.StoredProcedure
        cmd.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)
        Dim Result As IDataReader = _Helper.ExecuteReader(cmd)
        ' Both branches return the same value, so Nothing from the helper reaches the caller as
        ' Nothing.
        If Not Result Is Nothing Then Return Result
        Return Nothing
    End Function
#End Region

#Region "MM Node Class"
    ''' <summary>
    ''' Takes no parameters and returns the procedure's full result as a table.
    ''' </summary>
    Public Function DCT_GetMMNodeClassAll() As DataTable
        Dim result As New DataTable
        Dim dr As New DataRequest(Me._Provider)

        dr.RequestCommand = "SEL_MMNODECLASS_ALL"
        dr.RequestCommandType = CommandType.StoredProcedure

        dr.RequestTransactional = False
        result = _Helper.ExecuteDataTable(dr)

        If Not result Is Nothing Then Return result
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload filters by node only; the overload further down also filters by document class
    ''' through a different procedure.
    ''' </summary>
    Public Function DCT_GetNodeClassForNode(ByVal NODE_NUM As Integer) As DataTable
        Dim result As New DataTable

        Dim dr As New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODECLASS_FOR_NODE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)

        dr.RequestTransactional = False
        result = _Helper.ExecuteDataTable(dr)

        If Not result Is Nothing Then Return result
        Return Nothing

    End Function

    ''' <summary>
    ''' Any exception while building or running the request is caught and turned into -1, so callers
    ''' must treat -1 as failure rather than as a row count; the template bytes travel as a Binary
    ''' parameter.
    ''' </summary>
    Public Function DCT_INSERT_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String, ByVal REF_FMT As String, ByVal CREATE_DATE As Date, ByVal CREATED_BY As String, ByVal TEMPLATE_NAME As String, ByVal TEMPLATE() As Byte) As Integer
        Dim DR As New DataRequest(Me._Provider)

        Try
            DR.RequestCommand = "INS_MMNODECLASS"
            DR.RequestCommandType = CommandType.StoredProcedure
            DR.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
            DR.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)
            DR.AddParameter("REF_FMT", REF_FMT, DataRequest.datatype.VarChar)
            DR.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.Date)
            DR.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.VarChar)
            DR.AddParameter("TEMPLATE_NAME", TEMPLATE_NAME, DataRequest.datatype.VarChar)
            DR.AddParameter("TEMPLATE", TEMPLATE, DataRequest.datatype.Binary)

            Return _Helper.ExecuteNonQuery(DR)

        Catch exp As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Follows the same -1-on-exception rule as the insert; creation date and creator are not sent,
    ''' so an update cannot change them.
    ''' </summary>
    Public Function DCT_UPDATE_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String, ByVal REF_FMT As String, ByVal TEMPLATE() As Byte, ByVal TEMPLATE_NAME As String) As Integer
        Dim DR As New DataRequest(Me._Provider)

        Try


            DR.RequestCommand = "UPD_MMNODECLASS"
            DR.RequestCommandType = CommandType.StoredProcedure
            DR.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
            DR.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)
            DR.AddParameter("REF_FMT", REF_FMT, DataRequest.datatype.VarChar)
            DR.AddParameter("TEMPLATE", TEMPLATE, DataRequest.datatype.Binary)
            DR.AddParameter("TEMPLATE_NAME", TEMPLATE_NAME, DataRequest.datatype.VarChar)

            Return _Helper.ExecuteNonQuery(DR)
        Catch exp As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Has no Try, so unlike insert and update, errors from the helper propagate to the caller
    ''' instead of becoming -1.
    ''' </summary>
    Public Function DCT_DELETE_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As Integer
        Dim dr As New DataRequest(Me._Provider)


        dr.RequestCommand = "DEL_MMNODECLASS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)

        dr.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(dr)
    End Function

    ''' <summary>
    ''' Returns the helper's table directly, with no Nothing check.
    ''' </summary>
    Public Function DCT_GetNodeClassForNode(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As DataTable
        Dim dr As New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODECLASS_FOR_NODEDOC"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)

        dr.RequestTransactional = False
        Return _Helper.ExecuteDataTable(dr)
    End Function

    ''' <summary>
    ''' Uses the same procedure as the two-argument DCT_GetNodeClassForNode but reduces its rows to
    ''' a yes/no answer.
    ''' </summary>
    Public Function DCT_IsRecord_In_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As Boolean
        Dim result As New DataTable
        Dim dr As New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODECLASS_FOR_NODEDOC"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)

        dr.RequestTransactional = False
        result = _Helper.ExecuteDataTable(dr)

        If Not result Is Nothing Then
            ' IIf returns Object, which is converted to Boolean on return; if the helper returned
            ' Nothing, the function ends without a Return and yields False, the Boolean default.
            Return IIf(result.Rows.Count > 0, True, False)
        End If

    End Function

    ''' <summary>
    ''' Unlike GetDocClassCreationDetails, this calls ToString on each item, so a DBNull field
    ''' becomes an empty string in the text; it also writes "Created By" with a capital B.
    ''' </summary>
    Public Function DCT_GetCreationDetailForNodeClass(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As String
        Dim result As String = ""
        Dim dt As New DataTable

        Dim dr As New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_NODECLASS_CREATION_DETAIL"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)

        dt = _Helper.ExecuteDataTable(dr)

        ' A missing table or an empty table leaves the result as an empty string.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            result = "Created By " & dt.Rows(0).Item("USER_NAME").ToString & " on " & dt.Rows(0).Item("CREATION_DETAIL").ToString
        End If
        Return result

    End Function
    ''' <summary>
    ''' created to fill access combo
    ''' </summary>
    Public Function DCT_GetAllActiveDocClass() As DataTable
        ' Takes no filter; which classes count as active is decided inside the procedure.
        Dim result As New DataTable

        Dim dr As New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_AC_DOCCLASS_FOR_NODELCASS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestTransactional = False
        result = _Helper.ExecuteDataTable(dr)

        If Not result Is Nothing Then Return result
        Return Nothing

    End Function
#End Region

#Region " Check Out - Check In "
    ''' <summary>
    ''' Returns Nothing both when the helper gives no table and when the table has no rows, so
    ''' callers only need to test for Nothing.
    ''' </summary>
    Public Function SELECT_DOC_FOR_CHECK_IN(ByVal DOC_NO As Integer) As DataTable
        Dim SelectedRows As New DataTable
        Dim DR As New DataRequest(Me._Provider)

        ' Fetch all files with this doc no
        DR.RequestCommand = "SEL_DOC_FOR_CHECK_IN"
        DR.RequestCommandType = CommandType.StoredProcedure
        DR.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Integer)
        DR.RequestTransactional = False
        SelectedRows = _Helper.ExecuteDataTable(DR)

        ' IIf yields Object, which is implicitly converted back to DataTable for the return.
        If Not SelectedRows Is Nothing Then Return IIf(SelectedRows.Rows.Count > 0, SelectedRows, Nothing)

        Return Nothing
    End Function
#End Region

#Region " Document History "
    ''' <summary>
    ''' Returns True as soon as the procedure returns at least one row; VERSION is sent as given,
    ''' including its default when omitted.
    ''' </summary>
    Public Function DocumentExistsInDocHist(ByVal DOC_NO As Integer, Optional ByVal VERSION As String = "") As Boolean
        Dim result As Boolean = False

        Dim dr As New DataRequest(Me._Provider)

        dr.RequestCommand = "SEL_DOCHIST_FOR_DOCVER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Integer)
        dr.AddParameter("VERSION", VERSION, DataRequest.datatype.VarChar)

        dr.RequestTransactional = False
        Dim dt As DataTable = _Helper.ExecuteDataTable(dr)
        ' A missing table is handled the same as an empty one, so both leave the result False.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                result = True
            End If
        End If
        Return result
    End Function
#End Region


End Class
