Imports PrivaNor
Imports MM_Oracle_DBConnection.OracleDataHelper
Imports ValtaNix.SQLDataHelper

''' <summary>
''' Wraps a set of database calls behind one object chosen at construction. Nearly every public
''' method follows the same pattern: build a DataRequest tagged with _Provider, name a stored
''' procedure or a SQL text, add typed parameters, then hand it to _Helper and return what the
''' helper gives back. The methods are independent of each other except where noted, such as the
''' grant and alert methods that build transaction lists, and the SMTP cleanup that checks before it
''' deletes.
''' </summary>
Public Class CommonFunctions
    Implements IDisposable


#Region "Local Variables"
    ''' <summary>
    ''' Declared As Object, so every call such as ExecuteDataTable, ExecuteNonQuery or
    ''' ExecuteAndReadInteger is late-bound and resolved at run time. Both helper classes created in
    ''' the constructor must therefore expose members with these names and compatible signatures.
    ''' </summary>
    Dim _Helper As Object
    ''' <summary>
    ''' Holds "Oracle" or "SqlServer" once constructed. It is passed to each DataRequest so the
    ''' request matches the helper, and GetDataLinkCol branches on it to pick provider-specific SQL.
    ''' </summary>
    Dim _Provider As String
#End Region

    ''' <summary>
    ''' Picks the helper by an exact match on the provider string and gives it the connection
    ''' string. With any other provider value both fields stay Nothing, and the first method that
    ''' calls through _Helper throws a NullReferenceException.
    ''' </summary>
    Sub New(ByVal provider As String, ByVal connection As String)
        Select Case provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper()
                _Helper.ConnectionString = connection
        End Select
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Guards Dispose so the cleanup inside runs once even when Dispose is called repeatedly.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs only on the first call and only when called from Dispose(), not from a
        ' finalizer path.
        If Not Me.disposedValue Then
            If disposing Then
                ' Releasing the helper reference leaves the instance unusable: any data method
                ' called after Dispose hits Nothing and throws.
                _Helper = Nothing
            End If
        End If
        ' Set outside the inner checks, so even a Dispose(False) call marks the object as
        ' disposed.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the shared cleanup and then tells the garbage collector that no finalizer work
        ' remains for this instance.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Returns True when SEL_MMWATCHES_CHECK_WATCH yields at least one row for the user, watch type
    ''' and item. When the helper returns Nothing the result is False. When it returns a table with
    ''' zero rows, control falls through to Return ht, and ht is never assigned, so the result is
    ''' the Boolean default, False.
    ''' </summary>
    Public Function CheckDocHasWatch(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer) As Boolean
        Dim dt As New DataTable
        Dim ht As Boolean
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMWATCHES_CHECK_WATCH"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.ctypenumber)
        ' Marks the request as non-transactional, so the helper runs it as a standalone command.
        dr.RequestTransactional = False
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If
        Return ht
    End Function
    ''' <summary>
    ''' The optional TYPE defaults to Nothing and is still sent as a parameter, so the stored
    ''' procedure receives a null TYPE when the caller omits it.
    ''' </summary>
    Public Function SELECT_SIBLING_NODES(ByVal CREATED_BY As Integer, Optional ByVal TYPE As String = Nothing) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_SIBLING_NODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.ctypenumber)
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.ctypestringN)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns whatever count the helper's ExecuteNonQuery reports for DEL_MMWATCHES. Zero means no
    ''' matching watch row was removed, as far as the procedure reports it.
    ''' </summary>
    Public Function DELETE_MMWATCHES(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer) As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "DEL_MMWATCHES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.ctypenumber)
        dr.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(dr)
    End Function
    ''' <summary>
    ''' Runs the same procedure as CheckDocHasWatch but hands back the open reader instead of a
    ''' yes/no answer. The caller owns the reader and must close it, because an open IDataReader
    ''' keeps its underlying connection busy.
    ''' </summary>
    Public Function GetWatchDetailForItemNo(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer) As System.Data.IDataReader
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMWATCHES_CHECK_WATCH"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.ctypenumber)
        dr.RequestTransactional = False
        Return _Helper.ExecuteReader(dr)
    End Function
    ''' <summary>
    ''' Looks up a display text for a reference number, choosing the procedure and result column
    ''' from Type. "D" or "R" reads DOC_DESC, "N" or "P" reads NODE_DESC, and "T" reads TABLE_NAME.
    ''' Any other Type, including Nothing, skips every branch and returns the empty string. For
    ''' example, Type "P" with REF_NO 42 runs SEL_NODE_DESC with NODE_NUM 42 and returns the first
    ''' row's NODE_DESC.
    ''' </summary>
    Public Function SELECT_WATCH_DESCRIPTION(ByVal REF_NO As Integer, ByVal Type As String) As String
        Dim dt As New DataTable
        Dim DESC As String
        Dim dr As DataRequest
        DESC = ""

        ' One DataRequest is shared by all three branches. Because the Type tests compare against
        ' distinct letters, at most one branch adds parameters and runs it.
        dr = New DataRequest(Me._Provider)
        If Type = "D" Or Type = "R" Then
            dr.RequestCommand = "SEL_DOC_DESC"
            dr.AddParameter("DOC_NO", REF_NO, DataRequest.datatype.ctypenumber)
            dr.RequestCommandType = CommandType.StoredProcedure
            dr.RequestTransactional = False
            dt = _Helper.ExecuteDataTable(dr)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Takes only the first row. ToString turns a database null into an empty
                    ' string, so a null description also yields "".
                    DESC = dt.Rows(0).Item("DOC_DESC").ToString
                End If
            End If
        End If
        If Type = "N" Or Type = "P" Then
            dr.RequestCommand = "SEL_NODE_DESC"
            dr.AddParameter("NODE_NUM", REF_NO, DataRequest.datatype.ctypenumber)
            dr.RequestCommandType = CommandType.StoredProcedure
            dr.RequestTransactional = False
            dt = _Helper.ExecuteDataTable(dr)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    DESC = dt.Rows(0).Item("NODE_DESC").ToString
                End If
            End If
        End If
        If Type = "T" Then
            dr.RequestCommand = "SEL_TABLENAME_FOR_TABLENO"
            dr.AddParameter("TABLENO", REF_NO, DataRequest.datatype.ctypenumber)
            dr.RequestCommandType = CommandType.StoredProcedure
            dr.RequestTransactional = False
            dt = _Helper.ExecuteDataTable(dr)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    DESC = dt.Rows(0).Item("TABLE_NAME").ToString
                End If
            End If
        End If

        Return DESC

    End Function
    ''' <summary>
    ''' Updates an existing watch through UPD_MMWATCHES and returns the helper's affected-row count.
    ''' It takes the same six values as INSERT_MMWATCHES, so a caller can choose update or insert
    ''' after CheckDocHasWatch.
    ''' </summary>
    Public Function UPDATE_MMWATCHES(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer, ByVal STATUS_TO_SEND As String, ByVal SEND_TYPE As String, ByVal EXTERNAL_EMAIL As String) As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "UPD_MMWATCHES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.ctypenumber)
        dr.AddParameter("STATUS_TO_SEND", STATUS_TO_SEND, DataRequest.datatype.ctypestring)
        dr.AddParameter("SEND_TYPE", SEND_TYPE, DataRequest.datatype.ctypestring)
        dr.AddParameter("EXTERNAL_EMAIL", EXTERNAL_EMAIL, DataRequest.datatype.ctypestring)
        dr.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(dr)
    End Function
    ''' <summary>
    ''' Inserts a watch through INS_MMWATCHES and returns the helper's affected-row count. Here
    ''' SEND_TYPE is sent with the char type, whereas UPDATE_MMWATCHES sends it as a string.
    ''' </summary>
    Public Function INSERT_MMWATCHES(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer, ByVal STATUS_TO_SEND As String, ByVal SEND_TYPE As String, ByVal EXTERNAL_EMAIL As String) As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "INS_MMWATCHES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.ctypenumber)
        dr.AddParameter("STATUS_TO_SEND", STATUS_TO_SEND, DataRequest.datatype.ctypestring)
        dr.AddParameter("SEND_TYPE", SEND_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("EXTERNAL_EMAIL", EXTERNAL_EMAIL, DataRequest.datatype.ctypestring)
        dr.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(dr)
    End Function


    ''' <summary>
    ''' Returns the table from SEL_MMNODES_BASENODELIST for one user. No transactional flag is set,
    ''' so the DataRequest default applies.
    ''' </summary>
    Public Function SELECT_MMNODES_BASENODELIST(ByVal USER_ID As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODES_BASENODELIST"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)

    End Function
    ''' <summary>
    ''' NODE_NUM is a String that is sent with the number type. When omitted it is Nothing, so the
    ''' procedure receives a null node number.
    ''' </summary>
    Public Function SELECT_ALL_NODES_INFO_USER(ByVal USER_ID As Integer, Optional ByVal NODE_NUM As String = Nothing) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_ALL_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        ' Whatever text the caller passes here must convert to the number type the helper uses for
        ' ctypenumber, otherwise the conversion fails at execution.
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function

    ' Functions added for NP
    Public Function SEL_ALL_NODES_FOR_NP(ByVal USER_ID As Integer, Optional ByVal NODE_NUM As String = Nothing) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_ALL_NODES_FOR_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns the table from SELECT_SIB_NODES_INFO_USER for one node number. Unlike the methods
    ''' around it, the procedure name used here starts with SELECT_ rather than SEL_.
    ''' </summary>
    Public Function SELECT_SIB_NODES_INFO_USER(ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SELECT_SIB_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Sends OWNEDBY as the OWNED_BY parameter and TYPE as a plain string. SELECT_SIBLING_NODES and
    ''' SELECT_BASE_NODES_OF_ZEROTH_DEPTH send TYPE as ctypestringN instead.
    ''' </summary>
    Public Function SELECT_CHILDNODES_OF_BASE(ByVal OWNEDBY As Integer, Optional ByVal TYPE As String = Nothing) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_CHILDS_OF_BASE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("OWNED_BY", OWNEDBY, DataRequest.datatype.ctypenumber)
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.ctypestring)
        Return _Helper.ExecuteDataTable(dr)

    End Function

    ''' <summary>
    ''' Returns sibling node information scoped by both user and node through
    ''' SEL_SIBLING_NODES_INFO_USER.
    ''' </summary>
    Public Function SELECT_SIBLING_NODES_INFO_USER(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_SIBLING_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns parent node information for a user and node through SEL_PARENT_NODES_INFO_USER.
    ''' SELECT_CHILD_NODES_INFO_USER below is the child-direction counterpart with the same
    ''' parameters.
    ''' </summary>
    Public Function SELECT_PARENT_NODES_INFO_USER(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_PARENT_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function

    ' Functions added for NP (character)
    Public Function SEL_PARENT_NODE_NP(ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_PARENT_NODE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns the table from SEL_SIBLING_NODE_NP for one node number, with no user scoping.
    ''' </summary>
    Public Function SEL_SIBLING_NODE_NP(ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_SIBLING_NODE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns the table from SEL_SIBLING_ON_BASE_NP for one node number. It has the same call
    ''' shape as the other node-number-only lookups in this group.
    ''' </summary>
    Public Function SEL_SIBLING_ON_BASE_NP(ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_SIBLING_ON_BASE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns the table from SEL_CHILD_NODE_NP for one node number.
    ''' </summary>
    Public Function SEL_CHILD_NODE_NP(ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_CHILD_NODE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns child node information for a user and node through SEL_CHILD_NODES_INFO_USER.
    ''' </summary>
    Public Function SELECT_CHILD_NODES_INFO_USER(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_CHILD_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Reads the integer in the column the helper exposes as "Return Value" after
    ''' SEL_NODE_CONDITION runs. Exactly 1 gives True, while 0, 2, -1 and every other value give
    ''' False.
    ''' </summary>
    Public Function Check_Node_For_Data(ByVal Node_Num As Integer) As Boolean
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_NODE_CONDITION"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("Node_Num", Node_Num, DataRequest.datatype.ctypenumber)
        Dim i As Integer = _Helper.ExecuteAndReadInteger(dr, "Return Value")
        If i = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Counts MMDATA rows for one table number with an inline query. The count is read back by its
    ''' alias countrecords, so the alias and the column name passed to ExecuteAndReadInteger must
    ''' stay in step. A count of 1 or more gives True.
    ''' </summary>
    Public Function CheckTableIfAnyRecordExists(ByVal tabno As Integer) As Boolean
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        ' tabno is an Integer, so string concatenation renders it as plain digits with an optional
        ' minus sign, for example TABLENO=17.
        Dim str As String = "SELECT COUNT(*) as countrecords FROM MMDATA WHERE TABLENO=" & tabno
        dr.RequestCommand = str
        dr.RequestCommandType = CommandType.Text
        Dim i As Integer = _Helper.ExecuteAndReadInteger(dr, "countrecords")
        If i > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SELECT_NODES_INFO(ByVal NODE_NUM As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_NODES_INFO"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' USER_ID arrives as a String but is sent with the number type, so it must hold a numeric
    ''' value when the helper converts it.
    ''' </summary>
    Public Function SELECT_MMNODES_BASE(ByVal USER_ID As String) As DataTable
        ' if user is superuser/masteruser display all base nodes
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODES_BASE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns base nodes for a user filtered by NODE_TYPE through SEL_MMNODES_TYPE_BASE. NODE_TYPE
    ''' is sent as a string.
    ''' </summary>
    Public Function SELECT_MMNODES_TYPE_BASE(ByVal USER_ID As Integer, ByVal NODE_TYPE As String) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODES_TYPE_BASE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("NODE_TYPE", NODE_TYPE, DataRequest.datatype.ctypestring)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' IsNodeIAccess is accepted but never sent to the procedure, so passing True or False gives
    ''' the same result. User_ID is a String sent with the number type.
    ''' </summary>
    Public Function SELECT_MMNODESTRUCTURE_CHILDNODES(ByVal NODE_NUM As Integer, ByVal User_ID As String, Optional ByVal IsNodeIAccess As Boolean = False) As DataTable
        ' to fetch all the childs of a particular nodenum even if it's type get changed
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODESTRUC_CHILDNODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        dr.AddParameter("USER_ID", User_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Calls SEL_ACTV_CHLDNODE_FOR_NODE with the node and user. The USER_ID string must convert to
    ''' a number when the helper builds the parameter.
    ''' </summary>
    Public Function SELECT_MMNODESTRUCTURE_ACTIVE_CHILDNODES(ByVal NODE_NUM As Integer, ByVal User_ID As String) As DataTable
        ' it returns the child navigations where active flag is set for the particular node
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_ACTV_CHLDNODE_FOR_NODE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        dr.AddParameter("USER_ID", User_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Mirrors SELECT_MMNODESTRUCTURE_CHILDNODES with SEL_MMNODESTRUC_PARENTNODES, using the same
    ''' two parameters and the same string-to-number USER_ID conversion.
    ''' </summary>
    Public Function SELECT_MMNODESTRUCTURE_PARENTNODES(ByVal NODE_NUM As Integer, ByVal User_ID As String) As DataTable
        ' to fetch all the parent of a particular nodenum even if it's type get changed
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODESTRUC_PARENTNODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        dr.AddParameter("USER_ID", User_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Filters children by NODE_TYPE instead of by user. NODE_TYPE is passed as a plain string.
    ''' </summary>
    Public Function SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(ByVal NODE_NUM As Integer, ByVal NODE_TYPE As String) As DataTable
        ' to get the childs of particular node of a specific type
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODESTRUC_T_CHILDNODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        dr.AddParameter("NODE_TYPE", NODE_TYPE, DataRequest.datatype.ctypestring)
        Return _Helper.ExecuteDataTable(dr)
    End Function

    ''' <summary>
    ''' Returns node information for a single node number through SEL_MMNODES_INFO_FOR_NODE.
    ''' </summary>
    Public Function SELECT_MMNODES_INFO_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        ' to get node information for particular node from mmnodes table
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMNODES_INFO_FOR_NODE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Passes both node and user so the procedure SEL_NODESWITHGRANT_INFO can restrict the result
    ''' by the user's grants.
    ''' </summary>
    Public Function SELECT_MMNODES_INFO_WITH_GRANTS(ByVal NODE_NUM As Integer, ByVal USER_ID As Integer) As DataTable
        ' to fetch all the parents and childs of a particular nodenum for the user with access
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_NODESWITHGRANT_INFO"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' All three keys are passed as strings, even the table number. The result is the first row's
    ''' NODE_NO converted to String, or "" when the helper returns Nothing or no rows.
    ''' </summary>
    Public Function GET_NODE_FOR_NODE_TP_ID(ByVal TABNO As String, ByVal TP As String, ByVal ID As String) As String
        ' fetches the Node_no of a particular record based on the table no, timeperiod and ID
        Dim dr As DataRequest
        Dim dtNodeinfo As DataTable
        Dim out_string As String
        dtNodeinfo = New DataTable
        out_string = ""
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_NODE_FOR_NODE_TP_ID"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("TABNO", TABNO, DataRequest.datatype.ctypestring)
        dr.AddParameter("TP", TP, DataRequest.datatype.ctypestring)
        dr.AddParameter("ID", ID, DataRequest.datatype.ctypestring)
        dr.RequestTransactional = False
        dtNodeinfo = _Helper.ExecuteDataTable(dr)
        If Not IsNothing(dtNodeinfo) Then
            If dtNodeinfo.Rows.Count > 0 Then
                ' Assigning the Object cell to a String relies on implicit conversion. A numeric
                ' NODE_NO such as 305 becomes "305".
                out_string = dtNodeinfo.Rows(0)("NODE_NO")
            End If
        End If
        Return out_string

    End Function

    ''' <summary>
    ''' Returns the table from SEL_ZEROTH_DEPTH_NODES for one owner, with an optional TYPE sent as
    ''' ctypestringN. When TYPE is omitted the procedure receives Nothing.
    ''' </summary>
    Public Function SELECT_BASE_NODES_OF_ZEROTH_DEPTH(ByVal OWNEDBY As Integer, Optional ByVal TYPE As String = Nothing) As DataTable
        ' to get all the nodes that are owned by user, or are child of node owned by user and type is base node
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_ZEROTH_DEPTH_NODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("OWNED_BY", OWNEDBY, DataRequest.datatype.ctypenumber)
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.ctypestringN)
        Return _Helper.ExecuteDataTable(dr)
    End Function

    ''' <summary>
    ''' Returns the Synopsis text from the first row of SEL_MMDOCUMENT_FOR_DOC. There are three
    ''' outcomes: "" when there is no table or no row, Nothing when the column is a database null,
    ''' and otherwise the text.
    ''' </summary>
    Public Function GetDocumentSynopsis(ByVal DOC_NO As Integer) As String
        Dim dt As New DataTable
        Dim dr As DataRequest
        Dim DOC_TEXT As String
        DOC_TEXT = ""
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.ctypenumber)
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' IIf evaluates both branches before choosing. Calling ToString on a DBNull yields
                ' "", so the evaluation does not throw, and the null branch still returns Nothing
                ' rather than "".
                DOC_TEXT = IIf(IsDBNull(dt.Rows(0).Item("Synopsis")), Nothing, dt.Rows(0).Item("Synopsis").ToString)
            End If
        End If
        Return DOC_TEXT
    End Function
    ''' <summary>
    ''' ExecuteScalar's result is implicitly converted to Integer. A scalar of 1 means True and
    ''' anything else means False. A null or non-numeric scalar makes the conversion throw.
    ''' </summary>
    Public Function SEL_IsUserDenined(ByVal User_id As Integer, ByVal Grant_ref As Integer) As Boolean
        Dim Result As Integer
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_IsUserDenined"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", User_id, DataRequest.datatype.ctypenumber)
        dr.AddParameter("GRANT_REF", Grant_ref, DataRequest.datatype.ctypenumber)
        Result = _Helper.ExecuteScalar(dr)
        If Result = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The parameters are added in the order GRANT_TYPE, Created_by, GRANT_REF, not the method's
    ''' argument order. The result is whatever DataSet the helper returns, including Nothing.
    ''' </summary>
    Public Function GRANT_GetAllGrants(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal Createdby As String) As DataSet

        Dim DS As DataSet
        DS = New DataSet
        Dim mmr As DataRequest
        mmr = New DataRequest(Me._Provider)
        mmr.RequestCommand = "SEL_ALL_MMGRANT_FOR_USER"
        mmr.RequestCommandType = CommandType.StoredProcedure
        mmr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        mmr.AddParameter("Created_by", Createdby, DataRequest.datatype.ctypestring)
        mmr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        mmr.RequestTransactional = False
        ' The empty DataSet created above is replaced here, so the Nothing check that follows sees
        ' the helper's own result.
        DS = _Helper.ExecuteDataSet(mmr)
        If Not DS Is Nothing Then
            Return DS
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Has no As clause, so its return type is Object. It returns the helper's DataSet from
    ''' SEL_ALL_GRANT_USERS_INFO, or Nothing.
    ''' </summary>
    Public Function GRANT_GetAllGrantedUsers()
        Dim DS As DataSet
        DS = New DataSet
        Dim mgr As DataRequest
        mgr = New DataRequest(Me._Provider)
        mgr.RequestCommand = "SEL_ALL_GRANT_USERS_INFO"
        mgr.RequestCommandType = CommandType.StoredProcedure
        mgr.RequestTransactional = False
        DS = _Helper.ExecuteDataSet(mgr)
        If Not DS Is Nothing Then
            Return DS
        Else
            Return Nothing
        End If
    End Function
    Public Function GET_GRANTLAVEL_FOR_NODE(ByVal NoDeNo As Integer, ByVal USER_NO As Integer) As String

    End Function


    ''' <summary>
    ''' Reads NODE_NUM from the result of SEL_NODENUM_DOC through the helper's integer reader. What
    ''' comes back when no row matches is decided by ExecuteAndReadInteger.
    ''' </summary>
    Public Function GET_NODENO_FOR_DOC(ByVal DocNo As Integer) As Integer
        ' searches in the documents table for the which node does the document belong to
        Dim oRequest As DataRequest
        oRequest = New DataRequest(Me._Provider)
        oRequest.RequestCommand = "SEL_NODENUM_DOC"
        oRequest.RequestCommandType = CommandType.StoredProcedure
        oRequest.AddParameter("DOCNO", DocNo, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteAndReadInteger(oRequest, "NODE_NUM")

    End Function
    ''' <summary>
    ''' Same shape as GET_NODENO_FOR_DOC, but the integer is read from the column NODE_NO rather
    ''' than NODE_NUM.
    ''' </summary>
    Public Function GET_NODENO_FOR_TABLE(ByVal TabNo As Integer) As Integer
        Dim oRequest As DataRequest
        oRequest = New DataRequest(Me._Provider)
        oRequest.RequestCommand = "SEL_NODENUM_TABLE"
        oRequest.RequestCommandType = CommandType.StoredProcedure
        oRequest.AddParameter("TABLENO", TabNo, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteAndReadInteger(oRequest, "NODE_NO")
    End Function
    ''' <summary>
    ''' GrantLevel chooses which GRANT_TYPE letter ("N", "D" or "T") the inline query filters on.
    ''' The three query texts are otherwise identical. The value read back is the GRANT_LEVEL column
    ''' as a string.
    ''' </summary>
    Public Function GET_GRANT_FOR_NODE(ByVal UID As Integer, ByVal GrantLevel As String, ByVal Nodal_ID As Integer) As String
        ' for Nodal Directory Tree
        Dim mmr As DataRequest
        mmr = New DataRequest(Me._Provider)
        If GrantLevel = "N" Then
            ' Matches grant codes that belong to sets starting with A, or to set D whose code
            ' equals the user's DEPARTMENT, or to set U whose code equals the user's USER_CODE.
            ' The COLLATE clauses are SQL Server syntax that force case-insensitive comparison, so
            ' this text is written for SQL Server.
            mmr.RequestCommand = "SELECT GRANT_LEVEL FROM MMGRANTS G WHERE GRANT_TYPE='N' AND  GRANT_REF= " & Nodal_ID & " AND  G.GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (SELECT GRANT_CODE from MMGRANTS Where GRANT_SET Like 'A%' UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'D' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select DEPARTMENT from MMUSER where USER_ID =" & UID & ") UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'U' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select USER_CODE from MMUSER where USER_ID =" & UID & ") )"
        ElseIf GrantLevel = "D" Then
            mmr.RequestCommand = "SELECT GRANT_LEVEL FROM MMGRANTS G WHERE GRANT_TYPE='D' AND  GRANT_REF= " & Nodal_ID & " AND  G.GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (SELECT GRANT_CODE from MMGRANTS Where GRANT_SET Like 'A%' UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'D' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select DEPARTMENT from MMUSER where USER_ID =" & UID & ") UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'U' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select USER_CODE from MMUSER where USER_ID =" & UID & ") )"
        ElseIf GrantLevel = "T" Then
            mmr.RequestCommand = "SELECT GRANT_LEVEL FROM MMGRANTS G WHERE GRANT_TYPE='T' AND  GRANT_REF= " & Nodal_ID & " AND  G.GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (SELECT GRANT_CODE from MMGRANTS Where GRANT_SET Like 'A%' UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'D' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select DEPARTMENT from MMUSER where USER_ID =" & UID & ") UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'U' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select USER_CODE from MMUSER where USER_ID =" & UID & ") )"
        End If
        ' Set after the If block, so it applies to whichever of the three queries was chosen.
        mmr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadString(mmr, "GRANT_LEVEL")
    End Function

    ''' <summary>
    ''' Trims the user code and doubles each single quote so the value stays inside the SQL string
    ''' literal. For example, ab'c becomes 'ab''c'.
    ''' </summary>
    Public Function GRANT_GET_USERID(ByVal usercode As String) As Integer
        Dim mmr As DataRequest
        mmr = New DataRequest(Me._Provider)
        mmr.RequestCommand = "SELECT USER_ID FROM MMUSER WHERE USER_CODE= '" & Replace(usercode.Trim, "'", "''") & "'"
        mmr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadInteger(mmr, "USER_ID")
    End Function
    ''' <summary>
    ''' Returns the DOC_STATUS column for one document as a table. Zero rows means no document with
    ''' that number.
    ''' </summary>
    Public Function CheckDocStatus(ByVal DocNO As Integer) As DataTable
        Dim mmr As DataRequest
        mmr = New DataRequest(Me._Provider)
        mmr.RequestCommand = "SELECT DOC_STATUS FROM MMDOCUMENT WHERE DOC_NO=" & DocNO
        mmr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(mmr)
    End Function
    ''' <summary>
    ''' Returns Nothing both when the helper gives no table and when the table is empty. Callers
    ''' therefore test for Nothing rather than checking Rows.Count. UserID is sent as a string and
    ''' GrantType as ctypevarchar2.
    ''' </summary>
    Public Function SEL_GRANTED_RESOURCE_FOR_USER(ByVal UserID As String, ByVal GrantType As String) As DataTable
        Dim mmr As DataRequest
        Dim dt As DataTable
        mmr = New DataRequest(Me._Provider)
        mmr.RequestCommand = "SEL_GRANTED_RESOURCE_FOR_USER"
        mmr.RequestCommandType = CommandType.StoredProcedure
        mmr.AddParameter("USER_NO", UserID, DataRequest.datatype.ctypestring)
        mmr.AddParameter("GRANT_TYPE", GrantType, DataRequest.datatype.ctypevarchar2)
        mmr.RequestTransactional = False
        dt = _Helper.ExecuteDataTable(mmr)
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
    ''' Returns True when SEL_MMGRANT_FOR_USER yields rows and False when the helper returns
    ''' Nothing. For an empty table no Return statement runs, so the function ends with the Boolean
    ''' default, False.
    ''' </summary>
    Public Function GRANT_HasGrantedResource(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim dt As New DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMGRANT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.ctypestring)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        dr.RequestTransactional = False
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same pattern and parameter order as GRANT_HasGrantedResource, against
    ''' SEL_MMGRANT_CONDITION1. An empty table also ends with the Boolean default, False.
    ''' </summary>
    Public Function GRANTS_DISPLAY_LOCK_CONDITION1(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim dt As New DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMGRANT_CONDITION1"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.ctypestring)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        dr.RequestTransactional = False
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Unlike the CONDITION1 and CONDITION2 variants, this reads the integer "Return Value" from
    ''' SEL_NEW_MMGRANT_CONDITION. Exactly 1 gives True.
    ''' </summary>
    Public Function GRANTS_DISPLAY_LOCK_CONDITION(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim iValue As Integer
        Dim mmr As DataRequest
        mmr = New DataRequest(Me._Provider)
        mmr.RequestCommand = "SEL_NEW_MMGRANT_CONDITION"
        mmr.RequestCommandType = CommandType.StoredProcedure
        mmr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        mmr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.ctypestring)
        mmr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        iValue = _Helper.ExecuteAndReadInteger(mmr, "Return Value")
        If iValue = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The condition 1=2 matches no rows, so the returned table carries MMDATA's column layout with
    ''' no data.
    ''' </summary>
    Public Function SEL_ALLMMDATA() As DataTable
        Dim mmr As DataRequest
        mmr = New DataRequest(Me._Provider)
        mmr.RequestCommand = "SELECT * FROM MMDATA WHERE 1=2"
        mmr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(mmr)
    End Function
    ''' <summary>
    ''' Same pattern as GRANTS_DISPLAY_LOCK_CONDITION1, against SEL_MMGRANT_CONDITION2.
    ''' </summary>
    Public Function GRANTS_DISPLAY_LOCK_CONDITION2(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim dt As New DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMGRANT_CONDITION2"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.ctypestring)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        dr.RequestTransactional = False
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same pattern again, against SEL_MMGRANT_REDLOCK. True means at least one row came back.
    ''' </summary>
    Public Function GRANTS_DISPLAY_REDLOCK(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim dt As New DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMGRANT_REDLOCK"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.ctypestring)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        dr.RequestTransactional = False
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs nothing itself. It appends a delete and then an insert for the same set, code, type and
    ''' reference to the caller's list, so the grant is replaced once the list runs through
    ''' ExecuteTransactionsForMMGrants. The delete must stay ahead of the insert in the list, or the
    ''' old row could remain next to the new one.
    ''' </summary>
    Public Sub GRANT_UPDATE_MMGRANT(ByRef TransactionList As ArrayList, ByVal GRANT_SET As String, ByVal GRANT_CODE As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String, ByVal GRANT_LEVEL As String, ByVal GRANT_DOWN As String, ByVal G_USER As String)
        ' to update mmgrants with new values
        Dim iAffectedRows As Integer = 0
        Dim drDelete As DataRequest
        drDelete = New DataRequest(Me._Provider)
        drDelete.RequestCommand = "DEL_MMGRANTS"
        drDelete.RequestCommandType = CommandType.StoredProcedure
        drDelete.AddParameter("G_SET", GRANT_SET, DataRequest.datatype.ctypestring)
        drDelete.AddParameter("G_CODE", GRANT_CODE, DataRequest.datatype.ctypestring)
        drDelete.AddParameter("G_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        drDelete.AddParameter("G_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        ' The delete keeps the DataRequest defaults for transactional and commit flags. Only the
        ' insert below sets them explicitly.
        TransactionList.Add(drDelete)

        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "INS_MMGRANTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("G_SET", GRANT_SET, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_CODE", GRANT_CODE, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_LEVEL", GRANT_LEVEL, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_DOWN", GRANT_DOWN, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_USER", G_USER, DataRequest.datatype.ctypestring)
        ' Marks the insert as the request that commits, so it is the last one this method adds.
        ' Callers that append more requests after it change where the commit falls.
        dr.RequestCommit = True
        dr.RequestTransactional = True
        TransactionList.Add(dr)

    End Sub
    ''' <summary>
    ''' Performs the same delete-then-insert as GRANT_UPDATE_MMGRANT, but as two separate immediate
    ''' calls rather than one transaction list. The returned count comes from the insert alone,
    ''' because the delete's count is overwritten.
    ''' </summary>
    Public Function GRANT_DELETE_INSERT_MMGRANT(ByVal GRANT_SET As String, ByVal GRANT_CODE As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String, ByVal GRANT_LEVEL As String, ByVal GRANT_DOWN As String, ByVal G_USER As String) As Integer
        ' to update mmgrants with new values
        Dim iAffectedRows As Integer = 0
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommandType = CommandType.StoredProcedure

        dr.RequestCommand = "DEL_MMGRANTS"
        dr.AddParameter("G_SET", GRANT_SET, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_CODE", GRANT_CODE, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        iAffectedRows = _Helper.ExecuteNonQuery(dr)

        ' A fresh DataRequest is needed here because the first one already carries the delete's
        ' parameters.
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "INS_MMGRANTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("G_SET", GRANT_SET, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_CODE", GRANT_CODE, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_LEVEL", GRANT_LEVEL, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_DOWN", GRANT_DOWN, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_USER", G_USER, DataRequest.datatype.ctypestring)
        iAffectedRows = _Helper.ExecuteNonQuery(dr)
        Return iAffectedRows
    End Function
    ''' <summary>
    ''' Deletes grant rows matching set, code, type and reference through DEL_MMGRANTS and returns
    ''' the helper's count. G_SET is sent as char here, whereas the other grant methods send it as a
    ''' string.
    ''' </summary>
    Public Function GRANT_DELETE_MMGRANT(ByVal Grant_Set As String, ByVal Grant_Code As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String) As Integer
        ' delete mmgrant
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestCommand = "DEL_MMGRANTS"
        dr.AddParameter("G_SET", Grant_Set, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_CODE", Grant_Code, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_TYPE", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_REF", GRANT_REF, DataRequest.datatype.ctypestring)
        Return _Helper.ExecuteNonQuery(dr)
    End Function
    ''' <summary>
    ''' Inserts one grant row through INS_MMGRANTS and returns the helper's count. The parameter
    ''' names use mixed case (G_Set, G_Code and so on), unlike the upper-case names in the other
    ''' grant methods.
    ''' </summary>
    Public Function GRANT_INSERT_MMGRANT(ByVal GRANT_SET As String, ByVal GRANT_CODE As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String, ByVal GRANT_LEVEL As String, ByVal GRANT_DOWN As String, ByVal G_USER As String) As Integer
        ' insert grant
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "INS_MMGRANTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("G_Set", GRANT_SET, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_Code", GRANT_CODE, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_Type", GRANT_TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_Ref", GRANT_REF, DataRequest.datatype.ctypestring)
        dr.AddParameter("G_Level", GRANT_LEVEL, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_Down", GRANT_DOWN, DataRequest.datatype.ctypechar)
        dr.AddParameter("G_USER", G_USER, DataRequest.datatype.ctypestring)
        Return _Helper.ExecuteNonQuery(dr)
    End Function
    ''' <summary>
    ''' Executes the list built by GRANT_UPDATE_MMGRANT, in list order, through the helper's
    ''' transactional runner and returns its integer result.
    ''' </summary>
    Public Function ExecuteTransactionsForMMGrants(ByRef TransactionList As ArrayList) As Integer
        Return _Helper.ExecuteNonQueryTransactional(TransactionList)
    End Function
    ''' <summary>
    ''' ParentNodeArray is a comma-separated list of node numbers. It passes through ToNumberList
    ''' before being placed in the IN clause. The query returns the owner's nodes reached from those
    ''' parents in MMNODESTRUCTURE, excluding ExcludeNode.
    ''' </summary>
    Public Function Get_Childs_For_Properties(ByVal ParentNodeArray As String, ByVal ExcludeNode As Integer, ByVal OwnedBy As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        ' Example: OwnedBy 9, ParentNodeArray "4, 5" and ExcludeNode 6 produce OWNED_BY=9 with
        ' NODE_FROM IN (4,5) and NODE_TO NOT IN (6).
        dr.RequestCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,CREATE_DATE,CREATE_BY,OWNED_BY FROM MMNODES WHERE OWNED_BY=" & OwnedBy.ToString & " AND NODE_NUM IN (SELECT NODE_TO FROM  MMNODESTRUCTURE WHERE NODE_FROM IN (" & ToNumberList(ParentNodeArray) & ") AND NODE_TO NOT IN (" & ExcludeNode & "))"
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Adds a second exclusion list, SiblingNodeArray, normalised the same way. An empty or
    ''' non-numeric sibling list makes ToNumberList throw before any query runs.
    ''' </summary>
    Public Function Get_Childs_For_Properties(ByVal ParentNodeArray As String, ByVal SiblingNodeArray As String, ByVal ExcludeNode As Integer, ByVal OwnedBy As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,CREATE_DATE,CREATE_BY,OWNED_BY FROM MMNODES WHERE OWNED_BY=" & OwnedBy.ToString & " AND NODE_NUM IN (SELECT NODE_TO FROM  MMNODESTRUCTURE WHERE NODE_FROM IN (" & ToNumberList(ParentNodeArray) & ") AND NODE_TO NOT IN (" & ExcludeNode & ") AND NODE_TO NOT IN (" & ToNumberList(SiblingNodeArray) & "))"
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Drops both the owner filter and the exclusions, returning every node reached from the given
    ''' parents.
    ''' </summary>
    Public Function Get_Childs_For_Properties(ByVal ParentNodeArray As String) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,CREATE_DATE,CREATE_BY,OWNED_BY FROM MMNODES WHERE NODE_NUM IN (SELECT NODE_TO FROM  MMNODESTRUCTURE WHERE NODE_FROM IN (" & ToNumberList(ParentNodeArray) & "))"
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Splits on commas, trims each piece and parses it as Long. The text that reaches the SQL is
    ''' therefore canonical digits joined by commas, for example " 3 ,04" becomes "3,4". An empty
    ''' piece or non-numeric text throws a FormatException, a value beyond Long's range throws an
    ''' OverflowException, and a Nothing input throws a NullReferenceException.
    ''' </summary>
    Private Function ToNumberList(ByVal values As String) As String
        Dim parts() As String = values.Split(","c)
        For n As Integer = 0 To parts.Length - 1
            ' Long.Parse uses the current culture, so group separators or signs are read according
            ' to that culture.
            parts(n) = Long.Parse(parts(n).Trim()).ToString()
        Next
        Return String.Join(",", parts)
    End Function
    ''' <summary>
    ''' Both strings are converted with CInt before the call, so non-numeric input throws an
    ''' InvalidCastException here rather than at the database. A value such as "12.6" rounds to 13.
    ''' </summary>
    Public Function INSERT_DELETE_MMFAVORITES(ByVal UserID As String, ByVal NODE_NUM As String) As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "INS_DELETE_MMFAVORITES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", CInt(UserID), DataRequest.datatype.ctypenumber)
        dr.AddParameter("NODE_NUM", CInt(NODE_NUM), DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteNonQuery(dr)
    End Function
    ''' <summary>
    ''' Counts MMDOCUMENT rows for one node created by one user. The count comes back under the
    ''' alias count, which the reader call names.
    ''' </summary>
    Public Function GetNumOfDoc(ByVal nodenum As Integer, ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr.RequestCommand = "select count(*) as count from mmdocument where node_num=" & nodenum & " and created_by=" & userid
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadInteger(dr, "count")
    End Function
    ''' <summary>
    ''' Counts MMNODES rows whose number appears as NODE_FROM in MMNODESTRUCTURE links of LINK_TYPE
    ''' 'C' that point to nodenum.
    ''' </summary>
    Public Function GetNumOfCNode(ByVal nodenum As Integer, ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr.RequestCommand = "select count(*) as count from MMNODES where node_num IN (SELECT NODE_FROM FROM MMNODESTRUCTURE WHERE NODE_TO =  " & nodenum & " AND LINK_TYPE='C')"
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadInteger(dr, "count")
    End Function
    ''' <summary>
    ''' Counts table definitions on one node created by one user, read back through the alias count.
    ''' </summary>
    Public Function GetNumOfTab(ByVal nodenum As Integer, ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr.RequestCommand = "select count(*) as count from mmtabledef where node_no=" & nodenum & " and created_by=" & userid
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadInteger(dr, "count")
    End Function
    ''' <summary>
    ''' Counts all MMAlerts rows for one user, read back through the alias count.
    ''' </summary>
    Public Function GetNumOfAlert(ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(Me._Provider)
        dr.RequestCommand = "select count(*) as count from MMAlerts where user_id=" & userid
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadInteger(dr, "count")
    End Function
    ''' <summary>
    ''' Compares the lower-cased extension against a fixed table without a leading dot. "JPG" gives
    ''' image/jpeg, while ".jpg" or an unknown extension gives "". A Nothing argument throws on
    ''' ToLower.
    ''' </summary>
    Public Function GetMIMEType(ByVal FileExt As String) As String
        Dim fileext1 As String = FileExt.ToLower
        Dim mime As String = ""
        Select Case fileext1
            Case "jpg", "jpeg"
                mime = "image/jpeg"
            Case "bmp"
                mime = "image/bmp"
            Case "gif"
                mime = "image/gif"
            Case "mpp"
                mime = "application/vnd.ms-project"
            Case "doc", "rtf"
                mime = "application/msword"
            Case "ppt", "pps"
                mime = "application/vnd.ms-powerpoint"
            Case "mdb"
                mime = "application/x-msaccess"
            Case "xls"
                mime = "application/vnd.ms-excel"
            Case "xml"
                mime = "text/xml"
            Case "htm", "html"
                mime = "text/html"
            Case "txt", "csv"
                mime = "text/plain"
        End Select
        Return mime
    End Function
    ''' <summary>
    ''' Returns the table from SEL_GRANTEDNODES_USER for one user.
    ''' </summary>
    Public Function GetAllGrantedNodesForUser(ByVal USER_ID As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_GRANTEDNODES_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns the table from SEL_GRANTEDTABLE_USER for one user, the table-level counterpart of
    ''' GetAllGrantedNodesForUser.
    ''' </summary>
    Public Function GetAllGrantedTableForUser(ByVal USER_ID As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_GRANTEDTABLE_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns documents for a node filtered by a numeric document type through
    ''' SEL_PLAN_DOC_ON_NODES.
    ''' </summary>
    Public Function GetDocumentFiles(ByVal Node As Integer, ByVal DocType As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_PLAN_DOC_ON_NODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODENUM", Node, DataRequest.datatype.ctypenumber)
        dr.AddParameter("DOC_TYPE", DocType, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Deletes every MMDATA row for the table number. True means at least one row was removed, and
    ''' a table with no data rows gives False.
    ''' </summary>
    Public Function DeleteRecordFromMMdata(ByVal tabno As Integer) As Boolean
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim str As String = "delete from mmdata where tableno=" & tabno
        dr.RequestCommand = str
        dr.RequestCommandType = CommandType.Text
        Dim i As Integer = _Helper.ExecuteNonQuery(dr)
        If i > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' strColName and StrValueList are inserted into the SQL text exactly as given. The caller must
    ''' supply a column list and an equally long list of ready-formed SQL literals, already quoted
    ''' and escaped. The fixed columns around them are formatted here.
    ''' </summary>
    Public Function InsertInToMMdata(ByVal strColName As String, ByVal StrValueList As String, ByVal tabno As Integer, ByVal NODE_NUM As Integer, ByVal ID As String, ByVal TIME_PERIOD As String, ByVal VISIT_FREQ_DAYS As Integer, ByVal ASSIGN_USER_ID As String, ByVal NEXT_VISIT_DATE As DateTime) As Boolean
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)

        ' The date is written as day, abbreviated month name, four-digit year and 24-hour time.
        ' The month abbreviation follows the current culture, so the database must accept that
        ' culture's month names.
        Dim str As String = "INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID," & strColName & ",NODE_NO,VISIT_FREQ_DAYS,ASSIGNED_USER_ID,NEXT_VISIT_DATE) VALUES(" & tabno & ",'" & Replace(TIME_PERIOD, "'", "''") & "','" & Replace(ID, "'", "''") & "'," & StrValueList & " ," & NODE_NUM & "," & VISIT_FREQ_DAYS & ",'" & Replace(ASSIGN_USER_ID, "'", "''") & "','" & NEXT_VISIT_DATE.ToString("dd MMM yyyy HH:mm:ss") & "')"
        dr.RequestCommand = str
        dr.RequestCommandType = CommandType.Text
        Dim i As Integer = _Helper.ExecuteNonQuery(dr)
        If i > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Oracle stores an empty string as null, so IS NOT NULL alone excludes blanks there. SQL
    ''' Server keeps '' distinct from null, so that branch also filters out empty link columns.
    ''' </summary>
    Public Function GetDataLinkCol(ByVal TBLNO As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim qury As String
        If _Provider = "Oracle" Then
            qury = "select * from mmcolumndef where LINK_COLUMN IS NOT NULL AND TABLENO=" & TBLNO
        Else
            qury = "select * from mmcolumndef where LINK_COLUMN <> '' AND LINK_COLUMN IS NOT NULL AND TABLENO=" & TBLNO
        End If
        dr.RequestCommand = qury
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns 1 when MMDATA already has a row with this table number, time period and id, and 0
    ''' otherwise. Callers can use it to choose between InsertInToMMdata and UpdateRecordInMMdata.
    ''' </summary>
    Public Function CheckRecordIsExist(ByVal TBLNO As Integer, ByVal TIME_PERIOD As String, ByVal id As String) As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim qury As String = "select count(tableno) as tableno from mmdata where tableno=" & TBLNO & " and timeperiod='" & Replace(TIME_PERIOD, "'", "''") & "' and id='" & Replace(id, "'", "''") & "'"
        dr.RequestCommand = qury
        dr.RequestCommandType = CommandType.Text
        Dim existingcount As Integer = _Helper.ExecuteAndReadInteger(dr, "tableno")
        If existingcount > 0 Then
            Return 1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Clears service_done, sets recalc_needed to 'Y' and stamps the refresh time on one table
    ''' definition. Exceptions are caught and discarded, so a failed update gives the caller no
    ''' signal.
    ''' </summary>
    Public Sub UpdateTableMMDEF(ByVal tableno As Integer)
        Dim dr As DataRequest
        Dim i As Integer
        dr = New DataRequest(Me._Provider)
        Dim today As Date = Now()
        Dim qury As String = "update mmtabledef set service_done=null,recalc_needed='Y',data_connect_last_refresh='" & today.ToString("dd MMM yyyy HH:mm:ss") & "' where tableno=" & tableno
        dr.RequestCommand = qury
        dr.RequestCommandType = CommandType.Text
        Try
            i = _Helper.ExecuteNonQuery(dr)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds col = value pairs by pairing the two comma-split lists by position. It targets the
    ''' row with the given table number, time period and id. The value list must have at least as
    ''' many entries as the column list, and a value containing a comma is split into two entries.
    ''' </summary>
    Public Function UpdateRecordInMMdata(ByVal strColName As String, ByVal StrValueList As String, ByVal tabno As Integer, ByVal NODE_NUM As Integer, ByVal ID As String, ByVal TIME_PERIOD As String, ByVal VISIT_FREQ_DAYS As Integer, ByVal ASSIGN_USER_ID As String, ByVal NEXT_VISIT_DATE As DateTime) As Boolean
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim ColList As Array
        Dim ValueList As Array
        Dim i As Integer
        Dim columnvaluepairs As String = ""
        Dim StrQuery As String
        Dim b As Boolean
        Dim today As Date = Now()
        ColList = strColName.Split(",")
        ValueList = StrValueList.Split(",")
        StrQuery = "update MMDATA set "

        ' Example: columns "A,B" with values "'x',2" build A = 'x',B = 2.
        For i = 0 To ColList.Length - 1
            If columnvaluepairs = "" Then
                columnvaluepairs = ColList(i) & " = " & ValueList(i)
            Else
                columnvaluepairs = columnvaluepairs & "," & ColList(i) & " = " & ValueList(i)
            End If
        Next
        StrQuery = StrQuery & columnvaluepairs & " where tableno=" & tabno & " and  TIMEPERIOD='" & Replace(TIME_PERIOD, "'", "''") & "' and id='" & Replace(ID, "'", "''") & "'"
        dr.RequestCommand = StrQuery
        dr.RequestCommandType = CommandType.Text
        Try
            ' The affected-row count is converted to Boolean, so 3 becomes True and 0 becomes
            ' False. Any exception during execution is turned into False by the Catch below.
            b = _Helper.ExecuteNonQuery(dr)
            If b = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Returns table definitions with a non-null DATA_CONNECT_PARAM. Any exception from the helper
    ''' gives Nothing instead of propagating.
    ''' </summary>
    Public Function GetAllTabels() As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim QUERY As String = "Select * from MMTABLEDEF where  DATA_CONNECT_PARAM is not NULL"
        Try
            dr.RequestCommand = QUERY
            dr.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteDataTable(dr)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the user's row only when USER_ACTIVE is 'Y'. An empty table therefore means the user
    ''' is inactive or unknown.
    ''' </summary>
    Public Function CheckUserStatus(ByVal USERID As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim QUERY As String = "Select * from MMUSER where  USER_ACTIVE='Y' AND USER_ID=" & USERID
        dr.RequestCommand = QUERY
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Deletes alerts whose ALERT_REF equals the given text, with quotes doubled. Errors are
    ''' swallowed, as in UpdateTableMMDEF.
    ''' </summary>
    Public Sub DeleteFromMMalert(ByVal tableno As String)
        Dim dr As DataRequest
        Dim i As Integer
        dr = New DataRequest(Me._Provider)
        Dim qury As String = "delete from MMALERTS WHERE ALERT_REF='" & Replace(tableno, "'", "''") & "'"
        dr.RequestCommand = qury
        dr.RequestCommandType = CommandType.Text
        Try
            i = _Helper.ExecuteNonQuery(dr)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Inserts an alert of type 'E'. CREATE_DATE is concatenated from a Date, so VB's default
    ''' conversion writes it in the current culture's short date and long time format, and the
    ''' database must parse that format.
    ''' </summary>
    Public Function InserDataInMMalert(ByVal uid As Integer, ByVal alertRef As String, ByVal alertDesc As String) As Boolean
        Dim dr As DataRequest
        Dim i As Integer
        dr = New DataRequest(Me._Provider)
        Dim today As Date = Now()
        Dim qury As String = "INSERT INTO MMalerts(USER_ID,ALERT_TYPE,ALERT_REF,ALERT_DESC,CREATE_DATE) values (" & uid & ",'E','" & Replace(alertRef, "'", "''") & "','" & Replace(alertDesc, "'", "''") & "','" & today & "')"
        dr.RequestCommand = qury
        dr.RequestCommandType = CommandType.Text
        i = _Helper.ExecuteNonQuery(dr)
        If i > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetMaxRefNoFromMMalerts() As Integer
        Dim dr As DataRequest
        Dim i As Integer
        dr = New DataRequest(Me._Provider)
        Dim QUERY As String = "Select max(refnumber) from MMALERTS"
        dr.RequestCommand = QUERY
        dr.RequestCommandType = CommandType.Text
        i = _Helper.ExecuteDataTable(dr)
        If i = "" Or i = 0 Or IsDBNull(i) Then
            i = 1
        Else
            i = i + 1
        End If
        Return i
    End Function
    ''' <summary>
    ''' Returns the ALERT_DESC text the helper reads for the user. Nothing is returned both for an
    ''' empty result and for any exception.
    ''' </summary>
    Public Function Get_MM_Alerts(ByVal USER_ID As Integer) As String
        Dim dr As DataRequest
        Dim Str As String = "Select ALERT_DESC from MMALERTS where USER_ID = " & USER_ID
        Dim strResult As String
        Try
            dr = New DataRequest(Me._Provider)
            dr.RequestCommand = Str
            dr.RequestCommandType = CommandType.Text
            strResult = _Helper.ExecuteAndReadString(dr, "ALERT_DESC")
            If strResult <> "" Then
                Return strResult
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the OWNED_BY value from the first row of SEL_PARENT_NODE_NP, or 0 when that table is
    ''' empty. Only when the helper returns Nothing does it fall back to reading OWNED_BY of the
    ''' node itself from MMNODES, again giving 0 when nothing is found.
    ''' </summary>
    Public Function SERVICE_GET_PARENT_NODE_OWNER(ByVal NODE_NUM As Integer) As Integer
        Dim dr As DataRequest
        Dim dtParent As DataTable
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_PARENT_NODE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.ctypenumber)
        dtParent = _Helper.ExecuteDataTable(dr)
        If Not dtParent Is Nothing Then
            If dtParent.Rows.Count > 0 Then
                ' CInt of a database null throws, so a parent row with a null OWNED_BY raises an
                ' exception instead of returning 0.
                Return CInt(dtParent.Rows(0)("OWNED_BY"))
            Else
                Return 0
            End If
        Else

            dr = New DataRequest(Me._Provider)
            dr.RequestCommand = "SELECT OWNED_BY FROM MMNODES WHERE NODE_NUM = " & NODE_NUM.ToString
            dr.RequestCommandType = CommandType.Text
            dtParent = _Helper.ExecuteDataTable(dr)
            If Not dtParent Is Nothing Then
                If dtParent.Rows.Count > 0 Then
                    Return CInt(dtParent.Rows(0)("OWNED_BY"))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If

        End If

    End Function
    ''' <summary>
    ''' True when SVR_CHK_RECD_IN_MMALERTS yields any row for the user, alert type and numeric alert
    ''' reference. Otherwise RetVal keeps its initial False.
    ''' </summary>
    Public Function SERVICE_RECORD_EXISTS_IN_MMALERT(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, ByVal ALERT_REF As Integer) As Boolean
        Dim dtAlert As DataTable
        Dim RetVal As Boolean = False
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SVR_CHK_RECD_IN_MMALERTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.ctypestring)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.ctypenumber)
        dtAlert = _Helper.ExecuteDataTable(dr)
        If Not IsNothing(dtAlert) Then
            If dtAlert.Rows.Count > 0 Then
                RetVal = True
            End If
        End If
        Return RetVal
    End Function

    ' Functions added for SMTP configuration
    Public Function UPDATE_MMALERT_FOR_REGISTRY_SAVE() As Integer
        Dim IAffectedRows As Integer = 0
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        If SELECT_MMALERT_FOR_SMTP() = True Then
            ' Alert SMTP records for MMALERTS table exist, hence delete them
            dr.RequestCommand = "DELETE  FROM MMALERTS WHERE ALERT_TYPE = 'X' AND ALERT_REF IN('SMTP1','SMTP2')"
            dr.RequestCommandType = CommandType.Text
            IAffectedRows = _Helper.ExecuteNonQuery(dr)
        End If
        Return IAffectedRows
    End Function

    ''' <summary>
    ''' Uses the same WHERE clause as the delete in UPDATE_MMALERT_FOR_REGISTRY_SAVE, so both
    ''' methods must change together.
    ''' </summary>
    Private Function SELECT_MMALERT_FOR_SMTP() As Boolean
        Dim dtMMALERT_SMTP As DataTable = Nothing
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SELECT * FROM MMALERTS WHERE ALERT_TYPE = 'X' AND ALERT_REF IN('SMTP1','SMTP2')"
        dr.RequestCommandType = CommandType.Text
        dtMMALERT_SMTP = _Helper.ExecuteDataTable(dr)
        If Not IsNothing(dtMMALERT_SMTP) Then
            If dtMMALERT_SMTP.Rows.Count > 0 Then
                ' SMTP record exists
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Filters MMALERTS by alert reference and user, and adds the ALERT_TYPE filter only when a
    ''' type is passed. An empty-string type still adds the filter, matching only rows whose type is
    ''' ''.
    ''' </summary>
    Public Function Select_Alert_Information(ByVal USER_ID As Integer, Optional ByVal ALERT_REF As String = Nothing, Optional ByVal ALERT_TYPE As String = Nothing) As DataTable
        Dim dr As DataRequest
        Dim SQL_QUERY As String
        SQL_QUERY = "SELECT USER_ID,ALERT_TYPE,ALERT_REF,ALERT_DESC,CREATE_DATE,VERSION FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND USER_ID = " & USER_ID
        dr = New DataRequest(Me._Provider)
        If ALERT_TYPE Is Nothing = False Then
            SQL_QUERY = SQL_QUERY & " AND ALERT_TYPE = '" & Replace(ALERT_TYPE, "'", "''") & "'"
        End If
        dr.RequestCommand = SQL_QUERY
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function

    ''' <summary>
    ''' Builds one transaction list: first a DEL_ALERT_OLD_OWNER request that opens the transaction
    ''' without committing, then one INS_MMALERTS per row of dt1. The last request in the list is
    ''' flagged to commit. The list is run in order by ExecuteNonQueryTransactional, and its result
    ''' is returned.
    ''' </summary>
    Public Function UpdateOwnerforAlert(ByVal ALERT_REF As String, ByVal USER_ID As Integer, ByVal dt1 As DataTable) As Integer
        Dim dr As DataRequest
        Dim i As Integer
        Dim arraylist As ArrayList
        arraylist = New ArrayList

        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "DEL_ALERT_OLD_OWNER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.ctypestringN)
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)

        ' RequestTransBegin marks this delete as the request that starts the transaction, which is
        ' why it is added to the list first.
        dr.RequestTransBegin = True
        dr.RequestTransactional = True
        dr.RequestCommit = False
        arraylist.Add(dr)

        Dim drout As DataRow
        i = 0
        ' Example: with 3 rows, i reaches 3 on the third insert, so that insert receives the
        ' commit flags and the list holds 4 requests.
        For Each drout In dt1.Rows
            dr = New DataRequest(Me._Provider)
            i = i + 1
            dr.RequestCommand = "INS_MMALERTS"
            dr.RequestCommandType = CommandType.StoredProcedure

            ' Each inserted alert copies USER_ID, type, reference, description, create date and
            ' version from the source row. A null USER_ID makes CInt throw before anything
            ' executes.
            dr.AddParameter("USER_ID", CInt(drout("USER_ID")), DataRequest.datatype.ctypenumber)
            dr.AddParameter("ALERT_TYPE", drout("ALERT_TYPE").ToString, DataRequest.datatype.ctypestring)
            dr.AddParameter("ALERT_REF", drout("ALERT_REF").ToString, DataRequest.datatype.ctypestring)
            dr.AddParameter("ALERT_DESC", drout("ALERT_DESC").ToString, DataRequest.datatype.ctypestring)
            dr.AddParameter("CREATE_DATE", drout("CREATE_DATE"), DataRequest.datatype.ctypedate)
            dr.AddParameter("VERSION", drout("VERSION").ToString, DataRequest.datatype.ctypestring)
            arraylist.Add(dr)
            If dt1.Rows.Count = i Then
                dr.RequestTransactional = True
                dr.RequestCommit = True
            End If
        Next

        ' With no rows, dr still refers to the delete request, so the delete itself becomes the
        ' committing request.
        If dt1.Rows.Count = 0 Then
            dr.RequestTransactional = True
            dr.RequestCommit = True
        End If

        Return _Helper.ExecuteNonQueryTransactional(arraylist)

    End Function

    ''' <summary>
    ''' Has no As clause, so it returns Object holding the Integer count. CREATE_DATE is taken from
    ''' the local clock when the call is made, and VERSION may be Nothing.
    ''' </summary>
    Public Function InsertNewAlert(ByVal ALERT_REF As String, ByVal ALERT_TYPE As String, ByVal USER_ID As Integer, ByVal ALERT_DESC As String, Optional ByVal version As String = Nothing)
        Dim iAffectedRows As Integer
        iAffectedRows = 0
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "INS_MMALERTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.ctypestring)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.ctypestring)
        dr.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.ctypestring)
        dr.AddParameter("CREATE_DATE", Now(), DataRequest.datatype.ctypedate)
        dr.AddParameter("VERSION", version, DataRequest.datatype.ctypestring)
        iAffectedRows = _Helper.ExecuteNonQuery(dr)
        Return iAffectedRows
    End Function
    ''' <summary>
    ''' Returns the table from SMTP_SEL_ADMIN_USER. No parameters are sent.
    ''' </summary>
    Public Function SMTP_SELECT_ADMIN_USER() As DataTable
        ' Selects the ADMIN User used for SMTP reporting
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SMTP_SEL_ADMIN_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        Return _Helper.ExecuteDataTable(dr)
    End Function

    ''' <summary>
    ''' True when SMTP_SEL_MMALERT_FOR_USER returns at least one row. A Nothing table and an empty
    ''' table both leave bResult False.
    ''' </summary>
    Public Function SMTP_ALERT_EXISTS_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_REF As String) As Boolean
        ' Checks if an SMTP record exists for ADMIN User used for SMTP reporting
        ' IF no such record known as ALERT_TYPE = 'X' exists
        ' THEN returns a value of false
        Dim bResult As Boolean = False
        Dim dtAlert As DataTable = Nothing
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SMTP_SEL_MMALERT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.ctypestring)
        dtAlert = _Helper.ExecuteDataTable(dr)
        If Not IsNothing(dtAlert) Then
            If dtAlert.Rows.Count > 0 Then
                bResult = True
            End If
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Sends the user and alert reference to SMTP_DEL_MMALERT_FOR_USER. RequestCommandType is not
    ''' set here, so the DataRequest default applies.
    ''' </summary>
    Public Function SMTP_DELETE_MMALERT_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_REF As String) As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SMTP_DEL_MMALERT_FOR_USER"
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.ctypestring)
        Return _Helper.ExecuteNonQuery(dr)
    End Function
    ''' <summary>
    ''' Passes all six alert fields to SMTP_INS_MMALERT_FOR_USER, with CREATE_DATE supplied by the
    ''' caller rather than the clock.
    ''' </summary>
    Public Function SMTP_INSERT_MMALERT_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, ByVal ALERT_REF As String, ByVal ALERT_DESC As String, ByVal CREATE_DATE As Date, ByVal VERSION As String) As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SMTP_INS_MMALERT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.ctypenumber)
        dr.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.ctypestring)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.ctypestring)
        dr.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.ctypestring)
        dr.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.ctypedate)
        dr.AddParameter("VERSION", VERSION, DataRequest.datatype.ctypestring)
        Return _Helper.ExecuteNonQuery(dr)
    End Function


    ' Functions added for Alert Module
    Public Function CHECK_ALERT_EXIST_FOR_ALERT_REF(ByVal USER_ID As Integer, Optional ByVal ALERT_REF As String = Nothing, Optional ByVal ALERT_TYPE As String = Nothing) As Integer
        Dim bResult As Boolean = False
        Dim SQL_QUERY As String
        Dim dtExistingORNew As DataTable = Nothing
        SQL_QUERY = "SELECT * FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND USER_ID = " & USER_ID
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        ' The type filter is appended only when ALERT_TYPE is not Nothing, as in
        ' Select_Alert_Information.
        If ALERT_TYPE Is Nothing = False Then
            SQL_QUERY = SQL_QUERY & " AND ALERT_TYPE = '" & Replace(ALERT_TYPE, "'", "''") & "'"
        End If
        dr.RequestCommand = SQL_QUERY
        dr.RequestCommandType = CommandType.Text
        dtExistingORNew = _Helper.ExecuteDataTable(dr)
        If Not dtExistingORNew Is Nothing Then
            If dtExistingORNew.Rows.Count > 0 Then
                bResult = True
            End If
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Deletes with the same reference, user and optional type filter used by
    ''' CHECK_ALERT_EXIST_FOR_ALERT_REF, and returns the helper's count.
    ''' </summary>
    Public Function DEL_ALERT_EXIST_FOR_ALERT_REF(ByVal USER_ID As Integer, Optional ByVal ALERT_REF As String = Nothing, Optional ByVal ALERT_TYPE As String = Nothing) As Integer
        Dim SQL_QUERY As String
        SQL_QUERY = "DELETE FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND USER_ID = " & USER_ID
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        If ALERT_TYPE Is Nothing = False Then
            SQL_QUERY = SQL_QUERY & " AND ALERT_TYPE = '" & Replace(ALERT_TYPE, "'", "''") & "'"
        End If
        dr.RequestCommand = SQL_QUERY
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteNonQuery(dr)
    End Function
    Public Function INSERT_ALERT_FOR_ALERT_REF(ByVal ALERT_REF As String, ByVal ALERT_TYPE As String, ByVal USER_ID As Integer, ByVal ALERT_DESC As String, Optional ByVal VERSION As String = Nothing, Optional ByVal CREATE_DATE As DateTime = Nothing) As Integer
        Dim SQL_QUERY As String
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        SQL_QUERY = "INSERT INTO MMALERT(USER_ID, ALERT_REF, ALERT_TYPE, ALERT_DESC, CREATE_DATE, VERSION)"
        SQL_QUERY = SQL_QUERY & " VALUES(" & USER_ID & ",'"
        SQL_QUERY = SQL_QUERY & ",'" & Replace(ALERT_REF, "'", "''") & "'"
        SQL_QUERY = SQL_QUERY & ",'" & Replace(ALERT_DESC, "'", "''") & "'"
        SQL_QUERY = SQL_QUERY & Now()
        If Not VERSION Is Nothing Then SQL_QUERY = SQL_QUERY & ",'" & Replace(VERSION, "'", "''") & "'"
        dr.RequestCommand = SQL_QUERY
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteNonQuery(dr)
    End Function

    ''' <summary>
    ''' Splits on "/" and reorders the first two parts for "MM/DD/YYYY", or keeps them for
    ''' "DD/MM/YYYY". For example, "A/B/C" becomes "B/A/C" in the first case. Any other format
    ''' returns "". Input with fewer than three parts throws an IndexOutOfRangeException.
    ''' </summary>
    Public Function DateConversion(ByVal sDate As String, ByVal sDateFormat As String) As String
        Dim arrDate() As String
        Dim sNewDate As String = ""
        arrDate = sDate.Split("/")
        ' The format test upper-cases and trims first, so " mm/dd/yyyy " is accepted.
        If sDateFormat.ToUpper.Trim = "MM/DD/YYYY" Then
            sNewDate = arrDate(1) & "/" & arrDate(0) & "/" & arrDate(2)
        ElseIf sDateFormat.ToUpper.Trim = "DD/MM/YYYY" Then
            sNewDate = arrDate(0) & "/" & arrDate(1) & "/" & arrDate(2)
        End If
        Return sNewDate
    End Function
    ''' <summary>
    ''' Matches by suffix of the page path, so any path ending in a listed page name selects that
    ''' help file. Unlisted pages return "". ListNodeType and AddNewNodeType map to the same file as
    ''' the document class template pages.
    ''' </summary>
    Public Function GET_HTML_FILE_FOR_HELP(ByVal sCurrentFile As String) As String
        ' gets the corresponding html file based on which aspx page is being browsed.
        Dim sFileName As String = ""
        If sCurrentFile.EndsWith("UserList.aspx") = True Or sCurrentFile.EndsWith("AddNewUser.aspx") = True Then
            sFileName = "User Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("home.aspx") = True Then
            sFileName = "The Main Lanmetec screen.htm"
        ElseIf sCurrentFile.EndsWith("ConfigSMTP.aspx") = True Then
            sFileName = "SMTP connection Admin.htm"
        ElseIf sCurrentFile.EndsWith("ListDocumentClass.aspx") = True Or sCurrentFile.EndsWith("AddNewDocumentClass.aspx") = True Then
            sFileName = "Document Class Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("ListDocumentClassTemplate.aspx") = True Or sCurrentFile.EndsWith("AddNewDocumentClassTemplate.aspx") = True Then
            sFileName = "Document Class Templates Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("DocumentProperties.aspx") = True Then
            sFileName = "Defining Documents.htm"
        ElseIf sCurrentFile.EndsWith("ListNodeType.aspx") = True Or sCurrentFile.EndsWith("AddNewNodeType.aspx") = True Then
            sFileName = "Document Class Templates Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("AddNewNode.aspx") = True Then
            sFileName = "Lanmetec Nodal Definition.htm"
        ElseIf sCurrentFile.EndsWith("AddNewTableDefinition.aspx") = True Then
            sFileName = "New data table definition.htm"
        ElseIf sCurrentFile.EndsWith("NodalDisplay.aspx") = True Then
            sFileName = "Lanmetec Nodal Display Screen.htm"
        ElseIf sCurrentFile.EndsWith("AdvanceSearch.aspx") = True Then
            sFileName = "Performing Advanced Searches.htm"
        End If
        Return sFileName
    End Function
    ''' <summary>
    ''' Same three-outcome logic as GetDocumentSynopsis, but it reads the DOC_TEXT column from
    ''' SEL_MMDOCTEXT_SYNOPSIS.
    ''' </summary>
    Public Function GetDocumentSynopsis_MMDOCTEXT(ByVal DOC_NO As Integer) As String
        ' Retrieves the Synopsis for the Document from MMDOCTEXT table
        Dim dt As New DataTable
        Dim dr As DataRequest
        Dim DOC_TEXT As String
        DOC_TEXT = ""
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMDOCTEXT_SYNOPSIS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.ctypenumber)
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                DOC_TEXT = IIf(IsDBNull(dt.Rows(0).Item("DOC_TEXT")), Nothing, dt.Rows(0).Item("DOC_TEXT").ToString)
            End If
        End If
        Return DOC_TEXT
    End Function
    ''' <summary>
    ''' CInt forces the document number to an integer before it reaches the SQL text, so non-numeric
    ''' input throws an InvalidCastException. The blob column is read back through the helper's
    ''' string reader.
    ''' </summary>
    Public Function Get_BLOB_Entry(ByVal Doc_No As String) As String
        Dim dr As DataRequest
        Dim Str As String = "select Doc_Blob  from mmdocblob where Doc_No= " & CInt(Doc_No).ToString()
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = Str
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadString(dr, "Doc_Blob")
    End Function


    ''' <summary>
    ''' Returns the table from SVR_APRVDOC_SELDOCRVWFOR_DOC for one document.
    ''' </summary>
    Public Function SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC(ByVal Doc_No As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SVR_APRVDOC_SELDOCRVWFOR_DOC"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("DOC_NO", Doc_No, DataRequest.datatype.ctypenumber)
        Return _Helper.ExecuteDataTable(dr)

    End Function
    ''' <summary>
    ''' Returns review rows for a document where both SERVICE_DONE and NEXT_ACTION are set.
    ''' </summary>
    Public Function SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC_LOGIC(ByVal Doc_No As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SELECT * FROM MMDOCREVIEW WHERE SERVICE_DONE IS NOT NULL AND NEXT_ACTION IS NOT NULL AND DOC_NO =" & Doc_No
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns review rows for a document whose STATUS is 'C' or 'P'.
    ''' </summary>
    Public Function SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_LOGIC(ByVal Doc_No As Integer) As DataTable
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SELECT * FROM MMDOCREVIEW WHERE STATUS IN('C','P') AND DOC_NO=" & Doc_No
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Builds an MMDATA insert whose column list and value list grow side by side. Each fixed
    ''' column TIMEPERIOD, ID and VISIT_FREQ_DAYS is added with its argument only when HTCheck does
    ''' not mark it "AVAILABLE". Caller values whose column names start with a known prefix are then
    ''' appended, truncated to a per-prefix length.
    ''' </summary>
    Public Function InsertInToMMdataService(ByVal strColName As String, ByVal StrValueList As String, ByVal tabno As Integer, ByVal NODE_NUM As Integer, ByVal ID As String, ByVal TIME_PERIOD As String, ByVal VISIT_FREQ_DAYS As Integer, ByVal ASSIGN_USER_ID As String, ByVal NEXT_VISIT_DATE As DateTime, ByVal HTCheck As Hashtable) As Boolean
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)

        Dim strColname1 As String = "INSERT INTO MMDATA(TABLENO,"
        Dim strValue As String = "VALUES(" & tabno & ","
        ' A missing Hashtable key returns Nothing, which does not equal "AVAILABLE", so an absent
        ' key adds the fixed column.
        If HTCheck("TIMEPERIOD") = "AVAILABLE" Then
            strColname1 = strColname1
        Else
            strColname1 = strColname1 & "TIMEPERIOD,"
            strValue = strValue & "'" & Replace(TIME_PERIOD, "'", "''") & "',"

        End If
        If HTCheck("ID") = "AVAILABLE" Then
            strColname1 = strColname1
        Else
            strColname1 = strColname1 & "ID,"
            strValue = strValue & "'" & Replace(ID, "'", "''") & "',"
        End If
        If HTCheck("VISIT_FREQ_DAYS") = "AVAILABLE" Then
            strColname1 = strColname1
        Else
            strColname1 = strColname1 & "VISIT_FREQ_DAYS,"
            strValue = strValue & VISIT_FREQ_DAYS & ","
        End If
        ' The caller's columns go between the optional fixed columns and the trailing NODE_NO,
        ' ASSIGNED_USER_ID and NEXT_VISIT_DATE, matching the order in which the value text is
        ' assembled below.
        strColname1 = strColname1 & strColName & ",NODE_NO,ASSIGNED_USER_ID,NEXT_VISIT_DATE)"
        Dim TbColName() As String
        Dim sValueArray() As String
        Dim x As Integer
        Dim Value As String

        TbColName = strColName.Split(",")
        Value = ""
        sValueArray = StrValueList.Split(",")

        ' Columns and values are paired by position after splitting on commas. Each branch adds a
        ' leading comma that Value.Substring(1) strips afterwards.
        For x = 0 To TbColName.Length - 1
            If TbColName(x).ToUpper.StartsWith("ID") Then
                If sValueArray(x).Length > 25 Then
                    ' Values arrive as quoted literals. Cutting with Substring drops the closing
                    ' quote, so one is appended. For example, a 30-character ID literal is cut to
                    ' its first 25 characters plus "'", 26 characters in all.
                    Value = Value & "," & sValueArray(x).Substring(0, 25) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("TIMEPERIOD") Then
                If sValueArray(x).Length > 20 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 20) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("VISIT_FREQ_DAYS") Then
                If sValueArray(x).Length > 40 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 4) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("ADDRESS") Then
                If sValueArray(x).Length > 40 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 40) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("NAME") Then
                ' Example: a NAME literal of 62 characters (quote, 60 characters, quote) keeps its
                ' first 50 characters and gains a closing quote, 51 characters in all.
                If sValueArray(x).Length > 50 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 50) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("COUNTRY") Then
                If sValueArray(x).Length > 40 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 40) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("URL") Then
                If sValueArray(x).Length > 100 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 100) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("EMAIL") Then
                If sValueArray(x).Length > 100 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 100) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("FAX") Then
                If sValueArray(x).Length > 20 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 20) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("PHONE") Then
                If sValueArray(x).Length > 20 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 20) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("MOBILE") Then
                If sValueArray(x).Length > 20 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 20) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("VERSION") Then
                If sValueArray(x).Length > 10 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 10) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            ' DATE columns are passed through without truncation.
            If TbColName(x).ToUpper.StartsWith("DATE") Then
                Value = Value & "," & sValueArray(x)
            End If
            ' The length limit stops longer names that merely start with TIME, such as TIMEPERIOD,
            ' from also matching here, because StartsWith alone would accept them.
            If TbColName(x).ToUpper.StartsWith("TIME") And TbColName(x).Length <= 5 Then
                If sValueArray(x).Length > 10 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 10) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("STATUS") Then
                If sValueArray(x).Length > 20 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 20) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("VALUE") Then
                If sValueArray(x).Length > 10 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 10) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("FLAGS") Then
                If sValueArray(x).Length > 20 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 20) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("NOTES") Then
                If sValueArray(x).Length > 400 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 400) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("USER_ID") Then
                If sValueArray(x).Length > 10 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 10) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("REF") Then
                If sValueArray(x).Length > 20 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 20) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("LINE_NO") Then
                If sValueArray(x).Length > 5 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 5) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If
            If TbColName(x).ToUpper.StartsWith("DONE_MARKER") Then
                If sValueArray(x).Length > 1 Then
                    Value = Value & "," & sValueArray(x).Substring(0, 1) & "'"
                Else
                    Value = Value & "," & sValueArray(x)
                End If
            End If


        Next
        ' Removes the first leading comma. If no column name matched a prefix, Value is "" and
        ' Substring(1) throws an ArgumentOutOfRangeException.
        Value = Value.Substring(1)
        ' The value list ends with the node number, the quote-doubled assigned user id and the
        ' formatted next-visit date, in the order of the last three columns named above.
        Dim str As String = strValue & Value & " ," & NODE_NUM & ",'" & Replace(ASSIGN_USER_ID, "'", "''") & "','" & NEXT_VISIT_DATE.ToString("dd MMM yyyy HH:mm:ss") & "')"
        dr.RequestCommand = strColname1 & str
        dr.RequestCommandType = CommandType.Text
        Dim i As Integer = _Helper.ExecuteNonQuery(dr)
        If i > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True when MMDOCHIST already holds this version for the document. A Nothing DataSet is also
    ''' reported as True, so a failed lookup counts as the version existing.
    ''' </summary>
    Public Function chkversionnumber(ByVal VERSION As String, ByVal DOC_NO As Integer) As Boolean
        Dim ds As DataSet
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim query As String = "SELECT VERSION FROM MMDOCHIST WHERE VERSION ='" & Replace(VERSION, "'", "''") & "'and DOC_NO=" & DOC_NO
        dr.RequestCommand = query
        dr.RequestCommandType = CommandType.Text
        ds = New DataSet
        ' executeDataSet resolves to the same helper member as ExecuteDataSet, because VB member
        ' names are case-insensitive under late binding.
        ds = _Helper.executeDataSet(dr)
        If ds Is Nothing Then
            Return True
        ElseIf ds.Tables(0).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads the COUNT(*) from the first cell of the first table. A count of 1 or more gives True.
    ''' The result is not checked for Nothing, so a Nothing DataSet throws.
    ''' </summary>
    Public Function CheckDocHist(ByVal DOC_NO As Integer) As Boolean
        Dim ds As DataSet
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        Dim query As String = "SELECT COUNT(*) as DocHist FROM MMDOCHIST WHERE DOC_NO=" & DOC_NO
        dr.RequestCommand = query
        dr.RequestCommandType = CommandType.Text
        ds = New DataSet
        ds = _Helper.executeDataSet(dr)
        If ds.Tables(0).Rows(0)(0) > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

#Region "Node Property---Navigation Screen"
    ''' <summary>
    ''' Returns True only when SEL_MMDELETE_CONDITION reports a "Return Value" of 1 for the
    ''' reference, type and login. TYPE goes as char and the other two as strings.
    ''' </summary>
    Public Function Delete_DISPLAY_CONDITION(ByVal REF As String, ByVal TYPE As String, ByVal LOGIN_BY As String) As Boolean
        Dim iValue As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_MMDELETE_CONDITION"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("LOGIN_by", LOGIN_BY, DataRequest.datatype.ctypestring)
        dr.AddParameter("REF", REF, DataRequest.datatype.ctypestring)
        iValue = _Helper.ExecuteAndReadInteger(dr, "Return Value")
        If iValue = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Document Shortcut - Displaytree Screen"
    ''' <summary>
    ''' Same shape as Delete_DISPLAY_CONDITION, against SEL_DOCSHORTCUT_CONDITION. A value of 1
    ''' gives True and any other gives False.
    ''' </summary>
    Public Function SEL_DOCSHORTCUT_CONDITION(ByVal REF As String, ByVal TYPE As String, ByVal LOGIN_BY As String) As Boolean
        Dim iValue As Integer
        Dim dr As DataRequest
        dr = New DataRequest(Me._Provider)
        dr.RequestCommand = "SEL_DOCSHORTCUT_CONDITION"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.ctypechar)
        dr.AddParameter("LOGIN_by", LOGIN_BY, DataRequest.datatype.ctypestring)
        dr.AddParameter("REF", REF, DataRequest.datatype.ctypestring)
        iValue = _Helper.ExecuteAndReadInteger(dr, "Return Value")
        If iValue = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class
