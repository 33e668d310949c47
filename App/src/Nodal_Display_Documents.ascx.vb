Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Nodal_Display_Documents
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Numeric ID of the signed-in user, set from the identity name in Page_Load. It is passed to
    ''' the per-user document queries and compared with row data when MMDocGrd_ICommand decides
    ''' which action buttons to show.
    ''' </summary>
    Private UserID As Integer
    ''' <summary>
    ''' Connection string and provider name are read from AppSettings on each load.
    ''' GetDocumentFileData and CreateDataItemForDocGid build new data-access objects from them, so
    ''' both must be set before any grid is built.
    ''' </summary>
    Private Connection As String
    Private Provider As String
    ''' <summary>
    ''' These data-access objects are created in Page_Load. GetDocumentFileData replaces oDocument
    ''' and oCommonFunction with new instances each time a grid row is formatted.
    ''' </summary>
    Private oDocument As MM_Document.Document
    Private oCommonFunction As MM_CommonFunctions.CommonFunctions
    Private oSearch As MM_Searches.Search
    ''' <summary>
    ''' Holds the grid built by the single-list views: checked out, created, last submitted and
    ''' review/approve. The tree and granted views use local grids instead. Handlers are attached
    ''' with AddHandler on each new instance, not through a Handles clause.
    ''' </summary>
    Public WithEvents MMDocGrd As ZenleVan.DocGrid
    ''' <summary>
    ''' XMLDoc and MMDoc are constructed when the control instance is created, straight from
    ''' AppSettings. They therefore exist before Page_Load reads Provider and Connection.
    ''' </summary>
    Private XMLDoc As ZenleVan.ControlsXMLDocumentNodal = New ZenleVan.ControlsXMLDocumentNodal(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    Private MMDoc As MM_Document.Document = New MM_Document.Document(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    ''' <summary>
    ''' DOCXMLDataSource feeds drpDocumentAccess once on the first load and is then dropped.
    ''' DOCXMLOwnedNodeDataSource holds the same XML string until LoadUserOwnedByNode edits and
    ''' binds it.
    ''' </summary>
    Dim DOCXMLDataSource As XmlDataSource
    ''' <summary>
    ''' Nodal_ID and NodalID both take the Nodal_ID query value. NodalID is the copy used in the
    ''' redirect URLs. Both stay 0 when the query value is missing or empty.
    ''' </summary>
    Dim Nodal_ID As Integer
    Dim DOCXMLOwnedNodeDataSource As XmlDataSource
    ''' <summary>
    ''' Queue of comma-separated node paths below the starting node. The tree walk fills it and the
    ''' CreateDataItemForDocGid methods read it. Each walk replaces it with a new queue.
    ''' </summary>
    Dim NodeArrQue As Queue
    ''' <summary>
    ''' Document references granted to the user that are not on any node from XMLGridDataString.
    ''' PopulateGrantedDocument fills it.
    ''' </summary>
    Dim GrantedDocListQue As Queue
    Protected NodalID As Integer
    ''' <summary>
    ''' Working copy of a result table, extended with a CHECKED_STATUS column before it is copied
    ''' into SharedValues.SharedDocCheckedNodalDT.
    ''' </summary>
    Private TempDT As DataTable
    Dim TemplateName As String = ""
    ''' <summary>
    ''' File bytes of the document last passed to GetDocumentFileData. MMDocGrd_ICommand reads their
    ''' length right after that call to build the check-out click script.
    ''' </summary>
    Dim Template As Byte()
    Protected UserType As String
    '**** Page events *********

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled error in this control sends the browser to the shared exception page
        ' instead of showing the error.
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' DM in the query string changes the layout before the controls load. MIN registers a
        ' client script that collapses three table cells, at most once per request because of the
        ' registration check. MAX redirects to the full-page document view.
        Dim cs As ClientScriptManager = Page.ClientScript()
        'Checks if document details page needs to be maximised or minimised.
        If Not IsNothing(Request.QueryString("DM")) Then

            If Request.QueryString("DM") = "MIN" Then
                If Not cs.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindowNodal") Then
                    cs.RegisterStartupScript(Me.GetType(), "MinimizeWindowNodal", "javascript:MinimizeWindowNodal('TDData0','TDData','TDData2');", True)
                End If

            ElseIf Request.QueryString("DM") = "MAX" Then

                If Request.QueryString("Nodal_ID") <> "" Then
                    ' The query value is converted implicitly to Integer, so a non-numeric
                    ' Nodal_ID throws here and Page_Error takes over.
                    Nodal_ID = Request.QueryString("Nodal_ID")
                    NodalID = Nodal_ID
                End If
                ' When Nodal_ID is absent, NodalID keeps its default of 0 and the redirect carries
                ' Nodal_ID=0. The FEV parameter added here is the flag that every FEV check in
                ' this control tests.
                Response.Redirect("./MaxNodalDoc.aspx?FEV=DOC&Nodal_ID=" & NodalID)
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The identity name is converted implicitly to Integer, so it must hold the numeric user
        ' ID.
        UserID = Page.User.Identity.Name
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        ' Registers this control's type with AjaxPro so client script can call
        ' AddDeleteDocNoOnCheckedChanged.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Nodal_Display_Documents))

        ' New data-access objects are built on every request from the provider and connection
        ' string just read.
        oDocument = New MM_Document.Document(Provider, Connection)
        oCommonFunction = New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        oSearch = New MM_Searches.Search(Provider, Connection)
        ' Session("UserType") must be set, because ToString on a missing session value throws.
        UserType = Session("UserType").ToString.ToUpper()

        If Request.QueryString("Nodal_ID") <> "" Then
            Nodal_ID = Request.QueryString("Nodal_ID")
            NodalID = Nodal_ID
        End If
        ' The "no document checked" warning is hidden on every request. Only UpdateBulkStatus
        ' shows it again, when nothing is ticked.
        lblNoDocChecked.Visible = False
        Dim xmldatastr As String

        ' On the first request this binds the access dropdown from XML, fills the class dropdown
        ' and shows the current node's documents. On postbacks the grid is rebuilt from ViewState
        ' instead.
        If (Not Page.IsPostBack) Then
            DOCXMLDataSource = New XmlDataSource
            ' Caching is switched off so each first load reads the node XML fresh for this node
            ' and user.
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"
            ' The same XML string feeds both the access dropdown and the owning-node dropdown.
            ' LoadUserOwnedByNode later edits the owning-node copy.
            xmldatastr = XMLDoc.XMLComboDataString(Nodal_ID, UserID, True, False)
            DOCXMLDataSource.Data = xmldatastr
            DOCXMLOwnedNodeDataSource = New XmlDataSource
            DOCXMLOwnedNodeDataSource.Data = xmldatastr
            drpDocumentAccess.DataSource = DOCXMLDataSource
            drpDocumentAccess.DataTextField = "Name"
            drpDocumentAccess.DataValueField = "ID"

            drpDocumentAccess.DataBind()
            ' Setting the field to Nothing drops the reference once the dropdown is bound. The
            ' items live on in the dropdown's own state.
            DOCXMLDataSource = Nothing
            ListDocumentClass()
            ' The class filter cell is shown on every page except NodalDisplay.aspx. The URL path
            ' is upper-cased, so the match ignores case.
            If Not Request.Url.AbsolutePath.ToUpper.Contains("NODALDISPLAY.ASPX") Then
                TDdrpDocumentClass.Visible = True
            End If

            ' The first grid is the node-tree view, the same view as access value -5, built before
            ' any DTV or DAV preset is applied.
            ShowDocForTheNode()
            If Not IsNothing(Request.QueryString("FEV")) Then
                ' The owning-node dropdown is filled only when FEV is present. UpdateBulkStatus
                ' reads its selection.
                LoadUserOwnedByNode()
            End If
            ' DTV and DAV preset the type and access dropdowns from the query string, and each
            ' preset rebuilds the grid. With both present the grid is built twice, and the second
            ' build runs with both presets applied.
            If Not IsNothing(Request.QueryString("DTV")) Then
                drpDocumentType.SelectedValue = Request.QueryString("DTV")
                BindGrid_ComboSelectIndexChanged()
            End If
            If Not IsNothing(Request.QueryString("DAV")) Then
                drpDocumentAccess.SelectedValue = Request.QueryString("DAV")
                BindGrid_ComboSelectIndexChanged()
            End If

        Else
            ' Dynamically added grids do not survive between requests. On postback the grid for
            ' the mode stored in ViewState("DocumentNode") is rebuilt here so its button events
            ' can fire. This runs only while the dropdown still equals the stored mode; after a
            ' change, drpDocumentAccess_SelectedIndexChanged builds the new view. Mode -6 rebuilds
            ' nothing here, and any other value is treated as a node ID. And is not short-circuit,
            ' so the stored value must already exist.
            If drpDocumentAccess.SelectedValue = CType(Me.ViewState("DocumentNode"), String) And Me.ViewState("DocumentNode").ToString = "-1" Then
                ShowDocCheckedOutToMe()
            ElseIf drpDocumentAccess.SelectedValue = CType(Me.ViewState("DocumentNode"), String) And Me.ViewState("DocumentNode").ToString = "-2" Then
                ShowDocCreatedByMe()
            ElseIf drpDocumentAccess.SelectedValue = CType(Me.ViewState("DocumentNode"), String) And Me.ViewState("DocumentNode").ToString = "-3" Then
                ShowDocLastSubmittedByMe()
            ElseIf drpDocumentAccess.SelectedValue = CType(Me.ViewState("DocumentNode"), String) And Me.ViewState("DocumentNode").ToString = "-4" Then
                ShowDocNeedToReviewApprove()
            ElseIf drpDocumentAccess.SelectedValue = CType(Me.ViewState("DocumentNode"), String) And Me.ViewState("DocumentNode").ToString = "-5" Then
                ShowDocForTheNode()
            ElseIf drpDocumentAccess.SelectedValue = CType(Me.ViewState("DocumentNode"), String) And Me.ViewState("DocumentNode").ToString = "-6" Then

            ElseIf drpDocumentAccess.SelectedValue = CType(Me.ViewState("DocumentNode"), String) Then
                TraverseNodeTreeForNode()
            End If
        End If
        ' The grant check uses Session("userid"), not the identity-derived UserID.
        Dim User_ID As Integer
        User_ID = Session("userid")
        ' The grant type for this node is kept in ViewState. A value of "V" hides the new-document
        ' button; any other value shows it.
        ViewState("GRANTTYPEDT") = oCommonFunction.GET_GRANT_FOR_NODE(User_ID, "N", NodalID)

        If ViewState("GRANTTYPEDT") = "V" Then
            NewNodeBtn.Visible = False
        Else
            NewNodeBtn.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Appends an "All" row with value -1 to the document classes and preselects it. The grid
    ''' queries turn -1 into Nothing, which means no class filter. Any failure leaves the dropdown
    ''' unbound, and no error is shown.
    ''' </summary>
    Private Sub ListDocumentClass()
        Dim docDT As New DataTable
        Try
            docDT = MMDoc.Select_Document_Class()
            drpDocumentClass.DataValueField = "DOC_CLASS"
            drpDocumentClass.DataTextField = "CLASS_DESC"
            Dim tempRow As DataRow = docDT.NewRow
            ' The new row is filled by position, so this assumes column 0 of Select_Document_Class
            ' is DOC_CLASS and column 1 is CLASS_DESC.
            tempRow.Item(1) = "All"
            tempRow.Item(0) = "-1"
            docDT.Rows.Add(tempRow)

            drpDocumentClass.DataSource = docDT
            drpDocumentClass.DataBind()
            drpDocumentClass.SelectedValue = "-1"
        Catch ex As Exception

        End Try
    End Sub

#Region "login Properties Nodal"

#Region "Check Out "
    ''' <summary>
    ''' Lists the documents checked out to the user under Nodal_ID as a single grid, filtered by
    ''' type and class. A -1 in either dropdown is passed as Nothing, meaning no filter. The
    ''' created, last-submitted and review/approve views repeat this shape.
    ''' </summary>
    Private Sub ShowDocCheckedOutToMe()
        MMDocGrd = New ZenleVan.DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True
        Dim docDT As DataTable = oDocument.Select_Document_Checkedout_To_Me_Node(UserID, Nodal_ID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue))
        ' In the FEV view, and only while UpdateStatus is "N", the tick-tracking table is rebuilt
        ' from the new results with every row unticked. AddDeleteDocNoOnCheckedChanged toggles
        ' this table and UpdateBulkStatus reads it. Any other UpdateStatus value keeps the ticks
        ' from earlier requests.
        If (Not IsNothing(Request.QueryString("FEV")) AndAlso UpdateStatus.Value = "N") Then
            SharedValues.SharedDocCheckedNodalDT = New DataTable
            TempDT = docDT.Copy
            TempDT.Columns.Add("CHECKED_STATUS", GetType(String))
            Dim i As Integer
            For i = 0 To TempDT.Rows.Count - 1
                TempDT.Rows(i)("CHECKED_STATUS") = "N"
            Next
            SharedValues.SharedDocCheckedNodalDT = TempDT.Copy
            SharedValues.SharedDocCheckedNodalDT.AcceptChanges()
        End If
        ' SharedSearchDoc is replaced, not merged, with the document IDs from this result.
        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(docDT)
        Dim i2 As Integer
        ' The loop bound is read once, so removing item 0 Count times empties the panel. With 3
        ' controls, it removes at index 0 three times.
        For i2 = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        ' SetActionImage adds the grid to MMPanel itself. An empty result therefore leaves the
        ' panel empty and shows the no-document label.
        If docDT.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, docDT)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If
        ' Storing the mode lets Page_Load rebuild this same view on the next postback.
        Me.ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
    End Sub

    ''' <summary>
    ''' Builds the owning-node dropdown from the XML captured in Page_Load. It must run on the first
    ''' load, while DOCXMLOwnedNodeDataSource still holds that data; the method sets the field to
    ''' Nothing after binding.
    ''' </summary>
    Private Sub LoadUserOwnedByNode()
        Dim strXMLData As String = ""
        Try
            strXMLData = DOCXMLOwnedNodeDataSource.Data
            ' Removes every occurrence of the 275-character run that starts at the first
            ' "<Node-5". If "<Node-5" is missing, or fewer than 275 characters follow it,
            ' Substring throws and the empty Catch leaves drpOwningNode unbound.
            strXMLData = strXMLData.Replace(strXMLData.Substring(strXMLData.IndexOf("<Node-5"), 275), "")
            ' Inserts a "Select Node" entry with ID -1 as the first child of <Head>.
            ' UpdateBulkStatus skips the owning-node change while -1 is selected.
            strXMLData = strXMLData.Replace("<Head>", "<Head><Node0 ID='-1' NON_FMT_NAME='------Select Node------' Name='------Select Node------'/>")
            DOCXMLOwnedNodeDataSource.Data = strXMLData
            drpOwningNode.DataSource = DOCXMLOwnedNodeDataSource
            drpOwningNode.DataTextField = "Name"
            drpOwningNode.DataValueField = "ID"
            drpOwningNode.DataBind()
            DOCXMLOwnedNodeDataSource = Nothing
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Created By Me"

    ''' <summary>
    ''' Same flow as ShowDocCheckedOutToMe, for documents created by the user. Without FEV, hidden
    ''' documents are excluded by passing "N". With FEV, chkShowHiddenDoc chooses between "Y" and
    ''' "N".
    ''' </summary>
    Private Sub ShowDocCreatedByMe()
        MMDocGrd = New ZenleVan.DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True
        Dim docDT As DataTable
        If IsNothing(Request.QueryString("FEV")) Then
            docDT = oDocument.Select_Document_Created_By_Me_Nodal(UserID, Nodal_ID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
        Else
            docDT = oDocument.Select_Document_Created_By_Me_Nodal(UserID, Nodal_ID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
        End If
        If (Not IsNothing(Request.QueryString("FEV")) AndAlso UpdateStatus.Value = "N") Then
            SharedValues.SharedDocCheckedNodalDT = New DataTable
            TempDT = docDT.Copy
            TempDT.Columns.Add("CHECKED_STATUS", GetType(String))
            Dim i As Integer
            For i = 0 To TempDT.Rows.Count - 1
                TempDT.Rows(i)("CHECKED_STATUS") = "N"
            Next
            SharedValues.SharedDocCheckedNodalDT = TempDT.Copy
            SharedValues.SharedDocCheckedNodalDT.AcceptChanges()
        End If
        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(docDT)
        Dim i2 As Integer
        For i2 = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If docDT.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, docDT)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If

        Me.ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
    End Sub

    ''' <summary>
    ''' Used when a real node ID is selected in drpDocumentAccess. Walks the child structure
    ''' depth-first, queues the path to every descendant, then calls CreateDataItemForDocGid to show
    ''' one grid per node. For node 10 with children 11 and 12, where 11 has child 13, the queue
    ''' becomes "10,11", "10,11,13", "10,12". A node without children queues nothing.
    ''' </summary>
    Private Sub TraverseNodeTreeForNode()
        Dim DT_ChildNodes As DataTable
        Dim Rettoken As String
        Dim ParentString As String = ""
        NodeArrQue = New Queue
        ParentString = drpDocumentAccess.SelectedValue
        DT_ChildNodes = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(drpDocumentAccess.SelectedValue, Nothing, False)

        If Not DT_ChildNodes Is Nothing AndAlso DT_ChildNodes.Rows.Count > 0 Then
            ' The single-child and multi-child branches queue the same strings. Both append
            ' ",child" to the parent path and recurse.
            If DT_ChildNodes.Rows.Count = 1 Then
                ParentString = ParentString & "," & DT_ChildNodes.Rows(0).Item("NODE_TO").ToString
                NodeArrQue.Enqueue(ParentString)
                NodeRecursionForNodalTree(DT_ChildNodes.Rows(0).Item("Node_To"), ParentString)
            Else
                For Each row As DataRow In DT_ChildNodes.Rows
                    Rettoken = ParentString
                    Rettoken += "," & row.Item("NODE_TO")
                    NodeArrQue.Enqueue(Rettoken)
                    NodeRecursionForNodalTree(row.Item("NODE_TO"), Rettoken)
                Next
            End If
        End If
        CreateDataItemForDocGid()

    End Sub

    ''' <summary>
    ''' For each child of Node_Num, extends the path, queues it and recurses before moving to the
    ''' next sibling, which gives pre-order. Recursion stops only at nodes with no children, so the
    ''' structure must not contain a cycle. ParentString is ByVal, so appending to it does not
    ''' change the caller's path.
    ''' </summary>
    Private Sub NodeRecursionForNodalTree(ByVal Node_Num As Integer, ByVal ParentString As String)
        Dim DT_ChildNodes As DataTable
        Dim Rettoken As String
        DT_ChildNodes = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(Node_Num, Nothing, False)

        If Not DT_ChildNodes Is Nothing AndAlso DT_ChildNodes.Rows.Count > 0 Then
            If DT_ChildNodes.Rows.Count = 1 Then
                ParentString = ParentString & "," & DT_ChildNodes.Rows(0).Item("NODE_TO").ToString
                NodeArrQue.Enqueue(ParentString)
                NodeRecursionForNodalTree(DT_ChildNodes.Rows(0).Item("Node_To"), ParentString)
            Else
                For Each row As DataRow In DT_ChildNodes.Rows
                    Rettoken = ParentString
                    Rettoken += "," & row.Item("NODE_TO")
                    NodeArrQue.Enqueue(Rettoken)
                    NodeRecursionForNodalTree(row.Item("NODE_TO"), Rettoken)
                Next
            End If
        End If

    End Sub

#End Region

#Region "Last Submitted By Me"
    ''' <summary>
    ''' Same flow as ShowDocCreatedByMe, listing the documents last submitted by the user.
    ''' </summary>
    Private Sub ShowDocLastSubmittedByMe()
        MMDocGrd = New ZenleVan.DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True
        Dim docDT As DataTable
        If IsNothing(Request.QueryString("FEV")) Then
            docDT = oDocument.Select_Document_Last_Submitted_By_Me_Nodal(UserID, Nodal_ID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
        Else
            docDT = oDocument.Select_Document_Last_Submitted_By_Me_Nodal(UserID, Nodal_ID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
        End If
        If (Not IsNothing(Request.QueryString("FEV")) AndAlso UpdateStatus.Value = "N") Then
            SharedValues.SharedDocCheckedNodalDT = New DataTable
            TempDT = docDT.Copy
            TempDT.Columns.Add("CHECKED_STATUS", GetType(String))
            Dim i As Integer
            For i = 0 To TempDT.Rows.Count - 1
                TempDT.Rows(i)("CHECKED_STATUS") = "N"
            Next
            SharedValues.SharedDocCheckedNodalDT = TempDT.Copy
            SharedValues.SharedDocCheckedNodalDT.AcceptChanges()
        End If
        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(docDT)
        Dim i2 As Integer
        For i2 = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If docDT.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, docDT)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If

        Me.ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
    End Sub
#End Region

#Region "Granted Documents"
    ''' <summary>
    ''' Shows one grid per granted document that does not sit on any node from XMLGridDataString.
    ''' Only the first grid shows headers. Grids with no rows are not added to MMPanel, and the
    ''' panel is not cleared here first.
    ''' </summary>
    Private Sub ShowGrantedDocument()
        Dim DocFound As Boolean = True
        PopulateGrantedDocument()
        Dim DT_GridData As DataTable
        Dim MMDocGrd As ZenleVan.DocGrid
        ' Copies the queue into a string array so entries can be indexed. The queue itself is left
        ' intact.
        Dim strGrantedDocArr As Array = Array.CreateInstance(GetType(String), GrantedDocListQue.Count)
        GrantedDocListQue.CopyTo(strGrantedDocArr, 0)
        If strGrantedDocArr.Length > 0 Then
            For cnt2 As Integer = 0 To strGrantedDocArr.Length - 1
                If drpDocumentType.SelectedValue = "-1" Then
                    ' Without a type filter, SEL_GRANTED_DOC_DETAIL is used. With a type filter,
                    ' the entry is passed to Select_Document_On_Nodes.
                    DT_GridData = oDocument.SEL_GRANTED_DOC_DETAIL(strGrantedDocArr(cnt2), Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue))
                Else
                    DT_GridData = oDocument.Select_Document_On_Nodes(strGrantedDocArr(cnt2), drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "")
                End If
                MMDocGrd = New ZenleVan.DocGrid
                AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
                AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
                MMDocGrd.VisibleGridHeader = True
                MMDocGrd.HeaderText = "Granted Document"
                MMDocGrd.VisibleHeader = True
                If Not DT_GridData Is Nothing Then
                    If cnt2 > 0 Then
                        MMDocGrd.VisibleGridHeader = False
                        MMDocGrd.VisibleHeader = False
                    End If
                    ' DocFound is overwritten on each pass, so the label follows the last entry
                    ' whose query returned a table. For example, results of 2 rows then 0 rows end
                    ' with DocFound False and the label shown.
                    If DT_GridData.Rows.Count > 0 Then
                        SetActionImage(MMDocGrd, DT_GridData)
                        DocFound = True
                    Else
                        DocFound = False
                    End If
                End If

            Next
            If Not DocFound Then
                lblNoDocument.Visible = True
            Else
                lblNoDocument.Visible = False
            End If
        Else
            ' An empty grant list shows the no-document label.
            lblNoDocument.Visible = True
        End If

    End Sub
#End Region

#Region "Need to Review /Approve"
    ''' <summary>
    ''' Renders the selected node and then every path in NodeArrQue as separate grids, so
    ''' TraverseNodeTreeForNode must fill the queue first. It also merges the IDs found into
    ''' SharedSearchDoc. In the FEV view it rebuilds the tick table from all nodes shown.
    ''' </summary>
    Private Sub CreateDataItemForDocGid()
        Dim DOC_ID_Arr As ArrayList
        Dim DocRowCount As Integer
        Dim DT_GridData As DataTable
        Dim RowData As DataRow
        Dim MMDocGrd As ZenleVan.DocGrid
        Dim nodeDesc As String = " "
        Dim GrantedNodeArrList As ArrayList = New ArrayList
        Dim oCommonFunction As New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        Dim k, j, l As Integer
        Dim strnodeArr As String
        Dim NodeArr() As String
        ' SharedChildDoc is reset to an empty table with ChildNo and DocList columns on each run.
        ' This method adds no rows to it.
        SharedValues.SharedChildDoc = New DataTable
        SharedValues.SharedChildDoc.Columns.Add("ChildNo", GetType(Integer))
        SharedValues.SharedChildDoc.Columns.Add("DocList", GetType(String))
        For k = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        ' The top grid uses the dropdown's node with the type and class filters. Only in the FEV
        ' view does the hidden checkbox apply and the node join GrantedNodeArrList.
        If drpDocumentType.SelectedValue = "-1" Then
            If IsNothing(Request.QueryString("FEV")) Then
                DT_GridData = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
            Else
                DT_GridData = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                GrantedNodeArrList.Add(drpDocumentAccess.SelectedValue)
            End If
        Else
            If IsNothing(Request.QueryString("FEV")) Then
                DT_GridData = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
            Else
                DT_GridData = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                GrantedNodeArrList.Add(drpDocumentAccess.SelectedValue)
            End If
        End If
        ' IDs are merged into SharedSearchDoc, skipping any already present. SharedSearchDoc is
        ' not reset here, so it keeps whatever a previous view assigned.
        DOC_ID_Arr = oSearch.GetSerchItem(DT_GridData)
        For j = 0 To DOC_ID_Arr.Count - 1
            If Not SharedValues.SharedSearchDoc.Contains(DOC_ID_Arr(j)) Then
                SharedValues.SharedSearchDoc.Add(DOC_ID_Arr(j))
            End If
        Next
        ' Rows(0) assumes the node exists; a node with no info row throws here.
        RowData = oCommonFunction.SELECT_MMNODES_INFO_FOR_NODE(drpDocumentAccess.SelectedValue).Rows(0)
        nodeDesc = RowData.Item("Node_Desc")
        ' The top grid hides its section header. Its label joins the node name and count with no
        ' space, for example "Sales(3)".
        If DT_GridData.Rows.Count > 0 Then
            MMDocGrd = New ZenleVan.DocGrid()

            AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
            AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
            RowData = oCommonFunction.SELECT_MMNODES_INFO_FOR_NODE(drpDocumentAccess.SelectedValue).Rows(0)
            DocRowCount = DT_GridData.Rows.Count
            MMDocGrd.HeaderText = "" & nodeDesc & "(" & DocRowCount & ")"
            MMDocGrd.VisibleGridHeader = True
            MMDocGrd.VisibleHeader = False
            MMDocGrd.Binded = False
            MMDocGrd.HideAllOnMinimize = False
            SetActionImage(MMDocGrd, DT_GridData)
            lblNoDocument.Visible = False
        Else

            lblNoDocument.Visible = True
        End If

        ' Each queued path becomes one grid. The header chains the node names with "->", and
        ' documents are read only for the last node in the path. For example, "10,11,13" shows
        ' node 13's documents under the names of 10, 11 and 13 joined by "->".
        Dim GrantNodeArr As Array = Array.CreateInstance(GetType(String), NodeArrQue.Count)
        NodeArrQue.CopyTo(GrantNodeArr, 0)
        For l = 0 To GrantNodeArr.Length - 1
            If GrantNodeArr(l) IsNot Nothing Then
                strnodeArr = GrantNodeArr(l)
                NodeArr = strnodeArr.Split(",")
                nodeDesc = ""
                For jo As Integer = 0 To NodeArr.Length - 1
                    RowData = oCommonFunction.SELECT_MMNODES_INFO_FOR_NODE(NodeArr(jo)).Rows(0)
                    If Trim(nodeDesc).Length > 0 Then
                        nodeDesc = nodeDesc & "->" & RowData.Item("Node_Desc")
                    Else
                        nodeDesc = RowData.Item("Node_Desc")
                    End If
                Next
                If drpDocumentType.SelectedValue = "-1" Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), Nothing, "N", "")
                    Else
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), Nothing, IIf(chkShowHiddenDoc.Checked = True, "Y", "N"), "")
                        ' In the FEV view each child node is also collected so the tick table
                        ' covers it.
                        GrantedNodeArrList.Add(NodeArr(NodeArr.Length - 1))
                    End If
                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), drpDocumentType.SelectedValue, "N", "")
                    Else
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), drpDocumentType.SelectedValue, IIf(chkShowHiddenDoc.Checked = True, "Y", "N"), "")
                        GrantedNodeArrList.Add(NodeArr(NodeArr.Length - 1))
                    End If
                End If
                DOC_ID_Arr = oSearch.GetSerchItem(DT_GridData)
                For j = 0 To DOC_ID_Arr.Count - 1
                    If Not SharedValues.SharedSearchDoc.Contains(DOC_ID_Arr(j)) Then
                        SharedValues.SharedSearchDoc.Add(DOC_ID_Arr(j))
                    End If
                Next
                MMDocGrd = New ZenleVan.DocGrid()
                AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
                AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
                MMDocGrd.VisibleGridHeader = True
                MMDocGrd.VisibleHeader = True
                MMDocGrd.Binded = False
                MMDocGrd.HeaderText = nodeDesc
                ' Child grids with rows get a header such as "Sales (3)" and are added by
                ' SetActionImage. Empty ones get "(0)" and are added directly, so every path still
                ' shows a section.
                If DT_GridData.Rows.Count > 0 Then
                    DocRowCount = DT_GridData.Rows.Count
                    MMDocGrd.HeaderText = "" & nodeDesc & " (" & DocRowCount & ")"
                    SetActionImage(MMDocGrd, DT_GridData)
                Else
                    MMDocGrd.HeaderText = "" & nodeDesc & " (0)"
                    MMPanel.Controls.Add(MMDocGrd)
                End If

            End If
        Next
        ' In the FEV view the collected node IDs are joined into one comma list; nodes 10, 11 and
        ' 13 give "10,11,13". GetDOCForNODES then loads their documents for the tick table, which
        ' is rebuilt only while UpdateStatus is "N".
        If (Not IsNothing(Request.QueryString("FEV"))) Then
            If GrantedNodeArrList.Count > 0 Then
                Dim strGranteNodeId As String
                For GrantedIndex As Integer = 0 To GrantedNodeArrList.Count - 1
                    If GrantedIndex = 0 Then
                        strGranteNodeId = GrantedNodeArrList.Item(GrantedIndex)
                    Else
                        strGranteNodeId = strGranteNodeId & "," & GrantedNodeArrList.Item(GrantedIndex)
                    End If
                Next
                Dim UserUpperLvlNodes As DataTable
                UserUpperLvlNodes = oDocument.GetDOCForNODES(strGranteNodeId)
                If UpdateStatus.Value = "N" Then
                    SharedValues.SharedDocCheckedNodalDT = New DataTable
                    TempDT = UserUpperLvlNodes.Copy
                    TempDT.Columns.Add("CHECKED_STATUS", GetType(String))
                    Dim intGrid As Integer
                    For intGrid = 0 To TempDT.Rows.Count - 1
                        TempDT.Rows(intGrid)("CHECKED_STATUS") = "N"
                    Next
                    SharedValues.SharedDocCheckedNodalDT = TempDT.Copy
                    SharedValues.SharedDocCheckedNodalDT.AcceptChanges()
                End If
            End If
        End If
        Me.ViewState("DocumentNode") = drpDocumentAccess.SelectedValue

    End Sub

    ''' <summary>
    ''' Variant of CreateDataItemForDocGid for the node from the query string, called by
    ''' ShowDocForTheNode after it fills NodeArrQue. Selection -5 maps to Nodal_ID, and the top
    ''' header always uses Nodal_ID's name. Child grids are numbered through ChildNo from 1.
    ''' Child-node queries pass Nothing where the top query passes the class filter.
    ''' </summary>
    Private Sub CreateDataItemForDocGid_Nodal()
        Dim DOC_ID_Arr As ArrayList
        Dim DocRowCount As Integer
        Dim DT_GridData As DataTable
        Dim RowData As DataRow
        Dim MMDocGrd As ZenleVan.DocGrid
        Dim nodeDesc As String = " "
        Dim GrantedNodeArrList As ArrayList = New ArrayList
        Dim oCommonFunction As New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        Dim k, j, l As Integer
        Dim strnodeArr As String
        Dim NodeArr() As String
        For k = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If drpDocumentType.SelectedValue = "-1" Then
            If IsNothing(Request.QueryString("FEV")) Then
                ' IIf evaluates both branches but passes one value. -5 means this page's node; any
                ' other selection is used as the node ID.
                DT_GridData = oDocument.Select_Document_On_Nodes(IIf(drpDocumentAccess.SelectedValue = "-5", Nodal_ID, drpDocumentAccess.SelectedValue), Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
            Else
                DT_GridData = oDocument.Select_Document_On_Nodes(IIf(drpDocumentAccess.SelectedValue = "-5", Nodal_ID, drpDocumentAccess.SelectedValue), Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                ' In the FEV view the tick table is based on Nodal_ID, whichever node the dropdown
                ' shows.
                GrantedNodeArrList.Add(Nodal_ID)
            End If
        Else
            If IsNothing(Request.QueryString("FEV")) Then
                DT_GridData = oDocument.Select_Document_On_Nodes(IIf(drpDocumentAccess.SelectedValue = "-5", Nodal_ID, drpDocumentAccess.SelectedValue), drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
            Else
                DT_GridData = oDocument.Select_Document_On_Nodes(IIf(drpDocumentAccess.SelectedValue = "-5", Nodal_ID, drpDocumentAccess.SelectedValue), drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                GrantedNodeArrList.Add(Nodal_ID)
            End If
        End If
        DOC_ID_Arr = oSearch.GetSerchItem(DT_GridData)
        For j = 0 To DOC_ID_Arr.Count - 1
            If Not SharedValues.SharedSearchDoc.Contains(DOC_ID_Arr(j)) Then
                SharedValues.SharedSearchDoc.Add(DOC_ID_Arr(j))
            End If
        Next
        ' Same Rows(0) rule: Nodal_ID must have an info row, including when it is 0 because no
        ' Nodal_ID was given.
        RowData = oCommonFunction.SELECT_MMNODES_INFO_FOR_NODE(Nodal_ID).Rows(0)
        nodeDesc = RowData.Item("Node_Desc")
        If DT_GridData.Rows.Count > 0 Then
            MMDocGrd = New ZenleVan.DocGrid()
            AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
            AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
            RowData = oCommonFunction.SELECT_MMNODES_INFO_FOR_NODE(Nodal_ID).Rows(0)
            DocRowCount = DT_GridData.Rows.Count
            MMDocGrd.HeaderText = "" & nodeDesc & "(" & DocRowCount & ")"
            MMDocGrd.VisibleGridHeader = True
            MMDocGrd.VisibleHeader = False
            MMDocGrd.Binded = False
            MMDocGrd.HideAllOnMinimize = False
            SetActionImage(MMDocGrd, DT_GridData)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If

        Dim GrantNodeArr As Array = Array.CreateInstance(GetType(String), NodeArrQue.Count)
        NodeArrQue.CopyTo(GrantNodeArr, 0)
        For l = 0 To GrantNodeArr.Length - 1
            If GrantNodeArr(l) IsNot Nothing Then
                strnodeArr = GrantNodeArr(l)
                NodeArr = strnodeArr.Split(",")
                nodeDesc = ""
                For jo As Integer = 0 To NodeArr.Length - 1
                    RowData = oCommonFunction.SELECT_MMNODES_INFO_FOR_NODE(NodeArr(jo)).Rows(0)
                    If Trim(nodeDesc).Length > 0 Then
                        nodeDesc = nodeDesc & "->" & RowData.Item("Node_Desc")
                    Else
                        nodeDesc = RowData.Item("Node_Desc")
                    End If
                Next
                If drpDocumentType.SelectedValue = "-1" Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), Nothing, Nothing, "N")
                    Else
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), Nothing, Nothing, IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                        GrantedNodeArrList.Add(NodeArr(NodeArr.Length - 1))
                    End If
                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), drpDocumentType.SelectedValue, Nothing, "N")
                    Else
                        DT_GridData = oDocument.Select_Document_On_Nodes(NodeArr(NodeArr.Length - 1), drpDocumentType.SelectedValue, Nothing, IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                        GrantedNodeArrList.Add(NodeArr(NodeArr.Length - 1))
                    End If
                End If
                DOC_ID_Arr = oSearch.GetSerchItem(DT_GridData)
                For j = 0 To DOC_ID_Arr.Count - 1
                    If Not SharedValues.SharedSearchDoc.Contains(DOC_ID_Arr(j)) Then
                        SharedValues.SharedSearchDoc.Add(DOC_ID_Arr(j))
                    End If
                Next
                MMDocGrd = New ZenleVan.DocGrid()
                AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
                AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
                MMDocGrd.VisibleGridHeader = True
                MMDocGrd.VisibleHeader = True
                MMDocGrd.Binded = False
                ' ChildNo numbers the child grids in queue order: the first path gets 1, the
                ' second 2, and so on.
                MMDocGrd.ChildNo = l + 1
                MMDocGrd.HeaderText = nodeDesc
                If DT_GridData.Rows.Count > 0 Then
                    DocRowCount = DT_GridData.Rows.Count
                    MMDocGrd.HeaderText = "" & nodeDesc & " (" & DocRowCount & ")"
                    SetActionImage(MMDocGrd, DT_GridData)
                Else
                    MMDocGrd.HeaderText = "" & nodeDesc & " (0)"
                    MMPanel.Controls.Add(MMDocGrd)
                End If

            End If
        Next
        If (Not IsNothing(Request.QueryString("FEV"))) Then
            If GrantedNodeArrList.Count > 0 Then
                Dim strGranteNodeId As String
                For GrantedIndex As Integer = 0 To GrantedNodeArrList.Count - 1
                    If GrantedIndex = 0 Then
                        strGranteNodeId = GrantedNodeArrList.Item(GrantedIndex)
                    Else
                        strGranteNodeId = strGranteNodeId & "," & GrantedNodeArrList.Item(GrantedIndex)
                    End If
                Next
                Dim UserUpperLvlNodes As DataTable
                UserUpperLvlNodes = oDocument.GetDOCForNODES(strGranteNodeId)
                If UpdateStatus.Value = "N" Then
                    SharedValues.SharedDocCheckedNodalDT = New DataTable
                    TempDT = UserUpperLvlNodes.Copy
                    TempDT.Columns.Add("CHECKED_STATUS", GetType(String))
                    Dim intGrid As Integer
                    For intGrid = 0 To TempDT.Rows.Count - 1
                        TempDT.Rows(intGrid)("CHECKED_STATUS") = "N"
                    Next
                    SharedValues.SharedDocCheckedNodalDT = TempDT.Copy
                    SharedValues.SharedDocCheckedNodalDT.AcceptChanges()
                End If
            End If
        End If
        Me.ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
    End Sub

    ''' <summary>
    ''' Same single-grid flow, for documents waiting for the user's review or approval. While -4 is
    ''' selected, SetActionImage shows the Next Action column in place of Status.
    ''' </summary>
    Private Sub ShowDocNeedToReviewApprove()
        MMDocGrd = New ZenleVan.DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True
        Dim docDT As DataTable
        If IsNothing(Request.QueryString("FEV")) Then
            docDT = oDocument.Select_Doc_Need_Review_Approve_Nodal(UserID, Nodal_ID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
        Else

            docDT = oDocument.Select_Doc_Need_Review_Approve_Nodal(UserID, Nodal_ID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
        End If
        If (Not IsNothing(Request.QueryString("FEV")) AndAlso UpdateStatus.Value = "N") Then
            SharedValues.SharedDocCheckedNodalDT = New DataTable
            TempDT = docDT.Copy
            TempDT.Columns.Add("CHECKED_STATUS", GetType(String))
            Dim i As Integer
            For i = 0 To TempDT.Rows.Count - 1
                TempDT.Rows(i)("CHECKED_STATUS") = "N"
            Next
            SharedValues.SharedDocCheckedNodalDT = TempDT.Copy
            SharedValues.SharedDocCheckedNodalDT.AcceptChanges()
        End If
        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(docDT)
        Dim i2 As Integer
        For i2 = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If docDT.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, docDT)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If
        Me.ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
    End Sub
#End Region

#End Region

#Region "MM Document Functions for nodal"

    ''' <summary>
    ''' Sets a grid's columns and action buttons, binds dt and adds the grid to MMPanel, so callers
    ''' must not add it again. MMDocGrd_ImageClick and MMDocGrd_ICommand find cells and buttons by
    ''' position. Column order and button order here must stay in step with them.
    ''' </summary>
    Private Sub SetActionImage(ByRef dg As ZenleVan.DocGrid, ByRef dt As DataTable)
        Dim cellsRow As New Web.UI.Control
        Dim HasStatus As Boolean = False
        Dim i As Integer
        Dim cols As DataColumnCollection

        cols = dt.Columns

        For i = 0 To cols.Count - 1
            If cols(i).ColumnName = "DOC_STATUS" Then
                HasStatus = True
                Exit For
            End If
        Next
        ' Each name in this Dim gets its own new ImageButton. They go into cellsRow in this order:
        ' watch, read, properties, check in, check out, grant, delete, then the optional tick box.
        ' MMDocGrd_ICommand reaches them at even positions 0 to 12 in the rendered Actions cell,
        ' and its ID checks at positions 8 and 12 depend on this order.
        Dim BlueEyeImg, ReadingBookImg, CheckOutImg, CheckInImg, DocumentPropImg, DeleteImg As New ImageButton

        BlueEyeImg.ID = "MMBlueEyeImg"
        BlueEyeImg.ImageUrl = "~/images/eye_Icon.gif"
        BlueEyeImg.ToolTip = "Click to watch document "
        cellsRow.Controls.Add(BlueEyeImg)

        ReadingBookImg.ID = "MMReadInImg"
        ReadingBookImg.ImageUrl = "~/images/book_Icon.gif"
        ReadingBookImg.ToolTip = "click to read the document."
        cellsRow.Controls.Add(ReadingBookImg)

        DocumentPropImg.ID = "MMDocPropImg"
        DocumentPropImg.ImageUrl = "~/images/Note_2.gif"
        DocumentPropImg.ToolTip = "Click to view the document property."
        cellsRow.Controls.Add(DocumentPropImg)

        '' add cell for file type icon.

        Dim cellsRow2 As New Web.UI.Control
        ' The file-type icon gets its own column. Its "~/images/" base is completed for each row
        ' by MMDocGrd_ICommand from GetDocTypeImg.
        Dim imgDocumentType As New ImageButton
        imgDocumentType.ID = "imgDocTypeBtn"
        imgDocumentType.ImageUrl = "~/images/"
        cellsRow2.Controls.Add(imgDocumentType)

        ' This column is added before all others, so it is cell 0, where MMDocGrd_ICommand looks
        ' for the icon.
        dg.AddTemplateColumn("", cellsRow2)

        CheckInImg.ID = "MMCheckInImg"
        CheckInImg.ImageUrl = "~/images/CheckIn.gif"
        CheckInImg.ToolTip = "Click to check in the document."
        cellsRow.Controls.Add(CheckInImg)
        CheckOutImg.ID = "MMCheckOutImg"
        ' On click the button calls the client function GetUniq, which the hosting page must
        ' define.
        CheckOutImg.Attributes.Add("onclick", "javascript:GetUniq(this);")
        CheckOutImg.ImageUrl = "~/images/CheckOut.gif"
        CheckOutImg.ToolTip = "Click to check out the document."
        cellsRow.Controls.Add(CheckOutImg)
        Dim GreenLockImg As New ImageButton
        GreenLockImg.ID = "MMGrantGreenImg"
        GreenLockImg.ImageUrl = "~/images/Lock_Green_Icon.gif"
        GreenLockImg.ToolTip = "Click to provide grant."
        cellsRow.Controls.Add(GreenLockImg)

        DeleteImg.ID = "MMDeleteEyeImg"
        DeleteImg.ImageUrl = "~/images/Delete_Icon.gif"
        DeleteImg.ToolTip = "Click to delete the item."
        cellsRow.Controls.Add(DeleteImg)
        ' In the FEV view an extra custom column comes before the bound columns, and Version Date
        ' is added below. The handlers match this by reading DOC_NO from cell 2 instead of 1 and
        ' the Actions cell at 9 instead of 7.
        If Not IsNothing(Request.QueryString("FEV")) Then
            dg.AddCustomTemplateColumn()
            ' The tick box is added only when chkOption is checked, which is why
            ' chkOption_CheckedChanged rebuilds the grid.
            If Not IsNothing(Request.QueryString("FEV")) And chkOption.Checked Then
                Dim chkDocCheckPresentStatus As New CheckBox
                chkDocCheckPresentStatus.ID = "MMDocChk"
                chkDocCheckPresentStatus.ToolTip = "Tick to change the status / node belonging."
                cellsRow.Controls.Add(chkDocCheckPresentStatus)
            End If
        End If
        dg.ItemStyle = "gGridText"
        dg.HeaderStyle = "gGridHeader"
        dg.HeaderWidth = 500
        dg.HeaderSectionWidth = 100
        ' DOC_NO and NODE_NUM are bound with width 0 and the False flag. MMDocGrd_ImageClick reads
        ' the document number back from the DOC_NO cell's text.
        dg.AddBoundColumn("DOC_NO", "DOC_NO", 0, False)
        dg.AddBoundColumn("NODE_NUM", "NODE_NUM", 0, False)
        If Not IsNothing(Request.QueryString("FEV")) Then
            ' The links put DOC_NO into {0}. In the FEV view they also carry FEV=MaxNodalDoc, and
            ' the reference link passes Nval with the current node.
            dg.AddHyperlinkColumn("Doc Ref", "DOC_REF", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?FEV=MaxNodalDoc&Nval=" + CType(Me.Nodal_ID, String) + "&RefNo={0}", 20)
            dg.AddHyperlinkColumn("Description", "DOC_DESC", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?FEV=MaxNodalDoc&RefNo={0}", 40)
        Else
            dg.AddHyperlinkColumn("Doc Ref", "DOC_REF", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?RefNo={0}", 20)
            dg.AddHyperlinkColumn("Description", "DOC_DESC", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?RefNo={0}", 40)
        End If
        dg.AddBoundColumn("Version", "VERSION", 10, True)

        If Not IsNothing(Request.QueryString("FEV")) Then
            dg.AddBoundColumn("Version Date", "SUBMISSION_DATE", 20, True)
        End If
        ' -4, the review/approve view, swaps the Status column for Next Action.
        If drpDocumentAccess.SelectedValue <> "-4" Then
            dg.AddBoundColumn("Status", "DOC_STATUS_DETAIL", 30, True)
        Else
            dg.AddBoundColumn("NextAction", "NEXT_ACTION", 40, True)
        End If
        dg.AddTemplateColumn("Actions", cellsRow)
        dg.DataSource = dt
        dg.DataBind()
        ' Adding the grid here is what puts it on the page. Callers that skip SetActionImage for
        ' empty results add the grid themselves when it should still show.
        MMPanel.Controls.Add(dg)
    End Sub


    ''' <summary>
    ''' Deletes the document with this reference number through Delete_MMDocument.
    ''' </summary>
    Private Sub DELETE_DOCUMENT(ByVal REFNUMBER As Integer)
        Dim deletedoc As Integer
        deletedoc = oDocument.Delete_MMDocument(REFNUMBER)
    End Sub


    ''' <summary>
    ''' Handles every action button in these grids. The row is the button's grandparent, and the
    ''' document number is read from cell 2 in the FEV view and cell 1 otherwise. The button ID
    ''' picks the target page, and each branch ends in Response.Redirect.
    ''' </summary>
    Private Sub MMDocGrd_ImageClick(ByVal sender As Object, ByVal e As ZenleVan.MMGrid.MM_Event_Args)

        'This is the click event ( e.EventID) for the imagebuttons coming from the image column
        Dim ImageID As String
        Dim DocNo As String
        If Not IsNothing(Request.QueryString("FEV")) Then
            ' sender is typed Object, so these member calls are late-bound and fail at run time if
            ' the control tree changes shape.
            DocNo = sender.parent.parent.Cells(2).Text
        Else
            DocNo = sender.parent.parent.Cells(1).Text
        End If
        ' Handlers are attached to ImageClick on every grid, so this ID is the only thing that
        ' tells the buttons apart.
        ImageID = sender.ID.ToString()
        If ImageID = "MMDocPropImg" Then
            If Not IsNothing(Request.QueryString("FEV")) Then
                ' CType to Integer throws if the cell text is not numeric, before any redirect
                ' happens.
                Response.Redirect("Document/DocumentProperties.aspx?FEV=MaxNodalDoc&RefNo=" & CType(DocNo, Integer))
            Else
                Response.Redirect("Document/DocumentProperties.aspx?RefNo=" & CType(DocNo, Integer))
            End If

        ElseIf ImageID = "MMBlueEyeImg" Or ImageID = "MMGreenEyeImg" Then

            If Not IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("Alert/WatchDocument.aspx?FEV=MaxNodalDoc&NodalRequest=Y&Type=D&RefNo=" & CType(DocNo, Integer))
            Else
                Response.Redirect("Alert/WatchDocument.aspx?Type=D&RefNo=" & CType(DocNo, Integer))
            End If
        ElseIf ImageID = "MMReadInImg" Then

            ' Read and check-out both go to the download page. Check-out adds DOC_CHECK_OUT=Y and
            ' read adds NodalDOC=Y; neither converts DocNo to Integer.
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?NodalDOC=Y&DOC_NO=" & DocNo)
        ElseIf ImageID = "MMGrantGreenImg" Then
            If Not IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("./Common/Grant.aspx?FEV=MaxNodalDoc&GrantRef=" & DocNo & "&GrantType=D")
            Else
                Response.Redirect("./Common/Grant.aspx?GrantRef=" & DocNo & "&GrantType=D")
            End If
        ElseIf ImageID = "MMCheckOutImg" Then
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?DOC_NO=" & DocNo & "&DOC_CHECK_OUT=Y")
        ElseIf ImageID = "MMCheckInImg" Then
            If Not IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("./Document/DocumentCheckIn.aspx?FEV=MaxNodalDoc&DOC_NO=" & CType(DocNo, Integer) & "&CallerPage=MaxNodalDoc")
            Else
                Response.Redirect("./Document/DocumentCheckIn.aspx?DOC_NO=" & CType(DocNo, Integer) & "&CallerPage=Home")
            End If

        ElseIf ImageID = "MMDeleteEyeImg" Then
            ' The document is deleted before the redirect. The redirect then reloads
            ' NodalDisplay.aspx or MaxNodalDoc.aspx, depending on FEV, so the list is rebuilt from
            ' the database.
            DELETE_DOCUMENT(Integer.Parse(DocNo))
            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("NodalDisplay.aspx?Nodal_ID=" & NodalID)
            Else
                Response.Redirect("MaxNodalDoc.aspx?FEV=MaxNodalDoc&Nodal_ID=" & NodalID)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads status, reference and description through a data reader and registers a warning when
    ''' the status is "C". It then registers a confirm script naming the document and redirects to
    ''' the download page. The redirect happens only when the confirm script was not already
    ''' registered in this request.
    ''' </summary>
    Private Sub DocumentCheckOut(ByVal DOC_NO As Integer)
        Dim msg1 As String
        Dim DocStatus As String = ""
        Dim DocRef As String = ""
        Dim DocDesc As String = ""
        Dim docDT As IDataReader = oDocument.GetDocumentDetailForDoc(DOC_NO)
        Dim cs As ClientScriptManager
        If Not docDT Is Nothing Then
            ' Only the first record is read; if Read returns False, the Item calls throw.
            docDT.Read()
            DocStatus = docDT.Item("DOC_STATUS")
            DocRef = docDT.Item("DOC_REF")
            DocDesc = docDT.Item("DOC_DESC")
            docDT.Close()
        End If
        ' Status "C" adds a startup alert before the confirm script is registered.
        If DocStatus = "C" Then
            cs = Page.ClientScript()
            If Not cs.IsStartupScriptRegistered(Me.GetType(), "AlertForDocComplete") Then
                cs.RegisterStartupScript(Me.GetType(), "AlertForDocComplete", "javascript:alert('ALERT: This document is marked as Complete. You will be reverting the status of this document back to an open document.');", True)
            End If
        End If
        msg1 = ""
        msg1 = "javascript:confirm('WARNING : Are you sure you want to check out " & DocRef & " - " & DocDesc & "?');"
        cs = Page.ClientScript()
        If Not cs.IsStartupScriptRegistered(Me.GetType(), "AlertForDocCheckOut") Then
            cs.RegisterStartupScript(Me.GetType(), "AlertForDocCheckOut", msg1, True)
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?DOC_NO=" & DOC_NO)
        End If
    End Sub

    ''' <summary>
    ''' Collects every document number on the nodes returned by XMLGridDataString. It then queues
    ''' each document-type GRANT_REF granted to the user that is not among them. For example, nodes
    ''' holding documents 5 and 7, with grants 5 and 9, queue only 9.
    ''' </summary>
    Private Sub PopulateGrantedDocument()
        Dim DocNoArr As ArrayList = New ArrayList
        Dim DT_FullDocDetails As DataTable
        Dim i As Integer
        Dim DT_XMLData As DataTable
        Dim DT_GRANTED_DOC_NODELIST As DataTable
        Dim DataRowNodeNum As DataRow
        Dim j As Integer
        DT_XMLData = XMLDoc.XMLGridDataString(UserID, Nothing)
        ' "D" restricts the granted resources to documents.
        DT_GRANTED_DOC_NODELIST = oCommonFunction.SEL_GRANTED_RESOURCE_FOR_USER(UserID, "D")
        For Each DataRowNodeNum In DT_XMLData.Rows
            DT_FullDocDetails = oDocument.Select_Document_On_Nodes(DataRowNodeNum.Item("Node_Num"), Nothing, Nothing, "")
            If Not DT_FullDocDetails Is Nothing Then
                For i = 0 To DT_FullDocDetails.Rows.Count - 1
                    DocNoArr.Add(DT_FullDocDetails.Rows(i).Item("DOC_NO"))
                Next
            End If
        Next
        ' A new queue is made on each call, so entries from an earlier call never carry over.
        GrantedDocListQue = New Queue
        If Not DT_GRANTED_DOC_NODELIST Is Nothing Then
            For j = 0 To DT_GRANTED_DOC_NODELIST.Rows.Count - 1
                ' GRANT_REF is converted to Integer before the lookup. ArrayList.IndexOf compares
                ' with Equals, so a match also needs DOC_NO to come back as Integer.
                If DocNoArr.IndexOf(CInt(DT_GRANTED_DOC_NODELIST.Rows(j).Item("GRANT_REF"))) = -1 Then
                    GrantedDocListQue.Enqueue(DT_GRANTED_DOC_NODELIST.Rows(j).Item("GRANT_REF"))
                End If
            Next
        End If
    End Sub

#End Region

#Region "MM Document Functions"

    ''' <summary>
    ''' Builds an argument list of the kind window.open takes: the quoted URL with Type and RefNo,
    ''' an empty window name and a feature string. URL "W.aspx", height 300, width 400, type "D" and
    ''' RefNo 5 give 'W.aspx?Type=D&amp;RefNo=5','','width=400,height=300,status=no,...'.
    ''' </summary>
    Private Function CreateScript(ByVal URL As String, ByVal Height As Integer, ByVal Width As Integer, ByVal Type As String, ByVal RefNo As Integer, Optional ByVal GridItemID As String = "") As String
        Return "'" + URL + "?Type=" + Type + "&RefNo=" + CType(RefNo, String) + "','','width=" + CType(Width, String) + ",height=" + CType(Height, String) + ",status=no,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0';"
    End Function

#End Region
    ''' <summary>
    ''' A type filter change rebuilds the current access view with the new filter.
    ''' </summary>
    Protected Sub drpDocumentType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles drpDocumentType.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub


#Region "Update Bulk Status"
    ''' <summary>
    ''' Applies the selected status and/or owning node to every row ticked "Y" in
    ''' SharedDocCheckedNodalDT, then redirects to MaxNodalDoc.aspx so the list reloads. A dropdown
    ''' left at -1 skips that kind of change. With no ticked row, it only shows lblNoDocChecked.
    ''' </summary>
    Private Sub UpdateBulkStatus()
        Dim DocStatus As String = drpStatus.SelectedValue
        Dim DocOwnedNode As String = drpOwningNode.SelectedValue
        Dim DocStatusFound As Boolean = False
        Dim updateDT As DataTable
        Dim oldStatusString As String
        Dim j1 As Integer
        ' The first pass only checks whether any row is ticked, so nothing is written when none
        ' is.
        For j1 = 0 To SharedValues.SharedDocCheckedNodalDT.Rows.Count - 1
            If SharedValues.SharedDocCheckedNodalDT.Rows(j1)("CHECKED_STATUS").ToString.ToUpper = "Y" Then
                DocStatusFound = True
                Exit For
            End If
        Next
        If DocStatusFound Then
            lblNoDocChecked.Visible = False
            oldStatusString = ""
            Dim k As Integer
            For k = 0 To SharedValues.SharedDocCheckedNodalDT.Rows.Count - 1
                If SharedValues.SharedDocCheckedNodalDT.Rows(k)("CHECKED_STATUS").ToString.ToUpper = "Y" Then
                    If Not drpStatus.SelectedValue = "-1" Then
                        ' Choosing "H" records the row's current status as the old status, unless
                        ' it is already "H". Choosing any other status records an old status only
                        ' for rows now "H", taken from OLD_DOC_STATUS in the document detail. For
                        ' example, ticked document 5 in status "O" with "H" chosen calls
                        ' UPD_DOC_STATUS_BULK_CHANGE(5, "H", "", "O").
                        If drpStatus.SelectedValue = "H" Then
                            If Not SharedValues.SharedDocCheckedNodalDT.Rows(k)("DOC_STATUS").ToString = "H" Then
                                oldStatusString = SharedValues.SharedDocCheckedNodalDT.Rows(k)("DOC_STATUS").ToString
                            End If
                        Else
                            If SharedValues.SharedDocCheckedNodalDT.Rows(k)("DOC_STATUS").ToString = "H" Then
                                updateDT = oDocument.GetDocumentDetailForDoc(SharedValues.SharedDocCheckedNodalDT.Rows(k)("DOC_NO"))
                                oldStatusString = updateDT.Rows(0).Item("OLD_DOC_STATUS").ToString
                            End If
                        End If
                        If Not oldStatusString = "" Then
                            ' The user ID is passed only when the new status is "A"; otherwise an
                            ' empty string takes its place.
                            oDocument.UPD_DOC_STATUS_BULK_CHANGE(SharedValues.SharedDocCheckedNodalDT.Rows(k)("DOC_NO"), drpStatus.SelectedValue, IIf(DocStatus = "A", UserID, ""), oldStatusString)
                        End If
                    End If
                    If Not drpOwningNode.SelectedValue = "-1" Then
                        ' The owning-node change is independent of the status change. It runs for
                        ' each ticked row whenever a node other than -1 is chosen.
                        oDocument.UPD_DOC_OWNED_NODE_BULK_CHANGE(drpOwningNode.SelectedValue, SharedValues.SharedDocCheckedNodalDT.Rows(k)("DOC_NO"))
                    End If
                End If
            Next
            ' The redirect ends the request and reloads the FEV view, so the grids are rebuilt
            ' from the database.
            Response.Redirect("./MaxNodalDoc.aspx?FEV=DOC&Nodal_ID=" & Nodal_ID)
        Else
            lblNoDocChecked.Visible = True
        End If
    End Sub
#End Region

#Region "dropOption : Combo Select Index changed"
    ''' <summary>
    ''' Dispatches on the access dropdown. -1 to -6 are the fixed views, and any other value is
    ''' taken as a node ID whose subtree is shown. The string value is matched against the integer
    ''' cases by VB's implicit conversion. Any exception in a view is swallowed, leaving whatever
    ''' the panel held.
    ''' </summary>
    Private Sub BindGrid_ComboSelectIndexChanged()
        Try
            Select Case drpDocumentAccess.SelectedValue
                Case -1
                    ShowDocCheckedOutToMe()
                Case -2
                    ShowDocCreatedByMe()
                Case -3
                    ShowDocLastSubmittedByMe()
                Case -4
                    ShowDocNeedToReviewApprove()
                Case -5
                    ShowDocForTheNode()
                Case -6
                    ShowGrantedDocument()
                Case Else
                    TraverseNodeTreeForNode()
            End Select
            ' Records the mode again after the view runs, so Page_Load can rebuild it. An
            ' exception skips this assignment.
            Me.ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "NodeSelected/DocForLastNode function"
    ''' <summary>
    ''' Walks the subtree of NodeNum, or of Nodal_ID when NodeNum is 0 or omitted, queueing every
    ''' descendant path as TraverseNodeTreeForNode does. CreateDataItemForDocGid_Nodal then renders
    ''' the grids.
    ''' </summary>
    Private Sub ShowDocForTheNode(Optional ByVal NodeNum As Integer = 0)
        Dim DT_ChildNodes As DataTable
        Dim Rettoken As String
        Dim ParentString As String = ""
        NodeArrQue = New Queue
        If NodeNum = 0 Then
            ParentString = Nodal_ID
        Else
            ParentString = NodeNum
        End If

        ' IIf evaluates both arguments, but only the chosen node is queried.
        DT_ChildNodes = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(IIf(NodeNum = 0, Nodal_ID, NodeNum), Nothing, False)

        If Not DT_ChildNodes Is Nothing AndAlso DT_ChildNodes.Rows.Count > 0 Then
            If DT_ChildNodes.Rows.Count = 1 Then
                ParentString = ParentString & "," & DT_ChildNodes.Rows(0).Item("NODE_TO").ToString
                NodeArrQue.Enqueue(ParentString)
                NodeRecursionForNodalTree(DT_ChildNodes.Rows(0).Item("Node_To"), ParentString)
            Else
                For Each row As DataRow In DT_ChildNodes.Rows
                    Rettoken = ParentString
                    Rettoken += "," & row.Item("NODE_TO")
                    NodeArrQue.Enqueue(Rettoken)
                    NodeRecursionForNodalTree(row.Item("NODE_TO"), Rettoken)
                Next
            End If
        End If
        CreateDataItemForDocGid_Nodal()

    End Sub
#End Region

#Region "Add / Remove document number from checked dataTable"
    ''' <summary>
    ''' Called from client script through AjaxPro when a grid tick box changes. It flips
    ''' CHECKED_STATUS between "N" and "Y" on the first row whose DOC_NO matches, so "12" goes from
    ''' N to Y and back on the next call. Rows with any other value, or no match, change nothing. It
    ''' works only on SharedValues, which must already hold the table built by a grid view.
    ''' </summary>
    <AjaxPro.AjaxMethodAttribute()> _
    Public Sub AddDeleteDocNoOnCheckedChanged(ByVal DocNo As String)
        Dim j As Integer
        For j = 0 To SharedValues.SharedDocCheckedNodalDT.Rows.Count - 1
            If SharedValues.SharedDocCheckedNodalDT.Rows(j)("DOC_NO").ToString = DocNo Then
                If SharedValues.SharedDocCheckedNodalDT.Rows(j)("CHECKED_STATUS").ToString.ToUpper = "N" Then
                    SharedValues.SharedDocCheckedNodalDT.Rows(j)("CHECKED_STATUS") = "Y"
                    Exit For
                ElseIf SharedValues.SharedDocCheckedNodalDT.Rows(j)("CHECKED_STATUS").ToString.ToUpper = "Y" Then
                    SharedValues.SharedDocCheckedNodalDT.Rows(j)("CHECKED_STATUS") = "N"
                    Exit For
                End If
            End If
        Next
        ' AcceptChanges marks the toggled row as unchanged.
        SharedValues.SharedDocCheckedNodalDT.AcceptChanges()
    End Sub
#End Region

#Region "SelectedIndexChanged functions"
    ''' <summary>
    ''' A class filter change rebuilds the current access view.
    ''' </summary>
    Protected Sub drpDocumentClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles drpDocumentClass.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub


    ''' <summary>
    ''' Builds the newly chosen view. Page_Load skipped its rebuild because the selection no longer
    ''' matched the stored mode.
    ''' </summary>
    Protected Sub drpDocumentAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles drpDocumentAccess.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub
#End Region

    'Make new document button click

    Protected Sub NewDocBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewNodeBtn.Click
        ' With a node in the query string, the new document opens in FEV mode with Nval set to
        ' that node. Otherwise it opens with no node context.
        If Request.QueryString("Nodal_ID") <> "" Then
            Nodal_ID = Request.QueryString("Nodal_ID")
            Response.Redirect("./Document/DocumentProperties.aspx?FEV=MaxNodalDoc&Nval=" + CType(Nodal_ID, String))
        Else
            Response.Redirect("./Document/DocumentProperties.aspx")
        End If
    End Sub

#Region " Getting the document file type "
    ''' <summary>
    ''' Maps the document's DOC_TYPE to an icon file name. Codes 1 to 18 and 99 have icons. Any
    ''' other value, including a missing row where fileType stays 0, gives "". For example, 14 gives
    ''' "icon-Pdf.gif", so the button shows ~/images/icon-Pdf.gif.
    ''' </summary>
    Private Function GetDocTypeImg(ByVal DocNo As Integer) As String

        Dim dt As DataTable = oDocument.GetDocumentDetailForDoc(DocNo)
        Dim fileType As Integer
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                ' DOC_TYPE is converted implicitly, so a DBNull value throws here.
                fileType = dt.Rows(0).Item("DOC_TYPE")
            End If
        End If

        If fileType = 1 Then
            GetDocTypeImg = "icon-ms-word.gif"
        ElseIf fileType = 2 Then
            GetDocTypeImg = "icon-ms-excel.gif"
        ElseIf fileType = 3 Then
            GetDocTypeImg = "icon-ms-powerpoint.gif"
        ElseIf fileType = 4 Then
            GetDocTypeImg = "bitmap-images.GIF"
        ElseIf fileType = 5 Then
            GetDocTypeImg = "icon-ms-projplan.gif"
        ElseIf fileType = 6 Then
            GetDocTypeImg = "icon-ms-access.gif"
        ElseIf fileType = 7 Then
            GetDocTypeImg = "icon-sqlscript.gif"
        ElseIf fileType = 8 Then
            GetDocTypeImg = "icon-ms-visio.gif"
        ElseIf fileType = 9 Then
            GetDocTypeImg = "icon-Mindmaps.gif"
        ElseIf fileType = 10 Then
            GetDocTypeImg = "icon-CSVText.gif"
        ElseIf fileType = 11 Then
            GetDocTypeImg = "icon-xml.gif"
        ElseIf fileType = 12 Then
            GetDocTypeImg = "icon-ms-iexplorer.gif"
        ElseIf fileType = 13 Then
            GetDocTypeImg = "icon-Zip.gif"
        ElseIf fileType = 14 Then
            GetDocTypeImg = "icon-Pdf.gif"
        ElseIf fileType = 15 Then
            GetDocTypeImg = "icon-movie.gif"
        ElseIf fileType = 16 Then
            GetDocTypeImg = "icon-sound.gif"
        ElseIf fileType = 17 Then
            GetDocTypeImg = "icon-dbbackup.gif"
        ElseIf fileType = 18 Then
            GetDocTypeImg = "icon-autocad.gif"
        ElseIf fileType = 99 Then
            GetDocTypeImg = "icon-Others.gif"

        Else
            GetDocTypeImg = ""
        End If

    End Function

#End Region

    ''' <summary>
    ''' Formats data rows only. It sets the file-type icon and its link, then shows, hides or
    ''' relabels the action buttons from document state and user rights. The Actions cell is 7
    ''' without FEV and 9 with FEV, matching SetActionImage. Any exception silently stops formatting
    ''' for that row, leaving its remaining buttons as created.
    ''' </summary>
    Protected Sub MMDocGrd_ICommand(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Try
                Dim CheckOutdocUrl As String
                Dim eRDIURL As String

                ' DataItem(0) is used as the document number throughout this handler, so the first
                ' column of the query result must be DOC_NO.
                DirectCast(e.Item.Controls(0).Controls(0), ImageButton).ImageUrl = "~/images/" & GetDocTypeImg(e.Item.DataItem(0).ToString())
                DirectCast(e.Item.Controls(0).Controls(0), ImageButton).ImageUrl = "~/images/" & GetDocTypeImg(e.Item.DataItem(0).ToString())
                If Not IsNothing(Request.QueryString.Get("FEV")) Then
                    DirectCast(e.Item.Controls(0).Controls(0), ImageButton).PostBackUrl = "../Document/DocumentProperties.aspx?FEV=MaxNodalDoc&RefNo=" & CType(e.Item.DataItem(0).ToString(), Integer)
                Else
                    DirectCast(e.Item.Controls(0).Controls(0), ImageButton).PostBackUrl = "../Document/DocumentProperties.aspx?RefNo=" & CType(e.Item.DataItem(0).ToString(), Integer)
                End If
                ' The read button at position 2 is shown only when the document has stored file
                ' content.
                If Not oDocument.DocumentExistsInBLOB(e.Item.DataItem(0).ToString) Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(2), ImageButton).Visible = False
                        DirectCast(e.Item.Controls(7).Controls(2), ImageButton).Enabled = False
                    Else
                        DirectCast(e.Item.Controls(9).Controls(2), ImageButton).Visible = False
                        DirectCast(e.Item.Controls(9).Controls(2), ImageButton).Enabled = False
                    End If
                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(2), ImageButton).Visible = True
                        DirectCast(e.Item.Controls(7).Controls(2), ImageButton).Enabled = True
                    Else
                        DirectCast(e.Item.Controls(9).Controls(2), ImageButton).Visible = True
                        DirectCast(e.Item.Controls(9).Controls(2), ImageButton).Enabled = True
                    End If
                End If
                '-----------Visibility and url of document being watched-----------

                If oCommonFunction.CheckDocHasWatch(UserID, "D", e.Item.DataItem(0).ToString()) Then

                    ' A watch by this user turns the eye icon green and changes its tooltip. The
                    ' button ID stays MMBlueEyeImg.
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(0), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                        DirectCast(e.Item.Controls(7).Controls(0), ImageButton).ToolTip = "Click to view the watch."
                    Else
                        DirectCast(e.Item.Controls(9).Controls(0), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                        DirectCast(e.Item.Controls(9).Controls(0), ImageButton).ToolTip = "Click to view the watch."
                    End If

                End If

                ' The grant lock at position 10 is hidden when GRANTS_DISPLAY_LOCK_CONDITION is
                ' false. Otherwise it is shown red when GRANTS_DISPLAY_REDLOCK holds and green
                ' when it does not.
                If oCommonFunction.GRANTS_DISPLAY_LOCK_CONDITION(e.Item.DataItem(0), "D", UserID) Then
                    If oCommonFunction.GRANTS_DISPLAY_REDLOCK(e.Item.DataItem(0), "D", UserID) Then
                        If IsNothing(Request.QueryString("FEV")) Then
                            DirectCast(e.Item.Controls(7).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                            DirectCast(e.Item.Controls(7).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            DirectCast(e.Item.Controls(7).Controls(10), ImageButton).Visible = True
                        Else
                            DirectCast(e.Item.Controls(9).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                            DirectCast(e.Item.Controls(9).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            DirectCast(e.Item.Controls(9).Controls(10), ImageButton).Visible = True
                        End If

                    Else
                        If IsNothing(Request.QueryString("FEV")) Then
                            DirectCast(e.Item.Controls(7).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                            DirectCast(e.Item.Controls(7).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            DirectCast(e.Item.Controls(7).Controls(10), ImageButton).Visible = True
                        Else
                            DirectCast(e.Item.Controls(9).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                            DirectCast(e.Item.Controls(9).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            DirectCast(e.Item.Controls(9).Controls(10), ImageButton).Visible = True
                        End If
                    End If
                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(10), ImageButton).Visible = False
                    Else
                        DirectCast(e.Item.Controls(9).Controls(10), ImageButton).Visible = False
                    End If
                End If

                Dim currentOwnerNode As String = ""
                ' The text from GetDocumentSynopsis becomes the row tooltip after backslashes
                ' become slashes and quotes and line breaks are dropped. An empty string leaves
                ' the tooltip unset; Nothing gives "No Synopsis".
                currentOwnerNode = oCommonFunction.GetDocumentSynopsis(CInt(e.Item.DataItem(0)).ToString())
                If Not currentOwnerNode Is Nothing Then
                    If currentOwnerNode.Length > 0 Then
                        currentOwnerNode = currentOwnerNode.Replace("\", "/")
                        currentOwnerNode = currentOwnerNode.Replace("'", "")
                        currentOwnerNode = currentOwnerNode.Replace(Environment.NewLine, "")
                        e.Item.ToolTip = Trim(currentOwnerNode)
                    End If
                Else
                    e.Item.ToolTip = "No Synopsis"
                End If


                ' Check-in at position 6 appears only when DataItem(6) is not null, status
                ' DataItem(5) is "O" or "N", and DataItem(7) equals the current user. And is not
                ' short-circuit, so all three tests always run.
                If Not IsDBNull(e.Item.DataItem(6)) And (e.Item.DataItem(5).ToString() = "O" Or e.Item.DataItem(5).ToString() = "N") And e.Item.DataItem(7).ToString() = UserID.ToString() Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(6), ImageButton).Visible = True
                        DirectCast(e.Item.Controls(7).Controls(6), ImageButton).Enabled = True
                    Else
                        DirectCast(e.Item.Controls(9).Controls(6), ImageButton).Visible = True
                        DirectCast(e.Item.Controls(9).Controls(6), ImageButton).Enabled = True
                    End If
                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(6), ImageButton).Visible = False
                        DirectCast(e.Item.Controls(7).Controls(6), ImageButton).Enabled = False
                    Else
                        DirectCast(e.Item.Controls(9).Controls(6), ImageButton).Visible = False
                        DirectCast(e.Item.Controls(9).Controls(6), ImageButton).Enabled = False
                    End If
                End If
                ' Check-out at position 8 uses the same null and user tests, with statuses "I" or
                ' "C".
                If Not IsDBNull(e.Item.DataItem(6)) And (e.Item.DataItem(5).ToString() = "I" Or e.Item.DataItem(5).ToString() = "C") And e.Item.DataItem(7).ToString() = UserID.ToString() Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Visible = True
                        DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Enabled = True
                    Else
                        DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Visible = True
                        DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Enabled = True
                    End If
                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Visible = False
                        DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Enabled = False
                    Else
                        DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Visible = False
                        DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Enabled = False
                    End If
                End If

                ' This must run before the check-out script below, which reads the Template bytes
                ' this call loads for the row.
                GetDocumentFileData(e.Item.DataItem(0))

                If IsNothing(Request.QueryString("FEV")) Then
                    If DirectCast(e.Item.Controls(7).Controls(8), ImageButton).ID = "MMCheckOutImg" Then
                        If e.Item.DataItem(5).ToString() = "C" Then
                            If IsNothing(Request.QueryString("FEV")) Then
                                DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            Else
                                DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            End If
                        End If
                        If Not Template Is Nothing Then
                            If Template.Length > 0 Then
                                ' The script reports the file size to checkDownload and asks for
                                ' confirmation. Reference DataItem(2) and description DataItem(3)
                                ' pass through JavaScriptStringEncode, so quotes in them do not
                                ' end the string literal.
                                CheckOutdocUrl = "javascript:checkDownload(" + CType(Template.Length, String) + ");javascript:return confirm('WARNING : Are you sure you want to check out " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(2).ToString) & " - " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(3).ToString) & "?');"
                                If IsNothing(Request.QueryString("FEV")) Then
                                    DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", CheckOutdocUrl)
                                Else
                                    DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", CheckOutdocUrl)
                                End If

                            End If
                        End If
                    End If
                Else
                    If DirectCast(e.Item.Controls(9).Controls(8), ImageButton).ID = "MMCheckOutImg" Then
                        If e.Item.DataItem(5).ToString() = "C" Then
                            If IsNothing(Request.QueryString("FEV")) Then
                                DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            Else
                                DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            End If
                        End If
                        If Not Template Is Nothing Then
                            If Template.Length > 0 Then
                                eRDIURL = "javascript:checkDownload(" + CType(Template.Length, String) + ");javascript:return confirm('WARNING : Are you sure you want to check out " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(2).ToString) & " - " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(3).ToString) & "?');"
                                If IsNothing(Request.QueryString("FEV")) Then
                                    DirectCast(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", eRDIURL)
                                Else
                                    DirectCast(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", eRDIURL)
                                End If

                            End If
                        End If
                    End If
                End If

                If IsNothing(Request.QueryString("FEV")) Then

                    ' The delete button at position 12 is shown, with a confirm prompt, only when
                    ' Delete_DISPLAY_CONDITION allows it, the status is "N" and CheckDocHist
                    ' reports no history.
                    If DirectCast(e.Item.Controls(7).Controls(12), ImageButton).ID = "MMDeleteEyeImg" Then
                        If oCommonFunction.Delete_DISPLAY_CONDITION(e.Item.DataItem(0), "D", UserID) Then
                            If e.Item.DataItem(5).ToString.Trim = "N" And Not oCommonFunction.CheckDocHist(e.Item.DataItem(0)) Then
                                DirectCast(e.Item.Controls(7).Controls(12), ImageButton).Visible = True
                                DirectCast(e.Item.Controls(7).Controls(12), ImageButton).Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Document?');")
                            Else
                                DirectCast(e.Item.Controls(7).Controls(12), ImageButton).Visible = False
                            End If
                        Else
                            DirectCast(e.Item.Controls(7).Controls(12), ImageButton).Visible = False
                        End If
                    End If

                Else

                    If DirectCast(e.Item.Controls(9).Controls(12), ImageButton).ID = "MMDeleteEyeImg" Then
                        If oCommonFunction.Delete_DISPLAY_CONDITION(e.Item.DataItem(0), "D", UserID) Then
                            If e.Item.DataItem(5).ToString.Trim = "N" And Not oCommonFunction.CheckDocHist(e.Item.DataItem(0)) Then
                                DirectCast(e.Item.Controls(9).Controls(12), ImageButton).Visible = True
                                DirectCast(e.Item.Controls(9).Controls(12), ImageButton).Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Document?');")
                            Else
                                DirectCast(e.Item.Controls(9).Controls(12), ImageButton).Visible = False
                            End If
                        Else
                            DirectCast(e.Item.Controls(9).Controls(12), ImageButton).Visible = False
                        End If
                    End If

                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the submitted file name and the stored bytes for one document into TemplateName and
    ''' Template. An empty BLOB result sets Template to Nothing. A Nothing table leaves Template as
    ''' it was.
    ''' </summary>
    Public Sub GetDocumentFileData(ByVal Doc_No As Integer)
        'Added for fetching document blob details
        oDocument = New MM_Document.Document(Provider, Connection)
        ' Both data objects are recreated on each call and replace the ones Page_Load made.
        oCommonFunction = New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        TemplateName = oDocument.GetSubmittedFileName(Doc_No)
        Dim BlobData_dt As DataTable = oDocument.GET_DOC_BLOB(Doc_No)
        If BlobData_dt IsNot Nothing Then
            If BlobData_dt.Rows.Count > 0 Then
                Template = BlobData_dt.Rows(0).Item("DOC_BLOB")
            Else
                Template = Nothing
            End If
        End If
    End Sub

    Protected Sub btnUpdateDocument_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdateDocument.Click
        ' Applies the bulk status and owning-node changes to the ticked documents.
        UpdateBulkStatus()
    End Sub
    Protected Sub chkOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkOption.CheckedChanged
        ' Only the node view (-5) and the created-by-me view (-2) are rebuilt, because
        ' SetActionImage decides at build time whether to add tick boxes. Other views keep the
        ' grid Page_Load rebuilt.
        If drpDocumentAccess.SelectedValue = -5 Then
            ShowDocForTheNode()
        ElseIf drpDocumentAccess.SelectedValue = -2 Then
            ShowDocCreatedByMe()
        End If
    End Sub

    Protected Sub chkShowHiddenDoc_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowHiddenDoc.CheckedChanged
        ' Rebuilding reruns the query with the new hidden-document flag, again only for views -5
        ' and -2.
        If drpDocumentAccess.SelectedValue = -5 Then
            ShowDocForTheNode()
        ElseIf drpDocumentAccess.SelectedValue = -2 Then
            ShowDocCreatedByMe()
        End If
    End Sub
End Class
