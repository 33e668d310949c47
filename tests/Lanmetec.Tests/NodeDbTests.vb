Imports System.Data
Imports Xunit

' Nodes, node types, structure, status, node classes and grants against the real database through the
' SQL Server stand-in, called as the pages call the libraries. Each test makes its own users and nodes.
Public Class NodeDbTests
    ''' <summary>
    ''' P and Cn are handed together to every library object and DataRequest here, so all calls in a
    ''' test reach the same database.
    ''' </summary>
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' LANMETEC_DB wins when it is set; If with two arguments falls back to the local default only
    ''' when the variable comes back as Nothing.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Nodes As New MM_Nodes.Nodes(P, Cn)
    Private ReadOnly Common As New MM_CommonFunctions.CommonFunctions(P, Cn)
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own eight hex characters of
    ''' a fresh GUID, appended to codes and descriptions so rows from different tests don't clash.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    ''' <summary>
    ''' Writes an active MMUSER row, checks that exactly one row was written, then resolves its
    ''' USER_ID by code through GRANT_GET_USERID; e.g. name "own" with Tag "a1b2c3d4" gives code
    ''' "OWNA1B2C3D4" and department "QAa1b2c3d4".
    ''' </summary>
    Private Function NewUser(name As String, Optional dept As String = "QA", Optional type As String = "C") As Integer
        Dim code = (name & Tag).ToUpper(), r As New PrivaNor.DataRequest(P)
        r.RequestCommand = "INSERT INTO MMUSER (USER_CODE, USER_NAME, DEPARTMENT, USER_ACTIVE, USER_TYPE) VALUES (@c, @n, @d, 'Y', @t)"
        r.RequestCommandType = CommandType.Text
        r.AddParameter("c", code) : r.AddParameter("n", name) : r.AddParameter("d", dept & Tag) : r.AddParameter("t", type)
        Assert.Equal(1, New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}.ExecuteNonQuery(r))
        Return Common.GRANT_GET_USERID(code)
    End Function

    ''' <summary>
    ''' Creates an active node whose description is desc plus Tag and whose synopsis is "syn " plus
    ''' desc, with the same user as both owner and creator; the new node number is returned.
    ''' </summary>
    Private Function NewNode(owner As Integer, Optional desc As String = "Node", Optional type As String = "PRJ") As Integer
        Return Nodes.INSERT_MMNODES_GET_IDENTITY(desc & Tag, type, "syn " & desc, "A", Now, owner, owner, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' A link is written as a pair of structure rows: 'P' from parent to child and 'C' from child
    ''' back to parent. Only the second insert's result is returned.
    ''' </summary>
    Private Function Link(parent As Integer, child As Integer) As Integer
        Nodes.INSERT_MMNODESTRUCTURE(parent, child, "P", Now, 1)
        Return Nodes.INSERT_MMNODESTRUCTURE(child, parent, "C", Now, 1)
    End Function

    ''' <summary>
    ''' Takes one column of every row as text, in the order the library returned the rows, so array
    ''' assertions also check that order; DBNull becomes "".
    ''' </summary>
    Private Shared Function Column(dt As DataTable, name As String) As String()
        Return dt.Rows.Cast(Of DataRow)().Select(Function(r) r(name).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub Node_IsCreatedReadUpdatedAndDeleted()
        Dim owner = NewUser("own"), n = NewNode(owner, "Plan")
        Assert.True(n > 0)
        Assert.Equal("syn Plan", Nodes.GET_NODE_SYNOPSIS_FOR_NODE(n))
        ' Status 'H' with an empty synopsis: the reads below expect "No Synopsis" for the
        ' synopsis, the raw 'H' from SELECT_NODES_INFO, and "Hidden" from
        ' SELECT_MMNODES_INFO_FOR_NODE.
        Assert.Equal(1, Nodes.UPDATE_MMNODES(n, "Plan2", "PRJ", "H", "", Now, owner, New Byte() {7}, "image/gif"))
        Dim row = Common.SELECT_NODES_INFO(n).Rows(0)
        Assert.Equal({"Plan2", "H"}, {row("NODE_DESC"), row("NODE_STATUS")})
        Assert.Equal("No Synopsis", Nodes.GET_NODE_SYNOPSIS_FOR_NODE(n))
        Assert.Equal("Hidden", Common.SELECT_MMNODES_INFO_FOR_NODE(n).Rows(0)("NODE_STATUS"))
        Assert.Equal(1, Nodes.DELETE_MMNODES(n))
        Assert.Equal(0, Common.SELECT_NODES_INFO(n).Rows.Count)
    End Sub

    <Fact>
    Public Sub ChildNode_IsCreatedUnderItsParentAndDeletedWithItsLink()
        Dim owner = NewUser("own"), root = NewNode(owner, "Root")
        ' CREATENODEANDRELATION takes the user ids as text and returns the new node number, which
        ' is compared as text with NODE_NUM below.
        Dim a = Nodes.CREATENODEANDRELATION(root, "A" & Tag, "TSK", CStr(owner), CStr(owner), Now)
        Dim b = Nodes.CREATENODEANDRELATION(root, "B" & Tag, "TSK", CStr(owner), CStr(owner), Now)
        ' a was created before b, and the children are expected in that order.
        Assert.Equal({CStr(a), CStr(b)}, Column(Nodes.GetNodeChildren(root), "NODE_NUM"))
        Assert.Equal(root, Nodes.SELECT_PARENT_NODE(a))
        Assert.True(Nodes.CheckSameParents(a, b))
        Assert.False(Nodes.CheckSameParents(a, root))
        ' Expected True for root, which has children here, and False for the childless a.
        Assert.True(Common.Check_Node_For_Data(root))
        Assert.False(Common.Check_Node_For_Data(a))
        ' Only -1 counts as a failure. Afterwards b stays as root's only child, and a's own node
        ' row is gone as well.
        Assert.NotEqual(-1, Nodes.DELETE_MMPARENT_CHILD_NODES(a, a, root))
        Assert.Equal({CStr(b)}, Column(Nodes.GetNodeChildren(root), "NODE_NUM"))
        Assert.Equal(0, Common.SELECT_NODES_INFO(a).Rows.Count)
    End Sub

    <Fact>
    Public Sub NodeCharts_AreDrawnFromTheTablesOfTheNodeAndItsParent()
        Dim owner = NewUser("own"), root = NewNode(owner, "Root"), n = NewNode(owner)
        Link(root, n)
        ' A table definition on node n with period 'I', then one MMDATA row that takes its TABLENO
        ' from that definition by name, with values 50 and 30, so the charts have data.
        Sql("INSERT INTO MMTABLEDEF (TABLE_NAME, NODE_NO, TIME_PERIOD, ACTIVE, TABLE_OWNER) VALUES (@p0, @p1, 'I', 'Y', @p2)", "Chart" & Tag, n, owner)
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1, VALUE2) SELECT TABLENO, 'I', '1', @p1, 50, 30 FROM MMTABLEDEF WHERE TABLE_NAME = @p0", "Chart" & Tag, n)
        Dim matrix As New MM_Matrix.Matrix(P, Cn)
        ' Only a non-empty result is checked, not what the chart holds.
        Assert.True(matrix.GenerateBarGraph(New ArrayList From {n}).Length > 0)
        Assert.True(matrix.GenerateStackBar(New ArrayList From {n}).Length > 0)
    End Sub

    <Fact>
    Public Sub NodeType_IsCreatedCheckedUpdatedAndDeleted()
        Dim user = NewUser("own"), code = "T" & Tag
        ' Tag makes the type code new, so it must not exist before the insert.
        Assert.False(Nodes.CheckNodeTypeExists(code))
        Nodes.INSERT_MMNODETYPE(code, "Team", "Org", "Y", Now, CStr(user))
        Assert.True(Nodes.CheckNodeTypeExists(code))
        ' The creation text names the user by USER_NAME "own", not by the tagged USER_CODE.
        Assert.StartsWith("Created by own on ", Nodes.GetCreationDetailsForNodeType(code))
        ' Setting ACTIVE to 'N' is what keeps the type out of SELECT_ACTIVE_MMNODETYPE below.
        Assert.Equal(1, Nodes.UPDATE_MMNODETYPE(code, "Teams", "Org", "N"))
        ' This call returns a reader rather than a table; Using disposes it before the next
        ' library calls.
        Using r = Nodes.SELECT_MMNODETYPE_FOR_NODETYPE(code)
            Assert.True(r.Read())
            Assert.Equal({"Teams", "N"}, {r("TYPE_DESC"), r("ACTIVE")})
        End Using
        Assert.DoesNotContain(code, Column(Nodes.SELECT_ACTIVE_MMNODETYPE(), "TYPE_CODE"))
        Assert.Equal(1, Nodes.DELETE_NODETYPE(code))
        Assert.False(Nodes.CheckNodeTypeExists(code))
    End Sub

    <Fact>
    Public Sub NodesIControl_AreTheLiveNodesIOwn()
        Dim owner = NewUser("own"), other = NewUser("oth")
        Dim a = NewNode(owner, "A", "PRJ"), b = NewNode(owner, "B", "TSK"), c = NewNode(other)
        ' With b set to 'D', a is the owner's only listed node; c belongs to the other user and is
        ' not listed.
        Nodes.UPDATE_CHILDNODES_STATUS(b, "D")
        Assert.Equal({CStr(a)}, Column(Nodes.GetAllNodeThatIControl(owner).Tables(0), "NODE_NUM"))
        ' The count comes back as text.
        Assert.Equal("1", Nodes.GetNumberOfUserNodes(owner))
        Assert.Equal("Active", Nodes.GetAllNodeThatIControl(owner).Tables(0).Rows(0)("NODE_STATUS"))
        ' b is the owner's only TSK node and is no longer listed, so the TSK query is empty while
        ' PRJ gives a.
        Assert.Empty(Column(Nodes.GetAllNodeThatIControlType(CStr(owner), "TSK").Tables(0), "NODE_NUM"))
        Assert.Equal({CStr(a)}, Column(Nodes.GetAllNodeThatIControlType(CStr(owner), "PRJ").Tables(0), "NODE_NUM"))
    End Sub

    <Fact>
    Public Sub DragAndDrop_JoinsChangesParentsAndAddsSiblings()
        Dim owner = NewUser("own"), p1 = NewNode(owner), p2 = NewNode(owner), n = NewNode(owner)
        ' Three drag-and-drop steps on n, each checked before the next: join under p1, move to p2,
        ' then add as a sibling of p1.
        Nodes.DD_JOINPARENTS(n, p1, owner)
        ' Counts structure links from p1 to n: 1 after the join and 0 once DD_CHANGEPARENTS has
        ' moved n to p2.
        Assert.Equal(1, Nodes.DD_GetNodeExistanceInStructure(p1, n))
        Nodes.DD_CHANGEPARENTS(n, p2, owner)
        Assert.Equal(0, Nodes.DD_GetNodeExistanceInStructure(p1, n))
        Assert.Equal({CStr(p2)}, Column(Common.SELECT_MMNODESTRUCTURE_PARENTNODES(n, Nothing), "NODE_NUM"))
        Nodes.DD_ADDSIBLING(n, p1, owner)
        ' After the sibling step the owner's sibling query gives two rows, and the base and child
        ' queries show p1 and p2 at depth zero with n beneath them.
        Assert.Equal(2, Common.SELECT_SIBLING_NODES(owner).Rows.Count)
        Assert.Equal({CStr(p1), CStr(p2)}, Column(Common.SELECT_BASE_NODES_OF_ZEROTH_DEPTH(owner), "NODE_NUM"))
        Assert.Equal({CStr(n)}, Column(Common.SELECT_CHILDNODES_OF_BASE(owner), "NODE_NUM"))
    End Sub

    <Fact>
    Public Sub NodeProperties_ListParentsChildrenSiblingsAndCandidates()
        Dim owner = NewUser("own"), root = NewNode(owner), a = NewNode(owner), b = NewNode(owner)
        Link(root, a) : Link(root, b)
        Assert.Equal({CStr(root)}, Column(Common.SEL_PARENT_NODE_NP(a), "NODE_NUM"))
        Assert.Equal({CStr(a), CStr(b)}, Column(Common.SEL_CHILD_NODE_NP(root), "NODE_NUM"))
        ' b is a's sibling through their shared base root, while SEL_SIBLING_NODE_NP returns no
        ' rows for a here.
        Assert.Equal({CStr(b)}, Column(Common.SEL_SIBLING_ON_BASE_NP(a), "NODE_NUM"))
        Assert.Empty(Column(Common.SEL_SIBLING_NODE_NP(a), "NODE_NUM"))
        ' The owner has three nodes here, and two rows come back as candidates when a is the node
        ' in question.
        Assert.Equal(2, Common.SEL_ALL_NODES_FOR_NP(owner, CStr(a)).Rows.Count)
        ' Two rows are removed: the 'P' and 'C' rows that Link wrote for root and b.
        Assert.Equal(2, Nodes.DELETE_MMNODESTRUCTURE(root, b))
        Assert.Equal({CStr(a)}, Column(Common.SEL_CHILD_NODE_NP(root), "NODE_NUM"))
    End Sub

    <Fact>
    Public Sub NodeStatus_IsAddedForADateThenEdited()
        ' The day is passed as text; "3/1/2024" is an earlier day than "3/7/2024" however it is
        ' read, so it gets a row of its own.
        Dim owner = NewUser("own"), n = NewNode(owner), day = "3/7/2024"
        Assert.False(Nodes.IS_NODE_STATUS_EXISTS_FOR_NODE(n, day))
        ' The first call on a day inserts and the second call on the same day updates that row, so
        ' both return 1 and the day's status becomes "late".
        Assert.Equal(1, Nodes.INS_UPD_NODE_STATUS_FOR_NODE(n, day, owner, "on track", "A"))
        Assert.True(Nodes.IS_NODE_STATUS_EXISTS_FOR_NODE(n, day))
        Assert.Equal(1, Nodes.INS_UPD_NODE_STATUS_FOR_NODE(n, day, owner, "late", "E"))
        Nodes.INS_UPD_NODE_STATUS_FOR_NODE(n, "3/1/2024", owner, "older", "A")
        ' Row 0 is the later day's "late", even though "older" was written after it.
        Assert.Equal("late", Nodes.GET_NODE_STATUS_FOR_NODE(n).Rows(0)("STATUS"))
        ' Asked for the earlier day, the query returns only that day's row.
        Assert.Equal({"older"}, Column(Nodes.SEL_SUB_NODE_STATUS_FOR_NODE(n, "3/1/2024"), "STATUS"))
    End Sub

    <Fact>
    Public Sub Grants_AreAddedChangedAndRemoved()
        ' The grant code "CAT" plus Tag is how these tests aim a grant at the user made by
        ' NewUser("cat"), whose code is the same text upper-cased.
        Dim owner = NewUser("own"), cat = NewUser("cat"), n = CStr(NewNode(owner)), code = "CAT" & Tag
        ' Level 'V' with grant-down 'N' at first; the update below changes them to 'S' and 'Y'.
        Assert.Equal(1, Common.GRANT_INSERT_MMGRANT("U", code, "N", n, "V", "N", CStr(owner)))
        Dim g = Common.GRANT_GetAllGrants(n, "N", CStr(owner)).Tables(0)
        Assert.Equal({"U", code, "V"}, {g.Rows(0)("GRANT_SET"), g.Rows(0)("GRANT_CODE"), g.Rows(0)("GRANT_LEVEL")})
        ' GRANT_UPDATE_MMGRANT only adds its statement to work; nothing changes until
        ' ExecuteTransactionsForMMGrants runs the list, which returns 1 here.
        Dim work As New ArrayList
        Common.GRANT_UPDATE_MMGRANT(work, "U", code, "N", n, "S", "Y", CStr(owner))
        Assert.Equal(1, Common.ExecuteTransactionsForMMGrants(work))
        ' DataTable.Select with a filter string; n is already text, so the quoted comparison
        ' matches GRANT_REF.
        Assert.Equal("Y", Common.GetAllGrantedNodesForUser(cat).Select("GRANT_REF='" & n & "'")(0)("GRANT_DOWN"))
        Assert.Contains(n, Column(Common.SEL_GRANTED_RESOURCE_FOR_USER(CStr(cat), "N"), "GRANT_REF"))
        Assert.Equal(1, Common.GRANT_DELETE_MMGRANT("U", code, "N", n))
        Assert.Empty(Common.GetAllGrantedNodesForUser(cat).Select("GRANT_REF='" & n & "'"))
    End Sub

    <Fact>
    Public Sub GrantLocks_ShowToOwnersAndAdministratorGrantees()
        Dim owner = NewUser("own"), cat = NewUser("cat"), dog = NewUser("dog"), n = CStr(NewNode(owner))
        ' With no grant on the node, the lock shows to the owner and not to cat, and the red lock
        ' stays off.
        Assert.True(Common.GRANTS_DISPLAY_LOCK_CONDITION(n, "N", CStr(owner)))
        Assert.False(Common.GRANTS_DISPLAY_LOCK_CONDITION(n, "N", CStr(cat)))
        Assert.False(Common.GRANTS_DISPLAY_REDLOCK(n, "N", CStr(owner)))
        ' A level-'A' grant for cat: afterwards cat sees the lock and the delete option, dog, who
        ' holds no grant, still sees no delete option, and the owner sees the red lock.
        Common.GRANT_INSERT_MMGRANT("U", "CAT" & Tag, "N", n, "A", "N", CStr(owner))
        Assert.True(Common.GRANTS_DISPLAY_LOCK_CONDITION(n, "N", CStr(cat)))
        Assert.True(Common.Delete_DISPLAY_CONDITION(n, "N", CStr(cat)))
        Assert.False(Common.Delete_DISPLAY_CONDITION(n, "N", CStr(dog)))
        Assert.True(Common.GRANTS_DISPLAY_REDLOCK(n, "N", CStr(owner)))
    End Sub

    <Fact>
    Public Sub NodeWithGrant_TakesTheMostSpecificGrantAndHidesDeniedChildren()
        Dim owner = NewUser("own"), cat = NewUser("cat"), root = NewNode(owner), a = NewNode(owner), b = NewNode(owner)
        Link(root, a) : Link(root, b)
        ' Three grants: "A,U"/"ALL" on a at level 'D' granted down, a user grant for cat on a at
        ' 'V', and "A,U"/"ALL" on b at 'V' granted down.
        Common.GRANT_INSERT_MMGRANT("A,U", "ALL", "N", CStr(a), "D", "Y", CStr(owner))
        Common.GRANT_INSERT_MMGRANT("U", "CAT" & Tag, "N", CStr(a), "V", "N", CStr(owner))
        Common.GRANT_INSERT_MMGRANT("A,U", "ALL", "N", CStr(b), "V", "Y", CStr(owner))
        ' For cat, its own user grant on a is taken over the ALL grant: set U, level V, down N.
        Dim row = Common.SELECT_MMNODES_INFO_WITH_GRANTS(a, cat).Rows(0)
        Assert.Equal({"U", "V", "N"}, {row("GRANT_SET"), row("GRANT_LEVEL"), row("GRANT_DOWN")})
        ' For the owner no grant is merged into the row, so GRANT_DOWN is DBNull.
        Assert.True(IsDBNull(Common.SELECT_MMNODES_INFO_WITH_GRANTS(a, owner).Rows(0)("GRANT_DOWN")))
        Dim dog = NewUser("dog")
        ' dog holds only the ALL grants, so a is withheld by its 'D' grant and only b comes back;
        ' with Nothing as the user, both children come back.
        Assert.Equal({CStr(b)}, Column(Common.SELECT_MMNODESTRUCTURE_CHILDNODES(root, CStr(dog)), "NODE_TO"))
        Assert.Equal(2, Common.SELECT_MMNODESTRUCTURE_CHILDNODES(root, Nothing).Rows.Count)
        ' cat's base nodes include a, which is granted to cat, but not root, which carries no
        ' grant.
        Dim bases = Column(Common.SELECT_MMNODES_BASE(CStr(cat)), "NODE_NUM")
        Assert.Contains(CStr(a), bases)
        Assert.DoesNotContain(CStr(root), bases)
        Common.GRANT_DELETE_MMGRANT("A,U", "ALL", "N", CStr(b))   ' else every later test's user sees b
    End Sub

    <Fact>
    Public Sub NodeClass_IsAddedUpdatedListedAndRemoved()
        ' The document library is built with the same P and Cn as the node libraries.
        Dim owner = NewUser("own"), n = NewNode(owner), doc As New MM_Document.Document(P, Cn)
        ' Class MEMO on n with reference format "M-###", file "m.doc" and a one-byte file; the
        ' update swaps in "N-###", another byte and "n.doc".
        Assert.Equal(1, doc.DCT_INSERT_MMNODECLASS(n, "MEMO", "M-###", Now, CStr(owner), "m.doc", New Byte() {1}))
        Assert.True(doc.DCT_IsRecord_In_MMNODECLASS(n, "MEMO"))
        Assert.Equal(1, doc.DCT_UPDATE_MMNODECLASS(n, "MEMO", "N-###", New Byte() {2}, "n.doc"))
        Assert.Equal("N-###", doc.GetDocumentReferenceFormat(n, "MEMO"))
        ' Column 2 of the node-class row holds the class code.
        Assert.Equal("MEMO", doc.DCT_GetNodeClassForNode(n).Rows(0)(2))
        ' This text uses a capital "By", unlike the node type's "Created by".
        Assert.StartsWith("Created By own on ", doc.DCT_GetCreationDetailForNodeClass(n, "MEMO"))
        Assert.Equal(1, doc.DCT_DELETE_MMNODECLASS(n, "MEMO"))
        Assert.False(doc.DCT_IsRecord_In_MMNODECLASS(n, "MEMO"))
    End Sub

    <Fact>
    Public Sub NodeTree_ListsTheOwnersActiveNodesUnderTheirParents()
        Dim owner = NewUser("own"), root = NewNode(owner, "Root"), a = NewNode(owner, "A"), b = NewNode(owner, "B")
        Link(root, a) : Link(root, b)
        ' Hiding b leaves root and a as the owner's nodes in both the grid and the tree.
        Nodes.UPDATE_CHILDNODES_STATUS(b, "H")
        Dim grid = New ZenleVan.ControlsXMLDocument(P, Cn).XMLGridDataString(CStr(owner))
        ' The grid holds nodes from other tests too, so it is filtered down to this test's three
        ' node numbers, keeping the grid's order.
        Dim mine = grid.Select("NODE_NUM IN ('" & root & "','" & a & "','" & b & "')")
        Assert.Equal({CStr(root), CStr(a)}, mine.Select(Function(r) r("NODE_NUM").ToString()).ToArray())
        ' A child's description appears with a "->" prefix in the grid; the root's does not.
        Assert.Equal({"Root" & Tag, "->A" & Tag}, mine.Select(Function(r) r("NODE_DESC").ToString()).ToArray())
        Dim tree As New Xml.XmlDocument
        tree.LoadXml(New ZenleVan.ControlsXMLDocument(P, Cn).XMLTreeDataString(CStr(owner)))
        ' Element names are "Node" followed by the node number; the XPath counts the child
        ' elements under root's element, expected to be 2.
        Assert.Equal(2, tree.SelectNodes("/Head/Node" & root & "/*").Count)
    End Sub

    <Fact>
    Public Sub NodeGrid_ListsAnActiveNodeUnderAHiddenParent()
        Dim owner = NewUser("own"), root = NewNode(owner, "Root"), a = NewNode(owner, "A"), k = NewNode(owner, "K")
        Link(root, a) : Link(a, k)
        ' Hiding the middle node a: the grid drops a but still lists its active child k.
        Nodes.UPDATE_CHILDNODES_STATUS(a, "H")
        Dim mine = Column(New ZenleVan.ControlsXMLDocument(P, Cn).XMLGridDataString(CStr(owner)), "NODE_NUM")
        Assert.Equal({CStr(root), CStr(k)}, mine.Where(Function(n) n = CStr(root) Or n = CStr(a) Or n = CStr(k)).ToArray())
    End Sub

    <Fact>
    Public Sub NodeTree_ShowsOthersNodesOnlyOnceGrantedDown()
        Dim owner = NewUser("own"), cat = NewUser("cat"), root = NewNode(owner, "Root"), a = NewNode(owner, "A")
        Link(root, a)
        ' A lambda, so each call rebuilds the grid from the database after the grant changes.
        Dim Mine = Function() Column(New ZenleVan.ControlsXMLDocument(P, Cn).XMLGridDataString(CStr(cat)), "NODE_NUM")
        Assert.DoesNotContain(CStr(root), Mine())
        ' A level-'D' grant, even granted down, still leaves root out of cat's grid.
        Common.GRANT_INSERT_MMGRANT("U", "CAT" & Tag, "N", CStr(root), "D", "Y", CStr(owner))
        Assert.DoesNotContain(CStr(root), Mine())
        Common.GRANT_DELETE_MMGRANT("U", "CAT" & Tag, "N", CStr(root))
        ' The 'D' grant is deleted first, so cat holds a single grant on root, now at level 'V',
        ' which brings in both root and its child a.
        Common.GRANT_INSERT_MMGRANT("U", "CAT" & Tag, "N", CStr(root), "V", "Y", CStr(owner))
        Assert.Equal({CStr(root), CStr(a)}, Mine().Where(Function(n) n = CStr(root) Or n = CStr(a)).ToArray())
    End Sub

    <Fact>
    Public Sub NewNodeStructure_SavesTheNodeItsNewChildAndBothLinks()
        Dim owner = NewUser("own"), parent = NewNode(owner, "P")
        ' Called with -1 to get the query's columns; Clone copies the schema without rows, and the
        ' rows added below follow that column order.
        Dim parents = Common.SEL_PARENT_NODE_NP(-1), children = parents.Clone()
        parents.Rows.Add(parent, "P", "PRJ", Now, owner, owner)
        ' The new child row carries -5 as its number rather than an existing node's number.
        children.Rows.Add(-5, "Kid" & Tag, "TSK", Now, owner, owner)
        ' Each set is passed twice: a row-less clone followed by the filled table. Only a result
        ' of -1 fails the check.
        Assert.NotEqual(-1, Nodes.DeleteAddNewNodeStructure("New" & Tag, "PRJ", "A", "", Now, owner, owner, Nothing, Nothing,
                                                             Now, parents.Clone(), parents, children.Clone(), children))
        ' The rows come back with the new base node first and its new child second, each with a
        ' "Node No." column.
        Dim added = Nodes.GetNewlyAddedNodes()
        Assert.Equal({"Base", "Child"}, Column(added, "Relation"))
        Dim base = CInt(added.Rows(0)("Node No.")), kid = CInt(added.Rows(1)("Node No."))
        Assert.Equal({CStr(parent)}, Column(Common.SEL_PARENT_NODE_NP(base), "NODE_NUM"))
        Assert.Equal({CStr(kid)}, Column(Common.SEL_CHILD_NODE_NP(base), "NODE_NUM"))
        ' The child comes first in this check, so it finds the structure row from the new child
        ' back to its new base.
        Assert.Equal(1, Nodes.DD_GetNodeExistanceInStructure(kid, base))
    End Sub
End Class
