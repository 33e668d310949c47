' Reads and writes document records through a shared data layer: every method builds a fresh
' DataRequest on _Provider, names a stored procedure or SQL text, binds named and typed
' parameters, and passes it to _Helper. Update methods return the integer from ExecuteNonQuery,
' and select methods return the DataTable from ExecuteDataTable. The updates cover the main
' document row, its binary content and a history row. The selects list documents by user, node,
' type, class and hidden flag. GetDocumentReferenceFormat fetches a reference pattern for a node
' and class, and GetDocumentReference turns such a pattern into LIKE filters to find the greatest
' matching DOC_REF.
Imports PrivaNor

Partial Public NotInheritable Class Document
    Implements IDisposable
    
    ''' <summary>
    ''' Sends the descriptive fields of one document, keyed by DOC_NO, to UPD_MMDOCUMENT and returns
    ''' the integer _Helper.ExecuteNonQuery gives back. The optional values are typed Object and
    ''' passed to AddParameter unchanged, so any of them may be Nothing when the caller omits it.
    ''' </summary>
    Public Function UPDATE_MMDOCUMENT( _
                        ByVal DOC_NO As Integer, _
                        ByVal DOC_REF As String, _
                        ByVal DOC_DESC As String, _
                        ByVal DOC_TYPE As Integer, _
                        ByVal DOC_CLASS As String, _
                        ByVal Node_NUM As Integer, _
                        Optional ByVal VERSION As Object = Nothing, _
                        Optional ByVal SYNOPSIS As Object = Nothing, _
                        Optional ByVal SUBMISSION_URL As Object = Nothing, _
                        Optional ByVal SUBMISSION_DATE As Object = Nothing, _
                        Optional ByVal SUBMISSION_BY As Object = Nothing, _
                        Optional ByVal SERVICE_DONE As Object = Nothing, _
                        Optional ByVal DOC_STATUS_BY As Object = Nothing) As Integer



        ' A new request per call means parameters and command settings never carry over from one
        ' method call to the next.
        Dim Request As New DataRequest(_Provider)

        ' With the StoredProcedure command type, RequestCommand is taken as a procedure name, not
        ' SQL text.
        Request.RequestCommand = "UPD_MMDOCUMENT"
        Request.RequestCommandType = CommandType.StoredProcedure

        ' The first argument of each AddParameter is the procedure's parameter name and must match
        ' it exactly. NODE_NUM is bound from the differently cased Node_NUM argument.
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.dint)
        Request.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.AddParameter("NODE_NUM", Node_NUM, DataRequest.datatype.dint)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.dVarChar)
        Request.AddParameter("SYNOPSIS", SYNOPSIS, DataRequest.datatype.dText)
        Request.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.dVarChar)
        ' dDataTime is the date-time member of the DataRequest.datatype enumeration, spelled as
        ' the enumeration defines it.
        Request.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.dDataTime)
        Request.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype.dVarChar)

        ' Each update method runs as its own non-transactional request. Calling this method and
        ' then Update_MMDocBLOB gives two separate executions, not one combined unit.
        Request.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(Request)
    End Function

    ''' <summary>
    ''' Stores a whole byte array as the binary content of document DOC_NO through UPD_MMDOCBLOB,
    ''' bound with the dImage type, and returns ExecuteNonQuery's integer.
    ''' </summary>
    Public Function Update_MMDocBLOB(ByVal DOC_NO As Integer, ByVal BLOB() As Byte) As Integer


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "UPD_MMDOCBLOB"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.dint)
        Request.AddParameter("DOC_BLOB", BLOB, DataRequest.datatype.dImage)

        Request.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(Request)
    End Function

    ''' <summary>
    ''' Writes one history record for a document through UPD_MMDOCHIST, including its binary
    ''' content. Both dates are plain Date arguments, so the caller must always supply a value for
    ''' each.
    ''' </summary>
    Public Function Update_MMDOCHIST(ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal DOC_REF As String, ByVal DOC_DESC As String, _
                                     ByVal DOC_TYPE As Integer, ByVal CREATE_DATE As Date, ByVal CREATED_BY As String, ByVal SUBMISSION_URL As String, _
                                     ByVal SUBMISSION_DATE As Date, ByVal SUBMISSION_BY As String, ByVal NODE_NUM As Integer, ByVal DOC_BLOB() As Byte) As Integer


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "UPD_MMDOCHIST"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.dint)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dint)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.dDataTime)
        ' The CREATED_BY argument is bound under the procedure parameter name CREATE_BY.
        Request.AddParameter("CREATE_BY", CREATED_BY, DataRequest.datatype.dVarChar)
        Request.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.dVarChar)
        Request.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.dDataTime)
        Request.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.dVarChar)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.dint)
        Request.AddParameter("DOC_BLOB", DOC_BLOB, DataRequest.datatype.dImage)

        Request.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(Request)
    End Function

    ''' <summary>
    ''' Lists documents for USERID through SEL_DOCUMENT_CREATED_BY_ME. DOC_TYPE arrives as a String,
    ''' possibly Nothing, and is bound with the integer type. SHOW_HIDDEN is "N" unless the caller
    ''' passes another value.
    ''' </summary>
    Public Function Select_Document_Created_By_Me(ByVal USERID As String, Optional ByVal DOC_TYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing, Optional ByVal SHOW_HIDDEN As String = "N") As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOCUMENT_CREATED_BY_ME"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.AddParameter("SHOW_HIDDEN", SHOW_HIDDEN, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Works like Select_Document_Created_By_Me but calls SEL_DOC_CREATED_BY_ME_NODAL with an extra
    ''' NODE_NUM parameter between USERID and DOC_TYPE.
    ''' </summary>
    Public Function Select_Document_Created_By_Me_Nodal(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing, Optional ByVal SHOW_HIDDEN As String = "N") As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOC_CREATED_BY_ME_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dVarChar)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.dint)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.AddParameter("SHOW_HIDDEN", SHOW_HIDDEN, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Returns every document of node NODE_NUM, optionally narrowed by DOC_TYPE, through
    ''' SEL_All_DOC_NODAL.
    ''' </summary>
    Public Function Select_All_Document_For_Node(ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing) As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_All_DOC_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.dint)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dint)

        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Node-scoped list from SEL_DOC_CHKED_TO_ME_NODE. The type filter is bound under the name
    ''' DOCTYPE, without an underscore, unlike the created-by and submitted-by procedures.
    ''' </summary>
    Public Function Select_Document_Checkedout_To_Me_Node(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOCTYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing) As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOC_CHKED_TO_ME_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dVarChar)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.dint)
        Request.AddParameter("DOCTYPE", DOCTYPE, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Calls SEL_DOCUMENT_CHECKED_TO_ME without a node. This variant binds DOCTYPE with the VarChar
    ''' type, while the node variant uses the integer type.
    ''' </summary>
    Public Function Select_Document_Checkedout_To_Me(ByVal USERID As String, Optional ByVal DOCTYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing) As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOCUMENT_CHECKED_TO_ME"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOCTYPE", DOCTYPE, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Lists documents last submitted by USERID through SEL_DOCUMENT_LAST_SUB_BY_ME, with the same
    ''' optional type, class and hidden filters as the created-by list.
    ''' </summary>
    Public Function Select_Document_Last_Submitted_By_Me(ByVal USERID As String, Optional ByVal DOC_TYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing, Optional ByVal SHOW_HIDDEN As String = "N") As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOCUMENT_LAST_SUB_BY_ME"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dint)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.AddParameter("SHOW_HIDDEN", SHOW_HIDDEN, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Node-scoped form of the last-submitted list: it adds NODE_NUM and binds DOC_TYPE with the
    ''' integer type.
    ''' </summary>
    Public Function Select_Document_Last_Submitted_By_Me_Nodal(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing, Optional ByVal SHOW_HIDDEN As String = "N") As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOC_LAST_SUB_BY_ME_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dint)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.dint)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.AddParameter("SHOW_HIDDEN", SHOW_HIDDEN, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Returns documents awaiting review or approval for USERID through
    ''' SEL_DOC_NEED_REVIEW_APPROVE, with SHOW_HIDDEN defaulting to "N".
    ''' </summary>
    Public Function Select_Document_Need_Review_Approve(ByVal USERID As String, Optional ByVal DOC_TYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing, Optional ByVal SHOW_HIDDEN As String = "N") As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOC_NEED_REVIEW_APPROVE"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dint)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dVarChar)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.AddParameter("SHOW_HIDDEN", SHOW_HIDDEN, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Node-scoped form of the review and approval list, calling SEL_DOC_REVIEW_APROV_NODAL with
    ''' NODE_NUM added.
    ''' </summary>
    Public Function Select_Doc_Need_Review_Approve_Nodal(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing, Optional ByVal SHOW_HIDDEN As String = "N") As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOC_REVIEW_APROV_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("USERID", USERID, DataRequest.datatype.dint)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.dint)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        Request.AddParameter("SHOW_HIDDEN", SHOW_HIDDEN, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Unlike the other lists, ShowHidden defaults to "" and uses parameter names NODENUM and
    ''' DOCTYPE. ShowHidden must not be Nothing, because Trim is called on it.
    ''' </summary>
    Public Function Select_Document_On_Nodes(ByVal NodeNum As Integer, Optional ByVal Doc_Type As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing, Optional ByVal ShowHidden As String = "") As DataTable


        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOCUMENT_ON_NODES"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("NODENUM", NodeNum, DataRequest.datatype.dint)
        Request.AddParameter("DOCTYPE", Doc_Type, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)
        ' SHOW_HIDDEN is bound only when ShowHidden has non-blank text. For the default "" or a
        ' whitespace-only string, the procedure is called without that parameter.
        If (ShowHidden.Trim.Length > 0) Then
            Request.AddParameter("SHOW_HIDDEN", ShowHidden, DataRequest.datatype.dVarChar)
        End If
        Request.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Request)
    End Function

    ''' <summary>
    ''' Fetches details of document DOC_NO through SEL_DOCUMENT_FOR_DOC, optionally filtered by type
    ''' and class.
    ''' </summary>
    Public Function SEL_GRANTED_DOC_DETAIL(ByVal DOC_NO As Integer, Optional ByVal DOC_TYPE As String = Nothing, Optional ByVal DOC_CLASS As String = Nothing) As System.Data.DataTable
        Dim tmp As System.Data.DataTable
        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOCUMENT_FOR_DOC"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("DOCNO", DOC_NO, DataRequest.datatype.dint)
        Request.AddParameter("DOCTYPE", DOC_TYPE, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        tmp = _Helper.ExecuteDataTable(Request)

        ' A non-null table is returned even when it has no rows. Only a null result from the
        ' helper leads to Nothing.
        If Not tmp Is Nothing Then
            Return tmp
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the document class table from SEL_DOC_CLASS. Callers get Nothing both for a null
    ''' result and for an empty one, so a Nothing check covers the no-classes case.
    ''' </summary>
    Public Function Select_Document_Class() As System.Data.DataTable
        ' The new DataTable is discarded once ExecuteDataTable's result is assigned to tmp.
        Dim tmp As New System.Data.DataTable
        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_DOC_CLASS"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.RequestTransactional = False
        tmp = _Helper.ExecuteDataTable(Request)

        If Not (tmp Is Nothing) AndAlso tmp.Rows.Count > 0 Then Return tmp

        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up the reference pattern for a node and class through SEL_MMNODECLASS_FOR_NODEDOC. It
    ''' returns the REF_FMT column of the first row, or "" when there is no row.
    ''' </summary>
    Public Function GetDocumentReferenceFormat(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As String
        Dim tmp As New System.Data.DataTable
        ' Assigning to the function name sets the default result that the function returns if no
        ' row is found.
        GetDocumentReferenceFormat = ""
        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "SEL_MMNODECLASS_FOR_NODEDOC"
        Request.RequestCommandType = CommandType.StoredProcedure

        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.dint)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.dVarChar)

        Request.RequestTransactional = False
        tmp = _Helper.ExecuteDataTable(Request)

        If Not (tmp Is Nothing) AndAlso tmp.Rows.Count > 0 Then
            ' ToString turns a DBNull REF_FMT into "", so the caller always gets a string.
            If tmp.Rows.Count > 0 Then GetDocumentReferenceFormat = tmp.Rows(0)("REF_FMT").ToString
        End If

    End Function

    ''' <summary>
    ''' Treats each "?" in DOC_REF_FMT as a placeholder and returns the greatest existing DOC_REF
    ''' matching the fixed parts, or "" if none matches. DOC_REF_FMT must not be Nothing, because
    ''' Split and IndexOf are called on it.
    ''' </summary>
    Public Function GetDocumentReference(ByVal DOC_REF_FMT As String) As String
        GetDocumentReference = ""
        Dim tmp As New System.Data.DataTable
        Dim tmpstr As String = ""
        Dim Return_Doc_Ref As String = ""
        Dim Request As New DataRequest(_Provider)
        ' The split into segments between "?" characters happens before the branch, but only the
        ' dash branch uses it.
        Dim s() As String = DOC_REF_FMT.Split("?"c)
        Dim i As Integer

        ' The segment-by-segment form is used only when a "-" appears after the first character. A
        ' pattern with no dash, or only a leading dash at index 0, takes the single-LIKE branch.
        If DOC_REF_FMT.IndexOf("-") > 0 Then
            For i = 0 To s.Length - 1
                If Len(s(i)) > 0 Then
                    If Len(tmpstr.Trim) = 0 Then
                        ' Mid with start s(i).Length and length 1 reads the segment's last
                        ' character. A segment ending in "-" becomes a prefix match and any other
                        ' becomes a suffix match. For "AB-??-CD" the segments are "AB-", "" and
                        ' "-CD", giving DOC_REF LIKE 'AB-%' AND DOC_REF LIKE '%-CD'; the empty
                        ' segment is skipped.
                        If Mid(s(i), s(i).Length, 1) = "-" Then
                            ' Single quotes in the segment are doubled so they remain part of the
                            ' quoted LIKE text.
                            tmpstr = "DOC_REF LIKE '" & Replace(s(i), "'", "''") & "%'"
                        Else
                            tmpstr = "DOC_REF LIKE '%" & Replace(s(i), "'", "''") & "'"
                        End If
                    Else
                        ' Later segments are joined with AND, so a matching DOC_REF must satisfy
                        ' every segment's prefix or suffix condition.
                        If Mid(s(i), s(i).Length, 1) = "-" Then
                            tmpstr = tmpstr & " AND DOC_REF LIKE '" & Replace(s(i), "'", "''") & "%'"
                        Else
                            tmpstr = tmpstr & " AND DOC_REF LIKE '%" & Replace(s(i), "'", "''") & "'"
                        End If
                    End If
                End If
            Next
        Else
            ' Every "?" becomes the LIKE wildcard "%" before quotes are doubled. For example,
            ' "DOC??" gives DOC_REF LIKE 'DOC%%'.
            tmpstr = "DOC_REF LIKE '" & Replace(Replace(DOC_REF_FMT, "?", "%"), "'", "''") & "'"
        End If

        ' Sorting DOC_REF in descending order puts the greatest match, by the database's string
        ' ordering, in the first row.
        Request.RequestCommand = "SELECT DOC_REF FROM MMDOCUMENT WHERE " & tmpstr & " Order By DOC_REF Desc"
        ' This request runs as SQL text, and RequestTransactional is left at whatever default
        ' DataRequest has.
        Request.RequestCommandType = CommandType.Text

        tmp = _Helper.ExecuteDataTable(Request)

        If Not (tmp Is Nothing) AndAlso tmp.Rows.Count > 0 Then
            ' Only the first row is read. With no match, the function keeps its "" default.
            GetDocumentReference = tmp.Rows(0).Item("DOC_REF")
        End If

    End Function

End Class
