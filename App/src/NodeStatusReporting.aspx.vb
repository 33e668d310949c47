Imports System.Configuration
Imports System.Web
Imports System.Web.UI.WebControls
Imports ZenleVan
Imports MM_CommonFunctions
Imports MM_Nodes
Imports MM_Mail
Imports MM_ReadRegistrySetting

Partial Public Class Nodes_NodeStatusReporting
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Set in Page_Load from the signed-in identity name, which this Integer field converts on
    ''' assignment. The save and alert paths send it as the acting user.
    ''' </summary>
    Private UserID As Integer
    Private objCommonFunction As CommonFunctions
    ''' <summary>
    ''' Built once here from the Provider and ConnectionString app settings, then replaced by
    ''' NodesIAccess on each call.
    ''' </summary>
    Private XMLDoc As New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Private DOCXMLDataSource As XmlDataSource
    ''' <summary>
    ''' Holds one comma-joined path per reachable child, from the start node down to that child,
    ''' e.g. "10,12,15". TraverseNodeTreeForNode fills it and Show_SubNodeStatus reads it.
    ''' </summary>
    Private NodeArrQue As System.Collections.Queue
    ''' <summary>
    ''' Holds one "node--&gt;header" entry per numbered node, e.g. "12--&gt;1.1". CreateHeader and
    ''' CreateHeaderRecursion append to it, and Show_SubNodeStatus looks headers up in it.
    ''' </summary>
    Private NodeHeaderDtlList As ArrayList = New System.Collections.ArrayList
    Private GrantedDocListQue As System.Collections.Queue
    ''' <summary>
    ''' The nodes the user may reach, as loaded by NodesIAccess. A child is followed or numbered
    ''' only if a row with its NODE_NUM exists here.
    ''' </summary>
    Private NodeAccessDT As DataTable
    ''' <summary>
    ''' Shared by the traversal and header methods, and overwritten by every Select. Each method
    ''' tests it straight after filtering, before it recurses.
    ''' </summary>
    Private NodeAccessDR As DataRow()
    ''' <summary>
    ''' A plain-text copy of the report, built by Show_SubNodeStatus at the same time as the HTML.
    ''' It is kept in ViewState and in Session under a key made from "ExportToWord" and the node
    ''' number.
    ''' </summary>
    Private ExportToWord As String
    ''' <summary>
    ''' Reloaded from the database on every request. btnSave compares the edited text against this
    ''' value.
    ''' </summary>
    Private EditableNodeStatus As String
    Private RequestNodalID As String = ""
    Private NodalHomePageURL As String = ""
    ''' <summary>
    ''' The outline number of the start node. CreateHeader moves it to each sibling's number so that
    ''' the next sibling can increment it.
    ''' </summary>
    Private ParentHeader As String = "1"
    Private IsFirstChild As Boolean = True
    Private HeaderListArr() As String
    Dim ObjNode As MM_Nodes.Nodes
    Private ObjMail As MM_Mail.Mail
    Private ObjReadRegistry As MM_ReadRegistrySetting.ReadRegistrySetting
    ''' <summary>
    ''' A month/day/year string used as the date for the status queries and for saving.
    ''' </summary>
    Private StatusFirstDate As String
    Protected ParamNodeNum As Integer

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = Page.User.Identity.Name
        ' Registers the page type so that client script can call Ajax_ReloadGrid through AjaxPro.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Nodes_NodeStatusReporting))
        ObjNode = New MM_Nodes.Nodes(Connection.Provider, Connection.Strings)
        objCommonFunction = New CommonFunctions(Connection.Provider, Connection.Strings)
        ObjMail = New MM_Mail.Mail()
        ObjReadRegistry = New MM_ReadRegistrySetting.ReadRegistrySetting()

        ' Request.Params also gathers cookies and server variables, so this test passes on
        ' ordinary requests as well as on those that carry NODE_NUM.
        If Request.Params.Count > 0 Then
            ParamNodeNum = CInt(Request.QueryString.Get("NODE_NUM"))
            ' This runs on postbacks too. btnSave therefore compares the text box against the
            ' status stored at the time of the click, not the one shown on first load.
            EditableNodeStatus = LoadNodeStatus(ParamNodeNum)
            ' Page fields do not survive between requests, so on a postback the date is restored
            ' from ViewState.
            If Not ViewState("StatusFirstDate") Is Nothing Then
                StatusFirstDate = ViewState("StatusFirstDate").ToString()
            End If

            ' First load only: render the header and date, fill the status box, build the sub-node
            ' report and store its export text.
            If Not IsPostBack Then
                hdnParamNode.Value = ParamNodeNum
                hdnUserId.Value = Session("UserID")
                DisplayHeader()
                txtNodeStatus.Text = LoadNodeStatus(ParamNodeNum)
                Load_SubNodeStatus()
                ' Both stores are written. ExportToMSWord prefers the Session copy, which
                ' Ajax_ReloadGrid replaces when a new date is chosen.
                ViewState("ExportToWord") = ExportToWord
                Session("ExportToWord" & ParamNodeNum) = ExportToWord
            End If
        End If
    End Sub


    ''' <summary>
    ''' ReadWrite session access lets this method store the export text in Session.
    ''' </summary>
    <AjaxPro.AjaxMethod(AjaxPro.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Ajax_ReloadGrid(ByVal ParamNodeNum As Integer, ByVal StatusDate As String, ByVal UserId As Integer) As String
        ' The UserId argument is replaced by the signed-in identity, so the value the caller
        ' passes is not used.
        UserId = CInt(HttpContext.Current.User.Identity.Name)
        ' This method builds its own helpers from the app settings instead of relying on
        ' Page_Load.
        ObjNode = New MM_Nodes.Nodes(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        objCommonFunction = New CommonFunctions(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        ' Traversal must run before Show_SubNodeStatus, which reads NodeArrQue. CreateHeader must
        ' also run first, because it fills NodeHeaderDtlList.
        TraverseNodeTreeForNode(ParamNodeNum, UserId)
        CreateHeader(ParamNodeNum, UserId)

        ' The date arrives in the dd/MM/yyyy form used by the date box. Swapping the first two
        ' parts gives MM/dd/yyyy, the form the status queries receive. Input with fewer than three
        ' parts throws.
        Dim DateParts As Array = StatusDate.Split("/")
        StatusFirstDate = DateParts(1) & "/" & DateParts(0) & "/" & DateParts(2)
        Dim SubNodeStatusBuffer As String = Show_SubNodeStatus(ParamNodeNum)
        ' Refreshes the export text so that a later Word export matches the date shown.
        HttpContext.Current.Session("ExportToWord" & ParamNodeNum) = ExportToWord
        Return SubNodeStatusBuffer
    End Function


    ''' <summary>
    ''' Shows "number - description" for the node. It also sets today's date twice: as dd/MM/yyyy in
    ''' the box, and as month/day/year without leading zeros for the queries, kept in ViewState for
    ''' postbacks.
    ''' </summary>
    Private Sub DisplayHeader()
        Dim Tempdt As DataTable = ObjNode.SELECT_NODE_DETAIL_FOR_NODE(ParamNodeNum)
        If Not Tempdt Is Nothing AndAlso Tempdt.Rows.Count > 0 Then
            lblHeaderDetail.Text = ParamNodeNum & " - " & HttpUtility.HtmlEncode(Tempdt.Rows(0)("NODE_DESC").ToString())
        End If
        txtStatusFirstDate.Text = Format(Now, "dd/MM/yyyy")
        Dim CurDate As Date = Now
        ViewState("StatusFirstDate") = CurDate.Month & "/" & CurDate.Day & "/" & CurDate.Year
        StatusFirstDate = CurDate.Month & "/" & CurDate.Day & "/" & CurDate.Year
    End Sub


    ''' <summary>
    ''' Returns the STATUS of the first row, or an empty string when no table or no row comes back.
    ''' </summary>
    Private Function LoadNodeStatus(ByVal NODE_NUM As Integer) As String
        Dim NodeStatus As String = "", NodeStatusdt As DataTable
        NodeStatusdt = ObjNode.GET_NODE_STATUS_FOR_NODE(NODE_NUM)
        If Not NodeStatusdt Is Nothing AndAlso NodeStatusdt.Rows.Count > 0 Then
            NodeStatus = NodeStatusdt.Rows(0)("STATUS")
        End If
        Return NodeStatus
    End Function


    ''' <summary>
    ''' Order matters: the path queue and the header list must exist before the report is rendered
    ''' into MasterDiv.
    ''' </summary>
    Private Sub Load_SubNodeStatus()
        TraverseNodeTreeForNode(ParamNodeNum, UserID)
        CreateHeader(ParamNodeNum, UserID)
        MasterDiv.InnerHtml = Show_SubNodeStatus(ParamNodeNum)
    End Sub


    ''' <summary>
    ''' Renders the start node, then walks each queued path. For every node not yet printed it
    ''' writes an indented header, a description and the first non-null status for StatusFirstDate.
    ''' A plain-text twin of the same report is built in ExportToWord.
    ''' </summary>
    Private Function Show_SubNodeStatus(ByVal NODE_NUM As Integer) As String
        Dim CurrentNodeNum As Integer = NODE_NUM
        Dim IndexI As Integer
        Dim SpaceStr As String
        ' A Double holding 1.0 prints as "1", so the first row reads "1.&nbsp;description".
        Dim Counter As Double = 1.0
        Dim LiteralStr As String = "<br>"
        Dim TempNodeid() As String
        Dim NodeArr As Array
        Dim NodeIDIndex As Integer
        Dim NodeRecursionStack As ArrayList = New ArrayList
        Dim NodeHeader As String = ""
        Dim NodeDesc As String = ""
        Dim NodeStatDt As DataTable
        Dim StrTemp As String
        Dim sublist As String
        Dim TempAr() As String
        Dim ParPos As Integer
        Dim Buffer As String = "<TABLE>"

        NodeDesc = GetNodeDescriptionForNode(CurrentNodeNum)

        Buffer += "<TR><TD class='gBoldText'>" & Counter & ".&nbsp;" & HttpUtility.HtmlEncode(NodeDesc) & "</TD></TR>"
        ExportToWord = (Counter.ToString + ("." + Space(1))) + NodeDesc & vbCrLf
        ' This marker line stands in for the start node's status. ExportToMSWord later swaps it
        ' for the edited text, indented by three spaces.
        ExportToWord = ExportToWord + "<???????>" & vbCrLf

        ' Holds the nodes already printed. Later entries are the string ids taken from the paths.
        NodeRecursionStack.Add(CurrentNodeNum)
        Buffer += "<TR><TD class='gText'>&nbsp;&nbsp;&nbsp;(being edited)</TD></TR>"

        ' Paths are queued before their children are walked, so the array lists nodes in
        ' depth-first order, parent before child.
        NodeArr = Array.CreateInstance(GetType(String), NodeArrQue.Count)
        NodeArrQue.CopyTo(NodeArr, 0)
        Dim NodeArrLastIndex As Integer = NodeArr.Length - 1
        Dim SpaceCount As Integer
        For NodeIDIndex = 0 To NodeArrLastIndex
            If Not NodeArr(NodeIDIndex) Is Nothing Then
                sublist = NodeArr(NodeIDIndex)
                TempNodeid = sublist.Split(",")
                SpaceStr = "&nbsp;"
                SpaceCount = 1
                ' Each path repeats all of its ancestors, and those were printed from earlier
                ' paths. Usually only the last id is new: from "10,12" and then "10,12,15", node
                ' 12 prints first and then 15. Index 0 is the start node and is never looked at.
                For IndexI = 1 To TempNodeid.Length - 1
                    If NodeRecursionStack.IndexOf(TempNodeid(IndexI)) = -1 Then
                        ' The indent depends on the path length. For "10,12,15" the loop runs
                        ' twice, giving one nbsp plus ten and a SpaceCount of 3.
                        For ParPos = 1 To TempNodeid.Length - 1
                            SpaceStr += "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                            SpaceCount += 1
                        Next
                        ' Splitting "12-->1.1" on "-" gives "12", "" and ">1.1". The last part
                        ' becomes the header, and the Replace below removes its ">". Exit For only
                        ' leaves the inner loop, so a later matching entry wins. With no match,
                        ' the previous node's header stays in use.
                        For MainIndex As Integer = 0 To NodeHeaderDtlList.Count - 1
                            StrTemp = NodeHeaderDtlList(MainIndex)
                            TempAr = StrTemp.Split("-")
                            For SubIndex As Integer = 0 To TempAr.Length - 1
                                If TempAr(SubIndex) = TempNodeid(IndexI) Then
                                    NodeHeader = TempAr(TempAr.Length - 1)
                                    Exit For
                                End If
                            Next
                        Next
                        NodeDesc = GetNodeDescriptionForNode(TempNodeid(IndexI))
                        Buffer += "<TR><TD class='gBoldText' >" & SpaceStr & HttpUtility.HtmlEncode(NodeHeader.Replace(">", "")) & "&nbsp;" & HttpUtility.HtmlEncode(NodeDesc) & "</TD></TR>"
                        NodeRecursionStack.Add(TempNodeid(IndexI))
                        ExportToWord += Space(SpaceCount) & NodeHeader.Replace(">", "") & Space(1) & NodeDesc & vbCrLf
                        ' When no table comes back, nothing is printed. An empty table prints the
                        ' no-status line, and otherwise only the first row with a non-null STATUS
                        ' is shown.
                        NodeStatDt = ObjNode.SEL_SUB_NODE_STATUS_FOR_NODE(TempNodeid(IndexI), StatusFirstDate)
                        If Not NodeStatDt Is Nothing Then
                            If NodeStatDt.Rows.Count > 0 Then
                                For Each dr As DataRow In NodeStatDt.Rows
                                    Dim sTempStatus As String = ""
                                    If Not IsDBNull(dr("STATUS")) Then
                                        sTempStatus = dr("STATUS").ToString
                                        Buffer += "<TR><TD class='gText' >" & SpaceStr & "&nbsp;&nbsp;" & HttpUtility.HtmlEncode(sTempStatus) & "</TD></TR>"
                                        ExportToWord += Space(SpaceCount) & Space(2) & sTempStatus & vbCrLf
                                        Exit For
                                    End If
                                Next
                            Else
                                Buffer += "<TR><TD class='gText' >" & SpaceStr & "&nbsp;&nbsp;[No status for selected date]</TD></TR>"
                                ExportToWord += Space(SpaceCount) & Space(2) & "[No status for selected date]" & vbCrLf
                            End If
                        End If
                    End If
                Next
            End If
        Next
        Buffer += "</TABLE>"
        Return Buffer
    End Function


    ''' <summary>
    ''' Walks down the tree depth-first. For each accessible child it queues the path extended by
    ''' that child, then recurses. A child missing from NodeAccessDT hides its whole subtree.
    ''' </summary>
    Private Sub NodeRecursionForNodalTree(ByVal Node_Num As Integer, ByVal ParentString As String)
        Dim NodeAlignmentDataTable As DataTable = objCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(Node_Num, Nothing, False)
        Dim NodeString As String
        If NodeAlignmentDataTable IsNot Nothing And NodeAlignmentDataTable.Rows.Count > 0 Then
            If NodeAlignmentDataTable.Rows.Count = 1 Then
                ' The number is quoted as text inside the DataTable filter expression.
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & NodeAlignmentDataTable.Rows(0)("NODE_TO") & "'")
                If NodeAccessDR.Length > 0 Then

                    ParentString = ParentString & "," & NodeAlignmentDataTable.Rows(0)("NODE_TO").ToString
                    NodeArrQue.Enqueue(ParentString)
                    NodeRecursionForNodalTree(NodeAlignmentDataTable.Rows(0)("Node_To"), ParentString)
                End If
            Else
                For Each dr As DataRow In NodeAlignmentDataTable.Rows
                    NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & dr("NODE_TO") & "'")
                    If NodeAccessDR.Length > 0 Then
                        ' Each child starts again from ParentString, so siblings share the same
                        ' prefix, e.g. "10,12,15" and "10,12,16".
                        NodeString = ParentString
                        NodeString = NodeString & "," & dr("NODE_TO")
                        NodeArrQue.Enqueue(NodeString)
                        NodeRecursionForNodalTree(dr("NODE_TO"), NodeString)
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Gives the start node "1" and numbers its accessible descendants in outline form. A single
    ''' child gets "1.1". With several children the first gets "1.1" and later siblings get "1.2",
    ''' "1.3" and so on.
    ''' </summary>
    Private Sub CreateHeader(ByVal NODE_NUM As Integer, ByVal UserId As Integer)
        Dim sParamNode As String = NODE_NUM
        ' The access table is reloaded here even when a traversal has just loaded it.
        NodesIAccess(UserId)
        NodeHeaderDtlList.Add(ParamNodeNum & "-->" & 1)
        Dim ChildNodeXMLDT As DataTable = objCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(NODE_NUM, Nothing, False)
        If ChildNodeXMLDT IsNot Nothing And ChildNodeXMLDT.Rows.Count > 0 Then
            If ChildNodeXMLDT.Rows.Count = 1 Then
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & ChildNodeXMLDT.Rows(0)("NODE_TO") & "'")
                If NodeAccessDR.Length > 0 Then
                    ParentHeader = ParentHeader & ".1"
                    NodeHeaderDtlList.Add(ChildNodeXMLDT.Rows(0)("NODE_TO") & "-->" & ParentHeader)
                    CreateHeaderRecursion(ChildNodeXMLDT.Rows(0)("NODE_TO"), ParentHeader)
                End If
            Else
                ' When there are several children, the start node must itself be accessible before
                ' any child is numbered.
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & sParamNode & "'")
                If NodeAccessDR.Length > 0 Then
                    IsFirstChild = True
                    For Each dr As DataRow In ChildNodeXMLDT.Rows
                        NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & dr("NODE_TO") & "'")
                        Dim StrParentHdr As String = ""
                        Dim HeaderAlignment() As String
                        Dim ParentIndex As Integer
                        Dim Incremental As Integer
                        If NodeAccessDR.Length > 0 Then
                            If IsFirstChild Then
                                ' For the first child only the last segment of ParentHeader is
                                ' kept, so a ParentHeader of "1" gives "1.1".
                                HeaderAlignment = ParentHeader.Split(".")
                                If HeaderAlignment.Length <> 0 Then
                                    StrParentHdr = HeaderAlignment(HeaderAlignment.Length - 1)
                                    StrParentHdr = StrParentHdr & ".1"
                                End If
                            Else
                                ' A later sibling copies the parent's segments and adds one to the
                                ' last one, so "1.1" becomes "1.2".
                                HeaderAlignment = ParentHeader.Split(".")
                                If HeaderAlignment.Length <> 0 Then
                                    Dim TempString As String = ""
                                    Incremental = CInt(HeaderAlignment(HeaderAlignment.Length - 1)) + 1
                                    TempString = HeaderAlignment(0).ToString
                                    For ParentIndex = 1 To HeaderAlignment.Length - 2
                                        TempString += "." & HeaderAlignment(ParentIndex)
                                    Next
                                    TempString += "." & Incremental
                                    StrParentHdr = TempString
                                End If
                            End If
                            NodeHeaderDtlList.Add(dr("NODE_TO") & "-->" & StrParentHdr)
                            ' The child's whole subtree is numbered before the next sibling.
                            CreateHeaderRecursion(dr("NODE_TO"), StrParentHdr)
                            IsFirstChild = False
                            ' Carrying the sibling's number forward is what makes the next sibling
                            ' count on from it.
                            ParentHeader = StrParentHdr
                        End If

                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Numbers the children of a nested node. The parameter hides the field of the same name, so
    ''' changes stay inside this call. A first child keeps the full parent number and appends ".1":
    ''' "1.2" gives "1.2.1", and its next sibling gets "1.2.2".
    ''' </summary>
    Private Sub CreateHeaderRecursion(ByVal NODE_NUM As Integer, ByVal ParentHeader As String)
        Dim ChildNodeXMLDT As DataTable = objCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(NODE_NUM, Nothing, False)

        If ChildNodeXMLDT IsNot Nothing And ChildNodeXMLDT.Rows.Count > 0 Then
            If ChildNodeXMLDT.Rows.Count = 1 Then
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & ChildNodeXMLDT.Rows(0)("NODE_TO") & "'")
                If NodeAccessDR.Length > 0 Then
                    ParentHeader = ParentHeader & ".1"
                    NodeHeaderDtlList.Add(ChildNodeXMLDT.Rows(0)("NODE_TO") & "-->" & ParentHeader)
                    CreateHeaderRecursion(ChildNodeXMLDT.Rows(0)("NODE_TO"), ParentHeader)
                End If
            Else
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & NODE_NUM & "'")
                If NodeAccessDR.Length > 0 Then
                    ' IsFirstChild is a shared field that the nested calls also change. It is
                    ' reset here, and it is cleared after each numbered child.
                    IsFirstChild = True
                    For Each dr As DataRow In ChildNodeXMLDT.Rows
                        NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & dr("NODE_TO") & "'")
                        If NodeAccessDR.Length > 0 Then
                            Dim StrParentHdr As String = ""
                            Dim HeaderAlignment() As String
                            Dim ParentIndex As Integer
                            Dim Incremental As Integer
                            Dim HeaderIndex As Integer
                            Dim TempParent As String = ""
                            If IsFirstChild Then
                                HeaderAlignment = ParentHeader.Split(".")
                                If HeaderAlignment.Length <> 0 Then
                                    TempParent = HeaderAlignment(0).ToString
                                    For ParentIndex = 1 To HeaderAlignment.Length - 1
                                        TempParent += "." & HeaderAlignment(ParentIndex)
                                    Next
                                    StrParentHdr = TempParent & ".1"
                                End If
                            Else
                                HeaderAlignment = ParentHeader.Split(".")
                                If HeaderAlignment.Length <> 0 Then
                                    Dim TempString As String = ""
                                    Incremental = CInt(HeaderAlignment(HeaderAlignment.Length - 1)) + 1
                                    TempString = HeaderAlignment(0).ToString
                                    For ParentIndex = 1 To HeaderAlignment.Length - 2
                                        TempString += "." & HeaderAlignment(ParentIndex)
                                    Next
                                    TempString += "." & Incremental
                                    StrParentHdr = TempString
                                End If
                            End If
                            NodeHeaderDtlList.Add(dr("NODE_TO") & "-->" & StrParentHdr)
                            CreateHeaderRecursion(dr("NODE_TO"), StrParentHdr)
                            IsFirstChild = False
                            ParentHeader = StrParentHdr
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a new path queue for the node and walks its tree. The start node is never queued
    ''' alone, so every path holds at least two ids.
    ''' </summary>
    Private Sub TraverseNodeTreeForNode(ByVal NODE_NUM As Integer, ByVal UserId As Integer)
        Dim sParamNode As String = ""
        NodeArrQue = New System.Collections.Queue
        NodesIAccess(UserId)

        sParamNode = NODE_NUM

        Dim ChildNodeXMLDT As DataTable = objCommonFunction.SELECT_MMNODESTRUCTURE_CHILDNODES(NODE_NUM, Nothing, False)
        If ChildNodeXMLDT IsNot Nothing And ChildNodeXMLDT.Rows.Count > 0 Then
            If ChildNodeXMLDT.Rows.Count = 1 Then
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & ChildNodeXMLDT.Rows(0)("NODE_TO") & "'")
                If NodeAccessDR.Length > 0 Then
                    sParamNode = sParamNode & "," & ChildNodeXMLDT.Rows(0)("NODE_TO").ToString
                    NodeArrQue.Enqueue(sParamNode)
                    NodeRecursionForNodalTree(ChildNodeXMLDT.Rows(0)("Node_To"), sParamNode)
                End If
            Else
                NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & sParamNode & "'")
                If NodeAccessDR.Length > 0 Then
                    Dim TempParent As String
                    For Each dr As DataRow In ChildNodeXMLDT.Rows
                        NodeAccessDR = NodeAccessDT.Select("NODE_NUM = '" & dr("NODE_TO") & "'")
                        If NodeAccessDR.Length > 0 Then
                            TempParent = sParamNode
                            TempParent = TempParent & "," & dr("NODE_TO")
                            NodeArrQue.Enqueue(TempParent)
                            NodeRecursionForNodalTree(dr("NODE_TO"), TempParent)
                        End If
                    Next
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the document helper and loads the user's node rows. The callers filter these rows
    ''' by NODE_NUM.
    ''' </summary>
    Private Sub NodesIAccess(ByVal UserID As Integer)
        XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        NodeAccessDT = XMLDoc.XMLGridDataString(UserID, Nothing)
    End Sub


    ''' <summary>
    ''' Returns NODE_DESC from the first detail row, or an empty string when there is none.
    ''' Show_SubNodeStatus passes string ids, which the Integer parameter converts.
    ''' </summary>
    Private Function GetNodeDescriptionForNode(ByVal NODE_NUM As Integer) As String
        Dim NodeName As String = ""
        Dim nodeDesc As DataTable = ObjNode.SELECT_NODE_DETAIL_FOR_NODE(NODE_NUM)
        If Not nodeDesc Is Nothing AndAlso nodeDesc.Rows.Count > 0 Then
            NodeName = nodeDesc.Rows(0)("NODE_DESC")
        End If
        Return NodeName
    End Function


    Private Sub ExportToMSWord()
        Dim StrExportContent As String
        ' Starts from the ViewState copy. The Session copy, when present, replaces it because
        ' Ajax_ReloadGrid keeps that one current.
        StrExportContent = ViewState("ExportToWord").ToString
        If Not Session("ExportToWord" & ParamNodeNum) Is Nothing Then StrExportContent = Session("ExportToWord" & ParamNodeNum).ToString
        StrExportContent = StrExportContent.Replace("<???????>", Space(3) & txtNodeStatus.Text.Trim)
        Response.Clear()
        Response.Buffer = False
        ' ScriptTimeout is in seconds.
        Server.ScriptTimeout = 300000
        ' Sends the plain text as a .doc attachment. Response.End stops the rest of the page from
        ' running.
        Response.AddHeader("Content-Disposition", "attachment;filename=NodeStatusDetail.doc")
        Response.ContentType = "application/msword"
        Response.Write(StrExportContent)
        Response.End()
    End Sub

    Protected Sub btnExportToWord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExportToWord.Click
        ExportToMSWord()
    End Sub

    ''' <summary>
    ''' Saves only when the text differs from the stored status, ignoring case and outer spaces. An
    ''' existing row for the date is edited ("E"); otherwise one is added ("A"). A result of -1
    ''' shows the error and stays on the page. Every other path ends in a redirect.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        If EditableNodeStatus.Trim.ToUpper <> txtNodeStatus.Text.Trim.ToUpper Then
            Dim RetValue As Integer
            ' StatusFirstDate is the ViewState value that DisplayHeader set on first load. The
            ' date box is not read here.
            If ObjNode.IS_NODE_STATUS_EXISTS_FOR_NODE(ParamNodeNum, StatusFirstDate) Then
                RetValue = ObjNode.INS_UPD_NODE_STATUS_FOR_NODE(ParamNodeNum, StatusFirstDate, UserID, txtNodeStatus.Text.Trim, "E") '' update node status
            Else
                RetValue = ObjNode.INS_UPD_NODE_STATUS_FOR_NODE(ParamNodeNum, StatusFirstDate, UserID, txtNodeStatus.Text.Trim, "A") '' add node status
            End If
            If RetValue = -1 Then
                lblError.Text = "Error occured while processing your request."
                lblError.Visible = True
                Exit Sub
            End If
            ProcessAlertForNodeStatusReporting()
        End If
        If Not Session("NodalID") Is Nothing Then
            Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect("../home.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Clears the node's status alert for this user. Then, for each owner returned by the
    ''' parent-status query, it deletes that owner's existing "N" alert for the node and, if the
    ''' owner is active, inserts a new one. Any -1 result stops the loop and shows the error text.
    ''' </summary>
    Private Sub ProcessAlertForNodeStatusReporting()

        Dim strMsg As String = ""
        Dim NodeName As String = ""
        Dim nodeParentDT As DataTable = Nothing
        Dim nodeDesc As DataTable = Nothing
        Dim RetValue As Integer
        Dim TempString As String = ""
        Dim NodeUserActive As DataTable = Nothing


        If ObjNode.ALERT_EXISTS_FOR_NODE_STATUS(ParamNodeNum, UserID) Then
            RetValue = ObjNode.DELETE_ALERT_FOR_NODE_STATUS(ParamNodeNum, UserID)
            If RetValue = -1 Then
                lblError.Text = "Error occured while processing your request."
                lblError.Visible = True
                Exit Sub
            End If
        End If


        nodeParentDT = ObjNode.SEL_NODE_STATUS_PARENT_FOR_NODE(ParamNodeNum)
        nodeDesc = ObjNode.SELECT_NODE_DETAIL_FOR_NODE(ParamNodeNum)
        NodeName = nodeDesc.Rows(0)("NODE_DESC")

        If Not nodeParentDT Is Nothing AndAlso nodeParentDT.Rows.Count > 0 Then
            For Each dr As DataRow In nodeParentDT.Rows


                If objCommonFunction.CHECK_ALERT_EXIST_FOR_ALERT_REF(dr("OWNED_BY"), ParamNodeNum, "N") <> 0 Then
                    RetValue = objCommonFunction.DEL_ALERT_EXIST_FOR_ALERT_REF(dr("OWNED_BY"), ParamNodeNum, "N")
                    If RetValue = -1 Then
                        lblError.Text = "Error occured while processing your request."
                        lblError.Visible = True
                        Exit Sub
                    End If
                End If
                NodeUserActive = ObjNode.SELECT_USER_DETAIL_FOR_USER(dr("OWNED_BY"))
                ' Only a USER_ACTIVE value of "Y" gets the new alert.
                If Not NodeUserActive Is Nothing AndAlso NodeUserActive.Rows(0)("USER_ACTIVE").ToString = "Y" Then
                    strMsg = "New status has been entered for node (" & ParamNodeNum & ") – " & NodeName
                    ' Each alert is sent with type "N", the node number, a message naming the
                    ' node, and the current time.
                    RetValue = objCommonFunction.SMTP_INSERT_MMALERT_FOR_USER(CInt(dr("OWNED_BY")), "N", ParamNodeNum, strMsg, Now, "")
                    If RetValue = -1 Then
                        lblError.Text = "Error occured while processing your request."
                        lblError.Visible = True
                        Exit Sub
                    End If

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns to the nodal display named in Session, or to home when no nodal page was recorded.
    ''' </summary>
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If Not Session("NodalID") Is Nothing Then
            Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect("../home.aspx")
        End If
    End Sub

End Class
