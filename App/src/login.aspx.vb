Imports System.IO
Imports System.Security.Cryptography
Imports MM_AUDIT
Imports BribeNo
Imports MM_CommonFunctions

Partial Class login
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Created in loginfrm_Load. The form's Load runs before postback events, so it is ready when
    ''' btlLogin_Click calls AuthenticateUser and GetUserRole.
    ''' </summary>
    Private oFunction As MM_User.Authentication
    Private UserID As Integer
    Private objCheckSecurity As CheckSecurity
    Dim ObjUser As MM_User.User
    ''' <summary>
    ''' Filled from the license check and compared with the application-wide Application("Users")
    ''' counter.
    ''' </summary>
    Public MaxNoOfUsers As Integer
    Private OCommon As CommonFunctions
    ''' <summary>
    ''' Authenticates the typed credentials, enforces the concurrent-user limit, audits each
    ''' outcome, fills session values, then redirects to a return URL or the user's saved view.
    ''' </summary>
    Protected Sub btlLogin_Click(sender As Object, e As ImageClickEventArgs) Handles btlLogin.Click

        ' A popup caller gets a window-closing script written into the response; the login itself
        ' still proceeds below.
        If Request.QueryString("window") = "popup" Then
            Response.Write("<script type=""text/javascript"">window.close();</script>")
        End If
        lblMsg.Text = ""

        'Get the logged in user
        Dim userName As String = Me.txtUserName.Text.Trim.ToUpper()
        ' Both values are trimmed and upper-cased, so "abc " and "ABC" reach AuthenticateUser as
        ' the same text.
        Dim userPwd As String = Me.txtUserPassword.Text.Trim.ToUpper()

        ' A positive result or exactly 0 leads to a signed-in session below; a negative value ends
        ' in the failure branch.
        UserID = oFunction.AuthenticateUser(userName, userPwd)
        Dim objAspAudit = New MM_AUDIT.Audit(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))

        Dim returnValue As Integer

        objCheckSecurity = New CheckSecurity(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        ' The limit is re-read on each click; if the check returns False, MaxNoOfUsers keeps the
        ' value set during Load.
        If objCheckSecurity.Check_Serial_Key_Info = True Then
            MaxNoOfUsers = objCheckSecurity.MM_MAX_USER_ALLOWED
        End If

        ' The comparison is strict: with a limit of 5 and a counter of 5 the login goes ahead and
        ' the counter becomes 6, so the next attempt is refused.
        If Application("Users") > Me.MaxNoOfUsers Then
            lblMsg.Text = "The number of concurrent users for Lanmetec application exceeds the license limit. Please try later"
            returnValue = objAspAudit.INSERT_AUDIT(UserID, Now(), "L", userName, "Login failed, maximum user limit reached", "", "", "", "M")
            ' INSERT_AUDIT returning -1 signals a failed audit write, which the message then
            ' reports.
            If returnValue = -1 Then
                lblMsg.Text = "The number of concurrent users for Lanmetec application exceeds the license limit. Please try later.  PLUS, An error occured while processing audit information."
            End If
        Else

            If UserID > 0 Then
                System.Web.Security.FormsAuthentication.RedirectFromLoginPage(UserID.ToString, False)
                'Check if the user has access to the home pages
                Dim strPageAccess = oFunction.GetUserRole(UserID)
                Session("UserType") = strPageAccess
                Session("UserID") = UserID
                Session("OOFS") = "Yes"
                Session("Updater") = "Yes"
                returnValue = objAspAudit.INSERT_AUDIT(UserID, Now(), "L", userName, "Login of user", "", "", "", "S")
                If returnValue = -1 Then
                    lblMsg.Text = "The number of concurrent users for Lanmetec application exceeds the license limit. Please try later.  PLUS, An error occured while processing audit information."
                End If
                ' Every path inside this block ends in Response.Redirect, which ends the response,
                ' so a positive ID never reaches the UserID = 0 check below.
                If Request.RawUrl <> Nothing Then
                    If Request.RawUrl.Contains("ReturnUrl") Then
                        ' A ReturnUrl pointing back at login.aspx falls through to the user's
                        ' saved view instead.
                        If Not Request.QueryString("ReturnUrl").ToString.Contains("login.aspx") Then
                            ' Takes everything after the first "=" in the raw URL, strips the
                            ' fixed path prefix, then decodes only %2f, %3f and %3d:
                            ' ReturnUrl=DocumentProperties.aspx%3fid%3d42 becomes
                            ' DocumentProperties.aspx?id=42.
                            Dim Pos As Integer = Request.RawUrl.IndexOf("=")
                            Dim shortcutURL As String = Request.RawUrl.Substring(Pos + 1, Request.RawUrl.Length - (Pos + 1))
                            shortcutURL = shortcutURL.Replace("%2fLanmetec%2f", "").Replace("%2f", "/").Replace("%3f", "?").Replace("%3d", "=")
                            ' Anything IsLocalUrl rejects, such as an absolute http: address, is
                            ' replaced with home.aspx.
                            If Not IsLocalUrl(shortcutURL) Then
                                shortcutURL = "home.aspx"
                            End If
                            ' The lock stops concurrent logins from losing an increment; each of
                            ' the three redirecting success paths adds one, but the UserID = 0
                            ' path does not.
                            Application.Lock()
                            Application("Users") = Application("Users") + 1
                            Application.UnLock()

                            Dim strTransid As String = "", nDocid As Integer = 0
                            ' Continuing the example, the text after "=" is 42, so nDocid becomes
                            ' 42; a non-numeric value makes CType throw, and Page_Error takes
                            ' over.
                            Pos = shortcutURL.IndexOf("=")
                            If Pos > 0 Then
                                nDocid = CType(shortcutURL.Substring(Pos + 1, shortcutURL.Length - (Pos + 1)), Integer)
                            End If

                            ' Only these three pages get a permission check; the page name maps to
                            ' the one-letter kind passed to SEL_DOCSHORTCUT_CONDITION along with
                            ' the document ID and user.
                            If InStr(shortcutURL, "NodalDisplay.aspx") > 0 Then
                                strTransid = "N"
                            ElseIf InStr(shortcutURL, "DocumentProperties.aspx") > 0 Then
                                strTransid = "D"
                            ElseIf InStr(shortcutURL, "DataSummary.aspx") > 0 Then
                                strTransid = "T"
                            End If

                            ' With no document ID or an unlisted page, the shortcut is followed
                            ' without a permission check.
                            If (nDocid = 0) Or (strTransid = "") Then
                                Response.Redirect(shortcutURL)
                            Else
                                If Not OCommon.SEL_DOCSHORTCUT_CONDITION(nDocid, strTransid, UserID) Then
                                    Dim msg As String = "You do not have authorisation to view this item."
                                    ' The message travels in the query string; loginfrm_Load
                                    ' HTML-encodes it before showing it.
                                    Response.Redirect("login.aspx?Msg=" & msg)
                                Else
                                    Response.Redirect(shortcutURL)
                                End If
                            End If

                        Else
                            Application.Lock()
                            Application("Users") = Application("Users") + 1
                            Application.UnLock()
                            ObjUser = New MM_User.User(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
                            ' An empty saved view sends the user to home.aspx; otherwise the view
                            ' is used as a path relative to the current folder.
                            If ObjUser.GetMyView(UserID).ToString = "" Then
                                Response.Redirect("home.aspx")
                            Else
                                Response.Redirect("./" & ObjUser.GetMyView(UserID).ToString)
                            End If
                        End If
                    Else
                        Application.Lock()
                        Application("Users") = Application("Users") + 1
                        Application.UnLock()
                        ObjUser = New MM_User.User(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
                        If ObjUser.GetMyView(UserID).ToString = "" Then
                            Response.Redirect("home.aspx")
                        Else
                            Response.Redirect("./" & ObjUser.GetMyView(UserID).ToString)
                        End If
                    End If

                End If

            End If


            ' An ID of exactly 0 also gets a signed-in session, with user type fixed to "A"
            ' instead of being read from GetUserRole.
            If UserID = 0 Then
                System.Web.Security.FormsAuthentication.RedirectFromLoginPage(UserID.ToString, False)
                Session("UserType") = "A"
                Session("UserID") = UserID
                Session("OOFS") = "Yes"
                Session("Updater") = "Yes"
                returnValue = objAspAudit.INSERT_AUDIT(UserID, Now(), "L", userName, "Login of user", "", "", "", "S")
                If Request.QueryString("ReturnUrl") <> Nothing Then
                    Dim returnUrl As String = Request.QueryString("ReturnUrl")
                    ' Keeps only the text after the last "/", so "/app/reports/Summary.aspx"
                    ' becomes "Summary.aspx" before IsLocalUrl checks it.
                    Dim url As String = returnUrl.Substring(returnUrl.LastIndexOf("/") + 1)
                    If Not IsLocalUrl(url) Then
                        url = "home.aspx"
                    End If
                    Response.Redirect(url)
                Else
                    ObjUser = New MM_User.User(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
                    If ObjUser.GetMyView(UserID).ToString = "" Then
                        Response.Redirect("home.aspx")
                    Else
                        Response.Redirect("./" & ObjUser.GetMyView(UserID).ToString)
                    End If
                End If

            Else
                ' INSERT into LOG FILE - Login Failed
                returnValue = objAspAudit.INSERT_AUDIT(UserID, Now(), "L", userName, "Login failed", "", "", "", "F")
                ' Reached for negative IDs. The audit row is written first so that its result can
                ' extend the message.
                lblMsg.Text = "Invalid user credentials. Please try again"
                If returnValue = -1 Then
                    lblMsg.Text &= ". An error occured while processing audit information."
                End If
                lblMsg.Visible = True
                txtUserName.Text = ""
                txtUserPassword.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks the license first and sends the browser to License.aspx if the security file is
    ''' missing or the serial key check fails, then creates the data objects the click handler
    ''' needs.
    ''' </summary>
    Protected Sub loginfrm_Load(sender As Object, e As EventArgs) Handles loginfrm.Load
        Try

            If Not File.Exists(AppDomain.CurrentDomain.BaseDirectory & "Security\MSA.dll") Then
                System.Web.Security.FormsAuthentication.RedirectFromLoginPage("", False)
                Response.Redirect("License.aspx")
            Else

                objCheckSecurity = New CheckSecurity(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationSettings.AppSettings("ConnectionString"))
                If objCheckSecurity.Check_Serial_Key_Info = True Then
                    MaxNoOfUsers = objCheckSecurity.MM_MAX_USER_ALLOWED
                    ' Over the limit, Load only shows the message; the click handler repeats the
                    ' check and refuses the login.
                    If Application("Users") > Me.MaxNoOfUsers Then
                        lblMsg.Text = "The number of concurrent users for Lanmetec application exceeds the license limit. Please try later"
                    End If
                Else
                    System.Web.Security.FormsAuthentication.RedirectFromLoginPage("", False)
                    Response.Redirect("License.aspx")
                End If
            End If

            Dim strProvider As String, strConnection As String
            strProvider = System.Configuration.ConfigurationManager.AppSettings("Provider")
            strConnection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
            OCommon = New CommonFunctions(strProvider, strConnection)
            oFunction = New MM_User.Authentication(strProvider, strConnection)
            txtUserName.Focus()

            ' Shows a message passed by redirect, such as the authorisation error above;
            ' HtmlEncode makes any markup in it appear as plain text.
            If Request.QueryString("Msg") IsNot Nothing Then
                lblMsg.Text = Server.HtmlEncode(Request.QueryString("Msg"))
                lblMsg.Visible = True
            End If

        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its stack, leaving it to
            ' Page_Error.
            Throw
        End Try


    End Sub

    Private Shared Function IsLocalUrl(ByVal url As String) As Boolean
        If String.IsNullOrEmpty(url) Then Return False
        If url.StartsWith("//") OrElse url.StartsWith("/\") OrElse url.StartsWith("\") Then Return False
        Dim pathEnd As Integer = url.IndexOfAny(New Char() {"?"c, "#"c})
        Dim path As String = url
        If pathEnd >= 0 Then
            path = url.Substring(0, pathEnd)
        End If
        Return Not path.Contains(":")
    End Function

    ''' <summary>
    ''' Any unhandled page exception ends the session and sends the browser to the shared exception
    ''' page.
    ''' </summary>
    Protected Sub Page_Error(sender As Object, e As EventArgs) Handles Me.Error
        Session.Abandon()
        Response.Redirect("./External/Exception.aspx")
    End Sub
End Class
