' Runs alert-related stored procedures through a database helper that is chosen when the object is
' built. The procedures list alert types for a user or a node, fetch alert details by date, type,
' reference or node, and delete an alert. The constructor picks the helper and stores the provider
' name so that every later request is built for that same provider. Each query method builds a
' request and passes it to the helper. It returns Nothing when the helper returns Nothing, and
' otherwise returns the helper's table, sometimes with fixed choice rows added or wrapped in a
' DataSet.
Imports System.Data
Imports MM_Alert.Alert
Public Class Alert
    Implements IDisposable


#Region "Global Variable"
    ''' <summary>
    ''' Declared As Object, so ExecuteDataTable, ExecuteNonQuery and ConnectionString are bound late
    ''' and resolved at run time against whichever helper class the constructor created.
    ''' </summary>
    Private _Helper As Object
    Private _Provider As String
#End Region

#Region "New"

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        ' Matching is exact and case-sensitive, so only "Oracle" and "SqlServer" are recognised.
        ' Any other value leaves both _Provider and _Helper as Nothing.
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = Connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = Connection
        End Select
    End Sub

#End Region

#Region "ALERT TYPE COMBO"

    ''' <summary>
    ''' Retrieves the Alert Types available for User and for whom Alert is to be generated.
    ''' </summary>
    ''' <param name="USER_ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllAlertType(ByVal USER_ID As Integer) As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)
        request.RequestCommandType = System.Data.CommandType.StoredProcedure
        request.RequestCommand = "SEL_ALERT_TYPE"
        request.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.Int32)
        Dim dt As New DataTable()
        ' The empty table created above is replaced by the helper's result.
        dt = _Helper.ExecuteDataTable(request)
        If dt Is Nothing Then Return Nothing
        Dim dRow, dNRow As DataRow
        ' The two fixed options are appended after the procedure's own rows, using columns 0 and
        ' 1, so the result set needs at least two columns. For example, three returned types give
        ' five rows, with codes "0" and "1" last.
        dRow = dt.NewRow
        dRow(0) = "0"
        dRow(1) = "All Alert - by date"
        dNRow = dt.NewRow
        dNRow(0) = "1"
        dNRow(1) = "All Alert - by alert type"
        dt.Rows.Add(dRow)
        dt.Rows.Add(dNRow)
        Return dt
    End Function
    ''' <summary>
    ''' Retrieves the Alert Types available for User and for whom Alert is to be generated.
    ''' </summary>
    ''' <param name="USER_ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllAlertTypeForNodal(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)
        request.RequestCommandType = System.Data.CommandType.StoredProcedure
        request.RequestCommand = "SEL_ALERT_TYPE_NODAL"
        request.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.Int32)
        request.AddParameter("NODE_NUM", NODE_NUM, PrivaNor.DataRequest.datatype.Int32)
        Dim dt As New DataTable()
        dt = _Helper.ExecuteDataTable(request)
        If dt Is Nothing Then Return Nothing
        ' Here the codes are 0 for the node, 1 for by date and 2 for by type. In GetAllAlertType,
        ' by date is 0 and by type is 1, so callers must read a code according to the method that
        ' produced it.
        Dim dRow, dNRow, dftoption As DataRow
        dRow = dt.NewRow
        dRow(0) = "0"
        dRow(1) = "Alerts for the Node"
        dftoption = dt.NewRow
        dftoption(0) = "1"
        dftoption(1) = "All Alert - by date"
        dNRow = dt.NewRow
        dNRow(0) = "2"
        dNRow(1) = "All Alert - by alert type"
        dt.Rows.Add(dRow)
        dt.Rows.Add(dftoption)
        dt.Rows.Add(dNRow)
        Return dt
    End Function

#End Region

#Region "DELETE"
    Public Function DELETE_MMALERT(ByVal REFNUMBER As Integer) As Integer
        Dim request As New PrivaNor.DataRequest(_Provider)
        request.RequestCommand = "DEL_MMALERTS"
        request.RequestCommandType = System.Data.CommandType.StoredProcedure
        request.AddParameter("REFNUMBER", REFNUMBER, PrivaNor.DataRequest.datatype.Int32)
        ' The delete runs without a transaction, and the method returns whatever the helper's
        ' ExecuteNonQuery returns.
        request.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(request)
    End Function

#End Region

#Region "ALERT ON HOMEPAGE"


    ''' <summary>
    ''' Get All Alert Type Alert for USER
    ''' </summary>
    ''' <param name="USER_ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllAlertTypeDateWise(ByVal USER_ID As Integer) As DataSet
        Dim request As New PrivaNor.DataRequest(_Provider)
        request.RequestCommandType = System.Data.CommandType.StoredProcedure
        request.RequestCommand = "SEL_ALL_ALERT_DETAIL_DATEWISE"
        request.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.Int32)
        Dim dt As New DataTable()
        Dim ds As New DataSet()
        dt = _Helper.ExecuteDataTable(request)
        ' The single result table is wrapped in a new DataSet, which becomes Tables(0) for the
        ' caller.
        If dt Is Nothing Then Return Nothing
        ds.Tables.Add(dt)
        Return ds
    End Function


    ''' <summary>
    ''' Get All Detail Alert For UserId
    ''' </summary>
    ''' <param name="USER_ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAlterTypeDetail_TypeWise(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, Optional ByVal ALERT_REF As String = "") As DataSet
        Dim DsProject As New DataSet()
        Dim dtProject As New DataTable()
        Dim request As New PrivaNor.DataRequest(_Provider)
        ' This assignment is overwritten in both branches below.
        request.RequestCommand = "SEL_ALERT_DETAIL_TYPEWISE"
        request.RequestCommandType = System.Data.CommandType.StoredProcedure
        ' With the default empty reference, the type-wise procedure runs with two parameters. Any
        ' non-empty reference switches to the reference procedure and adds ALERT_REF as NVarChar.
        If ALERT_REF = "" Then
            request.RequestCommand = "SEL_ALERT_DETAIL_TYPEWISE"
            request.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.Int32)
            request.AddParameter("ALERT_TYPE", ALERT_TYPE, PrivaNor.DataRequest.datatype.VarChar)
        Else
            request.RequestCommand = "SEL_ALERT_DETAIL_FOR_ALERTREF"
            request.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.Int32)
            request.AddParameter("ALERT_TYPE", ALERT_TYPE, PrivaNor.DataRequest.datatype.VarChar)
            request.AddParameter("ALERT_REF", ALERT_REF, PrivaNor.DataRequest.datatype.NVarChar)
        End If

        dtProject = _Helper.ExecuteDataTable(request)
        If dtProject Is Nothing Then Return Nothing
        DsProject.Tables.Add(dtProject)
        Return DsProject
    End Function

    ''' <summary>
    ''' Same as the type-wise lookup, but filtered by node number through SEL_ALERT_DETAIL_NODAL,
    ''' and it has no reference variant.
    ''' </summary>
    Public Function GetAlterTypeDetail_ForNode(ByVal USER_ID As Integer, NODE_NUM As Integer, ByVal ALERT_TYPE As String) As DataSet
        Dim DsProject As New DataSet()
        Dim dtProject As New DataTable()
        Dim request As New PrivaNor.DataRequest(_Provider)
        request.RequestCommand = "SEL_ALERT_DETAIL_NODAL"
        request.RequestCommandType = System.Data.CommandType.StoredProcedure
        request.AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.Int32)
        request.AddParameter("NODE_NUM", NODE_NUM, PrivaNor.DataRequest.datatype.Int32)
        request.AddParameter("ALERT_TYPE", ALERT_TYPE, PrivaNor.DataRequest.datatype.VarChar)
        dtProject = _Helper.ExecuteDataTable(request)
        If dtProject Is Nothing Then Return Nothing
        DsProject.Tables.Add(dtProject)
        Return DsProject
    End Function
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes repeated Dispose calls do nothing after the first. Disposal only drops
        ' the helper reference, so later query calls on this object have no helper to call.
        If Not Me.disposedValue Then
            If disposing Then
                _Helper = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' This tells the garbage collector not to run a finalizer for this object, since cleanup
        ' has already been done here.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
