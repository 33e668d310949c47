' Builds a navigation tree of a user's favourite nodes. Each table row becomes a top-level entry
' with four children that show counts of documents, alerts, sub-nodes and tables, each linking to
' its own page. connStr must be called before CreateTree, because LoadUserFavourites opens
' CommonFunctions with the stored provider and connection and runs the count queries only for a
' non-zero user. AddNodes finds each child's top entry through FindNode, which returns its result
' in the shared TN_ field.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports MM_CommonFunctions


Public Class MMFavouriteTree
    Dim Child As New TreeNode()
    Dim parent_ As New TreeNode()
    Dim Nparent_ As New TreeNode()
    ''' <summary>
    ''' FindNode sets this on each text match, so after a search it holds the last match found.
    ''' </summary>
    Dim TN_ As TreeNode
    Dim FavouriteTree As New TreeView()
    Dim userid As Integer
    Private NodeNumber, DocumentNumber, TableNumber As Integer
    Dim Provider, connection As String
    Public Sub New(ByVal NodeNum As Integer, ByVal DocumentNum As Integer, ByVal TableNum As Integer)
        Me.NodeNumber = NodeNum
        Me.DocumentNumber = DocumentNum
        Me.TableNumber = TableNum
    End Sub
    Public Sub connStr(ByVal uid As Integer, ByVal prov As String, ByVal constr As String)
        userid = uid
        Provider = prov
        connection = constr
    End Sub
    ''' <summary>
    ''' Clears the passed tree, fills it and returns that same instance, so the caller's control is
    ''' changed in place.
    ''' </summary>
    Public Function CreateTree(ByVal FavTree As TreeView, ByVal DT As DataTable) As TreeView
        FavouriteTree = FavTree
        FavouriteTree.Nodes.Clear()
        Me.LoadUserFavourites(Me.NodeNumber, Me.DocumentNumber, Me.TableNumber, DT)          ''--THIS IS FUNDAMENTAL FUNCTIONALITY

        FavouriteTree.DataBind()              ' '--DATABINDING IS AN IMPOTANT CONCEPT
        Return FavouriteTree
    End Function


    Private Sub LoadUserFavourites(ByVal NodeNumber As Integer, ByVal DocumentNumber As Integer, ByVal TableNumber As Integer, ByVal FavouriteTable As DataTable)
        Dim CFn As New CommonFunctions(Provider, connection)



        Dim DR As DataRow


        ' These are declared outside the loop. When userid is 0 no queries run, and every label
        ' shows 0, e.g. Documents(0).
        Dim ActiveNodeCount As Integer
        Dim ActiveAlertCount As Integer
        Dim ActiveTNodeCount As Integer
        Dim TableCount As Integer

        For Each DR In FavouriteTable.Rows

            If userid <> 0 Then
                ActiveNodeCount = CFn.GetNumOfDoc(DR("NODE_NUM"), userid)
                ActiveAlertCount = CFn.GetNumOfAlert(userid)
                TableCount = CFn.GetNumOfTab(DR("NODE_NUM"), userid)
                ActiveTNodeCount = CFn.GetNumOfCNode(DR("NODE_NUM"), userid)
            End If

            ' The first call passes no child label, so it only creates the row's top node with the
            ' new icon, and the next four calls attach the count children. For example, rows (5,
            ' Finance) and (7, HR) give two top nodes, each with Documents(n), Alerts(n), Nodes(n)
            ' and Tables(n).
            AddNodes(DR("NODE_NUM"), DR("NODE_DESC").ToString, Nothing, "~/images/newicon.jpg")
            AddNodes(DR("NODE_NUM"), DR("NODE_DESC").ToString, "Documents(" & ActiveNodeCount & ")", "~/images/icon.jpg")
            AddNodes(DR("NODE_NUM"), DR("NODE_DESC").ToString, "Alerts(" & ActiveAlertCount & ")", "~/images/icon.jpg")
            AddNodes(DR("NODE_NUM"), DR("NODE_DESC").ToString, "Nodes(" & ActiveTNodeCount & ")", "~/images/icon.jpg")
            AddNodes(DR("NODE_NUM"), DR("NODE_DESC").ToString, "Tables(" & TableCount & ")", "~/images/icon.jpg")
        Next
        Me.FavouriteTree.CollapseAll()
    End Sub
    ''' <summary>
    ''' Creates a top node when no node matches MainNodeName or when ChildNodeName is Nothing;
    ''' otherwise it adds a child under the matched node. Each node's link carries Nodalid.
    ''' </summary>
    Private Sub AddNodes(ByVal Nodalid As Integer, ByVal MainNodeName As String, Optional ByVal ChildNodeName As String = Nothing, Optional ByVal ImgPath As String = Nothing)
        Dim Num2 As Integer = 0
        ' The very first node is added without a search, and no child is attached to it.
        If FavouriteTree.Nodes.Count = 0 Then
            parent_ = New TreeNode()
            parent_.Text = MainNodeName
            parent_.ImageUrl = ImgPath
            parent_.NavigateUrl = "../NodalDisplay.aspx?Nodal_ID=" & Nodalid
            parent_.Target = "_parent"
            FavouriteTree.Nodes.Add(parent_)
        ElseIf FavouriteTree.Nodes.Count <> 0 Then
            ' FindNode reports its result through this field, so it must be cleared here or an
            ' earlier match would come back when nothing matches.
            TN_ = Nothing
            Nparent_ = New TreeNode()
            Nparent_ = FindNode(FavouriteTree.Nodes, MainNodeName)
            If (Nparent_ Is Nothing And MainNodeName IsNot Nothing And ChildNodeName IsNot Nothing) Then
                Nparent_ = New TreeNode()
                Nparent_.Text = MainNodeName
                Nparent_.ImageUrl = ImgPath
                Nparent_.NavigateUrl = "../NodalDisplay.aspx?Nodal_ID=" & Nodalid
                Nparent_.Target = "_parent"
                FavouriteTree.Nodes.Add(Nparent_)
            ElseIf (Nparent_ Is Nothing And MainNodeName IsNot Nothing) Then
                Nparent_ = New TreeNode()
                Nparent_.Text = MainNodeName
                Nparent_.ImageUrl = ImgPath
                Nparent_.NavigateUrl = "../NodalDisplay.aspx?Nodal_ID=" & Nodalid
                Nparent_.Target = "_parent"
                FavouriteTree.Nodes.Add(Nparent_)
                Exit Sub
            ElseIf (Nparent_ IsNot Nothing And MainNodeName IsNot Nothing And ChildNodeName Is Nothing) Then
                Nparent_ = New TreeNode()
                Nparent_.Text = MainNodeName
                Nparent_.ImageUrl = ImgPath
                Nparent_.NavigateUrl = "../NodalDisplay.aspx?Nodal_ID=" & Nodalid
                Nparent_.Target = "_parent"
                FavouriteTree.Nodes.Add(Nparent_)
                Exit Sub
            End If

            Child = New TreeNode()
            Child.Text = ChildNodeName.ToString()
            Child.ImageUrl = ImgPath
            Dim a As String()
            ' The text before the first "(" picks the page. For example, "Alerts(4)" gives
            ' "Alerts" and MyAlert.aspx?FEV=ALE&Nodal_ID=7. An unrecognised prefix leaves the
            ' child without a URL.
            a = ChildNodeName.Split("(")
            If a(0) = "Documents" Then

                Child.NavigateUrl = "../MyDoc.aspx?FEV=ACT&DAV=" & Nodalid

            ElseIf a(0) = "Alerts" Then
                Child.NavigateUrl = "../MyAlert.aspx?FEV=ALE&Nodal_ID=" & Nodalid
            ElseIf a(0) = "Nodes" Then
                Child.NavigateUrl = "../FavouritesNodes/MyAction.aspx?Nodal_ID=" & Nodalid
            ElseIf a(0) = "Tables" Then
                Child.NavigateUrl = "../FavouritesNodes/MyInformation.aspx?FEV=ACTH&Nodal_ID=" & Nodalid
            End If
            ' Nparent_ is the top node already in the tree, so the child is added to it
            ' directly.
            Nparent_.ChildNodes.Add(Child)

        End If
    End Sub

    '*****************************************************************************************************
    ' Returns: Tree Node found
    ' Purpose: find the specified node recursively in the treeview node collection
    '*****************************************************************************************************
    Private Function FindNode(ByVal T As TreeNodeCollection, ByVal S As String) As TreeNode
        ' Scans nodes in order and recurses only into the children of nodes that don't match. It
        ' keeps going after a hit, so the last match in traversal order wins.
        For Num1 As Integer = 0 To T.Count - 1
            If T(Num1).Text = S Then
                TN_ = T(Num1)
            Else
                FindNode(T(Num1).ChildNodes, S)
            End If
        Next Num1
        Return TN_
    End Function
End Class
