' Loads a user's node hierarchy from the database into an in-memory DataTable and renders it
' either as an XML string for a combo box or as a flat DataTable for a grid. FillDataTableNodes
' queries the top-level nodes and drops the ones the user is denied. It then walks their children,
' so every row in NodeTable points at its parent by NodeID, with "-1" for top-level rows.
' RecursiveCombo and RecursiveGrd then walk NodeTable depth-first from a starting PointTo value
' and append one flat element per node under a shared root element. The depth of each node shows
' only in its "->" name prefix. XMLDoc, root, tablenode, fldnode and Att are shared scratch
' fields, so XMLComboDataString or XMLGridDataString must create XMLDoc and root before any
' element builder runs.
Imports MM_Oracle_DBConnection
Imports ValtaNix
Imports MM_User
Imports MM_CommonFunctions
Imports System.Web.UI.WebControls
Imports System.Xml

Public NotInheritable Class ControlsXMLDocumentNodal
	Implements IDisposable
	''' <summary>
	''' One row per node, keyed by the NodeID text; PointTo holds the parent's NodeID, or "-1" for a
	''' top-level node. Both rendering paths read the hierarchy only from this table.
	''' </summary>
	Public NodeTable As New DataTable
	Private MyTree As New TreeView
	''' <summary>
	''' XMLDoc, root, tablenode, fldnode and Att are overwritten on every element built, so they
	''' hold only the most recent node between calls.
	''' </summary>
	Private XMLDoc As XmlDocument
	Private tablenode As XmlNode
	Private fldnode As xmlNode
	Private root As XmlElement
	Private MainNodeName As String
	Private Att As XmlAttribute
	Private oCommonFunction As CommonFunctions
	Private UserId As Integer 'to be passed by the user

	''' <summary>
	''' Only the exact, case-sensitive strings "Oracle" and "SqlServer" select a helper. Any other
	''' value leaves _Provider and _Helper as Nothing but still stores the connection, and that pair
	''' is what every CommonFunctions created later receives.
	''' </summary>
	Public Sub New(ByVal provider As String, ByVal connection As String)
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
		_Connection = connection
		CreateTableStructure()
	End Sub

	''' <summary>
	''' With this constructor _Provider and _Connection stay Nothing, so the fill methods build
	''' their CommonFunctions and User objects from Nothing values.
	''' </summary>
	Public Sub New()
		CreateTableStructure()
	End Sub

#Region "Node Table Management"
#Region "Table Structure"
	''' <summary>
	''' Typed as Object so it can hold either helper class; ConnectionString is therefore set
	''' through late binding.
	''' </summary>
	Private _Helper As Object

	Private _Provider As String
	'Note: Only SQL Server & Oracle Provider are supported

	Private Sub CreateTableStructure()
		Dim dc As DataColumn
		Dim dcNum As New DataColumn("ID")
		Dim dcNodeID As DataColumn
		Dim dcNodeName As DataColumn
		Dim dcPointTo As DataColumn
		Dim dcType As DataColumn
		Dim dcStatus As DataColumn
		Dim dcImg As DataColumn
		' Clearing first lets the structure be rebuilt on a table that already has columns without
		' a duplicate-name error.
		Me.NodeTable.Columns.Clear()
		dcNum.DataType = Type.GetType("System.Int32")
		' Row counter starting at 1. Nothing in this class looks rows up by it, and removing rows
		' does not reset the counter.
		dcNum.AutoIncrement = True
		dcNum.AutoIncrementSeed = 1
		dcNum.AutoIncrementStep = 1
		Me.NodeTable.Columns.Add(dcNum)
		'Node ID - Used to Identify Nodes
		dcNodeID = New DataColumn("NodeID")
		dcNodeID.DataType = Type.GetType("System.String")
		' NodeID, NodeName and PointTo reject DBNull, so every row carries a parent link;
		' top-level rows use the text "-1" instead of null.
		dcNodeID.AllowDBNull = False
		Me.NodeTable.Columns.Add(dcNodeID)
		'Node Name - Name of the Node -- Displayed on Web Pages / Grid
		dcNodeName = New DataColumn("NodeName")
		dcNodeName.DataType = Type.GetType("System.String")
		dcNodeName.AllowDBNull = False
		Me.NodeTable.Columns.Add(dcNodeName)
		'Pointed to Node ID -- Used to trace the appropriate Parent - Child
		dcPointTo = New DataColumn("PointTo")
		dcPointTo.DataType = Type.GetType("System.String")
		dcPointTo.AllowDBNull = False
		Me.NodeTable.Columns.Add(dcPointTo)
		'Node Type Description -- Used to Display Type Description
		dcType = New DataColumn("Type")
		dcType.DataType = Type.GetType("System.String")
		dcType.AllowDBNull = True
		Me.NodeTable.Columns.Add(dcType)
		'Node Status (Enabled/Disabled) -- Determines the status of the Node 
		dcStatus = New DataColumn("Status")
		dcStatus.DataType = Type.GetType("System.String")
		dcStatus.AllowDBNull = True
		Me.NodeTable.Columns.Add(dcStatus)
		'Node Image Path for the respective Node relating to its logical data handling
		dcImg = New DataColumn("ImgPath")
		dcImg.DataType = Type.GetType("System.String")
		dcImg.AllowDBNull = True
		Me.NodeTable.Columns.Add(dcImg)
	End Sub
#End Region


#Region "Manage Node Table"
	'Addition of nodes at runtime checking for duplicates
	Public Sub AddNodes(ByVal NodeID As String, ByVal NodeName As String, Optional ByVal Type As String = "", Optional ByVal Status As String = "", Optional ByVal PointToNode As String = "-1", Optional ByVal ImagePath As String = "Null")
		' The first add for a NodeID wins, and a later call with the same NodeID is ignored
		' silently, even if it names a different parent. When PointToNode is not "-1", the parent
		' must already be in NodeTable. Otherwise Select returns an empty array and indexing (0)
		' throws, which is why the fill methods add a parent before recursing into its children.
		' ImagePath defaults to the literal text "Null", not DBNull.
		Dim drNum As DataRow
		If Me.NodeTable.Select("NodeID = '" & NodeID & "'").Length = 0 Then
			drNum = Me.NodeTable.NewRow
			drNum("NodeID") = NodeID
			drNum("NodeName") = NodeName
			'Retriving the appropriate Parent Pointer (pointed to Nodeid -- nodeid who is treated as a parent to the current node)
			If PointToNode <> "-1" Then
				drNum("PointTo") = NodeTable.Select("NodeID='" & PointToNode & "'")(0).Item("NodeID")
			Else
				drNum("PointTo") = "-1"					'Adding Publicly to Nodes  '-1' -- Made public to all -- Parent
			End If
			drNum("Type") = Type
			drNum("Status") = Status
			drNum("ImgPath") = ImagePath
			Me.NodeTable.Rows.Add(drNum)
		End If
	End Sub

	'Removes node with the respective node id from the node table
	Public Sub RemoveNodes(ByVal NodeID As Integer)
		' The integer is matched against the string NodeID, and an ID that is not present throws
		' on Del(0). Rows whose PointTo names the removed node are left in place.
		Dim Del() As DataRow
		Del = Me.NodeTable.Select("NodeID='" & NodeID & "'")
		Me.NodeTable.Rows.Remove(Del(0))
	End Sub

	'FillDataTable -- Datatable recieved from the Node Structure and passed via the table to datarows
	Private Sub FillDataTableNodes(ByVal UserID As String, Optional ByVal TypeCode As String = Nothing)
		' Has two modes. Without TypeCode it uses the grant-aware TableRecursion walk; with
		' TypeCode it uses NodeTableRecursion over type-filtered children. Both start from base
		' nodes with denied ones removed, and skip any base node already present. Each base node
		' is added as top-level ("-1") unless its grant row excludes it.
		Dim oDSTable As DataTable
		Dim dr, drStructure As DataRow
		Dim odrStructure As DataRow                         'Fields Data Retreival
		Dim Src As New XmlDataSource

		Dim oUser As User
		Dim oCommonFunctions As CommonFunctions
		oCommonFunctions = New CommonFunctions(_Provider, _Connection)
		oUser = New User(_Provider, _Connection)

		'Without a type code get all the main nodes
		If TypeCode Is Nothing Then
			' RemoveUnAuthNodes edits oDSTable in place, so the loop below sees only nodes the
			' user is not denied.
			oDSTable = oCommonFunctions.SELECT_MMNODES_BASE(UserID)
			RemoveUnAuthNodes(oDSTable, UserID)

			If oDSTable.Rows.Count > 0 Then
				For Each dr In oDSTable.Rows
					If Me.NodeTable.Select("NodeID='" & dr.Item("Node_NUM") & "'").Length = 0 Then
						' Only the first grant row for the node decides how it is treated.
						drStructure = oCommonFunctions.SELECT_MMNODES_INFO_WITH_GRANTS(dr.Item("Node_NUM"), UserID).Rows(0)
						' Decision per base node: GRANT_DOWN null means add it and walk all
						' children unfiltered. "N" or "Y" with GRANT_LEVEL other than "D" also
						' adds it. GRANT_LEVEL "D", or any other GRANT_DOWN value, leaves the node
						' and its subtree out.
						If IsDBNull(drStructure.Item("GRANT_DOWN")) Then
							AddNodes(drStructure.Item("Node_Num"), drStructure.Item("Node_Desc"), drStructure.Item("Type_Desc"), drStructure.Item("Node_Status"), "-1")
							TableRecursion(oCommonFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(CStr(dr.Item("Node_NUM"))), Nothing, False), CStr(dr.Item("Node_NUM")))
						ElseIf drStructure.Item("GRANT_DOWN") = "N" And Not drStructure.Item("GRANT_LEVEL").ToString() = "D" Then
							AddNodes(drStructure.Item("Node_Num"), drStructure.Item("Node_Desc"), drStructure.Item("Type_Desc"), drStructure.Item("Node_Status"), "-1")
							If IsDBNull(drStructure.Item("GRANT_CODE").ToString().Trim) = False And IsDBNull(drStructure.Item("GRANT_SET").ToString().Trim) = False Then
								' With GRANT_SET "U" and a GRANT_CODE equal to this user's code,
								' the child query receives UserID. Every other case fetches the
								' children with Nothing for the user.
								If drStructure.Item("GRANT_SET").ToString().Trim = "U" Then
									If drStructure.Item("GRANT_CODE").ToString().Trim = oUser.GetUserCodeForUserId(UserID) Then
										TableRecursion(oCommonFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(CStr(dr.Item("Node_NUM"))), UserID, False), CStr(dr.Item("Node_NUM")), UserID)
									Else
										TableRecursion(oCommonFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(CStr(dr.Item("Node_NUM"))), Nothing, False), CStr(dr.Item("Node_NUM")))

									End If
								Else
									TableRecursion(oCommonFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(CStr(dr.Item("Node_NUM"))), Nothing, False), CStr(dr.Item("Node_NUM")))
								End If
							End If
						ElseIf drStructure.Item("GRANT_DOWN") = "Y" And Not drStructure.Item("GRANT_LEVEL").ToString() = "D" Then
							AddNodes(drStructure.Item("Node_Num"), drStructure.Item("Node_Desc"), drStructure.Item("Type_Desc"), drStructure.Item("Node_Status"), "-1")
							TableRecursion(oCommonFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(CStr(dr.Item("Node_NUM"))), Nothing, False), CStr(dr.Item("Node_NUM")))
						End If
					End If
				Next
			End If
		Else
			' In this mode UserID must be numeric text, because CInt throws on anything else;
			' RemoveUnAuthNodes also converts it to Integer.
			oDSTable = oCommonFunctions.SELECT_MMNODES_TYPE_BASE(CInt(UserID), TypeCode)
			RemoveUnAuthNodes(oDSTable, UserID)
			If oDSTable.Rows.Count > 0 Then
				For Each dr In oDSTable.Rows
					If Me.NodeTable.Select("NodeID='" & dr.Item("Node_NUM") & "'").Length = 0 Then
						drStructure = oCommonFunctions.SELECT_MMNODES_INFO_WITH_GRANTS(dr.Item("Node_NUM"), UserID).Rows(0)
						' Type mode: null GRANT_DOWN, or "Y" with a level other than "D", adds the
						' node and its typed subtree. "N" with a level other than "D" adds the
						' node alone, with no descendants. The expression "x = "D" = False"
						' evaluates left to right as "not equal to D".
						If IsDBNull(drStructure.Item("GRANT_DOWN")) Then
							AddNodes(drStructure.Item("Node_Num"), drStructure.Item("Node_Desc"), drStructure.Item("Type_Desc"), drStructure.Item("Node_Status"), "-1")
							NodeTableRecursion(oCommonFunctions.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(CInt(CStr(dr.Item("Node_NUM"))), TypeCode), CStr(dr.Item("Node_NUM")), TypeCode)
						ElseIf drStructure.Item("GRANT_DOWN").ToString() = "Y" And drStructure.Item("GRANT_LEVEL").ToString() = "D" = False Then
							AddNodes(drStructure.Item("Node_Num"), drStructure.Item("Node_Desc"), drStructure.Item("Type_Desc"), drStructure.Item("Node_Status"), "-1")
							NodeTableRecursion(oCommonFunctions.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(CInt(CStr(dr.Item("Node_NUM"))), TypeCode), CStr(dr.Item("Node_NUM")), TypeCode)
						ElseIf drStructure.Item("GRANT_DOWN").ToString() = "N" And drStructure.Item("GRANT_LEVEL").ToString() = "D" = False Then
							AddNodes(drStructure.Item("Node_Num"), drStructure.Item("Node_Desc"), drStructure.Item("Type_Desc"), drStructure.Item("Node_Status"), "-1")
						End If
					End If
				Next
			End If
		End If
	End Sub

	'Recursion on node datatable (Grid)
	Private Sub NodeTableRecursion(ByVal Nodes As DataTable, ByVal Parent As String, ByVal TypeCode As String)
		' Depth-first walk over NODE_TO children of one type. Each child is added under Parent
		' before its own children are fetched, so AddNodes always finds the parent row. No grant
		' columns are checked on this path.
		Dim odsTable As DataTable
		Dim odrNodesData As DataRow
		Dim oCommonFuntion As New CommonFunctions(_Provider, _Connection)
		For Each odrNodes As DataRow In Nodes.Rows
			odrNodesData = oCommonFuntion.SELECT_MMNODES_INFO_FOR_NODE(CInt(odrNodes.Item("NODE_TO"))).Rows(0)
			AddNodes(odrNodesData.Item("Node_Num"), odrNodesData.Item("Node_Desc"), odrNodesData.Item("Type_Desc"), odrNodesData.Item("Node_Status"), Parent)
			odsTable = oCommonFuntion.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), TypeCode)
			If odsTable.Rows.Count > 0 Then
				NodeTableRecursion(oCommonFuntion.SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(CInt(odrNodes.Item("Node_To")), TypeCode), CStr(odrNodes.Item("Node_To")), TypeCode)
			End If
		Next odrNodes 'Adding parent Note Type Base For Grid
	End Sub

	'Recursion for Combobox
	Private Sub TableRecursion(ByVal Nodes As DataTable, ByVal Parent As String, Optional ByVal UserID As String = Nothing)
		' Each child is added under Parent before its grant row is tested. A child whose
		' GRANT_LEVEL is "D" therefore still appears, but its own children are not explored. Null
		' GRANT_DOWN or "N" fetches the children with the caller's UserID, and "Y" fetches them
		' with Nothing. The recursive call always passes Nothing as the user, so user filtering
		' reaches only one level below the caller.
		Dim odsTable As DataTable
		Dim odrNodesData As DataRow
		Dim oCommonFuntion As New CommonFunctions(_Provider, _Connection)

		Dim odrNodes As DataRow
		For Each odrNodes In Nodes.Rows
			odrNodesData = oCommonFuntion.SELECT_MMNODES_INFO_WITH_GRANTS(CInt(odrNodes.Item("NODE_TO")), UserID).Rows(0)
			AddNodes(odrNodesData.Item("Node_Num"), odrNodesData.Item("Node_Desc"), odrNodesData.Item("Type_Desc"), odrNodesData.Item("Node_Status"), Parent)
			If IsDBNull(odrNodesData.Item("GRANT_DOWN")) Then
				odsTable = oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), UserID, False)
				If odsTable.Rows.Count > 0 Then
					' Only the first child in the list is checked. If it is already in NodeTable,
					' the whole subtree has been walked before and is skipped.
					If Me.NodeTable.Select("NodeID='" & oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), UserID, False).Rows(0).Item("NODE_TO") & "'").Length = 0 Then
						TableRecursion(oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), Nothing, False), CStr(odrNodes.Item("NODE_TO")))
					End If
				End If
			ElseIf odrNodesData.Item("GRANT_DOWN") = "N" And Not odrNodesData.Item("GRANT_LEVEL").ToString() = "D" Then
				odsTable = oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), UserID, False)
				If odsTable.Rows.Count > 0 Then
					If Me.NodeTable.Select("NodeID='" & oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), UserID, False).Rows(0).Item("NODE_TO") & "'").Length = 0 Then
						TableRecursion(oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), Nothing, False), CStr(odrNodes.Item("NODE_TO")))
					End If
				End If
			ElseIf odrNodesData.Item("GRANT_DOWN") = "Y" And Not odrNodesData.Item("GRANT_LEVEL").ToString() = "D" Then
				odsTable = oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), Nothing, False)
				If odsTable.Rows.Count > 0 Then
					If Me.NodeTable.Select("NodeID='" & oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), Nothing, False).Rows(0).Item("NODE_TO") & "'").Length = 0 Then
						TableRecursion(oCommonFuntion.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(odrNodes.Item("NODE_TO")), Nothing, False), CStr(odrNodes.Item("NODE_TO")))
					End If
				End If
			End If
		Next odrNodes 'Adding parent Note Id Base for Combobox
	End Sub

	'Removing the Unauthorized 
	Private Sub RemoveUnAuthNodes(ByRef MainNodes As DataTable, ByVal UserID As Integer)
		' Walks backwards so that RemoveAt never shifts an index still to be visited, and reads
		' node numbers from the copy. Example: rows 10, 20, 30 with 20 denied. Index 2 keeps 30,
		' index 1 removes 20 leaving 10, 30, and index 0 keeps 10. The table passed in is changed
		' directly.
		Dim blnRemove As Boolean = False
		Dim oComFunction As CommonFunctions
		Dim NodeDt As New DataTable
		oComFunction = New CommonFunctions(_Provider, _Connection)
		If MainNodes.Rows.Count > 0 Then
			NodeDt = MainNodes.Copy()
			For IOuter As Integer = MainNodes.Rows.Count - 1 To 0 Step -1
				' NODE_NUM must convert to Integer, or CInt throws and the fill stops.
				blnRemove = oComFunction.SEL_IsUserDenined(UserID, CInt(NodeDt.Rows(IOuter).Item("NODE_NUM")))
				If blnRemove = True Then
					MainNodes.Rows.RemoveAt(IOuter)
				End If
			Next
		End If
	End Sub

#End Region
#End Region


#Region "Node Rendering for Combo"
	'Creation of XMLNodes 'To be used for Combo
	Private Sub CreateXmlNodes(ByVal MainNodeName As String, ByVal MainNodeID As String, Optional ByVal ChildNodeName As String = Nothing, Optional ByVal ChildNodeID As String = Nothing)
		' VB compares a Nothing string as equal to "", so an empty ChildNodeID also takes the
		' main-node branch. Every element is appended directly under root, giving a flat list.
		' GetElementsByTagName on root is the duplicate check and also the parent lookup.
		Select Case ChildNodeID
			Case Nothing			'for main node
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
			Case Is <> Nothing						'for root to child node
				' When the parent element is missing, the child element is still appended but gets
				' only an ID attribute and no Name.
				If root.GetElementsByTagName("Node" & ChildNodeID).Count = 0 Then
					fldnode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & ChildNodeID, "")
					Att = XMLDoc.CreateAttribute("ID")
					Att.Value = ChildNodeID
					fldnode.Attributes.Append(Att)
					If root.GetElementsByTagName("Node" & MainNodeID).Count <> 0 Then
						tablenode = (root.GetElementsByTagName("Node" & MainNodeID)).Item(0)
						Att = XMLDoc.CreateAttribute("NON_FMT_NAME")
						Att.Value = ChildNodeName
						fldnode.Attributes.Append(Att)
						Att = XMLDoc.CreateAttribute("Name")
						' The parent's Name minus its own plain name leaves its dash prefix, and
						' "->" is appended to it. Parent "Root" under root gives child "->Sub";
						' parent "->Sub" becomes "-Sub", then "-", giving grandchild "-->Leaf".
						' Each level adds one dash.
						Att.Value = StringFormater(tablenode.Attributes("Name").Value, tablenode.Attributes("NON_FMT_NAME").Value) & "->" & ChildNodeName
						fldnode.Attributes.Append(Att)
					End If
					root.AppendChild(fldnode)
				End If
		End Select
	End Sub


	'All option added  (In Combo)
	Private Sub AddAllToNodes()
		' Appended before any tree node, so "All" is listed ahead of them in the output.
		tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-1", "")
		Att = XMLDoc.CreateAttribute("ID")
		Att.Value = "-1"
		tablenode.Attributes.Append(Att)
		'Added propertye name
		Att = XMLDoc.CreateAttribute("Name")
		Att.Value = "All"
		tablenode.Attributes.Append(Att)
		root.AppendChild(tablenode)
	End Sub


	'Document Option added  (In Combo)
	Private Sub AddDocumentNodes()

		' Five fixed entries with negative IDs (-5, -1, -2, -3, -4 in that order) and no
		' NON_FMT_NAME. They are appended before the tree nodes, so they head the list.
		tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-5", "")
		Att = XMLDoc.CreateAttribute("ID")
		Att.Value = "-5"
		tablenode.Attributes.Append(Att)
		'Added propertye name
		Att = XMLDoc.CreateAttribute("Name")
		Att.Value = "Documents for the Node"
		tablenode.Attributes.Append(Att)
		root.AppendChild(tablenode)

		tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-1", "")
		Att = XMLDoc.CreateAttribute("ID")
		Att.Value = "-1"
		tablenode.Attributes.Append(Att)
		'Added propertye name
		Att = XMLDoc.CreateAttribute("Name")
		Att.Value = "Documents checked out to me"
		tablenode.Attributes.Append(Att)
		root.AppendChild(tablenode)


		tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-2", "")
		Att = XMLDoc.CreateAttribute("ID")
		Att.Value = "-2"
		tablenode.Attributes.Append(Att)
		'Added propertye name
		Att = XMLDoc.CreateAttribute("Name")
		Att.Value = "Documents owned or created by me"
		tablenode.Attributes.Append(Att)
		root.AppendChild(tablenode)


		tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-3", "")
		Att = XMLDoc.CreateAttribute("ID")
		Att.Value = "-3"
		tablenode.Attributes.Append(Att)
		'Added propertye name
		Att = XMLDoc.CreateAttribute("Name")
		Att.Value = "Documents last submitted by me"
		tablenode.Attributes.Append(Att)
		root.AppendChild(tablenode)


		tablenode = XMLDoc.CreateNode(XmlNodeType.Element, "Node-4", "")
		Att = XMLDoc.CreateAttribute("ID")
		Att.Value = "-4"
		tablenode.Attributes.Append(Att)

		'Added propertye name
		Att = XMLDoc.CreateAttribute("Name")
		Att.Value = "Documents I need to review/Approve"
		tablenode.Attributes.Append(Att)
		root.AppendChild(tablenode)
	End Sub


	'Recursion (Main System)
	Public Sub RecursiveCombo(ByVal PointTo As Object)
		' Pre-order walk: each node's element is created before its children are visited, so
		' CreateXmlNodes always finds the parent element. A row whose PointTo matches no NodeID,
		' such as a "-1" top-level row, takes the main-node branch. The walk ends when no row
		' points to the given ID.
		Dim drNodes() As DataRow
		Dim drMainNodes() As DataRow
		'Extracts the data row from the node table with pointed to record tagged as Parent (Main Node)
		drNodes = NodeTable.Select("PointTo='" & PointTo & "'")

		For Itr As Integer = 0 To drNodes.Length - 1

			'Extraction of nodes having the respective node ids relating to the parent 
			'loop
			drMainNodes = NodeTable.Select("NodeID='" & drNodes(Itr).Item("PointTo") & "'")
			If drMainNodes.Length > 0 Then 																			  'Child node
				CreateXmlNodes(drMainNodes(0).Item("NodeName"), drMainNodes(0).Item("NodeID"), drNodes(Itr).Item("NodeName"), drNodes(Itr).Item("NodeID"))
			Else																								'rootnode
				CreateXmlNodes(drNodes(Itr).Item("NodeName"), drNodes(Itr).Item("NodeID"))
			End If
			'RecursiveCall-  (Again a call)
			RecursiveCombo(drNodes(Itr).Item("NodeID"))											'recursive
		Next
	End Sub

	'Responsible for accepting the parameters and triggering the generation of XMLNodes,the data tables and subsequently returning the XML String
	Public Function XMLComboDataString(ByVal NodalId As Integer, ByVal UserID As String, Optional ByVal AddDocumentNode As Boolean = True, Optional ByVal AddAllOption As Boolean = False) As String
		' Rebuilds everything on each call: a new XmlDocument, emptied NodeTable rows, and a fresh
		' fill for UserID without a type code. Only NodalId and its descendants are rendered,
		' after the optional fixed entries. The result is InnerXml: the declaration followed by a
		' "Head" element holding one element per entry.
		Dim XMLString As String
		Dim ChildVal As String
		Dim ChildName As String
		Dim drMainNodes() As DataRow
		Dim i As Integer
		' root is reset so no element from an earlier call can be matched by the duplicate checks.
		root = Nothing
		XMLDoc = New XmlDocument										  'XMLdocument(main node) to store all nodes
		' Rows are removed from the end so each RemoveAt leaves the indexes still to visit
		' unchanged; the column structure is kept.
		For i = NodeTable.Rows.Count - 1 To 0 Step -1
			NodeTable.Rows.RemoveAt(i)
		Next
		FillDataTableNodes(UserID)
		'*************** Start constructing xml in memory
		XMLDoc.AppendChild(XMLDoc.CreateXmlDeclaration("1.0", "UTF-8", "no"))
		' root stays detached while it is filled and is attached to the document only after all
		' elements exist.
		root = XMLDoc.CreateNode(XmlNodeType.Element, "Head", "")
		'Document Option added -- To include the documentations added remove this if option is not required
		If AddDocumentNode = True Then
			AddDocumentNodes()
		End If
		If AddAllOption = True Then
			AddAllToNodes()
		End If

		' NodalId must be in NodeTable after the fill. Otherwise drMainNodes(0) throws, and the
		' exception is passed on to the caller.
		Try
			drMainNodes = NodeTable.Select("NodeID='" & NodalId & "'")
			' The starting node is created as a main node first, so its children below get a
			' parent element and a "->" name.
			CreateXmlNodes(drMainNodes(0).Item("NodeName"), drMainNodes(0).Item("NodeID"))
			RecursiveCombo(NodalId)
			XMLDoc.AppendChild(root)
			XMLString = XMLDoc.InnerXml
		Catch ex As Exception
			Throw
		End Try
		Return XMLString
	End Function

#End Region
#Region "Node Rendering for Grid"
	'Create Data Table Structure for Grid View
	Private GrdTable As DataTable
	''' <summary>
	''' Builds a new table on every call, so each grid request returns a separate DataTable with
	''' four string columns. NODE_NUM and NODE_DESC reject DBNull.
	''' </summary>
	Private Sub CreateGrdTableStructure()
		Dim dc As DataColumn
		GrdTable = New DataTable
		Me.GrdTable.Columns.Clear()
		dc = New DataColumn("NODE_NUM") ' Create Node ID Column
		dc.DataType = Type.GetType("System.String")
		dc.AllowDBNull = False
		Me.GrdTable.Columns.Add(dc)
		'Create Node Description
		dc = New DataColumn("NODE_DESC")
		dc.DataType = Type.GetType("System.String")
		dc.AllowDBNull = False
		GrdTable.Columns.Add(dc)
		'Create Type of Node
		Dim dcType As DataColumn
		dcType = New DataColumn("TYPE_DESC")
		dcType.DataType = Type.GetType("System.String")
		dcType.AllowDBNull = True
		Me.GrdTable.Columns.Add(dcType)
		'Create Node Status
		Dim dcStatus As DataColumn
		dcStatus = New DataColumn("NODE_STATUS")
		dcStatus.DataType = Type.GetType("System.String")
		dcStatus.AllowDBNull = True
		Me.GrdTable.Columns.Add(dcStatus)
	End Sub


	'Creation of Grid Table, which has all information like Node Number, description and its proper Status and type
	Public Sub GrdCreateXmlNodes(ByVal MainNodeName As String, ByVal MainNodeID As String, ByVal Type As String, ByVal Status As String, Optional ByVal ChildNodeName As String = Nothing, Optional ByVal ChildNodeID As String = Nothing)
		' Relies on XMLDoc, root and GrdTable already being set up by XMLGridDataString, so
		' calling it on its own first fails on the Nothing references. Each node adds one XML
		' element and one grid row in walk order, and a duplicate NodeID adds neither.
		Dim grdrow As DataRow
		Dim grdrow1 As DataRow
		Select Case ChildNodeID
			Case Nothing																		   'for main node`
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
					grdrow = GrdTable.NewRow
					grdrow.Item("NODE_NUM") = MainNodeID
					grdrow.Item("NODE_DESC") = MainNodeName
					grdrow.Item("TYPE_DESC") = Type
					grdrow.Item("NODE_STATUS") = Status
					Me.GrdTable.Rows.Add(grdrow)
				End If
			Case Is <> Nothing									   'for root to child node
				If root.GetElementsByTagName("Node" & ChildNodeID).Count = 0 Then  'value is populating into this nodes into the treeview object
					grdrow1 = GrdTable.NewRow
					fldnode = XMLDoc.CreateNode(XmlNodeType.Element, "Node" & ChildNodeID, "")
					Att = XMLDoc.CreateAttribute("NODE_NUM")
					Att.Value = ChildNodeID
					fldnode.Attributes.Append(Att)
					grdrow1.Item("NODE_NUM") = ChildNodeID
					' If the parent element is missing, NODE_DESC stays unset, and Rows.Add
					' rejects the row because that column does not allow DBNull.
					If root.GetElementsByTagName("Node" & MainNodeID).Count <> 0 Then
						tablenode = (root.GetElementsByTagName("Node" & MainNodeID)).Item(0)							  'For getting the parent node if it exists
						Att = XMLDoc.CreateAttribute("NON_FMT_DESCRITION")
						Att.Value = ChildNodeName
						fldnode.Attributes.Append(Att)

						Att = XMLDoc.CreateAttribute("NODE_DESC")
						' Same dash-prefix rule as the combo: a child of "Root" gets NODE_DESC
						' "->Sub", and the grid row takes the same indented text.
						Att.Value = StringFormater(tablenode.Attributes("NODE_DESC").Value, tablenode.Attributes("NON_FMT_DESCRITION").Value) & "->" & ChildNodeName
						grdrow1.Item("NODE_DESC") = Att.Value
						fldnode.Attributes.Append(Att)
					End If
					grdrow1.Item("TYPE_DESC") = Type
					grdrow1.Item("NODE_STATUS") = Status
					GrdTable.Rows.Add(grdrow1)
					root.AppendChild(fldnode)
				End If
		End Select
	End Sub

	'Formatting the strings
	Public Function StringFormater(ByVal SourceString As String, ByVal ReplaceString As String) As String
		' Removes every ">" and then every occurrence of ReplaceString, wherever it appears. A
		' parent name that contains its own text twice, or contains a ">", therefore loses more
		' than its tail. Example: ("-->Leaf", "Leaf") returns "--".
		Dim sFormattedString As String
		sFormattedString = Replace(SourceString, ">", "")
		sFormattedString = Replace(sFormattedString, ReplaceString, "")
		Return sFormattedString
	End Function

	'Recursion
	Private Sub RecursiveGrd(ByVal PointTo As Object)
		' Same pre-order walk as RecursiveCombo. Type and Status are copied from the child row, so
		' each grid row shows its own node's type and status.
		Dim drNodes() As DataRow
		Dim drMainNodes() As DataRow
		drNodes = NodeTable.Select("PointTo='" & PointTo & "'")
		For Itr As Integer = 0 To drNodes.Length - 1
			drMainNodes = NodeTable.Select("NodeID='" & drNodes(Itr).Item("PointTo") & "'")
			If drMainNodes.Length > 0 Then
				GrdCreateXmlNodes(drMainNodes(0).Item("NodeName"), drMainNodes(0).Item("NodeID"), drNodes(Itr).Item("Type"), drNodes(Itr).Item("Status"), drNodes(Itr).Item("NodeName"), drNodes(Itr).Item("NodeID"))
			Else
				GrdCreateXmlNodes(drNodes(Itr).Item("NodeName"), drNodes(Itr).Item("NodeID"), drNodes(Itr).Item("Type"), drNodes(Itr).Item("Status"))
			End If
			RecursiveGrd(drNodes(Itr).Item("NodeID"))
		Next
	End Sub

	'Function creating the Grid
	Public Function XMLGridDataString(ByVal UserID As String, Optional ByVal TypeCode As String = Nothing) As DataTable
		' Unlike the combo, it walks from every top-level node. The optional TypeCode selects the
		' type-filtered fill. The returned table lists nodes parent-first, with the dash-prefixed
		' descriptions as the indentation.
		Dim Src As New XmlDataSource
		CreateGrdTableStructure()
		XMLDoc = New XmlDocument
		' AddNodes skips any NodeID already present, so rows left from an earlier call are
		' removed first.
		NodeTable.Rows.Clear()
		FillDataTableNodes(UserID, TypeCode)
		XMLDoc.AppendChild(XMLDoc.CreateXmlDeclaration("1.0", "UTF-8", "no"))
		root = XMLDoc.CreateNode(XmlNodeType.Element, "Head", "")
		' The grid starts from the top-level nodes.
		RecursiveGrd(-1)
		XMLDoc.AppendChild(root)
		Src.Data = XMLDoc.InnerXml
		Return GrdTable
	End Function

#End Region

#Region " IDisposable Support "
	' IDisposable
	Private disposedValue As Boolean = False        ' To detect redundant calls

	''' <summary>
	''' Drops the references to NodeTable and the XML scratch objects. After this, NodeTable is
	''' Nothing and neither rendering method can run on this instance.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		NodeTable = Nothing
		MyTree = Nothing
		XMLDoc = Nothing
		tablenode = Nothing
		fldnode = Nothing
		root = Nothing
		MainNodeName = Nothing
		Att = Nothing
		Finalize()
	End Sub
#End Region

	''' <summary>
	''' Connection text handed to each CommonFunctions and User built during a fill; only the
	''' two-argument constructor sets it.
	''' </summary>
	Private _Connection As String
End Class
