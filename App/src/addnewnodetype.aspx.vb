' Creates a new node type or edits an existing one, depending on whether a TypeCode query string
' value is present. On the first request the class dropdown is bound and, in edit mode, the stored
' record fills the form and its code is locked. On save, the form values are copied into private
' fields, checked by IsValidInput, and either update the record or insert a new one after a
' duplicate check. Each successful write adds an audit row before returning to the list page. The
' helper objects are rebuilt on every request from the Provider and ConnectionString app settings.
Imports MM_Nodes
Imports MM_AUDIT
Imports System.Web.UI

Public Class Nodes_AddNewNodeType
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNodeTypeCode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNodeTypeClass As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents drpNodeTypeClass As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents drpNodeActive As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblCreationDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CreationDetails As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Set from the authenticated identity name on every load and used for both the creation label
    ''' and the audit rows.
    ''' </summary>
    Private UserID As Integer
    Private Connection As String
    Private Provider As String
    Private Type_Code As String
    Private oNodeType As Nodes
    Private oUser As MM_User.User
    Private TypeCode As String
    ''' <summary>
    ''' TypeCode, TypeDesc, TypeClass and Active are filled in btnSave_Click before IsValidInput
    ''' reads them, so that order must be kept.
    ''' </summary>
    Private TypeDesc As String
    Private TypeClass As String
    Private Active As String
    Private CreateDate As Date
    Private CreatedBy As String
    Private oAudit As Audit

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        UserID = Page.User.Identity.Name

        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")

        ' Page fields do not survive a postback, so these helpers are created on every request,
        ' before the click handler runs.
        oNodeType = New Nodes(Provider, Connection)
        oUser = New MM_User.User(Provider, Connection)
        oAudit = New Audit(Provider, Connection)

        ' Runs on postbacks as well, so the creation label is rebuilt on each request.
        LoadCreationDetail()

        ' Binding and loading only on the first request keeps a postback from overwriting the
        ' user's edits, because view state restores the list.
        If Not Page.IsPostBack Then
            LoadNodeTypeClass()

            ' A TypeCode in the query string means edit mode, the same test LoadCreationDetail and
            ' btnSave_Click use.
            If Not Request.QueryString("TypeCode") Is Nothing Then
                'Get the Node Type information from MM_NODE_TYPE table and display in the form
                Try
                    TypeCode = Request.QueryString("TypeCode")
                    LoadNodeTypeData(TypeCode)
                Catch ex As Exception
                    Throw
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Relies on LoadNodeTypeClass having run first, so the stored class can be checked against the
    ''' bound items.
    ''' </summary>
    Private Sub LoadNodeTypeData(ByVal Type_Code As String)
        Dim drNodeType As IDataReader
        drNodeType = oNodeType.SELECT_MMNODETYPE_FOR_NODETYPE(Type_Code)
        If Not drNodeType Is Nothing Then
            Try
            ' Only the first row of the reader is used.
            drNodeType.Read()


            ' In edit mode the code identifies the row to update, so it is made read-only and
            ' keeps its loaded value on postback.
            txtNodeTypeCode.ReadOnly = True
            txtNodeTypeCode.Text = drNodeType("TYPE_CODE").ToString
            txtDescription.Text = drNodeType("TYPE_DESC").ToString
            ' The list holds only the classes of active types, so the stored class is added when missing.
            If drpNodeTypeClass.Items.FindByValue(drNodeType("TYPE_CLASS").ToString) Is Nothing Then
                drpNodeTypeClass.Items.Add(drNodeType("TYPE_CLASS").ToString)
            End If
            ' Setting SelectedValue to a value missing from the items throws, which the add above
            ' prevents; the stored Active value must match one of drpNodeActive's item values.
            drpNodeTypeClass.SelectedValue = drNodeType("TYPE_CLASS").ToString
            drpNodeActive.SelectedValue = drNodeType("Active").ToString

            Finally
            ' The Finally block closes the reader even when a column lookup fails.
            drNodeType.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the stored creation details in edit mode; with none stored, or in create mode, it
    ''' shows the current user and time, for example "at 14:07 PM" from the "HH:mm tt" format.
    ''' </summary>
    Private Sub LoadCreationDetail()
        Dim CreationDetail As String
        CreationDetail = ""

        If Not Request.QueryString("TypeCode") Is Nothing Then

            CreationDetail = oNodeType.GetCreationDetailsForNodeType(Request.QueryString("TypeCode"))

            ' Len returns 0 for Nothing, so a null result also takes the fallback text.
            If Len(CreationDetail) > 0 Then
                lblCreationDetails.Text = CreationDetail
                lblCreationDetails.Visible = True
            Else
                lblCreationDetails.Text = "Created by " & _
                                            oUser.GetUserNameForUserID(UserID) & _
                                          " on " & _
                                            Format(Now(), "dd/MM/yyyy") & _
                                          " at " & _
                                            Format(Now(), "HH:mm tt")

            End If
        Else

            lblCreationDetails.Text = "Created by " & _
                                            oUser.GetUserNameForUserID(UserID) & _
                                          " on " & _
                                            Format(Now(), "dd/MM/yyyy") & _
                                          " at " & _
                                            Format(Now(), "HH:mm tt")

        End If

    End Sub

    ''' <summary>
    ''' Uses the class column for both the text and the value; if no table comes back, the dropdown
    ''' stays empty.
    ''' </summary>
    Private Sub LoadNodeTypeClass()

        Dim dt As New DataTable
        dt = oNodeType.GetAllNodeTypeClass

        If Not dt Is Nothing Then
            drpNodeTypeClass.DataSource = dt
            drpNodeTypeClass.DataTextField = "TYPE_CLASS"
            drpNodeTypeClass.DataValueField = "TYPE_CLASS"
            drpNodeTypeClass.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Only the first missing field is reported, code before description, and whitespace-only input
    ''' counts as missing because of Trim; the class and the active flag are not checked.
    ''' </summary>
    Private Function IsValidInput() As Boolean
        Dim ReturnValue As Boolean

        ReturnValue = True

        If Len(Trim(TypeCode)) = 0 Then
            lblError.Text = "Enter Type Code"
            lblError.Visible = True
            ReturnValue = False
        ElseIf Len(Trim(TypeDesc)) = 0 Then
            lblError.Text = "Enter Description"
            lblError.Visible = True
            ReturnValue = False
        End If

        Return ReturnValue

    End Function

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim value As Integer
        value = 0

        ' Upper-casing means "abc" is saved, checked for duplicates and audited as "ABC".
        TypeCode = txtNodeTypeCode.Text.ToUpper
        TypeDesc = txtDescription.Text
        Active = drpNodeActive.SelectedValue

        ' Free text wins over the dropdown: "  " falls back to the selected item, while " NEW" is
        ' stored untrimmed.
        If txtNodeTypeClass.Text.Trim.Length > 0 Then
            TypeClass = txtNodeTypeClass.Text
        Else
            TypeClass = drpNodeTypeClass.SelectedValue
        End If

        If Not IsValidInput() Then
            Exit Sub
        End If

        If Not Request.QueryString("TypeCode") Is Nothing Then

            value = oNodeType.UPDATE_MMNODETYPE(TypeCode, TypeDesc, TypeClass, Active)
            ' A return of -1 is treated as failure; any other value counts as success.
            If value = -1 Then
                lblError.Text = "Error occured while processing your request."
                lblError.Visible = True
            Else
                ' Update audits use action "A" and record the new description, class and active
                ' values.
                value = oAudit.INSERT_AUDIT(UserID, Now(), "X", TypeCode, "Node Type updated - " & _
                                    "Description = " & TypeDesc & ", " & _
                                    "Class = " & TypeClass & ", " & _
                                    "Active = " & Active, "", "", "", "A")

                If value = -1 Then
                    lblError.Text = "Error occured while processing audit information."
                    lblError.Visible = True
                Else
                    Response.Redirect("ListNodeType.aspx")
                End If

                Response.Redirect("ListNodeType.aspx")
            End If
        Else

            ' Creation date and creator are set only for inserts.
            CreateDate = Now()
            CreatedBy = UserID

            ' Checks the upper-cased code, so "abc" is reported as a duplicate of an existing
            ' "ABC".
            If oNodeType.CheckNodeTypeExists(TypeCode) Then
                lblError.Text = "Duplicate Node Type."
                lblError.Visible = True
            Else
                value = oNodeType.INSERT_MMNODETYPE(TypeCode, TypeDesc, TypeClass, Active, CreateDate, CreatedBy)

                If value = -1 Then
                    lblError.Text = "Error occured while processing your request."
                    lblError.Visible = True
                Else
                    ' Create audits use action "C".
                    value = oAudit.INSERT_AUDIT(UserID, Now(), "X", TypeCode, "Node Type created - " & _
                                        "Description = " & TypeDesc & ", " & _
                                        "Class = " & TypeClass & ", " & _
                                        "Active = " & Active, "", "", "", "C")

                    If value = -1 Then
                        lblError.Text = "Error occured while processing audit information."
                        lblError.Visible = True
                    Else
                        Response.Redirect("ListNodeType.aspx")
                    End If

                    Response.Redirect("ListNodeType.aspx")
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Any unhandled exception on the page, including the one rethrown in Page_Load, sends the user
    ''' to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

End Class
