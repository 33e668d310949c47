' Builds, for one user, a flat parent-pointer table of nodes (NodeTable) from CommonFunctions
' queries, then walks it from the root marker "-1" to emit XML for a combo list, a nested tree, or
' a grid DataTable. FillDataTable and FillDataTableNodes load the top-level nodes and drop the
' ones the user is denied. They apply the GRANT_DOWN and GRANT_LEVEL rules and descend through
' TableRecursion or NodeTableRecursion, which add rows through AddNodes. RecursiveCombo,
' RecursiveTree and RecursiveGrd then visit NodeTable depth first and call builders that write
' into the shared XMLDoc, root, tablenode, fldnode and Att fields. Each public XML method
' therefore creates XMLDoc and root before walking and appends root only afterwards, so one
' instance should serve one call at a time.
Imports System
Imports System.Collections.Generic
Imports System.Xml
Imports System.Data
Imports System.Web.UI.WebControls
Imports MM_Nodes
Imports MM_User
Imports MM_CommonFunctions

''' <summary>
''' Holds one NodeTable across calls. Only XMLComboDataStringOnlyShowingNodes empties it, so the
''' other builders keep rows from earlier calls on the same instance, and AddNodes skips those
''' duplicates.
''' </summary>
Public NotInheritable Class ControlsXMLDocument
    Implements IDisposable
#Region "Properties"

    ''' <summary>
    ''' Provider and connection are passed on to every CommonFunctions instance the loaders create.
    ''' With the parameterless constructor both stay Nothing.
    ''' </summary>
    Dim _Provider As String
    Dim _Connection As String
    ''' <summary>
    ''' Untyped, so the ConnectionString assignments in the constructor are late bound.
    ''' </summary>
    Dim _Helper
    Private disposedValue As Boolean = False
    Private GrdTable As DataTable
    ''' <summary>
    ''' Each row is one node, and its PointTo holds the parent's NodeID, or "-1" for a top-level
    ''' node. The walkers rebuild the hierarchy from this column alone.
    ''' </summary>
    Public NodeTable As New DataTable
    Private MyTree As New TreeView
    ''' <summary>
    ''' Scratch state shared by the XML builders. root is created detached from XMLDoc and appended
    ''' only after a walk, so every GetElementsByTagName lookup during the walk searches root's
    ''' subtree.
    ''' </summary>
    Dim XMLDoc As XmlDocument
    Dim tablenode, fldnode As XmlNode
    Dim root As XmlElement
    ''' <summary>
    ''' Never read by the builders, because their parameters of the same name take precedence inside
    ''' them.
    ''' </summary>
    Dim MainNodeName As String
    Dim Att As XmlAttribute

#End Region

#Region "Methods"
    ''' <summary>
    ''' Only "Oracle" and "SqlServer" set the provider and helper. Any other string leaves _Provider
    ''' and _Helper as Nothing while still storing the connection.
    ''' </summary>
    Public Sub New(ByVal provider As String, ByVal connection As String)
        Select Case provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
        _Connection = connection
        CreateTableStructure()
    End Sub
    ''' <summary>
    ''' Builds only the empty NodeTable schema. Provider and connection stay Nothing.
    ''' </summary>
    Public Sub New()
        CreateTableStructure()
    End Sub
    ''' <summary>
    ''' NodeTable gets an auto-numbered ID and three required strings (NodeID, NodeName, PointTo).
    ''' Type, Status and ImgPath are optional.
    ''' </summary>
    Private Sub CreateTableStructure()
        NodeTable.Columns.Clear()
        Dim tmpColumn As New DataColumn("ID")
        tmpColumn.DataType = System.Type.GetType("System.Int32")
        ' ID starts at 1 and rises by 1 per added row. Removing rows does not reset the counter.
        tmpColumn.AutoIncrement = True
        tmpColumn.AutoIncrementSeed = 1
        tmpColumn.AutoIncrementStep = 1
        NodeTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("NodeID")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = False
        NodeTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("NodeName")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = False
        NodeTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("PointTo")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = False
        NodeTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("Type")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = True
        NodeTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("Status")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = True
        NodeTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("ImgPath")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = True
        NodeTable.Columns.Add(tmpColumn)
    End Sub
    ''' <summary>
    ''' Adds a node only if its NodeID is not yet present, so the first parent that reaches a node
    ''' wins. Later attempts to add it under another parent are ignored.
    ''' </summary>
    Public Sub AddNodes(ByVal NodeID As String, ByVal NodeName As String, Optional ByVal Type As String = "", Optional ByVal Status As String = "", Optional ByVal PointToNode As String = "-1", Optional ByVal ImagePath As String = "Null")
        Dim tmpRow As DataRow
        ' The ID is placed inside a quoted DataTable.Select filter, so NodeID is matched as text.
        If NodeTable.Select("NodeID = '" & NodeID & "'").Length = 0 Then
            tmpRow = NodeTable.NewRow
            tmpRow("NodeID") = NodeID
            tmpRow("NodeName") = NodeName
            ' A non-root parent must already be in NodeTable, because the lookup takes the first
            ' match. Callers therefore add a parent before recursing into its children.
            If PointToNode <> "-1" Then
                tmpRow("PointTo") = NodeTable.Select("NodeID='" & PointToNode & "'")(0).Item("NodeID")
            Else
                tmpRow("PointTo") = "-1"
            End If
            tmpRow("Type") = Type
            tmpRow("Status") = Status
            ' The default ImagePath is the literal text "Null", not DBNull.
            tmpRow("ImgPath") = ImagePath

            NodeTable.Rows.Add(tmpRow)
        End If
    End Sub
    ''' <summary>
    ''' Removes only the matching row. Rows whose PointTo names it stay in the table.
    ''' </summary>
    Public Sub RemoveNodes(ByVal NodeID As Integer)
        Dim PointNodes() As DataRow
        PointNodes = NodeTable.Select("NodeID='" & NodeID & "'")
        ' The NodeID must exist, because the first element of the Select result is taken.
        NodeTable.Rows.Remove(PointNodes(0))
    End Sub
    ''' <summary>
    ''' Loads the tree used by XMLTreeDataString. Each allowed top-level node is added with PointTo
    ''' "-1", and then its children are loaded through TableRecursion.
    ''' </summary>
    Private Sub FillDataTable(ByVal UserID As Integer)
        Dim dataSource As New XmlDataSource, mainRow, nodeRow As DataRow, AllNode As DataTable, TempTable As DataRowCollection, CommFunctions As New CommonFunctions(_Provider, _Connection), objUser As New User(_Provider, _Connection)
        ' RemoveUnAuthNodes changes AllNode in place, so the loop below never sees a denied base
        ' node.
        AllNode = CommFunctions.SELECT_MMNODES_BASENODELIST(UserID)
        RemoveUnAuthNodes(AllNode, UserID)
        If AllNode.Rows.Count > 0 Then
            For Each nodeRow In AllNode.Rows
                ' Skips base nodes that an earlier base node's recursion already loaded.
                If NodeTable.Select("NodeID='" & nodeRow("Node_NUM") & "'").Length = 0 Then
                    TempTable = CommFunctions.SELECT_MMNODES_INFO_WITH_GRANTS(nodeRow("Node_NUM"), UserID).Rows
                    ' A node with no grant row is skipped here, unlike FillDataTableNodes, which
                    ' reads Rows(0) without a check.
                    If TempTable.Count > 0 Then
                        mainRow = TempTable(0)
                        ' No grant row values means the node and all its children are loaded
                        ' without filtering by user.
                        If IsDBNull(mainRow("GRANT_DOWN")) Then
                            AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                        Else
                            ' With GRANT_DOWN "N", a node is loaded unless its level is "D".
                            ' Children are filtered by UserID only when the grant is a user grant
                            ' ("U") whose code matches this user's code.
                            If mainRow("GRANT_DOWN") = "N" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                                AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                                If Not IsDBNull(mainRow("GRANT_CODE").ToString.Trim) And Not IsDBNull(mainRow("GRANT_SET").ToString.Trim) Then
                                    If mainRow("GRANT_SET").ToString.Trim = "U" Then
                                        ' Example: GRANT_SET "U" with a GRANT_CODE equal to the
                                        ' user's code takes the UserID-filtered children query.
                                        ' Any other code takes the unfiltered query.
                                        If mainRow("GRANT_CODE").ToString.Trim = objUser.GetUserCodeForUserId(UserID) Then
                                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), UserID, False), nodeRow("Node_NUM"), UserID)
                                        Else
                                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                                        End If
                                    Else
                                        TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                                    End If
                                End If
                            ElseIf mainRow("GRANT_DOWN") = "Y" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                                AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                                TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                            End If
                        End If
                    End If
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the nodes for the combo and grid builders. Without TypeCode it follows the same grant
    ''' rules as FillDataTable, but a node with no grant values must also be ACTIVE. With TypeCode
    ''' it loads type-specific children through NodeTableRecursion.
    ''' </summary>
    Private Sub FillDataTableNodes(ByVal UserID As String, Optional ByVal TypeCode As String = Nothing)
        Dim dataSource As New XmlDataSource, mainRow, nodeRow As DataRow, AllNode As DataTable, CommFunctions As New CommonFunctions(_Provider, _Connection), objUser As New User(_Provider, _Connection)
        If TypeCode Is Nothing Then
            AllNode = CommFunctions.SELECT_MMNODES_BASE(UserID)
            RemoveUnAuthNodes(AllNode, UserID)
            If AllNode.Rows.Count > 0 Then
                For Each nodeRow In AllNode.Rows
                    If NodeTable.Select("NodeID='" & nodeRow("Node_NUM") & "'").Length = 0 Then
                        ' Assumes the grant query returns at least one row for every base node.
                        mainRow = CommFunctions.SELECT_MMNODES_INFO_WITH_GRANTS(nodeRow("Node_NUM"), UserID).Rows(0)
                        If IsDBNull(mainRow("GRANT_DOWN")) Then
                            ' The status test ignores case, so "Active" and "ACTIVE" both pass.
                            ' Any other status drops the node and its whole subtree.
                            If mainRow("NODE_STATUS").ToString.ToUpper = "ACTIVE" Then
                                AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                                TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                            End If
                        Else
                            If mainRow("GRANT_DOWN") = "N" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                                AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                                If Not IsDBNull(mainRow("GRANT_CODE").ToString.Trim) And Not IsDBNull(mainRow("GRANT_SET").ToString.Trim) Then
                                    If mainRow("GRANT_SET").ToString.Trim = "U" Then
                                        If mainRow("GRANT_CODE").ToString.Trim = objUser.GetUserCodeForUserId(CType(UserID, Integer)) Then
                                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), UserID, False), nodeRow("Node_NUM"), UserID)
                                        Else
                                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                                        End If
                                    Else
                                        TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                                    End If
                                End If
                            ElseIf mainRow("GRANT_DOWN") = "Y" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                                AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                                TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CStr(nodeRow("Node_NUM")), Nothing, False), nodeRow("Node_NUM"))
                            End If
                        End If
                    End If
                Next
            End If
        Else
            ' With a TypeCode, the base list and the child queries are restricted to that type.
            AllNode = CommFunctions.SELECT_MMNODES_TYPE_BASE(UserID, TypeCode)
            RemoveUnAuthNodes(AllNode, UserID)
            If AllNode.Rows.Count > 0 Then
                For Each nodeRow In AllNode.Rows
                    If NodeTable.Select("NodeID='" & nodeRow("Node_NUM") & "'").Length = 0 Then
                        mainRow = CommFunctions.SELECT_MMNODES_INFO_WITH_GRANTS(nodeRow("Node_NUM"), UserID).Rows(0)
                        If IsDBNull(mainRow("GRANT_DOWN")) Then
                            AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                            ' NodeTableRecursion applies no grant or status tests to the
                            ' descendants.
                            NodeTableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(CStr(nodeRow("Node_NUM")), TypeCode), nodeRow("Node_NUM"), TypeCode)
                        ElseIf mainRow("GRANT_DOWN").ToString = "Y" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                            AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                            NodeTableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(CStr(nodeRow("Node_NUM")), TypeCode), nodeRow("Node_NUM"), TypeCode)
                        ElseIf mainRow("GRANT_DOWN").ToString = "N" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                            ' A GRANT_DOWN "N" node is listed here without its children.
                            AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"))
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds every child in Nodes under Parent before testing its grants, so the grants decide only
    ''' whether to descend further, not whether the child appears. UserID is passed through only for
    ''' the first level below a user-granted node. The recursive calls pass Nothing.
    ''' </summary>
    Private Sub TableRecursion(ByVal Nodes As DataTable, ByVal Parent As String, Optional ByVal UserID As String = Nothing)
        Dim CommFunctions As New CommonFunctions(_Provider, _Connection), row, mainRow As DataRow, rsNodeStructure As DataTable
        For Each row In Nodes.Rows
            ' The grant query runs twice, once for the count and once for the row. A child with no
            ' grant row is neither added nor descended.
            If CommFunctions.SELECT_MMNODES_INFO_WITH_GRANTS(row("NODE_TO"), UserID).Rows.Count > 0 Then
                mainRow = CommFunctions.SELECT_MMNODES_INFO_WITH_GRANTS(row("NODE_TO"), UserID).Rows(0)
                AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"), Parent)

                ' Before each descent, the code checks whether the first grandchild is already in
                ' NodeTable. This stops re-walking a subtree that is already loaded.
                If IsDBNull(mainRow("GRANT_DOWN")) Then
                    rsNodeStructure = CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), UserID, False)
                    If rsNodeStructure.Rows.Count > 0 Then
                        ' The child query is repeated here instead of reusing rsNodeStructure, so
                        ' it runs three times per descent.
                        If NodeTable.Select("NodeID='" & CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), UserID, False).Rows.Item(0).Item("NODE_TO") & "'").Length = 0 Then
                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), Nothing, False), row("NODE_TO"))
                        End If
                    End If
                ElseIf mainRow("GRANT_DOWN") = "N" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                    rsNodeStructure = CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), UserID, False)
                    If rsNodeStructure.Rows.Count > 0 Then
                        If NodeTable.Select("NodeID='" & CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), UserID, False).Rows.Item(0).Item("NODE_TO") & "'").Length = 0 Then
                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), Nothing, False), row("NODE_TO"))
                        End If
                    Else
                        ' When a GRANT_DOWN "N" node has no children, the NODE_FROM side of the
                        ' link is checked instead. That node's children are loaded under it only
                        ' if its first child is not yet in NodeTable.
                        If NodeTable.Select("NodeID='" & CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_FROM"), UserID, False).Rows.Item(0).Item("NODE_FROM") & "'").Length = 0 Then
                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_FROM"), Nothing, False), row("NODE_FROM"))
                        End If
                    End If
                ElseIf mainRow("GRANT_DOWN") = "Y" And Not mainRow("GRANT_LEVEL").ToString = "D" Then
                    ' With GRANT_DOWN "Y", the children are always fetched without user filtering.
                    rsNodeStructure = CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), Nothing, False)
                    If rsNodeStructure.Rows.Count > 0 Then
                        If NodeTable.Select("NodeID='" & CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), Nothing, False).Rows.Item(0).Item("NODE_TO") & "'").Length = 0 Then
                            TableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(row("NODE_TO"), Nothing, False), row("NODE_TO"))
                        End If
                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>removes nodes that are black listed from list of nodes.</summary>
    ''' <param name="MainNodes">list of nodes to be reviewed.</param>
    ''' <param name="UserID">user for which black list of parent nodes be tested.</param>
    Private Sub RemoveUnAuthNodes(ByRef MainNodes As DataTable, ByVal UserID As Integer)

        ' Rows whose NODE_NUM the user is denied are removed from the caller's table, which is
        ' passed ByRef.
        Dim IsDenied As Boolean = False
        Dim clsComFunction As New CommonFunctions(_Provider, _Connection)
        Dim copyMainNodes As New DataTable
        If MainNodes.Rows.Count > 0 Then
            ' The copy keeps the original row order to read from while rows are removed from
            ' MainNodes.
            copyMainNodes = MainNodes.Copy
            ' The loop runs backwards so each RemoveAt shifts only rows already checked. Example:
            ' with 3 rows and row 1 denied, i=2 stays, i=1 is removed, and row 0 keeps its index.
            For i As Integer = MainNodes.Rows.Count - 1 To 0 Step -1
                IsDenied = clsComFunction.SEL_IsUserDenined(UserID, copyMainNodes.Rows(i)("NODE_NUM"))
                If IsDenied Then
                    MainNodes.Rows.RemoveAt(i)
                End If
            Next

        End If


    End Sub

    ''' <summary>
    ''' Loads the whole typed subtree under Parent with no grant checks. Each child's info comes
    ''' from SELECT_MMNODES_INFO_FOR_NODE, which must return a row.
    ''' </summary>
    Private Sub NodeTableRecursion(ByVal Nodes As DataTable, ByVal Parent As String, ByVal TypeCode As String)
        Dim CommFunctions As New CommonFunctions(_Provider, _Connection), row, mainRow As DataRow, rsNodeStructure As DataTable
        For Each row In Nodes.Rows
            mainRow = CommFunctions.SELECT_MMNODES_INFO_FOR_NODE(row("NODE_TO")).Rows(0)
            AddNodes(mainRow("Node_Num"), mainRow("Node_Desc"), mainRow("Type_Desc"), mainRow("Node_Status"), Parent)
            ' The typed child query runs once for the count and again for the recursion.
            rsNodeStructure = CommFunctions.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(row("NODE_TO"), TypeCode)
            If rsNodeStructure.Rows.Count > 0 Then
                NodeTableRecursion(CommFunctions.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(row("Node_To"), TypeCode), row("Node_To"), TypeCode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds flat combo entries, all direct children of root. A child's Name is a prefix made from
    ''' its parent's Name plus "-&gt;" and the child's name. NON_FMT_NAME keeps the plain name so
    ''' StringFormater can strip it at the next level.
    ''' </summary>
    Private Sub CreateXmlNodes(ByVal MainNodeName As String, ByVal MainNodeID As String, Optional ByVal ChildNodeName As String = Nothing, Optional ByVal ChildNodeID As String = Nothing)
        ' In VB, comparing a string with Nothing treats Nothing as "". An empty ChildNodeID
        ' therefore also takes the top-level branch.
        Select Case ChildNodeID
            Case Is = Nothing
                If root.GetElementsByTagName("Node" & MainNodeID).Count = 0 Then
                    tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & MainNodeID, "")
                    Att = XMLDoc.CreateAttribute("ID")
                    Att.Value = MainNodeID
                    tablenode.Attributes.Append(Att)
                    Att = XMLDoc.CreateAttribute("NON_FMT_NAME")
                    Att.Value = MainNodeName
                    tablenode.Attributes.Append(Att)
                    Att = XMLDoc.CreateAttribute("Name")
                    Att.Value = MainNodeName
                    tablenode.Attributes.Append(Att)
                    root.AppendChild(tablenode)
                End If
            Case Is <> Nothing
                If root.GetElementsByTagName("Node" & ChildNodeID).Count = 0 Then
                    fldnode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & ChildNodeID, "")
                    Att = XMLDoc.CreateAttribute("ID")
                    Att.Value = ChildNodeID
                    fldnode.Attributes.Append(Att)
                    ' If the parent element is missing, the child gets only an ID, with no Name or
                    ' NON_FMT_NAME. RecursiveCombo creates parents first, so the element is
                    ' present there.
                    If root.GetElementsByTagName("Node" & MainNodeID).Count <> 0 Then
                        tablenode = root.GetElementsByTagName("Node" & MainNodeID)(0)
                        Att = XMLDoc.CreateAttribute("NON_FMT_NAME")
                        Att.Value = ChildNodeName
                        fldnode.Attributes.Append(Att)
                        Att = XMLDoc.CreateAttribute("Name")
                        ' Example: top-level "Root" gives its child "Sub" the Name "->Sub".
                        ' Stripping ">" and "Sub" from "->Sub" leaves "-", so grandchild "Leaf"
                        ' becomes "-->Leaf". Each level adds one dash.
                        Att.Value = StringFormater(tablenode.Attributes("Name").Value, tablenode.Attributes("NON_FMT_NAME").Value) & "->" & ChildNodeName
                        fldnode.Attributes.Append(Att)
                    End If
                    root.AppendChild(fldnode)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Adds a fixed "All" entry with ID -1 ahead of the tree entries.
    ''' </summary>
    Private Sub AddAllToNodes()
        tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-1", "")
        Att = XMLDoc.CreateAttribute("ID")
        Att.Value = "-1"
        tablenode.Attributes.Append(Att)
        Att = XMLDoc.CreateAttribute("Name")
        Att.Value = "All"
        tablenode.Attributes.Append(Att)
        root.AppendChild(tablenode)
    End Sub
    ''' <summary>
    ''' Adds four fixed document-view entries with IDs -1 to -4. They are added before
    ''' RecursiveCombo runs, so they come first in the combo.
    ''' </summary>
    Private Sub AddDocumentNodes()
        tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-1", "")
        Att = XMLDoc.CreateAttribute("ID")
        Att.Value = "-1"
        tablenode.Attributes.Append(Att)
        Att = XMLDoc.CreateAttribute("Name")
        Att.Value = "Documents checked out to me"
        tablenode.Attributes.Append(Att)
        root.AppendChild(tablenode)

        tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-2", "")
        Att = XMLDoc.CreateAttribute("ID")
        Att.Value = "-2"
        tablenode.Attributes.Append(Att)
        Att = XMLDoc.CreateAttribute("Name")
        Att.Value = "Documents owned or created by me"
        tablenode.Attributes.Append(Att)
        root.AppendChild(tablenode)

        tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-3", "")
        Att = XMLDoc.CreateAttribute("ID")
        Att.Value = "-3"
        tablenode.Attributes.Append(Att)
        Att = XMLDoc.CreateAttribute("Name")
        Att.Value = "Documents last submitted by me"
        tablenode.Attributes.Append(Att)
        root.AppendChild(tablenode)

        tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-4", "")
        Att = XMLDoc.CreateAttribute("ID")
        Att.Value = "-4"
        tablenode.Attributes.Append(Att)
        Att = XMLDoc.CreateAttribute("Name")
        Att.Value = "Documents I need to review/Approve"
        tablenode.Attributes.Append(Att)
        root.AppendChild(tablenode)
    End Sub
    ''' <summary>
    ''' Depth-first pre-order walk from the rows whose PointTo equals the argument. Each parent's
    ''' element exists before its children look it up.
    ''' </summary>
    Public Sub RecursiveCombo(ByVal PointTo As Object)
        ' Starting from -1, the filter becomes "PointTo='-1'", which selects the top-level rows.
        Dim src As DataRow() = NodeTable.Select("PointTo='" & PointTo & "'")
        For i As Integer = 0 To src.Length - 1
            Dim ToCollection As DataRow() = NodeTable.Select("NodeID='" & src(i).Item("PointTo") & "'")
            If ToCollection.Length > 0 Then
                ' A row whose parent is in NodeTable becomes a prefixed child entry. Top-level
                ' rows, whose PointTo "-1" matches no NodeID, become plain entries.
                CreateXmlNodes(ToCollection(0).Item("NodeName"), ToCollection(0).Item("NodeID"), src(i).Item("NodeName"), src(i).Item("NodeID"))
            Else
                CreateXmlNodes(src(i).Item("NodeName"), src(i).Item("NodeID"))
            End If
            ' Recursion stops at rows that no other row points to.
            RecursiveCombo(src(i).Item("NodeID"))
        Next
    End Sub
    ''' <summary>
    ''' Returns the combo XML as a "Head" element of flat entries, with the XML declaration in
    ''' front, through InnerXml. NodeTable is not cleared first.
    ''' </summary>
    Public Function XMLComboDataString(ByVal UserID As String, Optional ByVal AddDocumentNode As Boolean = True, Optional ByVal AddAllOption As Boolean = False) As String
        root = Nothing
        XMLDoc = New XmlDocument
        ' NodeTable is filled before root exists, since the loaders touch only the table.
        FillDataTableNodes(UserID)
        XMLDoc.AppendChild(XMLDoc.CreateXmlDeclaration("1.0", "UTF-8", "no"))
        ' root must be set before AddDocumentNodes or AddAllToNodes, because both append to it.
        root = XMLDoc.CreateNode(XmlNodeType.Element, "Head", "")
        If AddDocumentNode Then
            AddDocumentNodes()
        End If
        If AddAllOption Then
            AddAllToNodes()
        End If
        ' Passing the integer -1 builds the same filter as the string "-1".
        RecursiveCombo(-1)
        XMLDoc.AppendChild(root)
        ' root was appended just above, so InnerXml includes every entry built during the walk.
        Return XMLDoc.InnerXml
    End Function
    ''' <summary>
    ''' Same as XMLComboDataString, except that NodeTable is emptied first and the fixed document
    ''' entries are not added.
    ''' </summary>
    Public Function XMLComboDataStringOnlyShowingNodes(ByVal UserID As String, Optional ByVal AddDocumentNode As Boolean = True, Optional ByVal AddAllOption As Boolean = False) As String
        root = Nothing
        XMLDoc = New XmlDocument
        ' Removes rows from the end so the remaining indices stay valid.
        For i As Integer = NodeTable.Rows.Count - 1 To 0 Step -1
            NodeTable.Rows.RemoveAt(i)
        Next
        FillDataTableNodes(UserID)
        XMLDoc.AppendChild(XMLDoc.CreateXmlDeclaration("1.0", "UTF-8", "no"))
        root = XMLDoc.CreateNode(XmlNodeType.Element, "Head", "")
        If AddAllOption Then
            AddAllToNodes()
        End If
        RecursiveCombo(-1)
        XMLDoc.AppendChild(root)
        Return XMLDoc.InnerXml
    End Function
    ''' <summary>
    ''' Builds the nested tree. Top-level nodes go under root, and each child is appended inside its
    ''' parent's element. Children are not checked for duplicates.
    ''' </summary>
    Private Sub CreateTreeXmlNodes(ByVal MainNodeName As String, ByVal MainNodeID As String, Optional ByVal ChildNodeName As String = Nothing, Optional ByVal ChildNodeID As String = Nothing)
        Select Case ChildNodeID
            Case Is = Nothing
                If root.GetElementsByTagName("Node" & MainNodeID).Count = 0 Then
                    tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & MainNodeID, "")
                    Att = XMLDoc.CreateAttribute("ID")
                    Att.Value = MainNodeID
                    tablenode.Attributes.Append(Att)
                    Att = XMLDoc.CreateAttribute("Name")
                    Att.Value = MainNodeName
                    tablenode.Attributes.Append(Att)
                    root.AppendChild(tablenode)
                End If
            Case Is <> Nothing
                ' A parent created here is never attached to root. A child added to it is lost
                ' from the output, so callers must create parents first.
                If root.GetElementsByTagName("Node" & MainNodeID).Count = 0 Then
                    tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & MainNodeID, "")
                    Att = XMLDoc.CreateAttribute("ID")
                    Att.Value = MainNodeID
                    tablenode.Attributes.Append(Att)
                    Att = XMLDoc.CreateAttribute("Name")
                    Att.Value = MainNodeName
                    tablenode.Attributes.Append(Att)
                Else
                    ' GetElementsByTagName searches all descendants, so a nested parent is found
                    ' at any depth.
                    tablenode = root.GetElementsByTagName("Node" & MainNodeID)(0)
                End If
                fldnode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & ChildNodeID, "")
                Att = XMLDoc.CreateAttribute("ID")
                Att.Value = ChildNodeID
                fldnode.Attributes.Append(Att)
                Att = XMLDoc.CreateAttribute("Name")
                Att.Value = ChildNodeName
                fldnode.Attributes.Append(Att)
                tablenode.AppendChild(fldnode)
        End Select
    End Sub
    ''' <summary>
    ''' Depth-first walk like RecursiveCombo, but it emits nested elements through
    ''' CreateTreeXmlNodes.
    ''' </summary>
    Private Sub RecursiveTree(ByVal PointTo As Object)
        Dim src As DataRow() = NodeTable.Select("PointTo='" & PointTo & "'")
        For i As Integer = 0 To src.Length - 1
            ' The string PointTo is compared with the integer -1 through late binding. A non-root
            ' row requires its parent row in NodeTable, since the first match is taken.
            If src(i).Item("PointTo") <> -1 Then
                Dim ToCollection As DataRow() = NodeTable.Select("NodeID='" & src(i).Item("PointTo") & "'")
                CreateTreeXmlNodes(ToCollection(0).Item("NodeName"), ToCollection(0).Item("NodeID"), src(i).Item("NodeName"), src(i).Item("NodeID"))
            Else
                CreateTreeXmlNodes(src(i).Item("NodeName"), src(i).Item("NodeID"))
            End If
            RecursiveTree(src(i).Item("NodeID"))
        Next
    End Sub
    ''' <summary>
    ''' UserID must convert to an Integer for FillDataTable. Returns the declaration plus the nested
    ''' "Head" tree.
    ''' </summary>
    Public Function XMLTreeDataString(ByVal UserID As String) As String
        Dim dataSource As New XmlDataSource
        root = Nothing
        XMLDoc = New XmlDocument
        FillDataTable(CInt(UserID))
        XMLDoc.AppendChild(XMLDoc.CreateXmlDeclaration("1.0", "UTF-8", "no"))
        root = XMLDoc.CreateNode(XmlNodeType.Element, "Head", "")
        RecursiveTree(-1)
        XMLDoc.AppendChild(root)
        Return XMLDoc.OuterXml
    End Function
    ''' <summary>
    ''' Recreated on each XMLGridDataString call, so each call returns a new table.
    ''' </summary>
    Private Sub CreateGrdTableStructure()
        GrdTable = New DataTable
        GrdTable.Columns.Clear()
        Dim tmpColumn As New DataColumn("NODE_NUM")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = False
        GrdTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("NODE_DESC")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = False
        GrdTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("TYPE_DESC")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = True
        GrdTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn("NODE_STATUS")
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.AllowDBNull = True
        GrdTable.Columns.Add(tmpColumn)
    End Sub
    ''' <summary>
    ''' Writes each ACTIVE node, with status compared ignoring case, into both the flat XML and
    ''' GrdTable. The XML element exists only so descendants can build the "-&gt;" prefixed
    ''' NODE_DESC from it. Inactive nodes produce neither, but their children are still visited by
    ''' RecursiveGrd.
    ''' </summary>
    Public Sub GrdCreateXmlNodes(ByVal MainNodeName As String, ByVal MainNodeID As String, ByVal Type As String, ByVal Status As String, Optional ByVal ChildNodeName As String = Nothing, Optional ByVal ChildNodeID As String = Nothing)
        Dim tmpRow As DataRow
        Select Case ChildNodeID
            Case Is = Nothing
                ' XMLDoc, root and GrdTable must already be set, since this method is public but
                ' uses all three.
                If Status.ToUpper = "ACTIVE" Then
                    If root.GetElementsByTagName("Node" & MainNodeID).Count = 0 Then
                        tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & MainNodeID, "")
                        Att = XMLDoc.CreateAttribute("NODE_NUM")
                        Att.Value = MainNodeID
                        tablenode.Attributes.Append(Att)
                        Att = XMLDoc.CreateAttribute("NODE_DESC")
                        Att.Value = MainNodeName
                        tablenode.Attributes.Append(Att)
                        Att = XMLDoc.CreateAttribute("NON_FMT_DESCRITION")
                        Att.Value = MainNodeName
                        tablenode.Attributes.Append(Att)
                        root.AppendChild(tablenode)
                        tmpRow = GrdTable.NewRow
                        tmpRow("NODE_NUM") = MainNodeID
                        tmpRow("NODE_DESC") = MainNodeName
                        tmpRow("TYPE_DESC") = Type
                        tmpRow("NODE_STATUS") = Status
                        GrdTable.Rows.Add(tmpRow)
                    End If
                End If
            Case Is <> Nothing

                If Status.ToUpper = "ACTIVE" Then
                    ' Each NodeID is written once, because an existing element makes the call do
                    ' nothing.
                    If root.GetElementsByTagName("Node" & ChildNodeID).Count = 0 Then
                        tmpRow = GrdTable.NewRow
                        fldnode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & ChildNodeID, "")
                        Att = XMLDoc.CreateAttribute("NODE_NUM")
                        Att.Value = ChildNodeID
                        fldnode.Attributes.Append(Att)
                        tmpRow("NODE_NUM") = ChildNodeID
                        ' The column NODE_DESC does not allow DBNull. When the parent element
                        ' is missing because the parent was inactive, the child keeps its
                        ' plain name.
                        If root.GetElementsByTagName("Node" & MainNodeID).Count <> 0 Then
                            tablenode = root.GetElementsByTagName("Node" & MainNodeID)(0)
                            Att = XMLDoc.CreateAttribute("NON_FMT_DESCRITION")
                            Att.Value = ChildNodeName
                            fldnode.Attributes.Append(Att)
                            Att = XMLDoc.CreateAttribute("NODE_DESC")
                            Att.Value = StringFormater(tablenode.Attributes("NODE_DESC").Value, tablenode.Attributes("NON_FMT_DESCRITION").Value) & "->" & ChildNodeName
                            tmpRow("NODE_DESC") = Att.Value
                            fldnode.Attributes.Append(Att)
                        Else
                            Att = XMLDoc.CreateAttribute("NON_FMT_DESCRITION")
                            Att.Value = ChildNodeName
                            fldnode.Attributes.Append(Att)
                            Att = XMLDoc.CreateAttribute("NODE_DESC")
                            Att.Value = ChildNodeName
                            tmpRow("NODE_DESC") = Att.Value
                            fldnode.Attributes.Append(Att)
                        End If
                        tmpRow("TYPE_DESC") = Type
                        tmpRow("NODE_STATUS") = Status
                        GrdTable.Rows.Add(tmpRow)
                        root.AppendChild(fldnode)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Removes every "&gt;" from SourceString, then every occurrence of ReplaceString. With a
    ''' prefixed parent name and the parent's plain name, only the dash prefix remains, as traced in
    ''' CreateXmlNodes.
    ''' </summary>
    Function StringFormater(ByVal SourceString As String, ByVal ReplaceString As String) As String
        Dim tmpString As String = Replace(SourceString, ">", "")
        tmpString = Replace(tmpString, ReplaceString, "")
        Return tmpString
    End Function
    ''' <summary>
    ''' Same walk as RecursiveCombo, feeding GrdCreateXmlNodes with each row's Type and Status.
    ''' </summary>
    Private Sub RecursiveGrd(ByVal PointTo As Object)
        Dim src As DataRow() = NodeTable.Select("PointTo='" & PointTo & "'")
        For i As Integer = 0 To src.Length - 1
            Dim ToCollection As DataRow() = NodeTable.Select("NodeID='" & src(i).Item("PointTo") & "'")
            If ToCollection.Length > 0 Then
                GrdCreateXmlNodes(ToCollection(0).Item("NodeName"), ToCollection(0).Item("NodeID"), src(i).Item("Type"), src(i).Item("Status"), src(i).Item("NodeName"), src(i).Item("NodeID"))
            Else
                GrdCreateXmlNodes(src(i).Item("NodeName"), src(i).Item("NodeID"), src(i).Item("Type"), src(i).Item("Status"))
            End If
            RecursiveGrd(src(i).Item("NodeID"))
        Next
    End Sub
    ''' <summary>
    ''' Returns GrdTable, not a string. The XML is built only to produce the prefixed NODE_DESC
    ''' values, in the depth-first order of RecursiveGrd.
    ''' </summary>
    Public Function XMLGridDataString(ByVal UserID As String, Optional ByVal TypeCode As String = Nothing) As DataTable
        Dim dataSource As New XmlDataSource
        CreateGrdTableStructure()
        XMLDoc = New XmlDocument
        ' TypeCode Nothing selects the grant-filtered loading path. A value selects the
        ' type-filtered path.
        FillDataTableNodes(UserID, TypeCode)
        XMLDoc.AppendChild(XMLDoc.CreateXmlDeclaration("1.0", "UTF-8", "no"))
        root = XMLDoc.CreateNode(XmlNodeType.Element, "Head", "")
        RecursiveGrd(-1)
        XMLDoc.AppendChild(root)
        ' The XML is given to a local XmlDataSource that is not returned.
        dataSource.Data = XMLDoc.InnerXml
        Return GrdTable
    End Function

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Clears the references to NodeTable and the XML state. Any public method called afterwards
    ''' fails on the Nothing NodeTable, so the instance cannot be reused.
    ''' </summary>
    Sub Dispose() Implements System.IDisposable.Dispose
        NodeTable = Nothing
        MyTree = Nothing
        XMLDoc = Nothing
        tablenode = Nothing
        fldnode = Nothing
        root = Nothing
        MainNodeName = Nothing
        Att = Nothing
        ' The class does not override Finalize, so this call reaches the base Object.Finalize.
        Finalize()
    End Sub
#End Region


End Class
