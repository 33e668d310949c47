' Wraps stored-procedure calls for sub-grid cell updates and document-class rows. Each method
' builds a DataRequest on the shared _Provider, names the procedure and adds varchar parameters.
' It then hands the request to _Helper, either as a non-query returning its integer result or as a
' query returning a DataTable. Three methods read the same procedure, SEL_MMTABLEDOCCLASS, passing
' either a table number alone or a table number plus a document class. Dispose forwards to its
' Boolean overload and suppresses finalization.
Imports PrivaNor

Partial Public Class PseudoTables
    Implements IDisposable

    ''' <summary>
    ''' Writes one column by name, with its value as a string, into the row keyed by table number,
    ''' id and time period. The result is whatever ExecuteNonQuery returns.
    ''' </summary>
    Public Function UPDATE_SUBGRID(ByVal tableno As String, ByVal id As String, ByVal tp As String, _
                                   ByVal ColName As String, ByVal ColValue As String) As Integer

        Dim request As New DataRequest(_Provider)


        request.RequestCommandType = CommandType.StoredProcedure
        request.RequestCommand = "UPD_SUBGRID_MMDATA"

        request.AddParameter("TABLENO", tableno, DataRequest.datatype.varchar)
        request.AddParameter("ID", id, DataRequest.datatype.varchar)
        request.AddParameter("TIMEPERIOD", tp, DataRequest.datatype.varchar)
        request.AddParameter("COLNAME", ColName, DataRequest.datatype.varchar)
        request.AddParameter("COLVALUE", ColValue, DataRequest.datatype.varchar)


        Return _Helper.ExecuteNonQuery(request)


    End Function

    Function SEL_MMTABLEDOCCLASS_ALL(ByVal TABLENO As String) As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_MMTABLEDOCCLASS"
        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("TABLENO", TABLENO, DataRequest.datatype.varchar)

        Return _Helper.ExecuteDataTable(request)
    End Function

    ''' <summary>
    ''' Calls the same procedure as SEL_MMTABLEDOCCLASS_ALL but also passes DOC_CLASS to narrow the
    ''' result.
    ''' </summary>
    Function SEL_MMTABLEDOCCLASS_FOR_TABDOCLASS(ByVal TABLENO As String, ByVal DOC_CLASS As String) As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_MMTABLEDOCCLASS"
        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("TABLENO", TABLENO, DataRequest.datatype.varchar)
        request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.varchar)

        Return _Helper.ExecuteDataTable(request)
    End Function


    Function INS_UPD_MMTABLEDOCCLASS(ByVal TABLENO As String, ByVal DOC_CLASS As String, _
                                   ByVal CLASS_DESC As String, ByVal CLASS_ACTIVE As String, _
                                   ByVal DOC_TYPE As String, Optional ByVal Mode As String = "N", Optional ByVal CREATED_BY As String = "") As Integer


        Dim request As New DataRequest(_Provider)

        request.RequestCommandType = CommandType.StoredProcedure
        ' Only the exact string "N" inserts and sends CREATED_BY. Any other Mode, including "n" or
        ' an empty string, runs the update with five parameters and no CREATED_BY.
        If Mode = "N" Then
            request.RequestCommand = "INS_MMTABLEDOCCLASS"
            request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.varchar)

        Else
            request.RequestCommand = "UPD_MMTABLEDOCCLASS"
        End If
        request.AddParameter("TABLENO", TABLENO, DataRequest.datatype.varchar)
        request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.varchar)
        request.AddParameter("CLASS_DESC", CLASS_DESC, DataRequest.datatype.varchar)
        request.AddParameter("CLASS_ACTIVE", CLASS_ACTIVE, DataRequest.datatype.varchar)
        request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.varchar)


        Return _Helper.ExecuteNonQuery(request)

    End Function


    Function IsDuplicateDataDocClass(ByVal Tableno As String, ByVal Doc_Class As String) As Boolean
        Dim request As New DataRequest(_Provider)
        Dim data As DataTable = Nothing
        Dim IsDuplicateData As Boolean = False
        request.RequestCommand = "SEL_MMTABLEDOCCLASS"
        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("TABLENO", Tableno, DataRequest.datatype.varchar)
        request.AddParameter("DOC_CLASS", Doc_Class, DataRequest.datatype.varchar)

        data = _Helper.ExecuteDataTable(request)
        ' A null table and an empty table both leave the result False. Any table with one or more
        ' rows makes it True.
        If Not IsNothing(data) Then
            If data.Rows.Count > 0 Then
                IsDuplicateData = True
            End If
        End If
        Return IsDuplicateData
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Calls the Boolean overload with True, then suppresses finalization so the finalizer does
        ' not also run for this object.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
