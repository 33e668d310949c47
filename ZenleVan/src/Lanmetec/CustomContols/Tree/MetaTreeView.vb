' Collects tree nodes in an in-memory DataTable, where each row names a node and points to its
' parent row's ID. That table is turned into an XML string and shown in a TreeView. AddNodes and
' RemoveNodes edit the table. XMLDataString walks it from the top-level rows down through
' RecursiveMyTree and CreateXmlNodes, building elements named after the nodes. CreateChildControls
' then feeds that XML through an XmlDataSource into a new TreeView, so every node must be added
' before the control builds its children.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Design
Imports System.Web.UI.Design.WebControls
Imports System.Security.Permissions

Namespace Lanmetec.CustomContols.Tree
    <Designer(GetType(SimpleCompositeControlDesigner))> _
Public Class MetaTreeView
        Inherits CompositeControl

        ''' <summary>
        ''' Rows carry ID, NodeName, PointTo and ImgPath. PointTo is -1 for a top-level node and
        ''' otherwise the parent row's ID.
        ''' </summary>
        Private NodeTable As New DataTable
        Private MyTree As New TreeView
        Private myxmldoc As New XmlDocument
        Private tablenode, fldnode As XmlNode
        ''' <summary>
        ''' The Head element that CreateXmlNodes searches and appends to; it stays Nothing until
        ''' XMLDataString assigns it.
        ''' </summary>
        Private root As XmlElement
        ''' <summary>
        ''' Shared with RecursiveMyTree, which sets it for each row and clears it again after that
        ''' row is done.
        ''' </summary>
        Private MainNodeName As String

        Private DataSource As New XmlDataSource
        Private CssClass As String = Nothing


        ''' <summary>
        ''' The table columns are defined here, so AddNodes can be called as soon as the control
        ''' exists.
        ''' </summary>
        Public Sub New()
            CreateTableStructure()
        End Sub

        Public Overridable Property XMLDataSource() As XmlDataSource
            Get
                ' A value stored through the setter wins; otherwise the private XmlDataSource
                ' created with the control is used.
                Dim d As XmlDataSource = CType(ViewState("_DataSource"), XmlDataSource)
                If d Is Nothing Then
                    Return DataSource
                End If
                Return d
            End Get

            Set(ByVal value As XmlDataSource)
                ViewState("_DataSource") = value
            End Set

        End Property
        Public Overridable Property TreeCssClass() As String
            Get
                ' Falls back to the private CssClass field, which starts as Nothing, so an unset
                ' class yields Nothing.
                Dim d As Object = ViewState("CssClass")
                If d Is Nothing Then
                    Return CssClass
                End If
                Return CStr(d)
            End Get

            Set(ByVal value As String)
                ViewState("CssClass") = value
            End Set

        End Property
        <DefaultValue(""), Bindable(True), Category("Behavior"), _
        Description("Message to display")> _
        Public Property Message() As String
            Get
                Dim _message As String
                _message = CType(ViewState("Message"), String)
                If _message = Nothing Then
                    Return String.Empty
                End If
                Return _message
            End Get
            Set(ByVal Value As String) ' Value is like a parameter
                ViewState("Message") = Value
            End Set
        End Property

        Private Sub CreateTableStructure() ' This function will define the TableStructure
            NodeTable.Columns.Clear()
            Dim NodeID, NodeName, PointToCol, ImageCol As DataColumn
            NodeID = New DataColumn("ID")
            NodeID.DataType = Type.GetType("System.Int32")
            ' Rows added by AddNodes get IDs 1, 2, 3 and so on, which never collide with the -1
            ' that marks a top-level node.
            NodeID.AutoIncrement = True
            NodeID.AutoIncrementSeed = 1
            NodeID.AutoIncrementStep = 1
            NodeTable.Columns.Add(NodeID)

            NodeName = New DataColumn("NodeName")
            NodeName.DataType = Type.GetType("System.String")
            NodeName.AllowDBNull = False
            NodeTable.Columns.Add(NodeName)

            PointToCol = New DataColumn("PointTo")
            PointToCol.DataType = Type.GetType("System.Int32")
            PointToCol.AllowDBNull = False
            NodeTable.Columns.Add(PointToCol)

            ImageCol = New DataColumn("ImgPath")
            ImageCol.DataType = Type.GetType("System.String")
            ImageCol.AllowDBNull = True
            NodeTable.Columns.Add(ImageCol)

        End Sub
        ''' <summary>
        ''' The parent is looked up by name, with single quotes doubled for the filter syntax, and
        ''' the first match's ID is stored. A name with no match makes the (0) index throw, so
        ''' parents must be added before their children. ImgPath keeps the given string, and its
        ''' default is the text Null rather than DBNull.
        ''' </summary>
        Public Sub AddNodes(ByVal NodeName As String, Optional ByVal PointToNode As String = "-1", Optional ByVal ImagePath As String = "Null")
            Dim NewRow As DataRow
            NewRow = NodeTable.NewRow
            NewRow("NodeName") = NodeName
            If PointToNode <> "-1" Then
                NewRow("PointTo") = NodeTable.Select("NodeName='" & Replace(PointToNode, "'", "''") & "'")(0)("ID")
            Else
                NewRow("PointTo") = "-1"
            End If
            NewRow("ImgPath") = ImagePath

            NodeTable.Rows.Add(NewRow)
        End Sub
        ''' <summary>
        ''' Takes an ID, not a row position, and the (0) index throws when no row has that ID. Child
        ''' rows keep pointing at the removed ID, so RecursiveMyTree no longer reaches them.
        ''' </summary>
        Public Sub RemoveNodes(ByVal index As Integer)
            Dim rowindex As DataRow()
            rowindex = NodeTable.Select("ID=" & index)
            NodeTable.Rows.Remove(rowindex(0))
        End Sub

        ''' <summary>
        ''' Walks the table depth first from the rows whose PointTo equals the argument. For
        ''' example, with A (ID 1, PointTo -1), B (ID 2, PointTo 1) and C (ID 3, PointTo 2), the
        ''' call with -1 creates A under Head. The call with 1 then appends B inside A, and the call
        ''' with 2 appends C inside B.
        ''' </summary>
        Public Sub RecursiveMyTree(ByVal PointTo As Object)
            Dim ChildRows As DataRow()
            ' PointTo is an Int32 column compared with a quoted value, which the DataTable filter
            ' converts, so both -1 and real IDs match.
            ChildRows = NodeTable.Select("PointTo='" & PointTo & "'")
            Dim i As Integer
            For i = 0 To ChildRows.Length - 1 Step 1
                MainNodeName = ChildRows(i)("NodeName")
                If ChildRows(i)("PointTo") = -1 Then
                    CreateXmlNodes(MainNodeName)
                Else
                    ' The row is nested under its parent, which is created before its children
                    ' are visited.
                    CreateXmlNodes(NodeTable.Select("ID=" & ChildRows(i)("PointTo"))(0)("NodeName"), MainNodeName)
                End If
                If NodeTable.Select("PointTo='" & ChildRows(i)("ID") & "'").Length <> 0 Then
                    ' The recursive call passes this row's ID, so all children of the row are
                    ' visited next.
                    RecursiveMyTree(ChildRows(i)("ID"))
                End If
                MainNodeName = Nothing
            Next
        End Sub

        ''' <summary>
        ''' Node names become element names, so they must be valid XML names or CreateNode throws.
        ''' GetElementsByTagName searches every descendant of root and the first match is used. With
        ''' duplicate names, a child attaches to the first element of that name, and a second
        ''' top-level node of the same name is not created.
        ''' </summary>
        Public Sub CreateXmlNodes(ByVal MainNodeName As String, Optional ByVal ChildNodeName As String = Nothing)
            Select Case ChildNodeName
                ' In VB an empty string also equals Nothing, so an empty ChildNodeName takes this
                ' branch.
                Case Nothing
                    If root.GetElementsByTagName(MainNodeName).Count = 0 Then
                        tablenode = myxmldoc.CreateNode(XmlNodeType.Element, MainNodeName, "")
                        root.AppendChild(tablenode)
                    End If
                Case Is <> Nothing

                    If root.GetElementsByTagName(MainNodeName).Count = 0 Then
                        tablenode = myxmldoc.CreateNode(XmlNodeType.Element, MainNodeName, "")
                        root.AppendChild(tablenode)
                    Else

                        tablenode = root.GetElementsByTagName(MainNodeName)(0)
                    End If
                    fldnode = myxmldoc.CreateNode(XmlNodeType.Element, ChildNodeName, "")
                    tablenode.AppendChild(fldnode)

            End Select
        End Sub

        ' Added methods
        Public Function XMLDataString() As String
            Dim ds As New XmlDataSource
            myxmldoc.AppendChild(myxmldoc.CreateXmlDeclaration("1.0", "UTF-8", "no"))
            ' root must exist before RecursiveMyTree runs, because CreateXmlNodes appends to it.
            ' It joins the document only afterward, behind the declaration appended just above.
            root = myxmldoc.CreateNode(XmlNodeType.Element, "Head", "")
            RecursiveMyTree(-1)
            myxmldoc.AppendChild(root)
            ' For the A, B, C example this gives the declaration followed by <Head><A><B><C
            ' /></B></A></Head>.
            Return myxmldoc.OuterXml
        End Function

        ' Overriding the default Method for Child Control Creation Process.

        Protected Overrides Sub CreateChildControls() ' This method is a standard Method we need to overid this method to custamize Our control
            Dim MyControl As New TreeView
            ' The XML is rebuilt here and handed to the data source as its Data string, so nodes
            ' added after this point do not appear.
            XMLDataSource.Data = XMLDataString()
            MyControl.DataSource = XMLDataSource
            MyControl.CssClass = TreeCssClass
            ' With no explicit bindings, each tree node shows its element name, which is the node
            ' name given to AddNodes.
            MyControl.DataBind()

            Controls.Add(MyControl)
            MyBase.CreateChildControls()
        End Sub
    End Class

    ''' <summary>
    ''' Same designer as in the grid namespace: returning False from AllowResize stops the control
    ''' from being resized on the design surface.
    ''' </summary>
    Public Class SimpleCompositeControlDesigner
        Inherits CompositeControlDesigner

        Public Overrides ReadOnly Property AllowResize() As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
