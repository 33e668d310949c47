Imports System.Threading
Imports System
Imports MM_CommonFunctions
Imports System.Configuration
Imports MM_User
Imports AjaxPro
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports Microsoft.Win32

''' <summary>
''' Header user control shared by the site's pages; it handles the search box, logout, update and
''' release-note prompts, and saving the user's current page layout as a stored view.
''' </summary>
Public Class includes_header
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Set on every load to a relative image path; pages whose path contains home.aspx get a "./"
    ''' prefix and all others "../".
    ''' </summary>
    Protected ImgURL As String
    Private ObjCommon As CommonFunctions
    Protected sHTMLFile As String
    ''' <summary>
    ''' Created in Page_Load, which runs before postback click handlers, so Logout_Click can use it.
    ''' </summary>
    Private oFunction As MM_User.Authentication
    Dim oUser As MM_User.User
    ''' <summary>
    ''' Copied from Page.User.Identity.Name and converted with CInt elsewhere, so the authenticated
    ''' name is expected to be a numeric user id.
    ''' </summary>
    Private UserID As String
    ''' <summary>
    ''' Empty search text does nothing; otherwise the text is kept in Session and also passed as the
    ''' q query value to the search page.
    ''' </summary>
    Protected Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        If txtSearch.Text <> "" Then
            Session("SearchString") = txtSearch.Text
            Response.Redirect("~/searches/searches.aspx?q=" & txtSearch.Text)
        End If
    End Sub

    ''' <summary>
    ''' Records the logout time for the numeric user id, ends forms authentication and the session,
    ''' decrements the shared user counter, then sends the browser to login.
    ''' </summary>
    Protected Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Logout.Click
        oFunction.Update_MMUser_LoginTime(CInt(UserID), Now)
        System.Web.Security.FormsAuthentication.SignOut()
        Session.Abandon()
        ' The lock makes the read, check and write of Application("Users") one step across
        ' concurrent requests; the > 0 check keeps a count of 0 at 0 rather than -1.
        Application.Lock()
        If CInt(Application("Users")) > 0 Then
            Application("Users") = CInt(Application("Users")) - 1
        End If
        Application.UnLock()
        Response.Redirect("~/login.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim MMVersion As String = ConfigurationManager.AppSettings("ProductVersion")
        hdnVer.Value = MMVersion
        Dim Cxnstring As String
        Dim Provider As String
        Dim UService As String
        Dim MMStatus As String
        Provider = ConfigurationManager.AppSettings("Provider")
        Cxnstring = ConfigurationManager.AppSettings("ConnectionString")
        MMStatus = ConfigurationManager.AppSettings("UpdateStatus")
        UService = ConfigurationManager.AppSettings("UService")
        ' Configuration is read on every load and fresh data objects are built per request;
        ' nothing is cached between requests.
        oFunction = New MM_User.Authentication(Provider, Cxnstring)
        UserID = Page.User.Identity.Name
        hdnUserId.Value = UserID
        ' Exposes the AjaxMethod-marked ReleaseNote to client script on the page.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(includes_header))
        oUser = New MM_User.User(Provider, Cxnstring)
        Dim StrFile As String
        StrFile = Request.Url.ToString
        ' Keeps everything after the last "/", query string included, e.g. ".../home.aspx?id=3"
        ' becomes "home.aspx?id=3".
        StrFile = StrFile.Substring(StrFile.LastIndexOf("/") + 1)
        MMVersion = MMVersion & "&screen=" & StrFile
        ' hdnVersion gets "version&screen=page", while hdnVer keeps the bare version that the
        ' release-note lookup below uses.
        hdnVersion.Value = MMVersion

        ' The OOFS session flag is one-shot: it is set to "No" after the check, so the alert is
        ' considered only once per time the flag is set to "Yes".
        If Session("OOFS") = "Yes" Then
            Dim DTOOFSUserData As DataTable
            DTOOFSUserData = oUser.SEL_EXIST_OOF_USER_DETAILS(CInt(UserID))
            If DTOOFSUserData.Rows.Count > 0 Then
                Dim cs As ClientScriptManager = Page.ClientScript
                ' ASP.NET ignores a second startup script registered with the same type and key,
                ' and the updater prompt below reuses "OOFS_ALERT1", so when both fire in one
                ' request only this script is emitted.
                cs.RegisterStartupScript(Me.GetType(), "OOFS_ALERT1", "BK_OOFSSCRIPT();", True)
            End If
            Session("OOFS") = "No"
        End If

        txtSearch.Attributes.Add("onkeydown", "return Even(this)")

        ' Pressing Enter in the form submits the search, and the search box gets focus on load.
        Page.Form.DefaultButton = btnSubmit.UniqueID
        Page.Form.DefaultFocus = txtSearch.ClientID
        Dim runupdate As Boolean = True
        ' The updater check runs only on a first load, and only for users whose session UserType
        ' is "A".
        If Page.IsPostBack = False Then

            If Session("UserType") = "A" Then
                Dim filelist() As String
                Dim strFileName As String
                Dim strVersion As String
                Dim cs As ClientScriptManager
                filelist = GetFileList()
                ' GetFileList ends with a trailing empty element, so one .txt file gives ["path",
                ' ""] (length 2) and none gives [""] (length 1); Length > 1 therefore means at
                ' least one file. Exit For keeps it to a single registration.
                If filelist.Length > 1 Then
                    For Each strFileName In filelist
                        cs = Page.ClientScript
                        strVersion = MMVersion
                        cs = Page.ClientScript
                        cs.RegisterStartupScript(Me.GetType(), "OOFS_ALERT1", "MMUPDATER();", True)
                        runupdate = False
                        Exit For
                    Next

                End If

            End If
        End If
        ' Runs on postbacks too; the prompt is registered only when the notes file exists and the
        ' count for this version and user is 0.
        If CheckForReleaseNotes() = True Then
            Dim ReleaseNoteCount As Integer = oUser.SEL_RELEASE_NOTE_USER(hdnVer.Value, UserID)
            If ReleaseNoteCount = 0 Then
                Dim cs As ClientScriptManager = Page.ClientScript
                cs.RegisterStartupScript(Me.GetType(), "Release Note", "MMRELNOTES();", True)
            End If
        End If
        ' InStr returns the 1-based position or 0, which VB treats as True or False.
        If InStr(Page.AppRelativeVirtualPath, "home.aspx") Then
            ImgURL = "./images.Close.gif"
        Else
            ImgURL = "../images.Close.gif"
        End If

    End Sub
    ''' <summary>
    ''' Reads the install path from the HKLM registry value "Path", lists *.txt files in its
    ''' MMupdater folder and returns their full paths. The path is concatenated directly, so it must
    ''' end with a backslash.
    ''' </summary>
    Public Function GetFileList() As String()
        Dim fileName As String
        Dim strprefer As String = ""

        Dim regKey As RegistryKey
        regKey = Registry.LocalMachine.OpenSubKey("Software\LANMETEC", _
        False)
        Dim pathVal As String = CStr(regKey.GetValue("Path"))
        Dim str As New StringBuilder
        For Each fileName In Directory.GetFiles(pathVal & "MMupdater", "*.txt")
            str.Append(pathVal & "MMupdater\" + Path.GetFileName(fileName))
            str.Append(vbLf)
        Next fileName
        Return str.ToString.Split(vbLf)
    End Function
    ''' <summary>
    ''' True only when Releasenotes.nte exists in the same MMupdater folder that GetFileList scans.
    ''' </summary>
    Public Function CheckForReleaseNotes() As Boolean
        Dim strprefer As String = ""

        Dim regKey As RegistryKey
        regKey = Registry.LocalMachine.OpenSubKey("Software\LANMETEC", _
        False)
        Dim pathval As String = CStr(regKey.GetValue("Path"))
        Dim notesfile As New FileInfo(pathval & "MMupdater\" & "Releasenotes.nte")
        If notesfile.Exists = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Called from client script outside the normal page lifecycle, so it builds its own User
    ''' object instead of relying on Page_Load. The row is recorded against the current identity
    ''' name rather than the UserId argument.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> Public Sub ReleaseNote(ByVal Version As String, ByVal UserId As String)
        Dim Cxnstring As String
        Dim Provider As String
        Provider = ConfigurationManager.AppSettings("Provider")
        Cxnstring = ConfigurationManager.AppSettings("ConnectionString")
        oUser = New MM_User.User(Provider, Cxnstring)
        Dim RowsInserted As Integer = oUser.INSERT_MMRELEASE(Version, System.Web.HttpContext.Current.User.Identity.Name)
    End Sub

    ''' <summary>
    ''' Builds a view string from the current URL and the hidden fields that client script fills in,
    ''' stores it as the user's view, and reloads.
    ''' </summary>
    Protected Sub ImgStoreMyView_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgStoreMyView.Click
        Dim ConnectionString As String
        Dim Provider As String
        Dim iUserID As Integer
        Dim StrCurrentView As String
        Dim StrMyView As String
        Dim oUser As MM_User.User
        Provider = ConfigurationManager.AppSettings("Provider")
        ConnectionString = ConfigurationManager.AppSettings("ConnectionString")
        iUserID = CInt(Page.User.Identity.Name)
        StrCurrentView = Request.Url.ToString
        oUser = New MM_User.User(Provider, ConnectionString)

        Try
            If StrCurrentView.Contains("home.aspx") Then
                ' Format: the page, then sections separated by "^", each written as Name$values
                ' with "|" between values; e.g. alert status "1" and type "2" give
                ' "home.aspx^Alerts$1|2^Nodes$...".
                StrMyView = "home.aspx^Alerts$" & hndAlertStatus.Value.ToString() & "|" & hnddrpAlertType.Value.ToString() & "^Nodes$" & hndNodesStatus.Value.ToString() & "|" & hnddrpNodesAccess.Value.ToString() & "|" & hnddrpNodeTypes.Value.ToString() & "|" & hnddrpNodeLevel.Value.ToString() & "^Docs$" & hndMyDocsStatus.Value.ToString() & "|" & hnddrpDocumentAccess.Value.ToString() & "|" & hnddrpDocumentTypes.Value.ToString() & "^Data$" & hndMyDataStatus.Value.ToString() & "|" & hnddrpTableAccess.Value.ToString() & "|" & hnddrpTableTypes.Value.ToString() & "^Metrices$" & hndMetricsStatus.Value.ToString()
                oUser.UpdateMyView(iUserID, StrMyView)
                If oUser.GetMyView(iUserID).ToString <> "" Then
                    ' The second argument False stops the redirect from ending the request with a
                    ' thread abort, so execution falls through to Finally normally.
                    Response.Redirect(oUser.GetMyView(iUserID).ToString, False)
                Else
                End If

            ElseIf StrCurrentView.Contains("NodalDisplay.aspx") Then
                Dim strNUrl As String
                ' Takes the text after the last "/" and removes any slash; e.g.
                ' ".../NodalDisplay.aspx?n=5&x=1" becomes "NodalDisplay.aspx?n=5&x=1".
                strNUrl = StrCurrentView.Substring(StrCurrentView.LastIndexOf("/"), StrCurrentView.Length - StrCurrentView.LastIndexOf("/")).Replace("/", "")
                If strNUrl.Contains("&") Then
                    ' Cuts at the first "&", keeping only the first query value, e.g.
                    ' "NodalDisplay.aspx?n=5".
                    strNUrl = strNUrl.Substring(0, strNUrl.IndexOf("&"))
                End If
                StrMyView = strNUrl & "^Alerts$" & hndAlertStatus.Value.ToString() & "|" & hnddrpAlertType.Value.ToString() & "^Nodes$" & hndNodesStatus.Value.ToString() & "|" & hnddrpNodesAccess.Value.ToString() & "|" & hnddrpNodeTypes.Value.ToString() & "|" & hnddrpNodeLevel.Value.ToString() & "^Docs$" & hndMyDocsStatus.Value.ToString() & "|" & hnddrpDocumentAccess.Value.ToString() & "|" & hnddrpDocumentTypes.Value.ToString() & "^Data$" & hndMyDataStatus.Value.ToString() & "|" & hnddrpTableAccess.Value.ToString() & "|" & hnddrpTableTypes.Value.ToString() & "^Metrices$" & hndMetricsStatus.Value.ToString()
                oUser.UpdateMyView(iUserID, StrMyView)
                If oUser.GetMyView(iUserID).ToString <> "" Then
                    Response.Redirect(oUser.GetMyView(iUserID).ToString, False)
                Else
                End If
            ElseIf StrCurrentView.Contains("MyDoc.aspx") Then
                ' MyDoc views store a fixed path carrying the document type and access as query
                ' values, with no section suffix.
                StrCurrentView = "/MyDoc.aspx" & "?FEV=DOC&DTV=" & hnddrpDocumentTypes.Value.ToString() & "&DAV=" & hnddrpDocumentAccess.Value.ToString()
                oUser.UpdateMyView(iUserID, StrCurrentView)
                If oUser.GetMyView(iUserID).ToString <> "" Then
                    Response.Redirect(Request.RawUrl.ToString, False)
                Else
                End If

            ElseIf StrCurrentView.Contains("MyAlert.aspx") Then
                StrCurrentView = Request.RawUrl.ToString
                ' Removes the application's virtual path, e.g. with "/app",
                ' "/app/MyAlert.aspx?a=1" becomes "/MyAlert.aspx?a=1".
                StrCurrentView = StrCurrentView.Replace(Request.ApplicationPath, "")
                StrMyView = StrCurrentView & "^Alerts$" & hndAlertStatus.Value.ToString() & "|" & hnddrpAlertType.Value.ToString()
                oUser.UpdateMyView(iUserID, StrMyView)
                If oUser.GetMyView(iUserID).ToString <> "" Then
                    Response.Redirect(Request.RawUrl.ToString, False)
                Else
                End If
            ElseIf StrCurrentView.Contains("MyAction.aspx") Then
                StrCurrentView = Request.RawUrl.ToString
                StrCurrentView = StrCurrentView.Replace(Request.ApplicationPath, "")
                StrMyView = StrCurrentView & "^Nodes$" & hndNodesStatus.Value.ToString() & "|" & hnddrpNodesAccess.Value.ToString() & "|" & hnddrpNodeTypes.Value.ToString() & "|" & hnddrpNodeLevel.Value.ToString()
                oUser.UpdateMyView(iUserID, StrMyView)
                If oUser.GetMyView(iUserID).ToString <> "" Then
                    Response.Redirect(Request.RawUrl.ToString, False)
                Else
                End If
            ElseIf StrCurrentView.Contains("MyInformation.aspx") Then
                StrCurrentView = Request.RawUrl.ToString
                StrCurrentView = StrCurrentView.Replace(Request.ApplicationPath, "")
                StrMyView = StrCurrentView & "^Data$" & hndMyDataStatus.Value.ToString() & "|" & hnddrpTableAccess.Value.ToString() & "|" & hnddrpTableTypes.Value.ToString()
                oUser.UpdateMyView(iUserID, StrMyView)
                If oUser.GetMyView(iUserID).ToString <> "" Then
                    Response.Redirect(Request.RawUrl.ToString, False)
                Else
                End If
            Else
                ' Any other page stores only its application-relative URL, without hidden-field
                ' sections.
                StrCurrentView = Request.RawUrl.ToString
                StrCurrentView = StrCurrentView.Replace(Request.ApplicationPath, "")
                oUser.UpdateMyView(iUserID, StrCurrentView)
                If oUser.GetMyView(iUserID).ToString <> "" Then
                    Response.Redirect(Request.RawUrl.ToString, False)
                Else
                End If
            End If


        Catch ex As Exception

        Finally
            ' Runs whether saving succeeded or threw, so stale selections are never carried into
            ' the next save.
            ClearHiddenValues()
        End Try


    End Sub

    ''' <summary>
    ''' Empties all twelve hidden fields that the view strings above are built from.
    ''' </summary>
    Private Sub ClearHiddenValues()
        hndAlertStatus.Value = ""
        hnddrpAlertType.Value = ""
        hndNodesStatus.Value = ""
        hnddrpNodesAccess.Value = ""
        hnddrpNodeTypes.Value = ""
        hndMyDocsStatus.Value = ""
        hnddrpDocumentAccess.Value = ""
        hnddrpDocumentTypes.Value = ""
        hndMyDataStatus.Value = ""
        hnddrpTableAccess.Value = ""
        hnddrpTableTypes.Value = ""
        hndMetricsStatus.Value = ""
    End Sub

End Class
