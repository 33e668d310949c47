Imports MM_User
Imports System.Configuration
Imports LANMETEC.ENCRYPTION
Imports MM_AUDIT

Partial Class AddNewUser
    Inherits System.Web.UI.Page


    Dim UserCode, UserName, Password, OldPassword, Department, UserType, Status, Email As String
    Dim audittext As String
    Dim LogonDetailsString As String
    Dim CreationDetailsString As String
    Dim UserID As Integer
    Private Provider As String
    Private Connection As String
    Dim oUser As MM_User.User
    Private EncMgr As New Encryption
    Dim LoggedInUser As String
    Dim vemail As String
    Dim DBPassword As String
    Private oAudit As MM_AUDIT.Audit

    Protected Sub Page_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataBinding

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        oUser = New MM_User.User(Provider, Connection)
        oAudit = New MM_AUDIT.Audit(Provider, Connection)

        Me.txtVerifyPassword.Attributes.Add("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        txtOldPassword.Attributes.Add("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        txtUserPassword.Attributes.Add("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        ' The login name is stored as the creator for new users and as the actor in both audit
        ' entries, and it is also what gets passed to GetUserNameForUserID for the "Created by"
        ' text.
        LoggedInUser = User.Identity.Name.ToString()
        ' This runs on every request, including postbacks, and it sets UserID from the query
        ' string; btnSave_Click depends on that because LoadUserData only runs on the first load
        ' and page fields do not survive between requests.
        LoadCreationAndLogonDetails()
        If Not (Session("UserType") = Nothing) Then
            UserType = Session("UserType").ToString()
        End If
        ' Access rule: a request that lacks Mode or uid may only continue for a session UserType
        ' of "A" in any case. An admin with no query string stays and adds a user; a non-admin
        ' with Mode=x&uid=5 stays; a non-admin with only uid=5 is sent home.
        If (IsNothing(Request.QueryString("Mode")) OrElse IsNothing(Request.QueryString("uid"))) AndAlso (UserType Is Nothing OrElse Not (UserType.ToUpper() = "A")) Then
            Response.Redirect("../home.aspx", True)
        End If
        ' A non-empty Mode switches the form to password-change layout, leaving code, name and the
        ' password fields; an empty Mode sends the user home.
        If Not (IsNothing(Request.QueryString("Mode"))) Then
            If Not (Request.QueryString("Mode") = "") Then
                Me.RowOldPasswd.Visible = True
                Me.RowDeptt.Visible = False
                Me.RowStatus.Visible = False
                Me.Rowusertype.Visible = False
                Me.RowEmailId.Visible = False
                Me.txtUserName.ReadOnly = True
                Me.txtUserCode.ReadOnly = True
                lblTitle.Text = "User password change"
            Else
                Response.Redirect("../home.aspx", True)
            End If
        End If

        ' Departments are bound before LoadUserData so that FindByValue there can search the
        ' dropdown items.
        If Not Page.IsPostBack Then
            LoadDepartments()
            If Not (Request.QueryString("uid") Is Nothing) Then
                Try
                    ' A non-numeric uid makes Integer.Parse throw; the exception is rethrown and
                    ' ends up in Page_Error.
                    UserID = Integer.Parse(Request.QueryString("uid"))
                    LoadUserData(UserID)
                Catch ex As Exception
                    Throw
                End Try

            End If
        End If
    End Sub

    Private Sub LoadDepartments()
        Dim rsDepartment As New DataTable
        rsDepartment = oUser.GetUniqueDepartments()
        If Not (rsDepartment Is Nothing) Then
            drpDepartments.DataSource = rsDepartment
            drpDepartments.DataTextField = "DEPARTMENT"
            drpDepartments.DataValueField = "DEPARTMENT"
            drpDepartments.DataBind()
        End If
    End Sub
    Private Sub LoadCreationAndLogonDetails()
        If Not (Request.QueryString("uid") Is Nothing) Then
            ' Implicit string-to-integer conversion; it sits outside the Try, so a bad uid also
            ' reaches Page_Error from here.
            UserID = Request.QueryString("uid")
            lblTitle.Text = "User maintenance."
            Try
                ' A uid of 0 leaves the creation and logon labels untouched.
                If (UserID <> 0) Then
                    lblCreationDetails.Text = oUser.GetCreationDetailsForUser(UserID.ToString)
                    Dim LastLoginTime As String = oUser.GetLastLoginTimeOfUser(UserID.ToString)
                    If Not (LastLoginTime = "") Then
                        ' The stored last-login text is parsed with CDate and shown as
                        ' day/month/year plus a 24-hour time followed by the AM/PM designator.
                        lblLogonDetails.Text = Format(CDate(LastLoginTime), "dd/MM/yyyy") & " at " & _
                        Format(CDate(LastLoginTime), "HH:mm tt")
                    Else
                        LogonDetails.Visible = False
                    End If
                End If
            Catch ex As Exception

            End Try
        Else
            ' For a new user, the creation line is built from the current admin's display name and
            ' the current time, since no stored row exists yet.
            lblCreationDetails.Text = "Created by " & oUser.GetUserNameForUserID(LoggedInUser) & " on " & _
            Format(Now, "dd/MM/yyyy") & " at " & Format(Now, "HH:mm tt")
            LogonDetails.Visible = False
        End If
    End Sub
    Protected Sub drpDepartments_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDepartments.SelectedIndexChanged

    End Sub
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The user code and both passwords are trimmed and upper-cased before validation,
        ' comparison and saving.
        UserCode = txtUserCode.Text.Trim.ToUpper
        UserName = txtUserName.Text.Trim
        ' Free text typed in txtDepartment takes priority over the dropdown selection.
        If (txtDepartment.Text.Trim.Length > 0) Then
            Department = txtDepartment.Text.Trim
        Else
            Department = drpDepartments.SelectedValue
        End If
        Password = txtUserPassword.Text.Trim.ToUpper
        OldPassword = txtOldPassword.Text.Trim.ToUpper
        UserType = drpUserType.SelectedValue
        Status = drpStatus.SelectedValue
        Email = txtUserEmail.Text.Trim

        If (IsValidUserInput() = False) Then
            Exit Sub
        End If
        Dim Result As Integer
        ' A uid in the query string means edit or password change; without it the form creates a
        ' new user.
        If Not (Request.QueryString("uid") Is Nothing) Then
            Dim rs As IDataReader
            Dim blnContinue As Boolean = True

            audittext = ""

            ' The stored row is read to build the audit text, one "from/to" phrase per changed
            ' field; for example, renaming A to B adds "Name from 'A' to 'B', ".
            rs = oUser.GetUserDetailsForUserID(UserID)
            rs.Read()

            If UserName <> rs("USER_NAME").ToString() Then
                audittext &= "Name from '" & rs("USER_NAME").ToString() & "' to '" & UserName & "', "
            End If
            If Email <> rs("EMAIL").ToString() Then
                audittext &= "Email from '" & rs("EMAIL").ToString() & "' to '" & Email & "', "
            End If
            If UserType <> rs("USER_TYPE").ToString() Then
                audittext &= "User Type from '" & rs("USER_TYPE").ToString() & "' to '" & UserType & "', "
            End If
            If Status <> rs("USER_ACTIVE").ToString() Then
                audittext &= "Status from '" & rs("USER_ACTIVE").ToString() & "' to '" & Status & "', "
            End If
            If Department <> rs("DEPARTMENT").ToString() Then
                audittext &= "Department from '" & rs("DEPARTMENT").ToString() & "' to '" & Department & "', "
            End If
            ' The stored password is decoded so it can be compared with the upper-cased entry,
            ' both for the audit text and for the old-password check below.
            DBPassword = EncMgr.DecodeEncryption(rs("USER_PASSWORD").ToString())
            rs.Close()
            If Password <> DBPassword Then
                audittext &= "Password changed"
            End If
            ' In password-change mode, the old password must equal the decoded stored one. On a
            ' match, the redirect passes True, which ends the request, so the update and audit
            ' that follow run only outside this mode.
            If Not (Request.QueryString("Mode") Is Nothing) Then
                If Not (Request.QueryString("Mode").ToUpper() = "") Then
                    If Not (OldPassword = DBPassword) Then
                        lblError.Text = "Password doesn't match, please re-enter correct old password."
                        lblError.Visible = True
                        Exit Sub
                    Else
                        Result = oUser.UPDATE_MMUSER(UserID, UserCode, UserName, Department, Password, Status, UserType, Email)
                        Response.Redirect("../home.aspx", True)
                    End If
                End If
            End If
            Result = oUser.UPDATE_MMUSER(UserID, UserCode, UserName, Department, Password, Status, UserType, Email)
            ' UPDATE_MMUSER and INSERT_AUDIT both report failure as -1, and only that value is
            ' treated as an error.
            If Not (Result = -1) Then
                ' The final argument is "A" for an amendment here and "C" for a creation below,
                ' with the changed-field list appended to the description.
                Result = oAudit.INSERT_AUDIT(LoggedInUser, Now(), "U", UserCode, "User amend - changed are: " + audittext, "", "", "", "A")
                If Result = -1 Then
                    lblError.Text = "Error occured while processing audit information."
                    lblError.Visible = True
                Else
                    Response.Redirect("UserList.aspx")
                End If
            Else
                lblError.Text = "Error occured while processing your request."
                lblError.Visible = True
            End If

        Else
            ' A user code that already exists blocks creation; codes are upper-cased first, so
            ' "ab" and "AB" collide.
            If (oUser.CheckUserExists(UserCode)) Then
                lblError.Text = "User code already exists. Please choose another."
                lblError.Visible = True
            Else
                Result = oUser.INSERT_MMUSER(UserCode, UserName, Department, Password, Status, Now(), LoggedInUser, UserType, Email)
                If Not (Result = -1) Then
                    ' Result is reused here, so after a successful user insert it holds the audit
                    ' outcome.
                    Result = oAudit.INSERT_AUDIT(LoggedInUser, Now(), "U", UserCode, "User " + UserName + " created.", "", "", "", "C")
                    If Result = -1 Then
                        lblError.Text = "Error occured while processing audit information."
                        lblError.Visible = True
                    End If
                End If
                ' A failed user insert and a failed audit insert both leave Result at -1, so this
                ' generic message replaces the audit-specific one set just above.
                If (Result = -1) Then
                    lblError.Text = "Error occured while processing your request."
                    lblError.Visible = True
                Else
                    Response.Redirect("UserList.aspx")
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order and only the first failing rule sets lblError. The verify field is
    ''' upper-cased but not trimmed in the last comparison, so "abc" matches "ABC" but "abc " does
    ''' not.
    ''' </summary>
    Private Function IsValidUserInput() As Boolean
        Dim result As Boolean = True
        If Len(Trim(UserCode)) = 0 Then
            lblError.Text = "Enter User code"
            lblError.Visible = True
            result = False
        ElseIf Len(Trim(UserName)) = 0 Then
            lblError.Text = "Enter User Name"
            lblError.Visible = True
            result = False
        ElseIf Len(Trim(Password)) = 0 Then
            lblError.Text = "Enter Password"
            lblError.Visible = True
            result = False
        ElseIf (Len(Trim(txtVerifyPassword.Text)) = 0) Then
            lblError.Text = "Enter Verify Password"
            lblError.Visible = True
            result = False
        ElseIf (drpDepartments.SelectedValue = "Other" AndAlso Len(Trim(txtDepartment.Text.Trim())) = 0) Then
            lblError.Text = "Enter Department"
            lblError.Visible = True
            result = False
        ElseIf drpDepartments.SelectedValue = "" Then
            lblError.Text = "Enter Department"
            lblError.Visible = True
            result = False
        ElseIf Len(Trim(Password)) > 0 AndAlso Len(Trim(txtVerifyPassword.Text)) > 0 AndAlso Password <> txtVerifyPassword.Text.ToUpper Then
            lblError.Text = "Verify Password is not matching with Password value"
            lblError.Visible = True
            result = False
        End If
        IsValidUserInput = result
    End Function

    ''' <summary>
    ''' Only the first row of the reader is used. The department dropdown must already be bound,
    ''' because a stored department missing from its items is shown by selecting "Other" and putting
    ''' the value in the text box.
    ''' </summary>
    Private Sub LoadUserData(ByVal UserID As Integer)
        Dim sDBValue As String = ""
        Dim rs As IDataReader
        rs = oUser.GetUserDetailsForUserID(UserID)
        If Not (rs Is Nothing) Then
            rs.Read()
            Me.txtUserCode.Text = rs("USER_CODE").ToString
            Me.txtUserCode.ReadOnly = True
            Me.txtUserName.Text = rs("USER_NAME").ToString
            If (drpDepartments.Items.FindByValue(rs("DEPARTMENT").ToString) Is Nothing) Then
                drpDepartments.SelectedValue = "Other"
                txtDepartment.Text = rs("DEPARTMENT").ToString
            Else
                drpDepartments.SelectedValue = rs("DEPARTMENT").ToString
            End If
            ' Outside password-change mode, both password boxes are pre-filled with the decoded
            ' stored password through the value attribute, so an admin can save other changes and
            ' still pass the rule that both password fields be non-empty.
            If IsNothing(Request.QueryString("Mode")) Then
                txtUserPassword.Attributes.Add("value", EncMgr.DecodeEncryption(rs("USER_PASSWORD").ToString))
                txtVerifyPassword.Attributes.Add("value", EncMgr.DecodeEncryption(rs("USER_PASSWORD").ToString))
            End If
            drpStatus.SelectedValue = rs("USER_ACTIVE").ToString
            drpUserType.SelectedValue = rs("USER_TYPE").ToString
            txtUserEmail.Text = rs("EMAIL").ToString
            ViewState("vemail") = rs("EMAIL").ToString
            rs.Close()
        End If

    End Sub

    ''' <summary>
    ''' Any exception not handled on the page, including the rethrown uid parse error, sends the
    ''' browser to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
