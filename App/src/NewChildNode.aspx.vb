' Page for adding a child node, used both as a normal page and as an AjaxPro endpoint. On each
' load it fills an owner list from active users and a node-type list from active node types. The
' client then calls AddNewChild, which adds a row with a negative temporary number to
' SharedValues.TempChildTable. It then calls ResponseStreamForParentPanel, which renders parent,
' sibling and child NodeControls bound to the shared temp tables and returns them as one
' three-column HTML table. Page errors are redirected to a common exception page.
Imports AjaxPro
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Public Class Nodes_NewChildNode
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Protected WithEvents txtDescription As TextBox
    Protected WithEvents drpOwner As DropDownList
    Protected WithEvents drpNodeType As DropDownList
    Protected WithEvents btnAccept As Button
    Protected WithEvents btnCancel As Button
    Protected WithEvents form1 As HtmlForm
    Private ObjUser As MM_User.User
    Private ObjNodes As MM_Nodes.Nodes
    ''' <summary>
    ''' Holds the active-user table bound to drpOwner. It is refilled on every load.
    ''' </summary>
    Private Dtable As DataTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registering the page type lets client script call the methods marked AjaxMethod, such as
        ' AddNewChild.
        Utility.RegisterTypeForAjax(GetType(Nodes_NewChildNode))
        ObjUser = New MM_User.User(Connection.Provider, Connection.Strings)
        ObjNodes = New MM_Nodes.Nodes(Connection.Provider, Connection.Strings)
        ' There is no postback check, so both drop-downs are rebound on every request.
        FillOwnerDropDown()
        FillNodeType()
    End Sub
    Private Sub FillOwnerDropDown()
        Dtable = ObjUser.GetActiveUsers()
        drpOwner.DataSource = Dtable
        drpOwner.DataTextField = "USER_NAME"
        drpOwner.DataValueField = "User_ID"
        drpOwner.DataBind()
        ' This picks the current user by matching Identity.Name against the User_ID values. If no
        ' item matches, setting SelectedValue throws, and Page_Error turns that into a redirect.
        drpOwner.SelectedValue = User.Identity.Name
    End Sub
    Private Sub FillNodeType()
        drpNodeType.DataSource = ObjNodes.SELECT_ACTIVE_MMNODETYPE
        drpNodeType.DataTextField = "TYPE_DESC"
        drpNodeType.DataValueField = "TYPE_CODE"
        drpNodeType.DataBind()
    End Sub
    <Ajaxpro.AjaxMethod()> _
    Public Function AddNewChild(ByVal Description As String, ByVal NodeType As String, ByVal Owner As String, ByVal Parent As String) As String
        ' The row goes into the same table that ChildControl binds to below, so the new node
        ' appears in the returned child panel.
        Dim Dt As DataTable = SharedValues.TempChildTable
        Dim Dr As DataRow = Dt.NewRow
        ' "hh" is the 12-hour clock, so 14:05:09 gives "020509", which becomes -20509. If that
        ' number is already in the table, the next lower free number is used.
        Dim NodeNum As Integer = CInt(Now.ToString("hhmmss")) * -1
        ' "hh" ranges from 01 to 12, so the start value lies between -125959 and -10000. The
        ' invariant culture keeps the number a valid filter literal.
        Do While Dt.Select("Node_Num = " & NodeNum.ToString(System.Globalization.CultureInfo.InvariantCulture)).Length > 0
            NodeNum -= 1
        Loop
        Dr.Item("Node_Num") = NodeNum
        Dr.Item("Node_Desc") = Description
        Dr.Item("Node_Type") = NodeType
        Dr.Item("Create_Date") = Now
        ' Create_By stores the login name as text, while Owned_By below stores the numeric id from
        ' the owner list.
        Dr.Item("Create_By") = User.Identity.Name
        Dr.Item("Owned_By") = CInt(Owner)
        ' If Node_Num or any other column breaks a constraint on the table, Rows.Add throws and no
        ' markup is returned.
        Dt.Rows.Add(Dr)

        Return ResponseStreamForParentPanel(Parent)
    End Function
    Private Function ResponseStreamForParentPanel(ByVal Parent As String) As String
        'Stream for parent panel control
        Dim PanelParentControl As New Panel
        ' All three controls share TempNodesTable as ParentDataSource. They differ only in ID,
        ' client script names and ChildDataSource.
        Dim ParentControl As New ZenleVan.NodeControls
        ParentControl.ID = "ParentControl"
        ParentControl.ButtonCSS = "gButton"
        ParentControl.TextboxCSS = "gTextField"
        ' With no autopostback, a selection runs AjaxParentControlChange with the chosen value
        ' instead of posting the form.
        ParentControl.DropDownAutoPostBack = False
        ParentControl.DropDownScriptAttributes = "JavaScript:AjaxParentControlChange(this.value);"
        ' The delete button passes its own name to the script, and "return false" cancels the
        ' button's postback.
        ParentControl.ButtonScriptAttributes = "JavaScript:AjaxParentControlDelete(this.name);return false;"
        ParentControl.ChildDataSource = SharedValues.TempParentTable
        ParentControl.ParentDataSource = SharedValues.TempNodesTable
        ParentControl.DataBind()
        PanelParentControl.Controls.Add(ParentControl)
        ''-----------------------------------------------------------
        Dim Sw As New System.IO.StringWriter
        Dim Htmlwrite As New System.Web.UI.HtmlTextWriter(Sw)
        ' Wrapping the control in a Panel and rendering it into a StringWriter produces its HTML
        ' outside the page lifecycle.
        PanelParentControl.RenderControl(Htmlwrite)
        Dim StreamStringParentControl As String = Sw.ToString
        ''---------------------------------------------------------- End Parent Control

        'Stream for child panel control
        Dim PanelChildControl As New Panel
        Dim ChildControl As New ZenleVan.NodeControls
        ChildControl.ID = "ChildControl"
        ChildControl.ButtonCSS = "gButton"
        ChildControl.TextboxCSS = "gTextField"
        ChildControl.DropDownAutoPostBack = False
        ' These are the same settings as the parent control, but wired to the Child script
        ' functions and bound to TempChildTable, which now holds the new row.
        ChildControl.DropDownScriptAttributes = "JavaScript:AjaxChildControlChange(this.value);"
        ChildControl.ButtonScriptAttributes = "JavaScript:AjaxChildControlDelete(this.name);return false;"
        ChildControl.ChildDataSource = SharedValues.TempChildTable
        ChildControl.ParentDataSource = SharedValues.TempNodesTable
        ChildControl.DataBind()
        PanelChildControl.Controls.Add(ChildControl)
        ''-----------------------------------------------------------
        Dim OwnerSW_c As New System.IO.StringWriter
        Dim CHtmlwrite As New System.Web.UI.HtmlTextWriter(OwnerSW_c)
        PanelChildControl.RenderControl(CHtmlwrite)
        Dim StreamStringChildControl As String = OwnerSW_c.ToString
        ''----------------------------------------------------------

        'Stream for sibling panel control
        Dim PanelSiblingControl As New Panel
        Dim SiblingControl As New ZenleVan.NodeControls
        SiblingControl.ID = "SiblingControl"
        SiblingControl.ButtonCSS = "gButton"
        SiblingControl.TextboxCSS = "gTextField"
        SiblingControl.DropDownAutoPostBack = False
        ' The Sibling script functions and TempSiblingTable take the place of the parent's.
        SiblingControl.DropDownScriptAttributes = "JavaScript:AjaxSiblingControlChange(this.value);"
        SiblingControl.ButtonScriptAttributes = "JavaScript:AjaxSiblingControlDelete(this.name);return false;"
        SiblingControl.ChildDataSource = SharedValues.TempSiblingTable
        SiblingControl.ParentDataSource = SharedValues.TempNodesTable
        SiblingControl.DataBind()
        PanelSiblingControl.Controls.Add(SiblingControl)
        ''-----------------------------------------------------------
        Dim OwnerSW_s As New System.IO.StringWriter
        Dim SHtmlwrite As New System.Web.UI.HtmlTextWriter(OwnerSW_s)
        PanelSiblingControl.RenderControl(SHtmlwrite)
        ' The next steps wrap each rendered fragment in hand-written column markup, using fixed
        ' element ids that client script can look up.
        Dim StreamStringSiblingControl As String = OwnerSW_s.ToString
        ''----------------------------------------------------------
        '    <!------------------------->
        StreamStringParentControl = "<table border=""0"" style=""width:100%;height:170px; ""><tr>" _
                & "<td style=""vertical-align:top; height:100%; text-align:center; width:33% "">" _
                & "<table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;"">" _
                & "<tr><td style=""vertical-align:top; height:100%;"">" _
                & "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Parent: " & ChrW(160) & " </span>" _
                & "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table>" _
                & "<div id=""ctl00_ContentPlaceHolder1_PanelParent"" style=""height:100%;width:100%;overflow:auto;text-align:center;"">" _
                & "<span id=""ctl00_ContentPlaceHolder1_ParentControl"">" _
                & StreamStringParentControl
        ' This string starts by closing the parent column's cell and tables. The three strings
        ' therefore only form one table when joined in the order parent, sibling, child.
        StreamStringSiblingControl = "</td></tr></table></td>" _
              & "<td style=""vertical-align:top; height:100%; text-align:center; width:33% "">" _
              & "<table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;"">" _
              & "<tr><td style=""vertical-align:top; height:100%;"">" _
              & "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Sibling: " & ChrW(160) & " </span>" _
              & "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table>" _
              & " <div id=""ctl00_ContentPlaceHolder1_PanelSibling"" style=""height:100%;width:100%;overflow:auto;text-align:center;"">" _
              & "<span id=""ctl00_ContentPlaceHolder1_SiblingControl"">" _
              & StreamStringSiblingControl
        ' After the child list, a New Child button reopens this page in a popup. The encoded
        ' Parent is used as the window name, so the popup is tied to that parent.
        StreamStringChildControl = StreamStringChildControl _
                & "</span><br />" _
                & "<div style=""text-align:right;"">" _
                & "<input name=""ctl00$ContentPlaceHolder1$btnNewChild"" type=""button"" id=""ctl00_ContentPlaceHolder1_btnNewChild"" value=""New Child"" class=""gButton"" " _
                & "onclick=""javascript:window.open('NewChildNode.aspx','" & JsStringEncode(Parent) & "','height=150,width=350,status=0,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0'); "" /></div>"

        ' This wraps the child fragment in the third column. The child column is 34% wide, so the
        ' three columns add up to 100%.
        StreamStringChildControl = "</td></tr></table></td>" _
                & "<td style=""vertical-align:top; height:100%; text-align:center; width:34% "">" _
                & "<table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;"">" _
                & "<tr><td style=""vertical-align:top; height:100%;"">" _
                & "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Child: " & ChrW(160) & " </span>" _
                & "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table>" _
                & " <div id=""ctl00_ContentPlaceHolder1_PanelChild"" style=""height:100%;width:100%;overflow:auto;text-align:center;"">" _
                & "<span id=""ctl00_ContentPlaceHolder1_ChildControl"">" _
                & StreamStringChildControl
        ' This closes the child column and the outer table that the parent string opened.
        StreamStringChildControl = StreamStringChildControl + "</td></tr>" & vbTab & "</table></td></tr></table>"
        '''''<!------------------------->

        Return StreamStringParentControl & StreamStringSiblingControl & StreamStringChildControl
    End Function

    Private Shared Function JsStringEncode(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            If (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "0"c AndAlso c <= "9"c) OrElse c = "_"c OrElse c = "-"c Then
                sb.Append(c)
            Else
                ' "x4" gives four lower-case hex digits. A character outside the BMP is two Char
                ' units, so it becomes two escapes.
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled error in page processing ends in a redirect to the shared exception page,
        ' with the path resolved relative to this page's folder.
        Response.Redirect("../External/Exception.aspx")
    End Sub


End Class
