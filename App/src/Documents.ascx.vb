Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Configuration
Imports MM_Document
Imports ZenleVan
Imports MM_Searches
Imports MM_CommonFunctions
Imports AjaxPro
Imports System.Web.UI.WebControls

''' <summary>
''' User control that lists the signed-in user's documents in grids built in code, filtered by an
''' access selection, a document type and a document class. The access list mixes fixed views
''' (values -1 to -5, chosen in BindGrid_ComboSelectIndexChanged) with node numbers. A node
''' selection walks the accessible child nodes and shows one grid per node path. Because the grids
''' are created in code, Page_Load rebuilds the current view on every postback so the grid buttons
''' raise MMDocGrd_ImageClick, and MMDocGrd_ICommand sets each row's icons and buttons. When the FEV
''' query value is present, the control adds extra columns and a bulk status/node update that tracks
''' ticked rows in SharedValues.SharedDocCheckedDT.
''' </summary>
Public Class Controls_Documents
    Inherits System.Web.UI.UserControl

    Protected WithEvents chkOption As CheckBox
    Protected WithEvents MaxbtnLink As HtmlAnchor
    Protected WithEvents drpDocumentAccess As DropDownList
    Protected WithEvents drpDocumentType As DropDownList
    Protected WithEvents drpDocumentClass As DropDownList
    Protected WithEvents TDdrpDocumentClass As HtmlTableCell
    Protected WithEvents chkShowHiddenDoc As CheckBox
    Protected WithEvents lblNoDocument As Label
    Protected WithEvents MMPanel As Panel
    Protected WithEvents myGrd As DataGrid
    Protected WithEvents grdNodeAccess As DataGrid
    Protected WithEvents NewNodeBtn As Button
    Protected WithEvents lblNoDocChecked As Label
    Protected WithEvents drpStatus As DropDownList
    Protected WithEvents drpOwningNode As DropDownList
    Protected WithEvents btnUpdateDocument As Button
    Protected WithEvents pnlStatusAndActions As Panel
    Protected WithEvents DocumentSelected As HiddenField
    ''' <summary>
    ''' When this hidden field holds "N", every view rebuilds the bulk-update checklist from its
    ''' fresh rows with every row unticked. Any other value keeps the ticks gathered so far through
    ''' the Ajax toggle.
    ''' </summary>
    Protected WithEvents UpdateStatus As HiddenField

    ''' <summary>
    ''' Set in Page_Load from the login name. CInt throws there unless the name is numeric.
    ''' </summary>
    Dim UserID As Integer
    Dim Connection As String
    Dim Provider As String
    Dim oDocument As MM_Document.Document
    Dim oCommonFunction As MM_CommonFunctions.CommonFunctions
    Dim oSearch As MM_Searches.Search
    ''' <summary>
    ''' A new DocGrid is assigned to this field for every fixed view. Its ImageClick and ICommand
    ''' handlers are attached with AddHandler each time, because the object declared here is
    ''' replaced.
    ''' </summary>
    Public WithEvents MMDocGrd As ZenleVan.DocGrid

    ''' <summary>
    ''' Built once per control instance from the same configuration keys as the other data objects.
    ''' NodesIAccess replaces it before reading the access table.
    ''' </summary>
    Dim XMLDoc As New ZenleVan.ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    ''' <summary>
    ''' Used only by ListDocumentClass to read the class list.
    ''' </summary>
    Dim MMDoc As New MM_Document.Document(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Dim DOCXMLDataSource, DOCXMLOwnedNodeDataSource As XmlDataSource

    ''' <summary>
    ''' NodeArrQue holds comma-separated node paths from the node walk, such as "10,11,13".
    ''' GrantedDocListQue holds document numbers filled by PopulateGrantedDocument.
    ''' </summary>
    Dim NodeArrQue, GrantedDocListQue As Queue
    ''' <summary>
    ''' NodeAccessDT lists the nodes the user may access and is filled by NodesIAccess before the
    ''' walk. TempDT is scratch space for building the checklist.
    ''' </summary>
    Dim NodeAccessDT, TempDT As DataTable
    Dim NodeAccessDR() As DataRow

    Dim TemplateName As String = ""
    ''' <summary>
    ''' Bytes of the file for the row being bound, set by GetDocumentFileData. ICommand passes their
    ''' length to the browser's checkDownload call.
    ''' </summary>
    Dim Template() As Byte
    Dim objDocument As Document
    Dim objCommFunction As CommonFunctions
    ''' <summary>
    ''' Upper-cased user type from the session, protected so the markup can read it.
    ''' </summary>
    Protected UserType As String

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Runs before Load, so the DM query value is handled before any grid is built. MIN adds a
    ''' startup call that collapses three table cells. MAX leaves for the full document page.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim scriptManager As ClientScriptManager = Page.ClientScript
        If Not IsNothing(Request.QueryString("DM")) Then
            If Request.QueryString("DM").ToString = "MIN" Then
                ' The script is keyed by type and name, so a second registration on the same page
                ' is skipped and the call is emitted only once.
                If Not scriptManager.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindow") Then
                    scriptManager.RegisterStartupScript(Me.GetType(), "MinimizeWindow", "javascript:MinimizeWindow('TDData0','TDData','TDData2');", True)
                End If
            ElseIf Request.QueryString("DM").ToString = "MAX" Then
                ' Response.Redirect ends the request here, so none of the later lifecycle steps
                ' run for a MAX request.
                Response.Redirect("./MyDoc.aspx?FEV=DOC")
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = CInt(Me.Page.User.Identity.Name)
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ' Registering the type with AjaxPro lets browser script call the methods marked
        ' AjaxMethod, which read and change the shared checklist without a postback.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Controls_Documents))
        oDocument = New MM_Document.Document(Provider, Connection)
        oCommonFunction = New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        oSearch = New MM_Searches.Search(Provider, Connection)

        ' The session must hold UserType. A missing entry makes ToString throw.
        UserType = Session("UserType").ToString().ToUpper
        ' Hidden at the start of every request. Only UpdateBulkStatus shows it, when nothing is
        ' ticked.
        lblNoDocChecked.Visible = False
        If Not Page.IsPostBack Then
            ' The owning-node list is filled only in FEV mode, where the bulk update controls are
            ' used.
            If Not IsNothing(Request.QueryString("FEV")) Then
                LoadUserOwnedByNode()
            End If

            ' Caching is switched off so each first load reads the node list as it is now, not a
            ' cached copy.
            DOCXMLDataSource = New XmlDataSource()
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"

            Dim str_XML As String = XMLDoc.XMLComboDataString(UserID, True, False)
            ' A synthetic node with ID -5 is inserted before the closing Head tag, so the access
            ' list ends with a "Granted Documents" entry that BindGrid_ComboSelectIndexChanged
            ' sends to ShowGrantedDocument.
            str_XML = str_XML.Replace("</Head>", "<Node0 ID='-5' NON_FMT_NAME='Granted Document' Name='Granted Documents'/></Head>")
            DOCXMLDataSource.Data = str_XML
            drpDocumentAccess.DataSource = DOCXMLDataSource
            drpDocumentAccess.DataTextField = "Name"
            drpDocumentAccess.DataValueField = "ID"
            drpDocumentAccess.DataBind()
            ' Binding has already copied the items into the list, so the data source is no longer
            ' needed after DataBind.
            DOCXMLDataSource = Nothing
            ListDocumentClass()
            ' The class filter cell is shown on every page except the home page.
            If Not Request.Url.AbsolutePath.ToUpper().Contains("HOME.ASPX") Then
                TDdrpDocumentClass.Visible = True
            End If

            ' The first view is always the checked-out list, bound with the type and class filters
            ' as they stand at this point.
            ShowDocCheckedOutToMe()
            If Not IsNothing(Request.QueryString("DTV")) Then
                ' A DTV value carried back from the maximise link must match an existing item, or
                ' the list refuses it. When it is present the grid is rebuilt with that type
                ' applied.
                drpDocumentType.SelectedValue = Request.QueryString("DTV").ToString
                BindGrid_ComboSelectIndexChanged()
            Else
                drpDocumentType.SelectedValue = "-1"
            End If

            ' When DTV and DAV are both present the grid is bound twice. The last binding has both
            ' filters and the DAV view.
            If Not IsNothing(Request.QueryString("DAV")) Then
                drpDocumentAccess.SelectedValue = Request.QueryString("DAV").ToString
                BindGrid_ComboSelectIndexChanged()
            Else
                drpDocumentAccess.SelectedValue = "-1"
            End If

        Else
            ' On postback the view is rebuilt only when the access selection still equals the one
            ' recorded when the grid was last built. If the user changed it,
            ' drpDocumentAccess_SelectedIndexChanged rebuilds the grid instead, so it is not built
            ' twice for the old value.
            If drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-1" Then
                ShowDocCheckedOutToMe()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-2" Then
                ShowDocCreatedByMe()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-3" Then
                ShowDocLastSubmittedByMe()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-4" Then
                ShowDocNeedToReviewApprove()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) And ViewState("DocumentNode").ToString = "-5" Then
                ShowGrantedDocument()
            ElseIf drpDocumentAccess.SelectedValue = CStr(ViewState("DocumentNode")) Then
                ' Any other unchanged value is a node number, so the node tree is walked again.
                TraverseNodeTreeForNode()
            End If
        End If

        ' The maximise link carries the current type and access values as DTV and DAV, which the
        ' first-load branch above reads to reopen the same view.
        MaxbtnLink.HRef = "../MyDoc.aspx?FEV=DOC&DTV=" & drpDocumentType.SelectedItem.Value & "&DAV=" & drpDocumentAccess.SelectedItem.Value
    End Sub

    ''' <summary>
    ''' Binds the class filter from MMDoc and adds an "All" entry with value -1. Every view turns -1
    ''' into Nothing, meaning no class filter.
    ''' </summary>
    Private Sub ListDocumentClass()
        Dim DocClass As DataTable = New DataTable
        Dim NewRow As DataRow
        Try
            DocClass = MMDoc.Select_Document_Class()
            drpDocumentClass.DataValueField = "DOC_CLASS"

            drpDocumentClass.DataTextField = "CLASS_DESC"
            ' The new row is filled by position, so the class code is taken to be column 0 and the
            ' description column 1. Rows.Add puts "All" at the end of the list.
            NewRow = DocClass.NewRow()
            NewRow.Item(1) = "All"
            NewRow.Item(0) = "-1"
            DocClass.Rows.Add(NewRow)
            drpDocumentClass.DataSource = DocClass
            drpDocumentClass.DataBind()
            drpDocumentClass.SelectedValue = "-1"
        Catch ex As Exception
            ' On any failure the list falls back to the single "All" entry, so views still run
            ' without a class filter.
            drpDocumentClass.Items.Clear()
            drpDocumentClass.Items.Add(New ListItem("All", "-1"))
        End Try
    End Sub

    ''' <summary>
    ''' Fixed view -1: documents checked out to the user. The other fixed views follow the same
    ''' order of steps: new grid, query, optional checklist reset, search list, clear the panel,
    ''' bind, and record the selection.
    ''' </summary>
    Private Sub ShowDocCheckedOutToMe()
        Dim dt As DataTable
        MMDocGrd = New DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True

        ' A filter value of -1 becomes Nothing, which asks the query for every type or class. The
        ' class filter is applied in both FEV and normal mode.
        dt = oDocument.Select_Document_Checkedout_To_Me(UserID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue))

        ' The checklist is rebuilt only in FEV mode and only when UpdateStatus is "N". Each
        ' fetched row gets CHECKED_STATUS "N", and AddDeleteDocNoOnCheckedChanged later flips it.
        If Not IsNothing(Request.QueryString("FEV")) Then
            If UpdateStatus.Value = "N" Then
                SharedValues.SharedDocCheckedDT = New DataTable
                TempDT = dt.Copy()
                TempDT.Columns.Add("CHECKED_STATUS", GetType(System.String))
                For i = 0 To TempDT.Rows.Count - 1
                    TempDT.Rows(i).Item("CHECKED_STATUS") = "N"
                Next

                SharedValues.SharedDocCheckedDT = TempDT.Copy()
                SharedValues.SharedDocCheckedDT.AcceptChanges()

            End If
        End If
        ' Replaces the shared search list with the items taken from this result.
        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(dt)

        ' The count is read once before the loop, so removing index 0 that many times empties the
        ' panel, whatever grids the last build left.
        For j = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next

        ' SetActionImage adds the grid to the panel, so an empty result adds no grid and shows the
        ' no-document label instead.
        If dt.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, dt)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If

        ' Records which access value this grid reflects. Page_Load compares it on the next
        ' postback to decide whether to rebuild.
        ViewState("DocumentNode") = drpDocumentAccess.SelectedValue

    End Sub

    ''' <summary>
    ''' Called from the browser through AjaxPro when a tick box changes. It toggles CHECKED_STATUS
    ''' of the first row whose DOC_NO matches, "N" to "Y" or "Y" to "N". A number that is not in the
    ''' list changes nothing.
    ''' </summary>
    <AjaxMethod()> _
    Public Sub AddDeleteDocNoOnCheckedChanged(ByVal DocNo As String, ByVal DocAccess As String)

        For i = 0 To SharedValues.SharedDocCheckedDT.Rows.Count - 1
            If SharedValues.SharedDocCheckedDT.Rows(i).Item("DOC_NO").ToString = DocNo Then

                If SharedValues.SharedDocCheckedDT.Rows(i).Item("CHECKED_STATUS").ToString.ToUpper = "N" Then
                    SharedValues.SharedDocCheckedDT.Rows(i).Item("CHECKED_STATUS") = "Y"
                    Exit For
                ElseIf SharedValues.SharedDocCheckedDT.Rows(i).Item("CHECKED_STATUS").ToString.ToUpper = "Y" Then
                    SharedValues.SharedDocCheckedDT.Rows(i).Item("CHECKED_STATUS") = "N"
                    Exit For
                End If
            End If
        Next

        SharedValues.SharedDocCheckedDT.AcceptChanges()

    End Sub

    <AjaxMethod()> _
    Public Sub Ajax_CheckDocumentChecked(ByVal DOCNO As String)

        Dim ReturnValue As String = "Select document for Status Update.."

        For i = 0 To SharedValues.SharedDocCheckedDT.Rows.Count - 1

            If SharedValues.SharedDocCheckedDT.Rows(i).Item("CHECKED_STATUS").ToString.ToUpper = "Y" Then
                ReturnValue = "Now Processing for bulk update...."
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills the owning-node list for bulk updates and places a "------Select Node------" entry
    ''' with ID -1 first. UpdateBulkStatus reads -1 as "leave the node unchanged". Any error leaves
    ''' the list unbound.
    ''' </summary>
    Private Sub LoadUserOwnedByNode()
        DOCXMLOwnedNodeDataSource = New XmlDataSource()
        Try
            DOCXMLOwnedNodeDataSource.ID = "XMLDocumentOwnedNodeProp"
            DOCXMLOwnedNodeDataSource.EnableCaching = False
            DOCXMLOwnedNodeDataSource.CacheDuration = 0
            DOCXMLOwnedNodeDataSource.Data = XMLDoc.XMLComboDataString(UserID, False, False)

            Dim str_XML As String = DOCXMLOwnedNodeDataSource.Data
            ' The insert goes right after the opening Head tag, so the placeholder is the first
            ' item and is selected by default.
            str_XML = str_XML.Replace("<Head>", "<Head><Node0 ID='-1' NON_FMT_NAME='------Select Node------' Name='------Select Node------'/>")
            DOCXMLOwnedNodeDataSource.Data = str_XML
            drpOwningNode.DataSource = DOCXMLOwnedNodeDataSource
            drpOwningNode.DataTextField = "Name"
            drpOwningNode.DataValueField = "ID"
            drpOwningNode.DataBind()
            DOCXMLOwnedNodeDataSource = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fixed view -2: documents the user created.
    ''' </summary>
    Private Sub ShowDocCreatedByMe()
        Dim dt As DataTable
        MMDocGrd = New DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True

        ' Outside FEV mode the hidden-document flag is always "N". In FEV mode it follows the
        ' show-hidden checkbox, and chkShowHiddenDoc_CheckedChanged rebinds this view.
        If IsNothing(Request.QueryString("FEV")) Then
            dt = oDocument.Select_Document_Created_By_Me(UserID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
        Else
            dt = oDocument.Select_Document_Created_By_Me(UserID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
        End If

        If Not IsNothing(Request.QueryString("FEV")) Then
            If UpdateStatus.Value = "N" Then
                SharedValues.SharedDocCheckedDT = New DataTable
                TempDT = dt.Copy()
                TempDT.Columns.Add("CHECKED_STATUS", GetType(System.String))
                For i = 0 To TempDT.Rows.Count - 1
                    TempDT.Rows(i).Item("CHECKED_STATUS") = "N"
                Next

                SharedValues.SharedDocCheckedDT = TempDT.Copy()
                SharedValues.SharedDocCheckedDT.AcceptChanges()

            End If
        End If

        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(dt)
        For j = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If dt.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, dt)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If

        ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
    End Sub

    ''' <summary>
    ''' Builds NodeArrQue as a depth-first list of paths from the selected node down to every
    ''' reachable child node the user has access to, then draws the grids. Example: selected 10 with
    ''' accessible children 11 and 12, where 11 has child 13, gives "10,11", "10,11,13", "10,12".
    ''' </summary>
    Private Sub TraverseNodeTreeForNode()
        Dim dt As DataTable
        Dim ParentString As String = ""
        Dim ParentNode As String = ""
        NodeArrQue = New Queue
        ' The access table has to be loaded before the Select filters below, which look up each
        ' child node in it.
        NodesIAccess()
        ParentNode = drpDocumentAccess.SelectedValue
        dt = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(CInt(drpDocumentAccess.SelectedValue), Nothing, False)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

            ' With one child, only that child's access is checked before it is queued and walked.
            If dt.Rows.Count = 1 Then
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & dt.Rows(0).Item("NODE_TO") & "'")
                If NodeAccessDR.Length > 0 Then
                    ParentNode = ParentNode & "," & dt.Rows(0).Item("NODE_TO").ToString
                    NodeArrQue.Enqueue(ParentNode)
                    NodeRecursionForNodalTree(dt.Rows(0).Item("Node_To"), ParentNode)
                End If
            Else
                ' With several children, the walk continues only if the selected node itself is in
                ' the access table. Each accessible child then starts its own path from the
                ' selected node.
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & ParentNode & "'")
                If NodeAccessDR.Length > 0 Then
                    For Each Row As DataRow In dt.Rows
                        NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & Row.Item("NODE_TO") & "'")
                        If NodeAccessDR.Length > 0 Then
                            ParentString = ParentNode
                            ParentString = ParentString & "," & Row.Item("NODE_TO")
                            NodeArrQue.Enqueue(ParentString)
                            NodeRecursionForNodalTree(Row.Item("NODE_TO"), ParentString)
                        End If
                    Next
                End If
            End If

        End If

        ' Runs even when nothing was queued, so the selected node's own documents are still shown.
        CreateDataItemForDocGid()
    End Sub

    ''' <summary>
    ''' Extends ParentString one level at a time. Each accessible child is queued with its full path
    ''' and then walked, so a path always appears before its descendants. Recursion stops at nodes
    ''' with no children or no accessible children.
    ''' </summary>
    Private Sub NodeRecursionForNodalTree(ByVal Node_Num As Integer, ByVal ParentString As String)

        Dim dt As DataTable
        dt = oCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(Node_Num, Nothing, False)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            If dt.Rows.Count = 1 Then
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & dt.Rows(0).Item("NODE_TO") & "'")
                If NodeAccessDR.Length > 0 Then
                    ParentString = ParentString & "," & dt.Rows(0).Item("NODE_TO").ToString
                    NodeArrQue.Enqueue(ParentString)
                    NodeRecursionForNodalTree(dt.Rows(0).Item("Node_To"), ParentString)
                End If
            Else
                For Each Row As DataRow In dt.Rows
                    NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & Row.Item("NODE_TO") & "'")
                    If NodeAccessDR.Length > 0 Then
                        ' A separate copy per child keeps siblings from stacking onto each other's
                        ' path. Without it, the children 11 and 12 of 10 would give "10,11" and
                        ' then "10,11,12".
                        Dim ParentString1 As String = ParentString
                        ParentString1 = ParentString1 & "," & Row.Item("NODE_TO")
                        NodeArrQue.Enqueue(ParentString1)
                        NodeRecursionForNodalTree(Row.Item("NODE_TO"), ParentString1)
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fixed view -3: documents last submitted by the user. It follows the same filter and
    ''' checklist rules as the created-by-me view.
    ''' </summary>
    Private Sub ShowDocLastSubmittedByMe()
        Dim dt As DataTable
        MMDocGrd = New DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True
        If IsNothing(Request.QueryString("FEV")) Then
            dt = oDocument.Select_Document_Last_Submitted_By_Me(UserID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
        Else
            dt = oDocument.Select_Document_Last_Submitted_By_Me(UserID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
        End If

        If Not IsNothing(Request.QueryString("FEV")) Then
            If UpdateStatus.Value = "N" Then
                SharedValues.SharedDocCheckedDT = New DataTable
                TempDT = dt.Copy()
                TempDT.Columns.Add("CHECKED_STATUS", GetType(System.String))
                For i = 0 To TempDT.Rows.Count - 1
                    TempDT.Rows(i).Item("CHECKED_STATUS") = "N"
                Next

                SharedValues.SharedDocCheckedDT = TempDT.Copy()
                SharedValues.SharedDocCheckedDT.AcceptChanges()

            End If
        End If
        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(dt)
        For j = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If dt.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, dt)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If

        ViewState("DocumentNode") = drpDocumentAccess.SelectedValue

    End Sub

    ''' <summary>
    ''' Fixed view -5: one grid per granted document, stacked in the panel. Only the first grid
    ''' shows headers, so the stack reads as a single list.
    ''' </summary>
    Private Sub ShowGrantedDocument()

        Dim atLeastOneGranntedDocExists As Boolean = False
        PopulateGrantedDocument()
        Dim dt As DataTable
        Dim DocGrid As DocGrid

        Dim ArrayGranteDocList As Array
        ' The queue is copied into a string array so the documents can be read by index. An empty
        ' queue goes straight to the no-document label.
        ArrayGranteDocList = Array.CreateInstance(GetType(String), GrantedDocListQue.Count)
        GrantedDocListQue.CopyTo(ArrayGranteDocList, 0)
        If ArrayGranteDocList.Length > 0 Then
            For i = 0 To ArrayGranteDocList.Length - 1
                ' A type of -1 passes Nothing, meaning any type. The class filter follows the
                ' usual -1 rule.
                If drpDocumentType.SelectedValue = "-1" Then
                    dt = oDocument.SEL_GRANTED_DOC_DETAIL(ArrayGranteDocList(i), Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue))
                Else
                    dt = oDocument.SEL_GRANTED_DOC_DETAIL(ArrayGranteDocList(i), drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue))
                End If
                SharedValues.SharedSearchDoc = oSearch.GetSerchItem(dt)
                DocGrid = New DocGrid
                AddHandler DocGrid.ImageClick, AddressOf Me.MMDocGrd_ImageClick
                AddHandler DocGrid.ICommand, AddressOf Me.MMDocGrd_ICommand
                DocGrid.VisibleGridHeader = True
                DocGrid.HeaderText = "Granted Document"
                DocGrid.VisibleHeader = True
                If Not dt Is Nothing Then
                    ' Grids after the first hide both headers, so they continue the first grid's
                    ' table.
                    If i > 0 Then
                        DocGrid.VisibleGridHeader = False
                        DocGrid.VisibleHeader = False
                    End If
                    If dt.Rows.Count > 0 Then
                        SetActionImage(DocGrid, dt)
                        atLeastOneGranntedDocExists = True
                    End If
                End If
            Next
            ' The label is shown only when no granted document produced a row under the current
            ' filters.
            If atLeastOneGranntedDocExists = False Then
                lblNoDocument.Visible = True
            Else
                lblNoDocument.Visible = False
            End If
        Else
            lblNoDocument.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Draws the node view. The first grid holds the selected node's documents, and then each path
    ''' in NodeArrQue gets a grid headed by its node descriptions. In FEV mode it also rebuilds the
    ''' bulk checklist from every node it touched.
    ''' </summary>
    Private Sub CreateDataItemForDocGid()
        Dim rowDC As System.Data.DataRow
        Dim dtChildDoc As DataTable
        Dim DocumentCount As Integer
        Dim noDocArr As ArrayList
        Dim NodeDocGrid As DocGrid
        Dim HeaderText As String
        Dim NodePath As String
        Dim Arr As New ArrayList
        Dim NodeArrayList As Array

        Dim FetchDT As DataTable
        Dim FetchString As String

        Dim OwnerNodeDataRow As DataRow
        Dim oCommFuntion As New CommonFunctions(Provider, Connection)

        HeaderText = " "
        ' SharedChildDoc is rebuilt on each call. Each row pairs a child grid's ChildNo with the
        ' documents it lists.
        SharedValues.SharedChildDoc = New DataTable
        SharedValues.SharedChildDoc.Columns.Add("ChildNo", GetType(System.Int32))
        SharedValues.SharedChildDoc.Columns.Add("DocList", GetType(System.String))
        ' The count is read once, so the loop removes every control left over from the previous
        ' build.
        For i = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next

        ' The selected node is filtered by type and class. In FEV mode its number is also recorded
        ' in Arr for the checklist fetch.
        If drpDocumentType.SelectedValue = "-1" Then
            If IsNothing(Request.QueryString("FEV")) Then
                dtChildDoc = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
            Else
                dtChildDoc = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, Nothing, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                Arr.Add(drpDocumentAccess.SelectedValue)
            End If
        Else
            If IsNothing(Request.QueryString("FEV")) Then
                dtChildDoc = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), "N")
            Else
                dtChildDoc = oDocument.Select_Document_On_Nodes(drpDocumentAccess.SelectedValue, drpDocumentType.SelectedValue, IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                Arr.Add(drpDocumentAccess.SelectedValue)
            End If
        End If

        ' Numbers from this result are added to the shared search list, and any already present
        ' are skipped.
        noDocArr = oSearch.GetSerchItem(dtChildDoc)

        For doc = 0 To noDocArr.Count - 1
            If SharedValues.SharedSearchDoc.Contains(noDocArr(doc)) = False Then
                SharedValues.SharedSearchDoc.Add(noDocArr(doc))
            End If
        Next

        ' The node lookup must return at least one row, because Rows(0) throws on an empty table.
        ' Its description becomes the header of the first grid.
        OwnerNodeDataRow = oCommFuntion.SELECT_MMNODES_INFO_FOR_NODE(drpDocumentAccess.SelectedValue).Rows(0)
        HeaderText = OwnerNodeDataRow.Item("Node_Desc")
        ' The header shows the count, for example "Finance(3)". With no documents no grid is added
        ' and the label is shown. Child grids below can still appear.
        If dtChildDoc.Rows.Count > 0 Then
            DocumentCount = dtChildDoc.Rows.Count
            NodeDocGrid = New DocGrid
            AddHandler NodeDocGrid.ImageClick, AddressOf Me.MMDocGrd_ImageClick
            AddHandler NodeDocGrid.ICommand, AddressOf Me.MMDocGrd_ICommand
            OwnerNodeDataRow = oCommFuntion.SELECT_MMNODES_INFO_FOR_NODE(drpDocumentAccess.SelectedValue).Rows(0)
            NodeDocGrid.HeaderText = HeaderText & "(" & DocumentCount & ")"
            NodeDocGrid.VisibleGridHeader = True
            NodeDocGrid.VisibleHeader = False
            NodeDocGrid.Binded = False
            NodeDocGrid.HideAllOnMinimize = False
            SetActionImage(NodeDocGrid, dtChildDoc)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If


        ' The queue is copied into an array so paths can be read by index without emptying the
        ' queue.
        NodeArrayList = Array.CreateInstance(GetType(String), NodeArrQue.Count)
        NodeArrQue.CopyTo(NodeArrayList, 0)
        For i = 0 To NodeArrayList.Length - 1
            If Not NodeArrayList(i) Is Nothing Then
                NodePath = NodeArrayList(i)
                ' Each step of a path is a node number. The header joins their descriptions with
                ' "->", so "10,11,13" becomes "desc10->desc11->desc13". Documents are taken from
                ' the last step, 13.
                Dim Steps() = NodePath.Split(",")
                HeaderText = ""
                For j = 0 To Steps.Length - 1
                    OwnerNodeDataRow = oCommFuntion.SELECT_MMNODES_INFO_FOR_NODE(Steps(j)).Rows(0)
                    If Trim(HeaderText).Length > 0 Then
                        HeaderText = HeaderText & "->" & OwnerNodeDataRow.Item("Node_Desc")
                    Else
                        HeaderText = OwnerNodeDataRow.Item("Node_Desc")
                    End If
                Next

                ' Child nodes are filtered by type only. The class filter is passed as Nothing
                ' here.
                If drpDocumentType.SelectedValue = "-1" Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        dtChildDoc = oDocument.Select_Document_On_Nodes(Steps(Steps.Length - 1), Nothing, Nothing, "N")
                    Else
                        dtChildDoc = oDocument.Select_Document_On_Nodes(Steps(Steps.Length - 1), Nothing, Nothing, IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                        Arr.Add(Steps(Steps.Length - 1))
                    End If
                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        dtChildDoc = oDocument.Select_Document_On_Nodes(Steps(Steps.Length - 1), drpDocumentType.SelectedValue, Nothing, "N")
                    Else
                        dtChildDoc = oDocument.Select_Document_On_Nodes(Steps(Steps.Length - 1), drpDocumentType.SelectedValue, Nothing, IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
                        Arr.Add(Steps(Steps.Length - 1))
                    End If
                End If

                noDocArr = oSearch.GetSerchItem(dtChildDoc)
                For doc = 0 To noDocArr.Count - 1
                    If SharedValues.SharedSearchDoc.Contains(noDocArr(doc)) = False Then
                        SharedValues.SharedSearchDoc.Add(noDocArr(doc))
                    End If

                Next

                ' The ChildNo stored here matches the grid's ChildNo set below. Numbering starts
                ' at 1 in path order.
                rowDC = SharedValues.SharedChildDoc.NewRow()
                rowDC.Item("ChildNo") = (i + 1)
                rowDC.Item("DocList") = oSearch.GetChildDoc(dtChildDoc)
                SharedValues.SharedChildDoc.Rows.Add(rowDC)
                SharedValues.SharedChildDoc.AcceptChanges()

                NodeDocGrid = New DocGrid
                AddHandler NodeDocGrid.ImageClick, AddressOf Me.MMDocGrd_ImageClick
                AddHandler NodeDocGrid.ICommand, AddressOf Me.MMDocGrd_ICommand
                NodeDocGrid.VisibleGridHeader = True
                NodeDocGrid.VisibleHeader = True
                NodeDocGrid.Binded = False
                ' Empty child grids are still added to the panel with a "(0)" header, so every
                ' accessible node in the tree is shown.
                NodeDocGrid.ChildNo = (i + 1)
                NodeDocGrid.HeaderText = HeaderText
                If dtChildDoc.Rows.Count > 0 Then
                    DocumentCount = dtChildDoc.Rows.Count
                    NodeDocGrid.HeaderText = HeaderText & " (" & DocumentCount & ")"
                    SetActionImage(NodeDocGrid, dtChildDoc)
                Else
                    NodeDocGrid.HeaderText = HeaderText & " (0)"
                    MMPanel.Controls.Add(NodeDocGrid)
                End If
            End If
        Next
        ' Arr holds the selected node and the last node of each path, for example "10,11,13,12".
        ' GetDOCForNODES returns their documents together for the checklist.
        If Not IsNothing(Request.QueryString("FEV")) Then
            If Arr.Count > 0 Then
                FetchString = Nothing
                For i = 0 To Arr.Count - 1
                    If i = 0 Then
                        FetchString = Arr(i)
                    Else
                        FetchString = FetchString & "," & Arr(i)
                    End If
                Next

                FetchDT = oDocument.GetDOCForNODES(FetchString)

                ' As in the fixed views, existing ticks survive unless UpdateStatus is "N".
                If UpdateStatus.Value = "N" Then
                    SharedValues.SharedDocCheckedDT = New DataTable
                    TempDT = FetchDT.Copy()
                    TempDT.Columns.Add("CHECKED_STATUS", GetType(System.String))
                    For i = 0 To TempDT.Rows.Count - 1
                        TempDT.Rows(i).Item("CHECKED_STATUS") = "N"
                    Next

                    SharedValues.SharedDocCheckedDT = TempDT.Copy()
                    SharedValues.SharedDocCheckedDT.AcceptChanges()

                End If

            End If
        End If

        ViewState("DocumentNode") = drpDocumentAccess.SelectedValue

    End Sub

    ''' <summary>
    ''' Fixed view -4: documents waiting for the user's review or approval.
    ''' </summary>
    Private Sub ShowDocNeedToReviewApprove()
        Dim dt As DataTable
        MMDocGrd = New DocGrid
        AddHandler MMDocGrd.ImageClick, AddressOf Me.MMDocGrd_ImageClick
        AddHandler MMDocGrd.ICommand, AddressOf Me.MMDocGrd_ICommand
        MMDocGrd.VisibleGridHeader = True
        ' Outside FEV mode the class filter is not applied and hidden documents are excluded. In
        ' FEV mode both follow the controls.
        If IsNothing(Request.QueryString("FEV")) Then
            dt = oDocument.Select_Document_Need_Review_Approve(UserID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), Nothing, "N")
        Else
            dt = oDocument.Select_Document_Need_Review_Approve(UserID, IIf(drpDocumentType.SelectedValue = "-1", Nothing, drpDocumentType.SelectedValue), IIf(drpDocumentClass.SelectedValue = "-1", Nothing, drpDocumentClass.SelectedValue), IIf(chkShowHiddenDoc.Checked = True, "Y", "N"))
        End If

        If Not IsNothing(Request.QueryString("FEV")) Then
            If UpdateStatus.Value = "N" Then
                SharedValues.SharedDocCheckedDT = New DataTable
                TempDT = dt.Copy()
                TempDT.Columns.Add("CHECKED_STATUS", GetType(System.String))
                For i = 0 To TempDT.Rows.Count - 1
                    TempDT.Rows(i).Item("CHECKED_STATUS") = "N"
                Next

                SharedValues.SharedDocCheckedDT = TempDT.Copy()
                SharedValues.SharedDocCheckedDT.AcceptChanges()

            End If
        End If

        SharedValues.SharedSearchDoc = oSearch.GetSerchItem(dt)
        For j = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        If dt.Rows.Count > 0 Then
            SetActionImage(MMDocGrd, dt)
            lblNoDocument.Visible = False
        Else
            lblNoDocument.Visible = True
        End If

        ViewState("DocumentNode") = drpDocumentAccess.SelectedValue
    End Sub

    ''' <summary>
    ''' Sets up the columns of a grid, binds it to the table and adds it to MMPanel. The column
    ''' order here fixes the cell positions that MMDocGrd_ImageClick and MMDocGrd_ICommand read.
    ''' </summary>
    Private Sub SetActionImage(ByRef dg As DocGrid, ByRef dt As DataTable)
        Dim cont As System.Web.UI.Control = New System.Web.UI.Control()
        Dim ChildCtrl As ImageButton
        Dim Flag As Boolean = False
        ' Finds whether the result has a DOC_STATUS column and sets Flag. Nothing below reads
        ' Flag.
        Dim column As DataColumnCollection = dt.Columns
        For c = 0 To column.Count - 1
            If column(c).ColumnName = "DOC_STATUS" Then
                Flag = True
                Exit For
            End If
        Next
        ' The buttons are added to one template in a fixed order. The row handler reaches them by
        ' position (eye 0, read 2, check-in 6, check-out 8, grant 10, delete 12, as its ID checks
        ' expect), so reordering them breaks those lookups.
        ChildCtrl = New ImageButton
        ChildCtrl.ID = "MMBlueEyeImg"
        ChildCtrl.ImageUrl = "~/images/eye_Icon.gif"
        ChildCtrl.ToolTip = "Click to watch document "
        cont.Controls.Add(ChildCtrl)

        ChildCtrl = New ImageButton
        ChildCtrl.ID = "MMReadInImg"
        ChildCtrl.ImageUrl = "~/images/book_Icon.gif"
        ChildCtrl.ToolTip = "Click to read/open the document."
        cont.Controls.Add(ChildCtrl)

        ChildCtrl = New ImageButton
        ChildCtrl.ID = "MMDocPropImg"
        ChildCtrl.ImageUrl = "~/images/Note_2.gif"
        ChildCtrl.ToolTip = "Click to view the document property."
        cont.Controls.Add(ChildCtrl)

        ' A column of its own holding the type icon. The URL is only the images folder here, and
        ' MMDocGrd_ICommand appends the icon file name for each row.
        Dim contDocType As New System.Web.UI.Control
        Dim InDocType As New ImageButton
        InDocType.ID = "imgDocTypeBtn"
        InDocType.ImageUrl = "~/images/"
        contDocType.Controls.Add(InDocType)

        ' This becomes cell 0 of every row. ICommand reads its first control as the type button.
        dg.AddTemplateColumn("", contDocType)

        Dim InCtrlCOImg As New ImageButton
        InCtrlCOImg.ID = "MMCheckInImg"
        InCtrlCOImg.ImageUrl = "~/images/CheckIn.gif"
        InCtrlCOImg.ToolTip = "Click to check in the document."
        cont.Controls.Add(InCtrlCOImg)

        Dim OutCtrl As New ImageButton
        OutCtrl.ID = "MMCheckOutImg"
        OutCtrl.ImageUrl = "~/images/CheckOut.gif"
        OutCtrl.ToolTip = "Click to check out the document."
        cont.Controls.Add(OutCtrl)

        Dim GrantCCtrl As New ImageButton
        GrantCCtrl.ID = "MMGrantGreenImg"
        GrantCCtrl.ImageUrl = "~/images/Lock_Green_Icon.gif"
        GrantCCtrl.ToolTip = "Click to provide grant."
        cont.Controls.Add(GrantCCtrl)

        Dim DeleteCtrl As New ImageButton
        DeleteCtrl.ID = "MMDeleteEyeImg"
        DeleteCtrl.ImageUrl = "~/images/Delete_Icon.gif"
        DeleteCtrl.ToolTip = "Click to delete the item."
        cont.Controls.Add(DeleteCtrl)

        ' In FEV mode an extra template column goes in at cell 1, which moves DOC_NO to cell 2 and
        ' the actions to cell 9. In normal mode they sit at cells 1 and 7.
        If Not IsNothing(Request.QueryString("FEV")) Then

            dg.AddCustomTemplateColumn()
            ' The tick box used by the bulk update appears only when the option checkbox is
            ' checked.
            If Not IsNothing(Request.QueryString.Get("FEV")) And chkOption.Checked Then
                Dim ChkCtrl As New CheckBox
                ChkCtrl.ID = "MMDocChk"
                ChkCtrl.ToolTip = "Tick to change the status / storage node."
                cont.Controls.Add(ChkCtrl)
            End If
        End If



        dg.ItemStyle = "gGridText"
        dg.HeaderStyle = "gGridHeader"
        dg.HeaderWidth = 500
        dg.HeaderSectionWidth = 100
        ' DOC_NO and NODE_NUM are added with the hidden flag so row handlers can read the document
        ' number from a cell.
        dg.AddBoundColumn("DOC_NO", "DOC_NO", 0, False)
        dg.AddBoundColumn("NODE_NUM", "NODE_NUM", 0, False)
        If Not IsNothing(Request.QueryString("FEV")) Then
            dg.AddHyperlinkColumn("Doc Ref", "DOC_REF", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?FEV=MyDoc&RefNo={0}", 20)
            dg.AddHyperlinkColumn("Description", "DOC_DESC", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?FEV=MyDoc&RefNo={0}", 40)
        Else
            dg.AddHyperlinkColumn("Doc Ref", "DOC_REF", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?RefNo={0}", 20)
            dg.AddHyperlinkColumn("Description", "DOC_DESC", "", "", "DOC_NO", "../Document/DocumentProperties.aspx?RefNo={0}", 40)
        End If

        dg.AddBoundColumn("Version", "VERSION", 10, True)
        If Not IsNothing(Request.QueryString("FEV")) Then
            dg.AddBoundColumn("Version Date", "SUBMISSION_DATE", 20, True)
        End If


        ' The review/approval view (-4) shows the next action in place of the status.
        If drpDocumentAccess.SelectedValue <> "-4" Then
            dg.AddBoundColumn("Status", "DOC_STATUS_DETAIL", 30, True)
        Else
            dg.AddBoundColumn("NextAction", "NEXT_ACTION", 40, True)
        End If

        dg.AddTemplateColumn("Actions", cont)
        dg.DataSource = dt
        dg.DataBind()
        MMPanel.Controls.Add(dg)
    End Sub

    ''' <summary>
    ''' Handles every action button in the grids. The button's parent's parent is the grid row, and
    ''' the DOC_NO cell is read at index 2 in FEV mode or 1 otherwise, matching the layout in
    ''' SetActionImage.
    ''' </summary>
    Private Sub MMDocGrd_ImageClick(ByVal sender As Object, ByVal e As ZenleVan.MMGrid.MM_Event_Args)
        Dim ElementID As String
        Dim DocNO As String

        If Not IsNothing(Request.QueryString("FEV")) Then
            DocNO = sender.parent.parent.Cells(2).Text
        Else
            DocNO = sender.parent.parent.Cells(1).Text
        End If

        ElementID = sender.ID.ToString
        ' The button ID picks the action. Each branch redirects, and FEV mode adds FEV=MyDoc so
        ' the target page can return to the document page. CInt throws if the cell text is not a
        ' number.
        If ElementID = "MMDocPropImg" Then
            If Not IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("Document/DocumentProperties.aspx?FEV=MyDoc&RefNo=" & CInt(DocNO) & "&NodeId=" & Request.QueryString("Nodal_ID"))
            Else
                Response.Redirect("Document/DocumentProperties.aspx?RefNo=" & CInt(DocNO))
            End If

        ElseIf ElementID = "MMBlueEyeImg" Or ElementID = "MMGreenEyeImg" Then
            If Not IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("Alert/WatchDocument.aspx?FEV=MyDoc&Type=D&RefNo=" & CInt(DocNO) & "&NodeId=" & Request.QueryString("Nodal_ID"))

            Else
                Response.Redirect("Alert/WatchDocument.aspx?Type=D&RefNo=" & CInt(DocNO))

            End If

        ElseIf ElementID = "MMReadInImg" Then
            ' Opens the file download page for the document. The same link is used in both modes.
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?MyDocHomePage=Y&DOC_NO=" & DocNO)

        ElseIf ElementID = "MMGrantGreenImg" Then
            If Not IsNothing(Request.QueryString("FEV")) Then
                Response.Write(sender.NamingContainer.controls(0).text)
                Response.Redirect("./Common/Grant.aspx?FEV=MyDoc&GrantRef=" & DocNO & "&GrantType=D")
            Else
                Response.Write(sender.NamingContainer.controls(6).text)
                Response.Redirect("./Common/Grant.aspx?GrantRef=" & DocNO & "&GrantType=D")
            End If
        ElseIf ElementID = "MMCheckOutImg" Then
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?DOC_NO=" & DocNO & "&DOC_CHECK_OUT=Y&CallerPage=Home")
        ElseIf ElementID = "MMCheckInImg" Then
            If Not IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("./Document/DocumentCheckIn.aspx?FEV=MyDoc&DOC_NO=" & CInt(DocNO) & "&CallerPage=MyDoc")
            Else
                Response.Redirect("./Document/DocumentCheckIn.aspx?DOC_NO=" & CInt(DocNO) & "&CallerPage=Home")
            End If

        ElseIf ElementID = "MMDeleteEyeImg" Then
            ' Deletes the document, then redirects to the page that hosts the control so the list
            ' is rebuilt without it.
            DELETE_DOCUMENT(Integer.Parse(DocNO))

            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("home.aspx")
            Else
                Response.Redirect("MyDoc.aspx?FEV=ACT")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Loads the stored file name and file bytes for one document into TemplateName and Template.
    ''' It also creates objCommFunction, which MMDocGrd_ICommand uses later for the delete check. An
    ''' empty result leaves Template as Nothing.
    ''' </summary>
    Public Sub GetDocumentFileData(ByVal Doc_No As Integer)
        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)

        Dim Dt As DataTable

        TemplateName = objDocument.GetSubmittedFileName(Doc_No)
        Dt = objDocument.GET_DOC_BLOB(Doc_No)

        If Not Dt Is Nothing Then
            If Dt.Rows.Count > 0 Then
                Template = CType(Dt.Rows(0).Item("DOC_BLOB"), Byte())
            Else
                Template = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the document's status, reference and description through a data reader, registers
    ''' browser alerts for the check-out, and then sends the user to the download page.
    ''' </summary>
    Private Sub DocumentCheckOut(ByVal DOC_NO As Integer)
        Dim scriptManager As ClientScriptManager
        Dim script As String


        Dim DocStatus As String = ""
        Dim DocRef As String = ""
        Dim DocDesc As String = ""

        Dim dr As IDataReader
        dr = oDocument.GetDocumentDetailForDoc(DOC_NO)
        If Not dr Is Nothing Then
            dr.Read()
            DocStatus = dr.Item("DOC_STATUS")
            DocRef = dr.Item("DOC_REF")
            DocDesc = dr.Item("DOC_DESC")
            dr.Close()
        End If

        ' A status of "C" adds an alert first, warning that checking out reopens the document.
        If DocStatus = "C" Then
            scriptManager = Page.ClientScript
            If Not scriptManager.IsStartupScriptRegistered(Me.GetType(), "AlertForDocComplete") Then
                scriptManager.RegisterStartupScript(Me.GetType(), "AlertForDocComplete", "javascript:alert('ALERT: This document is marked as Complete. You will be reverting the status of this document back to an open document.');", True)
            End If
        End If

        script = ""
        ' The confirm text names the document by reference and description, for example "check out
        ' DR-12 - Budget?".
        script = "javascript:confirm('WARNING : Are you sure you want to check out " & DocRef & " - " & DocDesc & "?');"
        scriptManager = Page.ClientScript

        If Not scriptManager.IsStartupScriptRegistered(Me.GetType(), "AlertForDocCheckOut") Then
            scriptManager.RegisterStartupScript(Me.GetType(), "AlertForDocCheckOut", script, True)
            Response.Redirect("./Document/DocumentTempalteDownload.aspx?DOC_NO=" & DOC_NO)
        End If

    End Sub

    ''' <summary>
    ''' Queues the document grants of type "D" whose documents are not on any node the user can
    ''' access. Example: accessible nodes hold documents 5 and 7 and grants exist for 5 and 9, so
    ''' only 9 is queued.
    ''' </summary>
    Private Sub PopulateGrantedDocument()

        Dim ArrListRef As New ArrayList
        Dim dt As DataTable

        Dim gt As DataTable

        gt = XMLDoc.XMLGridDataString(UserID, Nothing)
        Dim grantDT As DataTable

        ' The grant table is read once. Each GRANT_REF is converted with CInt before the lookup
        ' against the node documents.
        grantDT = oCommonFunction.SEL_GRANTED_RESOURCE_FOR_USER(UserID, "D")

        ' Every document on every accessible node is collected, with an empty hidden flag passed
        ' to the node query.
        For Each r As DataRow In gt.Rows
            dt = oDocument.Select_Document_On_Nodes(r.Item("Node_Num"), Nothing, Nothing, "")
            If Not dt Is Nothing Then

                For i = 0 To dt.Rows.Count - 1
                    ArrListRef.Add(dt.Rows(i).Item("DOC_NO"))
                Next

            End If
        Next

        ' A new queue is made on every call, so granted documents from an earlier call are never
        ' carried over.
        GrantedDocListQue = New Queue
        If Not grantDT Is Nothing Then
            For i = 0 To grantDT.Rows.Count - 1
                If ArrListRef.IndexOf(CInt(grantDT.Rows(i).Item("GRANT_REF"))) = -1 Then
                    GrantedDocListQue.Enqueue(grantDT.Rows(i).Item("GRANT_REF"))
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Builds window.open arguments. Example: URL "w.aspx", Height 300, Width 400, Type "D", RefNo
    ''' 5 gives "'w.aspx?Type=D&amp;RefNo=5','','width=400,height=300,status=no,...';". Width is
    ''' written before height, whatever the parameter order.
    ''' </summary>
    Private Function CreateScript(ByVal URL As String, ByVal Height As Integer, ByVal Width As Integer, ByVal Type As String, ByVal RefNo As Integer, Optional ByVal GridItemID As String = "") As String

        Return "'" & URL & "?Type=" & Type & "&RefNo=" & RefNo & "','','width=" & Width & ",height=" & Height & ",status=no,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0';"


    End Function

    Protected Sub drpDocumentType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentType.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()

    End Sub
    ''' <summary>
    ''' Shared entry point for all three filter lists. It draws the view for the current access
    ''' value and records that value for the postback check in Page_Load.
    ''' </summary>
    Private Sub BindGrid_ComboSelectIndexChanged()
        Try

            Dim strNodeSelected As String = drpDocumentAccess.SelectedValue
            ' The string is compared with numeric cases, so "-1" matches -1. Every other value is
            ' handled as a node number.
            Select Case strNodeSelected
                Case -1
                    ShowDocCheckedOutToMe()
                    Exit Select
                Case -2
                    ShowDocCreatedByMe()
                    Exit Select
                Case -3
                    ShowDocLastSubmittedByMe()
                    Exit Select
                Case -4
                    ShowDocNeedToReviewApprove()
                    Exit Select
                Case -5
                    ShowGrantedDocument()
                    Exit Select
                Case Else

                    TraverseNodeTreeForNode()

            End Select

            ViewState("DocumentNode") = drpDocumentAccess.SelectedValue

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Protected Sub drpDocumentClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentClass.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub

    Protected Sub drpDocumentAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentAccess.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub

    Protected Sub NewDocBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewNodeBtn.Click
        If Not IsNothing(Request.QueryString("FEV")) Then
            Response.Redirect("./Document/DocumentProperties.aspx?FEV=MyDoc")
        Else
            Response.Redirect("./Document/DocumentProperties.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Maps a document's type code to an icon file name in the images folder. Codes without an icon
    ''' give "", which leaves the button's URL at the bare folder path.
    ''' </summary>
    Private Function GetDocTypeImg(ByVal DocNo As Integer) As String
        Dim strDocTypeImg As String
        Dim intDocType As Integer
        Dim dt As DataTable = oDocument.GetDocumentDetailForDoc(DocNo)

        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                intDocType = dt.Rows(0).Item("DOC_TYPE")
            End If
        End If

        If intDocType = 1 Then
            strDocTypeImg = "icon-ms-word.gif"
        ElseIf intDocType = 2 Then
            strDocTypeImg = "icon-ms-excel.gif"
        ElseIf intDocType = 3 Then
            strDocTypeImg = "icon-ms-powerpoint.gif"
        ElseIf intDocType = 4 Then
            strDocTypeImg = "bitmap-images.GIF"
        ElseIf intDocType = 5 Then
            strDocTypeImg = "icon-ms-projplan.gif"
        ElseIf intDocType = 6 Then
            strDocTypeImg = "icon-ms-access.gif"
        ElseIf intDocType = 7 Then
            strDocTypeImg = "icon-sqlscript.gif"
        ElseIf intDocType = 8 Then
            strDocTypeImg = "icon-ms-visio.gif"
        ElseIf intDocType = 9 Then
            strDocTypeImg = "icon-Mindmaps.gif"
        ElseIf intDocType = 10 Then
            strDocTypeImg = "icon-CSVText.gif"
        ElseIf intDocType = 11 Then
            strDocTypeImg = "icon-xml.gif"
        ElseIf intDocType = 12 Then
            strDocTypeImg = "icon-ms-iexplorer.gif"
        ElseIf intDocType = 13 Then
            strDocTypeImg = "icon-Zip.gif"
        ElseIf intDocType = 14 Then
            strDocTypeImg = "icon-Pdf.gif"
        ElseIf intDocType = 15 Then
            strDocTypeImg = "icon-movie.gif"
        ElseIf intDocType = 16 Then
            strDocTypeImg = "icon-sound.gif"
        ElseIf intDocType = 17 Then
            strDocTypeImg = "icon-dbbackup.gif"
        ElseIf intDocType = 18 Then
            strDocTypeImg = "icon-autocad.gif"
        ElseIf intDocType = 99 Then
            strDocTypeImg = "icon-Others.gif"
        Else
            strDocTypeImg = ""
        End If
        Return strDocTypeImg

    End Function

    ''' <summary>
    ''' Runs for each grid row and sets that row's icons, links, tooltip and action buttons. Buttons
    ''' sit in cell 7 in normal mode or cell 9 in FEV mode. Data item columns are read by position:
    ''' 0 document number, 2 reference, 3 description, 5 status, and 6 and 7 as tested below.
    ''' </summary>
    Protected Sub MMDocGrd_ICommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Header, footer and other row types are skipped, because only data rows have a data item
        ' and the action buttons.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Try
                ' The type button sits first in cell 0. Its URL becomes the images folder plus the
                ' icon chosen by GetDocTypeImg, and clicking it posts to the document's property
                ' page.
                Dim ResourceTypeImageButton As ImageButton = DirectCast(e.Item.Controls(0).Controls(0), ImageButton)
                ResourceTypeImageButton.ImageUrl = "~/images/" & GetDocTypeImg(e.Item.DataItem(0).ToString())

                If Not IsNothing(Request.QueryString.Get("FEV")) Then
                    DirectCast(e.Item.Controls(0).Controls(0), ImageButton).PostBackUrl = "../Document/DocumentProperties.aspx?FEV=MyDoc&RefNo=" & CInt(e.Item.DataItem(0).ToString())
                Else
                    DirectCast(e.Item.Controls(0).Controls(0), ImageButton).PostBackUrl = "../Document/DocumentProperties.aspx?RefNo=" & CInt(e.Item.DataItem(0).ToString())
                End If
                ' The read button (position 2) is shown and enabled only when the document has a
                ' stored file.
                If oDocument.DocumentExistsInBLOB(e.Item.DataItem(0).ToString()) = False Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(2), ImageButton).Visible = False
                        CType(e.Item.Controls(7).Controls(2), ImageButton).Enabled = False
                    Else
                        CType(e.Item.Controls(9).Controls(2), ImageButton).Visible = False
                        CType(e.Item.Controls(9).Controls(2), ImageButton).Enabled = False
                    End If

                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(2), ImageButton).Visible = True
                        CType(e.Item.Controls(7).Controls(2), ImageButton).Enabled = True
                    Else
                        CType(e.Item.Controls(9).Controls(2), ImageButton).Visible = True
                        CType(e.Item.Controls(9).Controls(2), ImageButton).Enabled = True
                    End If

                End If

                ' When the user already watches the document, the eye icon turns green and its
                ' tooltip changes. The button keeps its ID, so ImageClick still sends it to the
                ' watch page.
                If oCommonFunction.CheckDocHasWatch(UserID, "D", e.Item.DataItem(0).ToString()) Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(0), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                        CType(e.Item.Controls(7).Controls(0), ImageButton).ToolTip = "Click to view the watch."

                    Else
                        CType(e.Item.Controls(9).Controls(0), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                        CType(e.Item.Controls(9).Controls(0), ImageButton).ToolTip = "Click to view the watch."
                    End If
                End If
                ' The grant button (position 10) shows only when the lock condition holds. It is
                ' red when the red-lock check also holds and green otherwise.
                If oCommonFunction.GRANTS_DISPLAY_LOCK_CONDITION(e.Item.DataItem(0), "D", UserID) Then
                    If oCommonFunction.GRANTS_DISPLAY_REDLOCK(e.Item.DataItem(0), "D", UserID) Then
                        If IsNothing(Request.QueryString("FEV")) Then
                            CType(e.Item.Controls(7).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                            CType(e.Item.Controls(7).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            CType(e.Item.Controls(7).Controls(10), ImageButton).Visible = True
                        Else
                            CType(e.Item.Controls(9).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                            CType(e.Item.Controls(9).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            CType(e.Item.Controls(9).Controls(10), ImageButton).Visible = True
                        End If

                    Else
                        If IsNothing(Request.QueryString("FEV")) Then
                            CType(e.Item.Controls(7).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                            CType(e.Item.Controls(7).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            CType(e.Item.Controls(7).Controls(10), ImageButton).Visible = True
                        Else
                            CType(e.Item.Controls(9).Controls(10), ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                            CType(e.Item.Controls(9).Controls(10), ImageButton).ToolTip = "click to edit the grant."
                            CType(e.Item.Controls(9).Controls(10), ImageButton).Visible = True
                        End If

                    End If

                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(10), ImageButton).Visible = False
                    Else
                        CType(e.Item.Controls(9).Controls(10), ImageButton).Visible = False
                    End If

                End If

                ' The synopsis becomes the row tooltip after backslashes are turned into slashes
                ' and quotes and line breaks are removed. A Nothing synopsis shows "No Synopsis",
                ' and an empty one leaves the tooltip unset.
                Dim DocSynopsis As String = ""
                DocSynopsis = oCommonFunction.GetDocumentSynopsis(CInt(e.Item.DataItem(0)).ToString())
                If Not DocSynopsis Is Nothing Then
                    If DocSynopsis.Length > 0 Then
                        DocSynopsis = DocSynopsis.Replace("\", "/")
                        DocSynopsis = DocSynopsis.Replace("'", "")
                        DocSynopsis = DocSynopsis.Replace(System.Environment.NewLine, "")

                        e.Item.ToolTip = Trim(DocSynopsis)
                    End If
                Else
                    e.Item.ToolTip = "No Synopsis"
                End If

                ' Check-in (position 6) is offered only when the status is "O" or "N" and column 7
                ' equals the current user's ID.
                If (e.Item.DataItem(5).ToString() = "O" Or e.Item.DataItem(5).ToString() = "N") And e.Item.DataItem(7).ToString() = UserID.ToString() Then
                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(6), ImageButton).Visible = True
                        CType(e.Item.Controls(7).Controls(6), ImageButton).Enabled = True
                    Else
                        CType(e.Item.Controls(9).Controls(6), ImageButton).Visible = True
                        CType(e.Item.Controls(9).Controls(6), ImageButton).Enabled = True
                    End If

                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(6), ImageButton).Visible = False
                        CType(e.Item.Controls(7).Controls(6), ImageButton).Enabled = False
                    Else
                        CType(e.Item.Controls(9).Controls(6), ImageButton).Visible = False
                        CType(e.Item.Controls(9).Controls(6), ImageButton).Enabled = False
                    End If

                End If
                ' Check-out (position 8) is offered only when column 6 is not null and the status
                ' is "I" or "C".
                If (Not IsDBNull(e.Item.DataItem(6)) And (e.Item.DataItem(5).ToString() = "I" Or e.Item.DataItem(5).ToString() = "C")) Then

                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(8), ImageButton).Visible = True
                        CType(e.Item.Controls(7).Controls(8), ImageButton).Enabled = True
                    Else
                        CType(e.Item.Controls(9).Controls(8), ImageButton).Visible = True
                        CType(e.Item.Controls(9).Controls(8), ImageButton).Enabled = True
                    End If

                Else
                    If IsNothing(Request.QueryString("FEV")) Then
                        CType(e.Item.Controls(7).Controls(8), ImageButton).Visible = False
                        CType(e.Item.Controls(7).Controls(8), ImageButton).Enabled = False
                    Else
                        CType(e.Item.Controls(9).Controls(8), ImageButton).Visible = False
                        CType(e.Item.Controls(9).Controls(8), ImageButton).Enabled = False
                    End If

                End If
                ' Loads this row's file bytes for the download size below. It must run before the
                ' delete check, because it creates objCommFunction, which that check calls.
                GetDocumentFileData(e.Item.DataItem(0))

                If (IsNothing(Request.QueryString("FEV"))) Then

                    If DirectCast(e.Item.Controls(7).Controls(8), ImageButton).ID = "MMCheckOutImg" Then
                        If e.Item.DataItem(5).ToString() = "C" Then
                            If IsNothing(Request.QueryString("FEV")) Then
                                CType(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                CType(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            Else
                                CType(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                CType(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            End If

                        End If
                        ' The click script runs only when a non-empty file is stored. For a
                        ' 2048-byte file it calls checkDownload(2048) and then asks for
                        ' confirmation, and a false answer cancels the postback.
                        If Not Template Is Nothing Then
                            If Not Template.Length = 0 Then
                                Dim strOnclick As String
                                ' Reference and description are escaped with
                                ' JavaScriptStringEncode, so a quote in "O'Neil" becomes \' and
                                ' cannot end the script string early.
                                strOnclick = "javascript:checkDownload(" & Template.Length & ");javascript:return confirm('WARNING : Are you sure you want to check out " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(2).ToString()) & " - " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(3).ToString()) & "?');"
                                If IsNothing(Request.QueryString("FEV")) Then
                                    CType(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", strOnclick)
                                Else
                                    CType(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", strOnclick)
                                End If

                            End If
                        End If


                    End If

                Else

                    If DirectCast(e.Item.Controls(9).Controls(8), ImageButton).ID = "MMCheckOutImg" Then
                        If e.Item.DataItem(5).ToString() = "C" Then
                            If IsNothing(Request.QueryString("FEV")) Then
                                CType(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                CType(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            Else
                                CType(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", "return javascript:alert('ALERT: This document is marked as complete. You will be reverting the status of this document back to an open document.');")
                                CType(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("onClick", "javascript:alert('document completed');")
                            End If

                        End If

                        If Not Template Is Nothing Then
                            If Not Template.Length = 0 Then
                                Dim strOnclick As String
                                strOnclick = "javascript:checkDownload(" & Template.Length & ");javascript:return confirm('WARNING : Are you sure you want to check out " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(2).ToString()) & " - " & System.Web.HttpUtility.JavaScriptStringEncode(e.Item.DataItem(3).ToString()) & "?');"
                                If IsNothing(Request.QueryString("FEV")) Then
                                    CType(e.Item.Controls(7).Controls(8), ImageButton).Attributes.Add("OnClick", strOnclick)
                                Else
                                    CType(e.Item.Controls(9).Controls(8), ImageButton).Attributes.Add("OnClick", strOnclick)
                                End If

                            End If
                        End If

                    End If


                End If

                ' Delete (position 12) shows only when the delete condition holds, the trimmed
                ' status is "N" and the document has no history. The button then asks for
                ' confirmation before posting back.
                If IsNothing(Request.QueryString("FEV")) Then

                    If DirectCast(e.Item.Controls(7).Controls(12), ImageButton).ID = "MMDeleteEyeImg" Then

                        If objCommFunction.Delete_DISPLAY_CONDITION(e.Item.DataItem(0), "D", UserID) Then
                            If e.Item.DataItem(5).ToString().Trim = "N" And objCommFunction.CheckDocHist(e.Item.DataItem(0)) = False Then

                                CType(e.Item.Controls(7).Controls(12), ImageButton).Visible = True
                                CType(e.Item.Controls(7).Controls(12), ImageButton).Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Document?');")

                            Else
                                CType(e.Item.Controls(7).Controls(12), ImageButton).Visible = False
                            End If


                        Else

                            CType(e.Item.Controls(7).Controls(12), ImageButton).Visible = False

                        End If

                    End If

                Else

                    If DirectCast(e.Item.Controls(9).Controls(12), ImageButton).ID = "MMDeleteEyeImg" Then

                        If objCommFunction.Delete_DISPLAY_CONDITION(e.Item.DataItem(0), "D", UserID) Then
                            If e.Item.DataItem(5).ToString().Trim = "N" And objCommFunction.CheckDocHist(e.Item.DataItem(0)) = False Then

                                CType(e.Item.Controls(9).Controls(12), ImageButton).Visible = True
                                CType(e.Item.Controls(9).Controls(12), ImageButton).Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Document?');")

                            Else
                                CType(e.Item.Controls(9).Controls(12), ImageButton).Visible = False
                            End If


                        Else

                            CType(e.Item.Controls(9).Controls(12), ImageButton).Visible = False

                        End If

                    End If

                End If
            Catch ex As Exception
                ' If anything above fails for the row, the delete, check-in and check-out buttons
                ' are found by ID and hidden, so the row still renders without those actions.
                For Each ActionID As String In New String() {"MMDeleteEyeImg", "MMCheckInImg", "MMCheckOutImg"}
                    Dim ActionCtrl As System.Web.UI.Control = e.Item.FindControl(ActionID)
                    If Not ActionCtrl Is Nothing Then ActionCtrl.Visible = False
                Next
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Reloads the node-access table for the walk. It takes the user ID from Session("UserID")
    ''' rather than from the UserID field.
    ''' </summary>
    Private Sub NodesIAccess()
        XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        NodeAccessDT = XMLDoc.XMLGridDataString(Session("UserID"), Nothing)
    End Sub

    ''' <summary>
    ''' Rebinds only the created-by-me view (-2). The values computed first are not used by that
    ''' call.
    ''' </summary>
    Protected Sub chkShowHiddenDoc_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowHiddenDoc.CheckedChanged
        Dim NodeLev As Integer
        Dim DocTpye As Integer

        Dim IncludeInvisible As Integer

        NodeLev = CType(drpDocumentAccess.SelectedValue, Integer)

        DocTpye = CType(drpDocumentType.SelectedValue, Integer)

        IncludeInvisible = CInt(IIf(chkShowHiddenDoc.Checked = True, 1, 0))

        If drpDocumentAccess.SelectedValue = "-2" Then
            ShowDocCreatedByMe()
        End If

    End Sub

    Protected Sub btnUpdateDocument_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdateDocument.Click
        UpdateBulkStatus()
    End Sub

    ''' <summary>
    ''' Deletes the document by number through Delete_MMDocument.
    ''' </summary>
    Private Sub DELETE_DOCUMENT(ByVal REFNUMBER As Integer)
        Dim intRet As Integer

        intRet = oDocument.Delete_MMDocument(REFNUMBER)

    End Sub

    ''' <summary>
    ''' Applies the chosen status and owning node to every ticked checklist row. It first checks
    ''' that at least one row is ticked, and otherwise only shows the no-selection label.
    ''' </summary>
    Private Sub UpdateBulkStatus()

        Dim BulkDocStatus As String = drpStatus.SelectedValue
        Dim BulkNode As String = drpOwningNode.SelectedValue
        Dim AnyDocChecked As Boolean = False

        For i = 0 To SharedValues.SharedDocCheckedDT.Rows.Count - 1
            If SharedValues.SharedDocCheckedDT.Rows(i).Item("CHECKED_STATUS").ToString.ToUpper = "Y" Then
                AnyDocChecked = True
                Exit For
            End If
        Next

        If AnyDocChecked Then
            lblNoDocChecked.Visible = False

            Dim dtDocDetail As DataTable
            Dim strStatus As String = ""

            For i = 0 To SharedValues.SharedDocCheckedDT.Rows.Count - 1
                If SharedValues.SharedDocCheckedDT.Rows(i).Item("CHECKED_STATUS").ToString.ToUpper = "Y" Then
                    strStatus = ""

                    ' A status of -1 leaves every status unchanged. A change is sent only when a
                    ' document moves into "H" from another status or out of "H" to another status.
                    ' Other moves leave strStatus empty and are skipped.
                    If Not drpStatus.SelectedValue = "-1" Then

                        ' Moving into "H" sends the current status along. Example: a document in
                        ' "O" moved to "H" sends "O".
                        If drpStatus.SelectedValue = "H" Then

                            If Not SharedValues.SharedDocCheckedDT.Rows(i).Item("DOC_STATUS").ToString = "H" Then
                                strStatus = SharedValues.SharedDocCheckedDT.Rows(i).Item("DOC_STATUS").ToString

                            End If

                        Else
                            ' Moving out of "H" sends the OLD_DOC_STATUS value read from the
                            ' document's detail row, which needs at least one row.
                            If SharedValues.SharedDocCheckedDT.Rows(i).Item("DOC_STATUS").ToString = "H" Then
                                dtDocDetail = oDocument.GetDocumentDetailForDoc(SharedValues.SharedDocCheckedDT.Rows(i).Item("DOC_NO"))
                                strStatus = dtDocDetail.Rows(0).Item("OLD_DOC_STATUS").ToString

                            End If


                        End If

                        ' The user ID is passed only when the new status is "A", and an empty
                        ' string otherwise.
                        If Not strStatus = "" Then
                            oDocument.UPD_DOC_STATUS_BULK_CHANGE(SharedValues.SharedDocCheckedDT.Rows(i).Item("DOC_NO"), drpStatus.SelectedValue, IIf(BulkDocStatus = "A", UserID, ""), strStatus)
                        End If
                    End If

                    ' Node -1 is the placeholder added by LoadUserOwnedByNode and means the owning
                    ' node is left as it is.
                    If Not drpOwningNode.SelectedValue = "-1" Then
                        oDocument.UPD_DOC_OWNED_NODE_BULK_CHANGE(drpOwningNode.SelectedValue, SharedValues.SharedDocCheckedDT.Rows(i).Item("DOC_NO"))
                    End If

                End If

            Next
            ' After all updates the page is reloaded in FEV mode, so the lists are rebuilt from
            ' the changed data.
            Response.Redirect("./MyDoc.aspx?FEV=DOC")
        Else
            lblNoDocChecked.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Rebinding the created-by-me view lets SetActionImage add or drop the tick-box column to
    ''' match the option checkbox.
    ''' </summary>
    Protected Sub chkOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkOption.CheckedChanged


        If drpDocumentAccess.SelectedValue = "-2" Then
            ShowDocCreatedByMe()
        End If

    End Sub
End Class
