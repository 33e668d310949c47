' Manages tree nodes and the links between them for either an Oracle or a SQL Server database,
' choosing the data helper once in the constructor and routing every query through it. Most
' methods build a DataRequest (stored procedure or SQL text), add typed parameters and hand it to
' the late-bound _Helper. Links live in MMNODESTRUCTURE as mirrored row pairs: a parent link is
' stored as (parent, child, 'P') plus (child, parent, 'C'), and a sibling link as 'S' rows in both
' directions. The bulk editing methods first insert any placeholder child nodes, then build one
' batch of DELETE and INSERT statements against a snapshot of the user's existing links. They also
' send "set to control node" alerts to new owners and record each created node in TempNewNode,
' which GetNewlyAddedNodes returns.
Imports System.Configuration.ConfigurationSettings
Imports System.Configuration
Imports System.data
Imports System.data.SqlClient
Imports PrivaNor
Imports MM_ReadRegistrySetting
Imports MM_Oracle_DBConnection
Imports ValtaNix
Imports MM_CommonFunctions
Imports MM_Mail
Imports MM_User

''' <summary>
''' Data access object for nodes, node links, node types and node status alerts; a single instance
''' is tied to one provider and one connection string for its whole life.
''' </summary>
Public Class Nodes : Implements IDisposable
    ''' <summary>
    ''' _Helper is declared As Object, so calls such as ExecuteDataTable are resolved at run time
    ''' against whichever helper class the constructor created; _Provider holds "Oracle" or
    ''' "SqlServer" and is passed into each DataRequest and tested when SQL text must differ by
    ''' database.
    ''' </summary>
    Private _Helper As Object, _Provider As String
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Private NodeListArray As New ArrayList
    ''' <summary>
    ''' Rebuilt empty by CreateTableStructure at the start of each create operation and filled with
    ''' one row per node created there; it stays Nothing until one of those operations has run on
    ''' this instance.
    ''' </summary>
    Private TempNewNode As DataTable

    Private objRegistry As New MM_ReadRegistrySetting.ReadRegistrySetting
    Private objMail As New MM_Mail.Mail
    Private objCommon As MM_CommonFunctions.CommonFunctions

    ''' <summary>
    ''' Only the exact strings "Oracle" and "SqlServer" match a branch; any other provider value
    ''' leaves both _Provider and _Helper as Nothing, and every later call on the instance then has
    ''' no helper to run against.
    ''' </summary>
    Sub New(ByVal provider As String, ByVal connection As String)
        ' Both branches give the helper the same connection string; only the helper class differs,
        ' and that class decides how each DataRequest is turned into a command.
        Select Case provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub

#Region " Nodes "
    ''' <summary>
    ''' Creates one node row through INS_MMNODES_GET_IDENTITY and returns the generated key read
    ''' from the NODEID column of the result; every creating method in this class treats a result of
    ''' -1 as "node not created" and skips all follow-up work for it.
    ''' </summary>
    Public Function INSERT_MMNODES_GET_IDENTITY(ByVal NodeDesc As String, _
                                                ByVal NodeType As String, _
                                                ByVal Synposis As String, _
                                                ByVal Status As String, _
                                                ByVal CreateDate As Date, _
                                                ByVal CreatedBy As Integer, _
                                                ByVal Owner As Integer, _
                                                ByVal Icon() As Byte, _
                                                ByVal IconType As String) As Integer

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_MMNODES_GET_IDENTITY"
        objRequest.RequestCommandType = CommandType.StoredProcedure

        objRequest.AddParameter("NODE_DESC", NodeDesc, DataRequest.datatype.mmchar)
        objRequest.AddParameter("NODE_TYPE", NodeType, DataRequest.datatype.mmchar)
        objRequest.AddParameter("NODE_STATUS", Status, DataRequest.datatype.newstring1)
        objRequest.AddParameter("SYNOPSIS", Synposis, DataRequest.datatype.mmvarchar)
        objRequest.AddParameter("CREATE_DATE", CreateDate, DataRequest.datatype.mmdatetime)
        objRequest.AddParameter("CREATE_BY", CreatedBy, DataRequest.datatype.mmint)
        objRequest.AddParameter("OWNED_BY", Owner, DataRequest.datatype.mmint)
        ' Icon and IconType may be Nothing; the bulk creators pass Nothing for synopsis, icon and
        ' icon type when they create child nodes from a grid.
        objRequest.AddParameter("ICON", Icon, DataRequest.datatype.mmimage)
        objRequest.AddParameter("ICON_TYPE", IconType, DataRequest.datatype.mmchar)

        Return _Helper.ExecuteAndReadInteger(objRequest, "NODEID")

    End Function
    ''' <summary>
    ''' Runs SEL_CHILD_COUNT for one node and one user; the request is marked non-transactional so
    ''' the helper does not need to wrap the read in a transaction.
    ''' </summary>
    Public Function GET_CHILD_COUNTS(ByVal NODENUM As Integer, ByVal CREATEDBY As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_CHILD_COUNT"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODENUM, DataRequest.datatype.mmint)
        objRequest.AddParameter("USER_ID", CREATEDBY, DataRequest.datatype.mmint)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Returns the nodes owned by one user, filtered by node type; NODE_TYPE is added without a
    ''' datatype, so the DataRequest overload without one decides how it is typed.
    ''' </summary>
    Public Function SELECT_USER_NODES_TYPE(ByVal OwnedBy As Integer, ByVal NodeType As String) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_USER_NODES_TYPE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("OWNED_BY", OwnedBy, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_TYPE", NodeType)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Same as SELECT_USER_NODES_TYPE but limited to the children of NODE_NUM as visible to
    ''' USER_ID.
    ''' </summary>
    Public Function GetNodeChildrenType(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer, ByVal NodeType As String) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_CHILD_NODES_TYPE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_TYPE", NodeType)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Returns every child of a node, with no status filter applied here; GetNodeActiveChildren is
    ''' the variant that the procedure limits to active children.
    ''' </summary>
    Public Function GetNodeChildren(ByVal NODE_NUM As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_CHILDRENS"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' The procedure's parameter is named NODE_NO, not NODE_NUM as in the neighbouring calls, so
    ''' the parameter name must match SEL_ACTIVE_CHILD exactly.
    ''' </summary>
    Public Function GetNodeActiveChildren(ByVal NODE_NUM As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_ACTIVE_CHILD"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NO", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Sets the status of the single node NODE_NUM to 'D' or 'H' with inline SQL and reports
    ''' success as 1 and any exception as 0; the count of rows changed is not checked, so an unknown
    ''' node number still yields 1.
    ''' </summary>
    Public Function UPDATE_CHILDNODES_STATUS(ByVal NODE_NUM As Integer, ByVal nodestatus As String) As Integer
        Dim objRequest As New DataRequest(_Provider)
        ' Only "D" and "H" produce a command; any other status leaves RequestCommand unset, and if
        ' the helper then throws, the catch turns that into 0.
        If nodestatus = "D" Then
            objRequest.RequestCommand = "UPDATE MMNODES SET NODE_STATUS = 'D' WHERE NODE_NUM = " & NODE_NUM
        ElseIf nodestatus = "H" Then
            objRequest.RequestCommand = "UPDATE MMNODES SET NODE_STATUS = 'H' WHERE NODE_NUM = " & NODE_NUM
        End If
        objRequest.RequestCommandType = CommandType.Text
        Try
            _Helper.ExecuteNonQuery(objRequest)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Updates the editable fields of an existing node through UPD_MMNODES and returns whatever the
    ''' helper's ExecuteNonQuery returns; the creation date argument is not among the parameters
    ''' sent.
    ''' </summary>
    Public Function UPDATE_MMNODES(ByVal NodeNum As Integer, _
                                   ByVal NodeDesc As String, _
                                   ByVal NodeType As String, _
                                   ByVal NodeStatus As String, _
                                   ByVal Synopsis As String, _
                                   ByVal CreatedDate As Date, _
                                   ByVal OwnedBy As Integer, _
                                   ByVal Icon() As Byte, _
                                   ByVal Icon_Type As String) As Integer

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "UPD_MMNODES"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NodeNum, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_DESC", NodeDesc, DataRequest.datatype.mmchar)
        objRequest.AddParameter("NODE_TYPE", NodeType, DataRequest.datatype.mmchar)
        objRequest.AddParameter("NODE_STATUS", NodeStatus, DataRequest.datatype.newstring1)
        objRequest.AddParameter("SYNOPSIS", Synopsis, DataRequest.datatype.mmvarchar)
        objRequest.AddParameter("OWNED_BY", OwnedBy, DataRequest.datatype.mmint)
        objRequest.AddParameter("ICON", Icon, DataRequest.datatype.mmimage)
        objRequest.AddParameter("ICON_TYPE", Icon_Type, DataRequest.datatype.mmchar)
        Return _Helper.ExecuteNonQuery(objRequest)

    End Function

    ''' <summary>
    ''' Removes a node through DEL_MMNODES; whether its link rows go with it is decided by the
    ''' procedure, not here.
    ''' </summary>
    Public Function DELETE_MMNODES(ByVal NODE_NUM As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "DEL_MMNODES"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
#End Region

#Region " MM Structure "

    ''' <summary>
    ''' Inserts exactly one directional link row; callers that want a complete relation call it
    ''' twice with the endpoints swapped and the opposite link type, as CREATENODEANDRELATION does
    ''' with 'P' and 'C'.
    ''' </summary>
    Public Function INSERT_MMNODESTRUCTURE(ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer, ByVal LINK_TYPE As String, ByVal CREATE_DATE As Date, ByVal CREATED_BY As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_MMNODESTRUCTURE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_TO", NODE_TO, DataRequest.datatype.mmint)
        objRequest.AddParameter("LINK_TYPE", LINK_TYPE, DataRequest.datatype.newstring1)
        objRequest.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.mmdatetime)
        objRequest.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.mmint)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Passes the same five values as the insert; which row gets updated is decided by
    ''' UPD_MMNODESTRUCTURE from NODE_FROM and NODE_TO.
    ''' </summary>
    Public Function UPDATE_MMNODESTRUCTURE(ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer, ByVal LINK_TYPE As String, ByVal CREATE_DATE As Date, ByVal CREATED_BY As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "UPD_MMNODESTRUCTURE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_TO", NODE_TO, DataRequest.datatype.mmint)
        objRequest.AddParameter("LINK_TYPE", LINK_TYPE, DataRequest.datatype.newstring1)
        objRequest.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.mmdatetime)
        objRequest.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.mmint)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Deletes the link identified by the ordered pair NODE_FROM, NODE_TO; the mirrored row of the
    ''' pair needs a second call with the arguments swapped.
    ''' </summary>
    Public Function DELETE_MMNODESTRUCTURE(ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "DEL_MMNODESTRUCTURE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_TO", NODE_TO, DataRequest.datatype.mmint)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
#End Region


    ''' <summary>
    ''' Wraps the single result table of SEL_NODES_I_CONTROL in a new DataSet so it sits at
    ''' Tables(0); GetNumberOfUserNodes relies on that position.
    ''' </summary>
    Public Function GetAllNodeThatIControl(ByVal USER_ID As Integer) As DataSet
        Dim retVal As New DataSet

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODES_I_CONTROL"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.mmint)

        Dim dataTable As DataTable = _Helper.ExecuteDataTable(objRequest)
        retVal.Tables.Add(dataTable)
        Return retVal
    End Function
    ''' <summary>
    ''' Returns only the Rows collection of the result; the rows stay attached to their DataTable,
    ''' so callers can still reach the columns through each row.
    ''' </summary>
    Public Function GetNodeNumNodeThatIControl(ByVal USER_ID As Integer) As DataRowCollection
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODENUM_I_CONTROL"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest).Rows
    End Function

    ''' <summary>
    ''' USER_ID arrives as a String and is sent as an integer parameter, so it must hold a numeric
    ''' value; the result is again wrapped as Tables(0) of a new DataSet.
    ''' </summary>
    Public Function GetAllNodeThatIControlType(ByVal USER_ID As String, ByVal NODE_STATUS As String) As DataSet
        Dim myTable As New DataTable
        Dim retVal As New DataSet
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODES_I_CONTROL_TWISE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_STATUS", NODE_STATUS, DataRequest.datatype.mmchar)
        myTable = _Helper.ExecuteDataTable(objRequest)
        retVal.Tables.Add(myTable)
        Return retVal
    End Function

#Region " Node  Views "
    ''' <summary>
    ''' Returns an open IDataReader straight from the helper; the caller must read it and close it,
    ''' as CheckSameParents does with its own readers.
    ''' </summary>
    Public Function GetNodeDisplayInformation(ByVal NODE_NUM As Integer) As IDataReader
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_DISP_INFO"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteReader(objRequest)
    End Function
    ''' <summary>
    ''' Same reader contract as GetNodeDisplayInformation, using SEL_INFO_FOR_NODE, the procedure
    ''' that GET_NODE_SYNOPSIS_FOR_NODE and SEL_NODE_DESC_FOR_NODE_STATUS read as a table.
    ''' </summary>
    Public Function GetNodalDisplayInformationforNode(ByVal NODE_NUM As Integer) As IDataReader
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_INFO_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteReader(objRequest)
    End Function
    ''' <summary>
    ''' Reports whether two nodes share at least one parent by collecting each node's NODE_FROM
    ''' values from SEL_NODE_PARENT and looking for any value present in both lists; for example
    ''' parents {3, 8} and {8, 12} give True, while {3} and {12} give False.
    ''' </summary>
    Public Function CheckSameParents(ByVal NODE1 As Integer, ByVal NODE2 As Integer) As Boolean
        Dim node1Parentslst As New ArrayList
        Dim node2Parentslst As New ArrayList
        Dim strNode1 As Object
        Dim result As Boolean = False
        Dim objRequest As DataRequest
        objRequest = New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_PARENT"

        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE1, DataRequest.datatype.mmint)
        ' The first reader is drained and closed before the second request runs, so only one
        ' reader from this method is open at a time.
        Dim objIDR As IDataReader = _Helper.ExecuteReader(objRequest)
        While objIDR.Read
            node1Parentslst.Add(objIDR("NODE_FROM"))
        End While
        objIDR.Close()
        objRequest = New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_PARENT"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE2, DataRequest.datatype.mmint)
        objIDR = _Helper.ExecuteReader(objRequest)
        While objIDR.Read
            node2Parentslst.Add(objIDR("NODE_FROM"))
        End While
        objIDR.Close()
        ' If either node has no parents the answer is False at once; both counts are evaluated
        ' because And does not short-circuit, which is harmless here.
        If node1Parentslst.Count > 0 And node2Parentslst.Count > 0 Then
            ' ArrayList.Contains compares with Equals on the boxed values, so a match needs both
            ' readers to return the same value type for NODE_FROM; the loop stops at the first
            ' shared parent.
            For Each strNode1 In node1Parentslst
                If (node2Parentslst.Contains(strNode1)) Then
                    result = True
                    Exit For
                End If
            Next
        Else
            Return False
        End If
        Return result
    End Function
    ''' <summary>
    ''' Adds NODE_NUM to USER_ID's favourites through INS_MMFAVORITES; duplicate handling is left to
    ''' the procedure.
    ''' </summary>
    Public Function AddNodeToFavorite(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_MMFAVORITES"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("USER_ID", USER_ID, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Returns the active users listed by SEL_ACTIVE_USERS without further filtering.
    ''' </summary>
    Public Function GetAllActiveUsers() As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_ACTIVE_USERS"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Counts the rows of GetAllNodeThatIControl and returns the count as text; zero takes the
    ''' second return, where the Integer 0 is converted to the String "0", so callers always get
    ''' digits.
    ''' </summary>
    Public Function GetNumberOfUserNodes(ByVal USER_ID As Integer) As String
        Dim numNodes As Integer = GetAllNodeThatIControl(USER_ID).Tables(0).Rows.Count
        If numNodes > 0 Then
            Return numNodes.ToString
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Reads all node types with inline SQL ordered by description, then adds a first row with code
    ''' "0" and description "All" so the list begins with an entry for every type; for types A and B
    ''' the result is 0/All, A, B.
    ''' </summary>
    Public Function GetAllNodeTypes() As DataTable
        Dim selectSQL As String = "SELECT TYPE_CODE,TYPE_DESC from MMNODETYPE order by TYPE_DESC"
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommandType = CommandType.Text
        objRequest.RequestCommand = selectSQL
        Dim nodeTable As DataTable = _Helper.ExecuteDataTable(objRequest)
        If nodeTable Is Nothing Then
            Return Nothing
        End If
        ' NewRow takes its columns from the query result, so positions 0 and 1 are TYPE_CODE and
        ' TYPE_DESC in the order the SELECT lists them.
        Dim newRow As DataRow = nodeTable.NewRow
        newRow(0) = "0"
        newRow(1) = "All"
        nodeTable.Rows.InsertAt(newRow, 0)
        Return nodeTable
    End Function

    ''' <summary>
    ''' Unlike GetAllNodeTypes, this returns the SEL_NODETYPES result unchanged, with no "All" row
    ''' added.
    ''' </summary>
    Public Function GetNodeTypes() As DataTable

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.RequestCommand = "SEL_NODETYPES"

        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    'SEL_MMNODESTRUCTURE_OWNEDBY
    Public Function SEL_MMNODESTRUCTURE_OWNEDBY(ByVal Userid As Integer) As DataTable
        ' Returns the structure rows visible for one owner; the bulk methods keep this table as an
        ' in-memory snapshot and query it with DataTable.Select to decide which links already
        ' exist.
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_MMNODESTRUCTURE_OWNEDBY"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("OWNED_BY", Userid, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' Hands out the table filled by the last create operation on this instance; it is Nothing
    ''' before any such call and holds only the rows added by the most recent call, because each
    ''' call rebuilds it.
    ''' </summary>
    Public Function GetNewlyAddedNodes() As DataTable
        Return TempNewNode
    End Function

    ''' <summary>
    ''' Rewrites the links of an existing node BaseNum: it creates any placeholder child nodes,
    ''' alerts a changed owner, removes links to nodes listed in the Available tables and adds the
    ''' missing links for nodes in the Parent, Child and Sibling tables, all as one batch. It
    ''' returns the helper's result for that batch, or -1 when no statement was built.
    ''' </summary>
    Public Function DeleteAddNodeStructure(ByVal BaseNum As Integer, ByVal User As Integer, ByVal CreateDate As String, ByVal MainTable As DataTable, ByVal ParentTable As DataTable, ByVal SiblingTable As DataTable, ByVal ChildTable As DataTable, ByVal AvailableParents As DataTable, ByVal AvailableChilds As DataTable, ByVal AvailableSiblings As DataTable, Optional ByVal Owner As Integer = 0, Optional ByVal NodeDesc As String = "") As Object
        Dim newChildNodeNum As Integer
        Dim Msg As String
        ' Both helper objects are built from the application's "ConnectionString" setting rather
        ' than the connection string given to this instance.
        Dim objCommon As CommonFunctions = New CommonFunctions(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))
        Dim objUser As MM_User.User = New MM_User.User(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))
        Dim objRequest As DataRequest = New DataRequest(_Provider)
        Dim mySQL As String = Nothing
        ' The snapshot is taken once, before any change, so every existence check below compares
        ' against the links that existed when the method started.
        Dim MyDataTable As DataTable = SEL_MMNODESTRUCTURE_OWNEDBY(User)
        ' Starts a fresh TempNewNode so only nodes created by this call are reported afterwards.
        CreateTableStructure()
        ' An alert is raised only when an owner was supplied and differs from the acting user; the
        ' default Owner of 0 skips the whole block.
        If (Owner <> 0 AndAlso User <> Owner) Then
            Dim UserDetails As New DataTable
            UserDetails = objUser.GetUserDetailsUserID(Owner)

            ' Reads Rows(0) without a count check, so the owner must exist in the user table; only
            ' owners whose USER_ACTIVE is "Y" in any letter case get an alert.
            If (UserDetails.Rows(0).Item("USER_ACTIVE").ToString.ToUpper = "Y") Then
                Dim sExists As Boolean = False
                ' Any earlier alert for the same owner and node is deleted first, so the owner is
                ' left with just the new "P" alert.
                sExists = objCommon.SMTP_ALERT_EXISTS_FOR_USER(Owner, BaseNum)
                If sExists = True Then
                    objCommon.SMTP_DELETE_MMALERT_FOR_USER(Owner, BaseNum)
                End If

                Msg = "You have been set to control node (" & BaseNum & ") - " & NodeDesc
                objCommon.SMTP_INSERT_MMALERT_FOR_USER(Owner, "P", BaseNum, Msg, System.DateTime.Now, "")

            End If
        End If
        ' Child rows whose Node_Num is negative stand for nodes not yet saved; they are created
        ' here, before any link SQL is built, because the link statements need their real keys.
        If ChildTable.Rows.Count > 0 Then
            For Each objRow As DataRow In ChildTable.Rows
                ' Only negative numbers mean "new"; zero and positive numbers are treated as
                ' existing nodes and are only linked.
                If objRow("Node_Num") < 0 Then
                    ' New children are always created active ("A") with no synopsis or icon, using
                    ' the creator, owner, type and date held in the grid row.
                    newChildNodeNum = INSERT_MMNODES_GET_IDENTITY(objRow("NODE_DESC"), objRow("NODE_TYPE"), Nothing, "A", objRow("CREATE_DATE"), objRow("CREATE_BY"), objRow("OWNED_BY"), Nothing, Nothing)

                    ' On -1 the row keeps its negative number and is neither reported nor renamed,
                    ' but the link loop below still reads it.
                    If newChildNodeNum <> -1 Then
                        If Not (CInt(objRow("CREATE_BY")) = CInt(objRow("OWNED_BY"))) Then
                            Dim UserDetails As New DataTable
                            UserDetails = objUser.GetUserDetailsUserID(objRow("OWNED_BY"))

                            If (UserDetails.Rows(0).Item("USER_ACTIVE").ToString.ToUpper = "Y") Then

                                Dim sExists As Boolean = False
                                sExists = objCommon.SMTP_ALERT_EXISTS_FOR_USER(objRow("OWNED_BY"), newChildNodeNum)
                                If sExists = True Then
                                    objCommon.SMTP_DELETE_MMALERT_FOR_USER(objRow("OWNED_BY"), newChildNodeNum)
                                End If


                                Msg = "You have been set to control node (" & newChildNodeNum & ") - " & objRow("NODE_DESC").ToString
                                objCommon.SMTP_INSERT_MMALERT_FOR_USER(objRow("OWNED_BY"), "P", newChildNodeNum, Msg, System.DateTime.Now, "")

                            End If

                        End If
                        ' Rows added here leave the Relation column empty;
                        ' DeleteAddNewNodeStructure fills it with "Base" or "Child".
                        Dim NewRow As DataRow = TempNewNode.NewRow()
                        NewRow("Description") = objRow("NODE_DESC")
                        NewRow("Type") = objRow("NODE_TYPE")
                        NewRow("Status") = "Active"
                        NewRow("Create Date") = objRow("CREATE_DATE")
                        NewRow("Node No.") = newChildNodeNum
                        TempNewNode.Rows.Add(NewRow)


                        ' Writing the new key back into the caller's row and accepting the change
                        ' lets the later ChildTable loop link the real node; for example a row
                        ' with -1 whose insert returns 57 is then linked as 57.
                        objRow("Node_Num") = newChildNodeNum
                        objRow.AcceptChanges()
                    End If
                End If
            Next
        End If

        ' MainTable only decides whether deletions run at all; the nodes whose links are removed
        ' come from AvailableParents, AvailableChilds and AvailableSiblings.
        If MainTable.Rows.Count > 0 Then    '''''''''''''''''''''''''''''''''''''Deleed Records 
            Dim TR As DataRow
            ' For each listed node, a link in either direction between BaseNum and that node in
            ' the snapshot removes both mirrored rows, whatever their link type.
            For Each TR In AvailableParents.Rows
                Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                ' The numbers are quoted in the Select filter; DataTable.Select converts them to
                ' the column type before comparing, so the check works for numeric NODE_FROM and
                ' NODE_TO columns.
                If MyDataTable.Select("NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "'").Length > 0 Then
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "';"
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "';"
                ElseIf MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "'").Length > 0 Then
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "';"
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "';"
                End If

            Next
            For Each TR In AvailableChilds.Rows
                Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                If MyDataTable.Select("NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "'").Length > 0 Then
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "';"
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "';"
                ElseIf MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "'").Length > 0 Then
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "';"
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "';"
                End If
            Next
            For Each TR In AvailableSiblings.Rows
                Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                If MyDataTable.Select("NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "'").Length > 0 Then
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "';"
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "';"
                ElseIf MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "'").Length > 0 Then
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & linkNode & "';"
                    mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "';"
                End If
            Next
        End If

        ' Doubling each single quote keeps the date text a single SQL literal in the statements
        ' below; it is only used by the non-Oracle branches.
        CreateDate = Replace(CreateDate, "'", "''")

        ' Each parent missing from the snapshot gets the pair (parent, BaseNum, 'P') and (BaseNum,
        ' parent, 'C'); for parent 4 and base 10 that is (4,10,P) and (10,4,C).
        If ParentTable.Rows.Count > 0 Then
            For Each TR As DataRow In ParentTable.Rows
                Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                ' Only the 'P' row is checked; if it exists, neither row of the pair is added
                ' again.
                If MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "'  AND LINK_TYPE='P'").Length = 0 Then
                    ' The Oracle branch puts getdate() in CREATE_DATE while the other branch
                    ' embeds the CreateDate text; both record User as CREATED_BY.
                    If _Provider = "Oracle" Then
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                        "VALUES('" & linkNode & "','" & BaseNum & "','P',getdate(),'" & User & "');"
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                          "VALUES('" & BaseNum & "','" & linkNode & "','C',getdate(),'" & User & "');"

                    Else
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                        "VALUES('" & linkNode & "','" & BaseNum & "','P','" & CreateDate & "','" & User & "');"
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                          "VALUES('" & BaseNum & "','" & linkNode & "','C','" & CreateDate & "','" & User & "');"
                    End If

                End If
            Next
        End If

        ' Each child gets (child, BaseNum, 'C') and (BaseNum, child, 'P'); a child created above
        ' as 57 under base 10 produces (57,10,C) and (10,57,P).
        If ChildTable.Rows.Count > 0 Then
            For Each TR As DataRow In ChildTable.Rows
                Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                ' The snapshot was taken before the children were inserted, so newly created
                ' children are never found here and always get both link rows.
                If MyDataTable.Select("NODE_TO='" & BaseNum & "' AND NODE_FROM='" & linkNode & "' AND LINK_TYPE='C'").Length = 0 Then
                    If _Provider = "Oracle" Then
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                        "VALUES('" & linkNode & "','" & BaseNum & "','C',getdate(),'" & User & "');"
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                          "VALUES('" & BaseNum & "','" & linkNode & "','P',getdate(),'" & User & "');"
                    Else
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                        "VALUES('" & linkNode & "','" & BaseNum & "','C','" & CreateDate & "','" & User & "');"
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                          "VALUES('" & BaseNum & "','" & linkNode & "','P','" & CreateDate & "','" & User & "');"
                    End If

                End If
            Next
        End If

        ' Siblings are symmetric, so both rows carry 'S'; the check looks only at the row running
        ' from the sibling to BaseNum.
        If SiblingTable.Rows.Count > 0 Then
            For Each TR As DataRow In SiblingTable.Rows
                Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                ' Because deletions were appended first, a node listed both in an Available table
                ' and in a link table has its delete statements run before its insert statements
                ' in the batch.
                If MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & BaseNum & "' AND LINK_TYPE='S'").Length = 0 Then
                    If _Provider = "Oracle" Then
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                        "VALUES('" & linkNode & "','" & BaseNum & "','S',getdate(),'" & User & "');"
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                          "VALUES('" & BaseNum & "','" & linkNode & "','S',getdate(),'" & User & "');"
                    Else
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                         "VALUES('" & linkNode & "','" & BaseNum & "','S','" & CreateDate & "','" & User & "');"
                        mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                          "VALUES('" & BaseNum & "','" & linkNode & "','S','" & CreateDate & "','" & User & "');"
                    End If

                End If
            Next
        End If

        ' mySQL stays Nothing when no delete or insert was needed, and the method then skips the
        ' database entirely and returns -1.
        If Not (mySQL Is Nothing) Then
            If _Provider = "Oracle" Then
                Dim myList As New ArrayList
                ' Every statement ends with ';', so dropping the last character before splitting
                ' avoids a trailing empty command; "A;B;" becomes the two commands A and B.
                Dim mySplitSQL() As String = mySQL.Substring(0, mySQL.Length - 1).Split(";")
                Dim commandCount As Integer
                For commandCount = 0 To mySplitSQL.Length - 1
                    objRequest = New DataRequest(_Provider)
                    objRequest.RequestCommand = mySplitSQL(commandCount)
                    objRequest.RequestCommandType = CommandType.Text
                    ' Only the last request is marked transactional with commit; the earlier ones
                    ' carry RequestCommit False, and ExecuteNonQueryTransactional receives the
                    ' whole list.
                    If commandCount = mySplitSQL.Length - 1 Then
                        objRequest.RequestTransactional = True
                        objRequest.RequestCommit = True
                    Else
                        objRequest.RequestCommit = False
                    End If
                    myList.Add(objRequest)
                Next
                Return _Helper.ExecuteNonQueryTransactional(myList)
            Else
                ' The other provider sends the whole semicolon-separated batch as one text command
                ' and returns the helper's ExecuteNonQuery result.
                objRequest.RequestCommand = mySQL
                objRequest.RequestCommandType = CommandType.Text
                objRequest.RequestCommit = True
                Return _Helper.ExecuteNonQuery(objRequest)
            End If
        End If
        ' Reached only when no statement was built; the child nodes and alerts created above are
        ' already saved by then.
        Return -1
    End Function
    ''' <summary>
    ''' Creates a new base node and then, like DeleteAddNodeStructure, creates placeholder children,
    ''' alerts owners and builds one batch of link deletes and inserts around the new node. It has
    ''' no declared return type, so it returns Object: -1 when the base node could not be created,
    ''' the helper's batch result otherwise, and Nothing when there is no link statement to run.
    ''' </summary>
    Public Function DeleteAddNewNodeStructure(ByVal Description As String, _
                                           ByVal NodeType As String, _
                                           ByVal Status As String, _
                                           ByVal Synposis As String, _
                                           ByVal CreateDate As Date, _
                                           ByVal CreatedBy As Integer, _
                                           ByVal Owner As Integer, _
                                           ByVal Icon() As Byte, _
                                           ByVal IconType As String, _
                                           ByVal StructureDate As Date, _
                                           ByVal MainTable As DataTable, _
                                           ByVal ParentTable As DataTable, _
                                           ByVal SiblingTable As DataTable, _
                                           ByVal ChildTable As DataTable)
        Dim newNodeNum As Integer
        Dim newChildNodeNum As Integer
        Dim Msg As String

        Dim objRequest As DataRequest = New DataRequest(_Provider)
        Dim objCommon As CommonFunctions = New CommonFunctions(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))
        Dim objUser As MM_User.User = New MM_User.User(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))
        Dim mySQL As String = Nothing

        ' The base node is created before anything else because every later step, alerts, report
        ' rows and links, needs its new key.
        newNodeNum = INSERT_MMNODES_GET_IDENTITY(Description, NodeType, Synposis, Status, CreateDate, CreatedBy, Owner, Icon, IconType)
        ' On -1 nothing else happens, TempNewNode is not rebuilt, and the method returns -1 from
        ' its Else branch.
        If (newNodeNum <> -1) Then
            CreateTableStructure()

            ' Unlike DeleteAddNodeStructure there is no zero check on Owner, so an alert is
            ' attempted whenever creator and owner differ.
            If (CreatedBy <> Owner) Then
                Dim UserDetails As New DataTable
                UserDetails = objUser.GetUserDetailsUserID(Owner)

                If (UserDetails.Rows(0).Item("USER_ACTIVE").ToString.ToUpper = "Y") Then

                    Dim sExists As Boolean = False
                    sExists = objCommon.SMTP_ALERT_EXISTS_FOR_USER(Owner, newNodeNum)
                    If sExists = True Then
                        objCommon.SMTP_DELETE_MMALERT_FOR_USER(Owner, newNodeNum)
                    End If


                    Msg = "You have been set to control node (" & newNodeNum & ") - " & Description
                    objCommon.SMTP_INSERT_MMALERT_FOR_USER(Owner, "P", newNodeNum, Msg, System.DateTime.Now, "")

                End If
            End If

            ' The base node is always reported first, with Relation "Base" and status "Active"
            ' regardless of the Status actually stored.
            Dim NewRow As DataRow = TempNewNode.NewRow()
            NewRow("Description") = Description
            NewRow("Type") = NodeType
            NewRow("Status") = "Active"
            NewRow("Create Date") = CreateDate
            NewRow("Node No.") = newNodeNum
            NewRow("Relation") = "Base"
            TempNewNode.Rows.Add(NewRow)

            ' The snapshot here belongs to Owner rather than to the creating user, and Owner is
            ' also written as CREATED_BY in the link rows below.
            Dim MyDataTable As DataTable = SEL_MMNODESTRUCTURE_OWNEDBY(Owner)

            If ChildTable.Rows.Count > 0 Then
                For Each objRow As DataRow In ChildTable.Rows
                    ' Same placeholder rule as in DeleteAddNodeStructure: negative Node_Num values
                    ' are created, renumbered in the caller's row and reported with Relation
                    ' "Child".
                    If objRow("Node_Num") < 0 Then
                        newChildNodeNum = INSERT_MMNODES_GET_IDENTITY(objRow("NODE_DESC"), objRow("NODE_TYPE"), Nothing, "A", objRow("CREATE_DATE"), objRow("CREATE_BY"), objRow("OWNED_BY"), Nothing, Nothing)

                        If newChildNodeNum <> -1 Then
                            NewRow = TempNewNode.NewRow()
                            If Not (CInt(objRow("CREATE_BY")) = CInt(objRow("OWNED_BY"))) Then
                                Dim UserDetails As New DataTable
                                UserDetails = objUser.GetUserDetailsUserID(objRow("OWNED_BY"))

                                If (UserDetails.Rows(0).Item("USER_ACTIVE").ToString.ToUpper = "Y") Then

                                    Dim sExists As Boolean = False
                                    sExists = objCommon.SMTP_ALERT_EXISTS_FOR_USER(objRow("OWNED_BY"), newChildNodeNum)
                                    If sExists = True Then
                                        objCommon.SMTP_DELETE_MMALERT_FOR_USER(objRow("OWNED_BY"), newChildNodeNum)
                                    End If


                                    Msg = "You have been set to control node (" & newChildNodeNum.ToString & ") - " & objRow("NODE_DESC").ToString
                                    objCommon.SMTP_INSERT_MMALERT_FOR_USER(objRow("OWNED_BY"), "P", newChildNodeNum, Msg, System.DateTime.Now, "")

                                End If

                            End If
                            NewRow("Description") = objRow("NODE_DESC")
                            NewRow("Type") = objRow("NODE_TYPE")
                            NewRow("Status") = "Active"
                            NewRow("Create Date") = objRow("CREATE_DATE")
                            NewRow("Node No.") = newChildNodeNum
                            NewRow("Relation") = "Child"
                            TempNewNode.Rows.Add(NewRow)

                            ' The real key must be in the row before the ChildTable link loop
                            ' below reads Node_Num.
                            objRow("Node_Num") = newChildNodeNum
                            objRow.AcceptChanges()
                        End If
                    End If
                Next
            End If

            ' These flags stay on the request that the SQL Server path reuses at the end; the
            ' Oracle path replaces objRequest with new requests and does not carry them.
            objRequest.RequestTransactional = True
            objRequest.RequestTransBegin = True
            ' Here the deletions walk MainTable itself, removing both mirrored rows for any
            ' MainTable node linked either way to the new node in the snapshot.
            If MainTable.Rows.Count > 0 Then    '''''''''''''''''''''''''''''''''''''Deeted Records 
                For Each TR As DataRow In MainTable.Rows
                    Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                    ' A freshly created node normally has no links in the snapshot, so these
                    ' checks usually find nothing unless the procedure has already added links for
                    ' it.
                    If MyDataTable.Select("NODE_FROM='" & newNodeNum & "' AND NODE_TO='" & linkNode & "'").Length > 0 Then
                        mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & newNodeNum & "' AND NODE_TO='" & linkNode & "';"
                        mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & newNodeNum & "';"
                    ElseIf MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & newNodeNum & "'").Length > 0 Then
                        mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & newNodeNum & "' AND NODE_TO='" & linkNode & "';"
                        mySQL = mySQL & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & linkNode & "' AND NODE_TO='" & newNodeNum & "';"
                    End If
                Next
            End If

            ' Parent and child links follow the same mirrored-pair pattern as
            ' DeleteAddNodeStructure, with newNodeNum as the base and Owner as creator.
            If ParentTable.Rows.Count > 0 Then
                For Each TR As DataRow In ParentTable.Rows
                    Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                    If MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & newNodeNum & "'  AND LINK_TYPE='P'").Length = 0 Then
                        If _Provider = "Oracle" Then
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                             "VALUES('" & linkNode & "','" & newNodeNum & "','P',getdate(),'" & Owner & "');"
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                             "VALUES('" & newNodeNum & "','" & linkNode & "','C',getdate(),'" & Owner & "');"
                        Else
                            ' StructureDate is a Date joined into the SQL text, so it is written
                            ' in the current culture's default date-to-string format.
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                             "VALUES('" & linkNode & "','" & newNodeNum & "','P','" & StructureDate & "','" & Owner & "');"
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                             "VALUES('" & newNodeNum & "','" & linkNode & "','C','" & StructureDate & "','" & Owner & "');"
                        End If

                    End If
                Next
            End If

            If ChildTable.Rows.Count > 0 Then
                For Each TR As DataRow In ChildTable.Rows
                    Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                    If MyDataTable.Select("NODE_TO='" & newNodeNum & "' AND NODE_FROM='" & linkNode & "' AND LINK_TYPE='C'").Length = 0 Then
                        If _Provider = "Oracle" Then
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                           "VALUES('" & linkNode & "','" & newNodeNum & "','C',getdate(),'" & Owner & "');"
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                           "VALUES('" & newNodeNum & "','" & linkNode & "','P',getdate(),'" & Owner & "');"
                        Else
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                           "VALUES('" & linkNode & "','" & newNodeNum & "','C','" & StructureDate & "','" & Owner & "');"
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                           "VALUES('" & newNodeNum & "','" & linkNode & "','P','" & StructureDate & "','" & Owner & "');"
                        End If

                    End If
                Next
            End If

            If SiblingTable.Rows.Count > 0 Then
                For Each TR As DataRow In SiblingTable.Rows
                    Dim linkNode As Integer = CInt(TR.Item("Node_Num"))
                    If MyDataTable.Select("NODE_FROM='" & linkNode & "' AND NODE_TO='" & newNodeNum & "' AND LINK_TYPE='S'").Length = 0 Then
                        If _Provider = "Oracle" Then
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                             "VALUES('" & linkNode & "','" & newNodeNum & "','S',getdate(),'" & Owner & "');"
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                              "VALUES('" & newNodeNum & "','" & linkNode & "','S',getdate(),'" & Owner & "');"
                        Else
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                             "VALUES('" & linkNode & "','" & newNodeNum & "','S','" & StructureDate & "','" & Owner & "');"
                            mySQL = mySQL & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & _
                                              "VALUES('" & newNodeNum & "','" & linkNode & "','S','" & StructureDate & "','" & Owner & "');"
                        End If

                    End If
                Next
            End If

            ' When no link statement was built the If is skipped and the function ends without a
            ' Return, yielding Nothing.
            If Not (mySQL Is Nothing) Then
                If _Provider = "Oracle" Then
                    Dim myList As New ArrayList
                    ' Same trailing-semicolon trim and split as in DeleteAddNodeStructure, with
                    ' only the last request flagged to commit.
                    Dim mySplitSQL() As String = mySQL.Substring(0, mySQL.Length - 1).Split(";")
                    Dim commandCount As Integer
                    For commandCount = 0 To mySplitSQL.Length - 1
                        objRequest = New DataRequest(_Provider)
                        objRequest.RequestCommand = mySplitSQL(commandCount)
                        objRequest.RequestCommandType = CommandType.Text
                        If commandCount = mySplitSQL.Length - 1 Then
                            objRequest.RequestTransactional = True
                            objRequest.RequestCommit = True
                        Else
                            objRequest.RequestCommit = False
                        End If
                        myList.Add(objRequest)
                    Next
                    Return _Helper.ExecuteNonQueryTransactional(myList)
                Else
                    objRequest.RequestCommand = mySQL
                    objRequest.RequestCommandType = CommandType.Text
                    objRequest.RequestCommit = True
                    ' This path calls ExecuteNonQueryMultiInstance, not the ExecuteNonQuery used
                    ' by DeleteAddNodeStructure, with the flags set on objRequest above.
                    Return _Helper.ExecuteNonQueryMultiInstance(objRequest)
                End If
            End If
        Else
            ' Returned only when the base node insert yielded -1.
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the node's synopsis text, or "No Synopsis" when the lookup returns Nothing, no row,
    ''' a DBNull value or an empty string.
    ''' </summary>
    Public Function GET_NODE_SYNOPSIS_FOR_NODE(ByVal NODE_NUM As Integer) As String
        Dim strSynopsis As String = "No Synopsis"
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_INFO_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Dim myTable As DataTable = _Helper.ExecuteDataTable(objRequest)
        ' Only the first row is read, so an extra row from SEL_INFO_FOR_NODE does not change the
        ' result.
        If Not (myTable Is Nothing) Then
            If myTable.Rows.Count > 0 Then
                If Not (IsDBNull(myTable.Rows(0).Item("SYNOPSIS"))) Then
                    strSynopsis = myTable.Rows(0).Item("SYNOPSIS").ToString
                    If strSynopsis = "" Then
                        strSynopsis = "No Synopsis"
                    End If
                End If
            End If
        End If
        Return strSynopsis
    End Function

    ''' <summary>
    ''' Builds the empty shape of TempNewNode and replaces any earlier table, so reports never mix
    ''' rows from two calls.
    ''' </summary>
    Private Sub CreateTableStructure()
        TempNewNode = New DataTable

        Dim NodeNumColumn As DataColumn
        Dim NodeDescColumn As DataColumn
        Dim NodeTypeColumn As DataColumn
        Dim NodeStatusColumn As DataColumn
        Dim CreateDateColumn As DataColumn
        Dim NodeRelationColumn As DataColumn

        ' Every column is typed String, so node numbers and dates assigned later are stored as
        ' their text forms.
        NodeNumColumn = New DataColumn("Node No.")
        NodeNumColumn.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(NodeNumColumn)

        NodeDescColumn = New DataColumn("Description")
        NodeDescColumn.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(NodeDescColumn)

        NodeTypeColumn = New DataColumn("Type")
        NodeTypeColumn.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(NodeTypeColumn)

        NodeStatusColumn = New DataColumn("Status")
        NodeStatusColumn.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(NodeStatusColumn)

        CreateDateColumn = New DataColumn("Create Date")
        CreateDateColumn.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(CreateDateColumn)

        NodeRelationColumn = New DataColumn("Relation")
        NodeRelationColumn.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(NodeRelationColumn)
    End Sub
#End Region

    '########################################### MM Node Type #########################################################

#Region "Node Type"

    ''' <summary>
    ''' Returns all node types, or Nothing instead of an empty table, so callers must test for
    ''' Nothing before reading rows.
    ''' </summary>
    Public Function SELECT_ALL_MMNODETYPE() As DataTable
        Dim myTable As New DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_MMNODETYPE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        myTable = _Helper.ExecuteDataTable(objRequest)
        ' AndAlso keeps Rows.Count from being read on a Nothing result.
        If Not myTable Is Nothing AndAlso myTable.Rows.Count > 0 Then
            Return myTable
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the SEL_ACTIVE_NODETYPE result as the helper gives it, with no Nothing conversion
    ''' for an empty result.
    ''' </summary>
    Public Function SELECT_ACTIVE_MMNODETYPE() As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_ACTIVE_NODETYPE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' Returns the open reader for one type code; the Nothing check only passes the helper's value
    ''' through unchanged, and the caller must close the reader.
    ''' </summary>
    Public Function SELECT_MMNODETYPE_FOR_NODETYPE(ByVal TYPE_CODE As String) As IDataReader
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODETYPE_ON_TYPECODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.mmchar)
        Dim objIDR As IDataReader = _Helper.ExecuteReader(objRequest)
        If Not objIDR Is Nothing Then
            Return objIDR
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the text "Created by &lt;USER_NAME&gt; on &lt;CREATION_DETAIL&gt;" from the first
    ''' result row, or returns an empty string when there is no row.
    ''' </summary>
    Public Function GetCreationDetailsForNodeType(ByVal TYPE_CODE As String) As String
        Dim strResult As String = ""
        Dim objRequest As DataRequest
        Dim objDataTable As New DataTable

        objRequest = New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NTYPE_CREATIONDETAIL"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.mmchar)
        objRequest.RequestTransactional = False
        objDataTable = _Helper.ExecuteDataTable(objRequest)
        ' The table is used without a Nothing check, so the helper must return a table here.
        If objDataTable.Rows.Count > 0 Then
            strResult = "Created by " & objDataTable.Rows(0).Item("USER_NAME").ToString & " on " & objDataTable.Rows(0).Item("CREATION_DETAIL").ToString
        Else
            strResult = ""
        End If
        Return (strResult)
    End Function
    ''' <summary>
    ''' The first DataRequest is replaced straight away; only the second one is sent.
    ''' </summary>
    Public Function DELETE_NODETYPE(ByVal TYPE_CODE As String) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest = New DataRequest(_Provider)
        objRequest.RequestCommand = "DEL_MMNODETYPE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.mmchar)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

    ''' <summary>
    ''' Inserts a node type with its class, active flag, date and creator; intReturn1 is not used
    ''' and the helper's result is returned directly.
    ''' </summary>
    Public Function INSERT_MMNODETYPE(ByVal TYPE_CODE As String, ByVal TYPE_DESC As String, ByVal TYPE_CLASS As String, ByVal ACTIVE As String, ByVal CREATE_DATE As Date, ByVal CREATED_BY As String) As Integer
        Dim intReturn1 As Integer = 0
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_MMNODETYPE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.mmchar)
        objRequest.AddParameter("TYPE_DESC", TYPE_DESC, DataRequest.datatype.mmchar)
        objRequest.AddParameter("TYPE_CLASS", TYPE_CLASS, DataRequest.datatype.mmchar)
        objRequest.AddParameter("ACTIVE", ACTIVE, DataRequest.datatype.newstring1)
        objRequest.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.mmdatetime)
        objRequest.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.mmchar)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

    ''' <summary>
    ''' Reads the NODETYPECOUNT column from SEL_CHK_DUPLICATNODE and reports True for any count
    ''' above zero, so 1 or more means the code is already taken.
    ''' </summary>
    Public Function CheckNodeTypeExists(ByVal TYPE_CODE As String) As Boolean
        Dim intReturn As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_CHK_DUPLICATNODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.mmchar)
        objRequest.RequestTransactional = False
        intReturn = _Helper.ExecuteAndReadInteger(objRequest, "NODETYPECOUNT")
        If intReturn > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Lists the distinct classes of active node types ('Y'), or Nothing when there are none.
    ''' </summary>
    Public Function GetAllNodeTypeClass() As DataTable
        Dim objdatatable As New DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SELECT DISTINCT TYPE_CLASS FROM MMNODETYPE WHERE ACTIVE ='Y'"
        objRequest.RequestCommandType = CommandType.Text
        objRequest.RequestTransactional = False
        objdatatable = _Helper.ExecuteDataTable(objRequest)
        If Not objdatatable Is Nothing AndAlso objdatatable.Rows.Count > 0 Then
            Return objdatatable
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Updates description, class and active flag for an existing type code; the code itself is the
    ''' key and is not changed.
    ''' </summary>
    Public Function UPDATE_MMNODETYPE(ByVal TYPE_CODE As String, ByVal TYPE_DESC As String, ByVal TYPE_CLASS As String, ByVal ACTIVE As String) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "UPD_MMNODETYPE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.mmchar)
        objRequest.AddParameter("TYPE_DESC", TYPE_DESC, DataRequest.datatype.mmchar)
        objRequest.AddParameter("TYPE_CLASS", TYPE_CLASS, DataRequest.datatype.mmchar)
        objRequest.AddParameter("ACTIVE", ACTIVE, DataRequest.datatype.newstring1)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

    ''' <summary>
    ''' Returns one parent number read from the NODE_FROM column of SEL_NODE_PARENT, the same
    ''' procedure CheckSameParents reads row by row; here the parameter is named NODE_FROM rather
    ''' than NODE_NUM.
    ''' </summary>
    Public Function SELECT_PARENT_NODE(ByVal NODE_FROM As Integer) As Integer

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_PARENT"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteAndReadInteger(objRequest, "NODE_FROM")
    End Function

    ''' <summary>
    ''' Runs DEL_MMNODES for NODE_NUM and DEL_MMNODESTRUCT for the link NODE_FROM, NODE_TO as one
    ''' list through ExecuteNonQueryTransactional.
    ''' </summary>
    Public Function DELETE_MMPARENT_CHILD_NODES(ByVal NODE_NUM As Integer, ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer) As Integer
        Dim strCommand As String = Nothing
        Dim objRequest As DataRequest
        ' The two procedure names are held in one string and split on ';' to reuse the same
        ' list-building loop as the bulk methods.
        strCommand = "DEL_MMNODES;DEL_MMNODESTRUCT"

        If Not strCommand Is Nothing Then
            Dim myList As New ArrayList
            ' Substring over the full length returns the whole string, so the split gives exactly
            ' the two names.
            Dim mySplitSQL() As String = strCommand.Substring(0, strCommand.Length).Split(";")
            Dim commandCount As Integer
            For commandCount = 0 To mySplitSQL.Length - 1
                objRequest = New DataRequest(_Provider)
                objRequest.RequestCommand = mySplitSQL(commandCount)
                objRequest.RequestCommandType = CommandType.StoredProcedure
                ' Position decides the parameters: the first procedure gets NODE_NUM, the second
                ' gets the link endpoints.
                If commandCount = 0 Then
                    objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
                Else
                    objRequest.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.mmint)
                    objRequest.AddParameter("NODE_TO", NODE_TO, DataRequest.datatype.mmint)
                End If
                ' Only the last request is flagged transactional with commit, matching the list
                ' pattern of the bulk methods.
                If commandCount = mySplitSQL.Length - 1 Then
                    objRequest.RequestTransactional = True
                    objRequest.RequestCommit = True
                Else
                    objRequest.RequestCommit = False
                End If
                myList.Add(objRequest)
            Next
            Return _Helper.ExecuteNonQueryTransactional(myList)
        End If
    End Function

    ''' <summary>
    ''' Returns the CNT column from SEL_NODE_STRUCTURE for the ordered pair; a value above zero
    ''' means a link row from NodeFrom to NodeTo exists.
    ''' </summary>
    Public Function DD_GetNodeExistanceInStructure(ByVal NodeFrom As Integer, ByVal NodeTo As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_STRUCTURE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NodeFrom", NodeFrom, DataRequest.datatype.mmint)
        objRequest.AddParameter("NodeTo", NodeTo, DataRequest.datatype.mmint)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteAndReadInteger(objRequest, "CNT")
    End Function
    ''' <summary>
    ''' Returns the owner's nodes as listed by SEL_USER_NODES_DRAGDROP.
    ''' </summary>
    Public Function DD_GetChildForBase(ByVal UserID As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_USER_NODES_DRAGDROP"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("OWNED_BY", UserID, DataRequest.datatype.mmint)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Hands the join to INS_JOINPARENTS; which link rows are written is decided by the procedure.
    ''' </summary>
    Public Function DD_JOINPARENTS(ByVal NodeFrom As Integer, ByVal NodeTo As Integer, ByVal CreatedBy As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_JOINPARENTS"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODEFROM", NodeFrom, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODETO", NodeTo, DataRequest.datatype.mmint)
        objRequest.AddParameter("CREATEDBY", CreatedBy, DataRequest.datatype.mmint)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Delegates sibling creation to INS_SIBLING with the same three parameters as DD_JOINPARENTS.
    ''' </summary>
    Public Function DD_ADDSIBLING(ByVal NodeFrom As Integer, ByVal NodeTo As Integer, ByVal CreatedBy As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_SIBLING"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODEFROM", NodeFrom, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODETO", NodeTo, DataRequest.datatype.mmint)
        objRequest.AddParameter("CREATEDBY", CreatedBy, DataRequest.datatype.mmint)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' DEL_INS_CHANGEPARENT both removes and inserts links, per its name, inside the procedure;
    ''' this method only passes the three values.
    ''' </summary>
    Public Function DD_CHANGEPARENTS(ByVal NodeFrom As Integer, ByVal NodeTo As Integer, ByVal CreatedBy As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "DEL_INS_CHANGEPARENT"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODEFROM", NodeFrom, DataRequest.datatype.mmint)
        objRequest.AddParameter("NODETO", NodeTo, DataRequest.datatype.mmint)
        objRequest.AddParameter("CREATEDBY", CreatedBy, DataRequest.datatype.mmint)
        objRequest.RequestTransactional = False
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Creates one active child node under ParentNode, alerts the owner if it is not the logged
    ''' user, reports the node in TempNewNode and writes the two mirrored link rows; it returns the
    ''' new node number or -1.
    ''' </summary>
    Public Function CREATENODEANDRELATION(ByVal ParentNode As Integer, ByVal Description As String, ByVal Type As String, ByVal Owner As String, ByVal LoggedUser As String, ByVal CreateDate As Date)
        Dim newNodeNum As Integer
        Dim objCommon As CommonFunctions = New CommonFunctions(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))
        Dim objUser As MM_User.User = New MM_User.User(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))

        ' The node row is stamped with the current time, while the link rows below use the
        ' CreateDate argument.
        newNodeNum = INSERT_MMNODES_GET_IDENTITY(Description, Type, Nothing, "A", System.DateTime.Now, LoggedUser, Owner, Nothing, Nothing)

        If (newNodeNum <> -1) Then
            ' Owner and LoggedUser arrive as strings and are converted with CInt, so non-numeric
            ' text throws InvalidCastException before any alert is sent.
            If (CInt(LoggedUser) <> CInt(Owner)) Then
                Dim UserDetails As New DataTable
                UserDetails = objUser.GetUserDetailsUserID(CInt(Owner))

                If (UserDetails.Rows(0).Item("USER_ACTIVE").ToString.ToUpper = "Y") Then

                    Dim sExists As Boolean = False
                    sExists = objCommon.SMTP_ALERT_EXISTS_FOR_USER(CInt(Owner), newNodeNum)
                    If sExists = True Then
                        objCommon.SMTP_DELETE_MMALERT_FOR_USER(CInt(Owner), newNodeNum)
                    End If


                    Dim Msg As String = "You have been set to control node (" & newNodeNum & ") - " & Description
                    objCommon.SMTP_INSERT_MMALERT_FOR_USER(CInt(Owner), "P", newNodeNum, Msg, System.DateTime.Now, "")

                End If
            End If

            ' TempNewNode is rebuilt only after a successful insert, so a failed call leaves the
            ' previous report in place.
            CreateTableStructure()

            Dim NewRow As DataRow = TempNewNode.NewRow()
            NewRow("Description") = Description
            NewRow("Type") = Type
            NewRow("Status") = "Active"
            NewRow("Create Date") = System.DateTime.Now
            NewRow("Node No.") = newNodeNum
            NewRow("Relation") = "Child"
            TempNewNode.Rows.Add(NewRow)
            ' The two links are written by separate calls, (ParentNode, new, 'P') then (new,
            ' ParentNode, 'C'); a failure on the second leaves only the first row.
            INSERT_MMNODESTRUCTURE(ParentNode, newNodeNum, "P", CreateDate, CInt(LoggedUser))
            INSERT_MMNODESTRUCTURE(newNodeNum, ParentNode, "C", CreateDate, CInt(LoggedUser))
        End If
        ' -1 here means the node insert failed and neither links nor alerts were written.
        Return newNodeNum
    End Function

    ''' <summary>
    ''' Asks the owners of every direct, non-deleted child of REQUEST_NODE_NUM for a status update
    ''' by replacing their 'S' alert for that child. Owners who are out of office are swapped for
    ''' their forward user first. It returns -1 as soon as a delete or insert reports -1, otherwise
    ''' the last alert result, or 0 when there were no children.
    ''' </summary>
    Public Function ProcessNodeStatusRequest(ByVal REQUEST_NODE_NUM As Integer) As Integer
        'names of users who want information
        'alert internal
        Dim nAlertChk As Integer

        Try

            Dim alertTx As String
            Dim tDT As DataTable
            Dim alertUser As String
            Dim tDA As DataTable
            Dim nodeDesc As String
            Dim nodeNum As Integer
            Dim thisDR As DataRow
            ' Children are found through 'P' rows from the requested node, skipping nodes whose
            ' status is 'D'.
            Dim nodeAlerts As DataTable = SELECT_ONE_LEVEL_CHILDS(REQUEST_NODE_NUM)

            If Not nodeAlerts Is Nothing Then
                If nodeAlerts.Rows.Count > 0 Then
                    For Each thisDR In nodeAlerts.Rows
                        tDT = Me.SEL_NODE_DESC_FOR_NODE_STATUS(CInt(thisDR("NODE_TO")))
                        If Not tDT Is Nothing Then
                            ' Rows(0) is read without a count check; an empty result throws, and
                            ' the empty Catch turns that into the function's default result of 0.
                            alertUser = tDT.Rows(0).Item("OWNED_BY")

                            Dim FWD_USERID As String = ""

                            Dim objUser As MM_User.User = New MM_User.User(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))
                            Dim OBJCOMM As Object = New CommonFunctions(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))
                            Dim oofdataTable As DataTable = objUser.SEL_EXIST_OOF_USER_DETAILS(CInt(alertUser))
                            ' An out-of-office record redirects the alert: FORWARD_USER_ID is
                            ' mapped through GRANT_GET_USERID, called late-bound because OBJCOMM
                            ' is declared As Object.
                            If oofdataTable.Rows.Count > 0 Then
                                FWD_USERID = oofdataTable.Rows(0).Item("FORWARD_USER_ID").ToString
                                alertUser = OBJCOMM.GRANT_GET_USERID(FWD_USERID)
                            End If


                            nodeDesc = tDT.Rows(0).Item("NODE_DESC")
                            nodeNum = tDT.Rows(0).Item("NODE_NUM")

                            ' The existing 'S' alert for this child and user is removed first so
                            ' each user holds at most one such alert per node.
                            If Me.ALERT_EXISTS_FOR_NODE_STATUS(nodeNum.ToString, CInt(alertUser)) Then
                                nAlertChk = Me.DELETE_ALERT_FOR_NODE_STATUS(nodeNum.ToString, alertUser)
                                ' A -1 stops the whole loop at once, leaving later children
                                ' without alerts.
                                If nAlertChk = -1 Then
                                    Return nAlertChk
                                End If

                            End If

                            ' Only an active user ('Y', exact case here) gets the new alert; an
                            ' inactive one keeps neither the old nor a new alert, since the delete
                            ' already ran.
                            tDA = Me.SELECT_USER_DETAIL_FOR_USER(CInt(alertUser))
                            If Not tDA Is Nothing Then
                                If tDA.Rows(0).Item("USER_ACTIVE").ToString = "Y" Then

                                    alertTx = "Please provide current state of play for Node " & nodeNum & " - " & nodeDesc
                                    nAlertChk = Me.INSERT_ALERT_FOR_NODE_STATUS(nodeNum.ToString, alertUser, alertTx)
                                    If nAlertChk = -1 Then
                                        Return nAlertChk
                                    End If

                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' With no children, or no owner found, nAlertChk is still 0, its default value.
            Return nAlertChk

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Lists, for each direct non-deleted child of the node, the forward user and forward
    ''' description of an owner who has an out-of-office record; owners without one add no row, so
    ''' the table can be empty.
    ''' </summary>
    Public Function ProcessNodeStatusRequest_OOFS(ByVal REQUEST_NODE_NUM As Integer) As DataTable
        Dim alertUser As String
        Dim nodeAlerts As DataTable = SELECT_ONE_LEVEL_CHILDS(REQUEST_NODE_NUM)
        Dim dt As DataTable
        Dim dt2 As DataTable
        Dim delegateDesc As String
        Dim delegateTo As String
        Dim thisDR As DataRow
        Dim newRow As DataRow
        ' The result table always has the two columns DELEGATETO and DELEGATEDESC, even when no
        ' row is added.
        dt = New DataTable
        dt.Columns.Add("DELEGATETO", GetType(String))
        dt.Columns.Add("DELEGATEDESC", GetType(String))
        If Not nodeAlerts Is Nothing Then
            If nodeAlerts.Rows.Count > 0 Then
                For Each thisDR In nodeAlerts.Rows
                    dt2 = Me.SEL_NODE_DESC_FOR_NODE_STATUS(thisDR("NODE_TO"))
                    If Not dt2 Is Nothing Then
                        alertUser = dt2.Rows(0).Item("OWNED_BY")
                        delegateTo = ""
                        delegateDesc = ""

                        Dim objUser As MM_User.User = New MM_User.User(_Provider, ConfigurationSettings.AppSettings("ConnectionString"))

                        Dim oofdataTable As DataTable = objUser.SEL_EXIST_OOF_USER_DETAILS(CInt(alertUser))
                        ' Only the first out-of-office row per owner is used, and two children
                        ' with the same absent owner produce two identical rows.
                        If oofdataTable.Rows.Count > 0 Then
                            newRow = dt.NewRow()
                            delegateTo = oofdataTable.Rows(0).Item("FORWARD_USER_ID").ToString
                            delegateDesc = oofdataTable.Rows(0).Item("FORWARD_DESC").ToString
                            newRow("DELEGATETO") = delegateTo
                            newRow("DELEGATEDESC") = delegateDesc
                            dt.Rows.Add(newRow)
                        End If
                    End If
                Next
            End If
        End If
        Return dt

    End Function

    ''' <summary>
    ''' Returns the link and node columns for every child linked by a 'P' row from NODE_NUM,
    ''' excluding children whose NODE_STATUS is 'D'.
    ''' </summary>
    Private Function SELECT_ONE_LEVEL_CHILDS(ByVal NODE_NUM As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        ' NODE_NUM is an Integer, so the joined text is always a plain number.
        objRequest.RequestCommand = "SELECT * FROM MMNODESTRUCTURE NS, MMNODES ND WHERE NS.NODE_FROM = " & NODE_NUM & " AND LINK_TYPE = 'P' AND NS.NODE_TO = ND.NODE_NUM AND ND.NODE_STATUS NOT IN ('D')"
        objRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' Returns the node fields supplied by SEL_NODES_INFO for one node.
    ''' </summary>
    Public Function SELECT_NODE_DETAIL_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODES_INFO"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' USER_ID is converted with CInt before it is joined into the SQL, so the text must be numeric
    ''' or the call throws before any query runs.
    ''' </summary>
    Public Function SELECT_USER_DETAIL_FOR_USER(ByVal USER_ID As String) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SELECT * FROM MMUSER WHERE USER_ID = " & CInt(USER_ID)
        objRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(objRequest)
    End Function

    ''' <summary>
    ''' Checks for an 'S' alert with the given reference for the user; the result starts True and
    ''' becomes False only when the query returns an empty table, so a Nothing result counts as
    ''' "exists".
    ''' </summary>
    Public Function ALERT_EXISTS_FOR_NODE_STATUS(ByVal ALERT_REF As String, ByVal USER_ID As Integer) As Boolean
        Dim retVal As Boolean = True
        Dim dt As DataTable = Nothing
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SELECT * FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND ALERT_TYPE='S' AND USER_ID = " & USER_ID
        objRequest.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(objRequest)
        If Not (dt Is Nothing) Then
            If (dt.Rows.Count = 0) Then
                retVal = False
            End If
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Deletes every 'S' alert with this reference for the user; single quotes in the reference are
    ''' doubled to keep it one literal.
    ''' </summary>
    Public Function DELETE_ALERT_FOR_NODE_STATUS(ByVal ALERT_REF As String, ByVal USER_ID As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "DELETE FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND ALERT_TYPE='S' AND USER_ID = " & USER_ID
        objRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function
    ''' <summary>
    ''' Inserts one 'S' alert with today's date as text and an empty VERSION value; quotes in the
    ''' reference and description are doubled so text such as "Bob's" is stored unchanged.
    ''' </summary>
    Public Function INSERT_ALERT_FOR_NODE_STATUS(ByVal ALERT_REF As String, ByVal USER_ID As Integer, ByVal ALERT_DESC As String) As Integer

        Dim objRequest As New DataRequest(_Provider)
        Dim sqlString As String
        ' In .NET date formats '/' stands for the current culture's date separator, so the stored
        ' text follows the month-day-year order with that separator.
        Dim DD As String = Format(System.DateTime.Now, "MM/dd/yyyy").ToString
        sqlString = "INSERT INTO MMALERTS(ALERT_REF, ALERT_TYPE, USER_ID, ALERT_DESC, CREATE_DATE, VERSION) VALUES ("
        sqlString = sqlString & "'" & Replace(ALERT_REF, "'", "''") & "',"
        sqlString = sqlString & "'S',"
        sqlString = sqlString & USER_ID & ","
        sqlString = sqlString & "'" & Replace(ALERT_DESC, "'", "''") & "',"
        sqlString = sqlString & "'" & DD & "',"
        sqlString = sqlString & "'')"

        objRequest.RequestCommand = sqlString
        objRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

    ''' <summary>
    ''' Returns the status rows of a node from SEL_NODE_STATUS_FOR_NODE; GET_NODE_STATUS_FOR_NODE
    ''' sends the identical request.
    ''' </summary>
    Public Function SELECT_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_STATUS_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Same procedure and parameter as SELECT_NODE_STATUS_FOR_NODE, so both return the same rows.
    ''' </summary>
    Public Function GET_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NODE_STATUS_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Reads NEW_NODE_NUM from the first row of SEL_NEW_NODE_NUM_FOR_USER; an empty result makes
    ''' Rows(0) throw.
    ''' </summary>
    Public Function GET_NEW_NODE_NUM_FOR_USER(ByVal USER_ID As Integer) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NEW_NODE_NUM_FOR_USER"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("CREATE_BY", USER_ID, DataRequest.datatype.mmint)
        Dim dt As DataTable = _Helper.ExecuteDataTable(objRequest)
        ' CInt fails on a DBNull value, so the procedure must return a number in that column.
        Return CInt(dt.Rows(0).Item("NEW_NODE_NUM"))
    End Function

    ''' <summary>
    ''' Reuses SEL_INFO_FOR_NODE; the status-request methods read OWNED_BY, NODE_DESC and NODE_NUM
    ''' from its first row.
    ''' </summary>
    Public Function SEL_NODE_DESC_FOR_NODE_STATUS(ByVal NODE_NUM As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_INFO_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' STATUS_DATE is passed as text without a datatype, so the overload without one decides its
    ''' type.
    ''' </summary>
    Public Function SEL_SUB_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer, ByVal STATUS_DATE As String) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_SUB_NOD_STAT_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        objRequest.AddParameter("STATUS_DATE", STATUS_DATE)
        Return _Helper.ExecuteDataTable(objRequest)
    End Function
    ''' <summary>
    ''' Sends status, author and action for one node and date to INS_UPD_NODE_STAT_FOR_NODE; the
    ''' ACTION value is passed through, and how it is used is up to the procedure.
    ''' </summary>
    Public Function INS_UPD_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer, ByVal STATUS_DATE As String, ByVal STATUS_BY As Integer, _
                            ByVal STATUS As String, ByVal ACTION As String) As Integer

        Dim nodeStatDate As String
        nodeStatDate = STATUS_DATE
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_UPD_NODE_STAT_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        objRequest.AddParameter("STATUS_DATE", nodeStatDate, DataRequest.datatype.mmchar)
        objRequest.AddParameter("STATUS_BY", STATUS_BY, DataRequest.datatype.mmint)
        objRequest.AddParameter("STATUS", STATUS, DataRequest.datatype.mmvarchar)
        objRequest.AddParameter("ACTION", ACTION, DataRequest.datatype.mmchar)
        Return _Helper.ExecuteNonQuery(objRequest)
    End Function

    ''' <summary>
    ''' True only when SEL_NOD_STAT_FOR_NODE returns at least one row for the node and date text; a
    ''' Nothing result counts as "no status".
    ''' </summary>
    Public Function IS_NODE_STATUS_EXISTS_FOR_NODE(ByVal NODE_NUM As Integer, ByVal STATUS_DATE As String) As Boolean

        Dim retVal As Boolean = False
        Dim dt As DataTable = Nothing
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_NOD_STAT_FOR_NODE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.mmint)
        objRequest.AddParameter("STATUS_DATE", STATUS_DATE, DataRequest.datatype.mmchar)
        dt = _Helper.ExecuteDataTable(objRequest)
        If Not (dt Is Nothing) Then
            If (dt.Rows.Count > 0) Then
                retVal = True
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the 'P' rows pointing at NODE_NUM, that is its parents, each with the parent's
    ''' OWNED_BY, skipping parents whose status is 'D'.
    ''' </summary>
    Public Function SEL_NODE_STATUS_PARENT_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim strSql As String
        strSql = "SELECT NS.*, ND.OWNED_BY FROM MMNODESTRUCTURE NS, MMNODES ND WHERE NODE_TO =" & NODE_NUM & " AND LINK_TYPE ='P' AND NS.NODE_FROM = ND.NODE_NUM AND ND.NODE_STATUS NOT IN ('D')"
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = strSql
        objRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(objRequest)
    End Function


#End Region

#Region " IDisposable Support "
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the managed reference is dropped; the helper's own resources are left to the
        ' helper.
        If Not Me.disposedValue Then
            If disposing Then
                _Helper = Nothing
            End If
        End If
        ' Set on every call, so a second Dispose does nothing further.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Follows the standard dispose pattern: release managed references, then tell the garbage
    ''' collector not to run a finalizer for this object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
