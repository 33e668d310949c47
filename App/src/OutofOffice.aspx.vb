' Lets the signed-in user set or clear an out-of-office delegation, naming who their work goes to
' and a description. Each request builds a User data object from the Provider and ConnectionString
' app settings and reads the login name as a numeric user id. The first load fills the delegate
' list and, when a saved record exists, preselects its forward user and text. Save stores the
' selection and trimmed text, Clear removes the record, and both then send the browser to the home
' page.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Configuration
Imports MM_User

Public Class User_OutofOffice
    Inherits System.Web.UI.Page

    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUserName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DrpUserCode As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtAreaDetails As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button

    Public oUser As User
    Dim DelegateTo, OOF_Desc As String
    Dim Provider, Connection As String
    Dim UserID As String
    Dim DTuser, DTExistUser As DataTable
    Dim UserName As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        oUser = New User(Provider, Connection)

        UserID = Me.Page.User.Identity.Name
        ' The login name must be numeric, or CInt throws here before the page renders or any
        ' button handler runs.
        UserName = oUser.GetUserNameForUserID(CInt(UserID))
        lblUserName.Text = UserName

        ' The list is bound only on the first load, so postbacks rely on view state to keep its
        ' items and the user's choice.
        If Page.IsPostBack = False Then
            DTExistUser = oUser.SEL_EXIST_OOF_USER_DETAILS(CInt(UserID))
            If DTExistUser.Rows.Count > 0 Then
                DrpDelegateTo()
                ' This runs after DrpDelegateTo so that the saved FORWARD_USER_ID can match a
                ' bound USER_CODE item.
                DrpUserCode.SelectedValue = DTExistUser.Rows(0).Item("FORWARD_USER_ID").ToString
                txtAreaDetails.Value = DTExistUser.Rows(0).Item("FORWARD_DESC").ToString
            Else
                DrpDelegateTo()
            End If
        End If

    End Sub

    Sub DrpDelegateTo()
        DTuser = oUser.SEL_OOF_USER_DETAILS()

        DrpUserCode.DataSource = DTuser
        DrpUserCode.DataTextField = "USER_NAME"
        DrpUserCode.DataValueField = "USER_CODE"
        DrpUserCode.DataBind()
    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        DelegateTo = DrpUserCode.SelectedValue
        OOF_Desc = txtAreaDetails.Value.ToString().Trim()

        Dim iRet As Int32
        iRet = oUser.UPD_OOF_USER_DETAILS(DelegateTo, OOF_Desc, CInt(UserID))
        Response.Redirect("~/home.aspx")
    End Sub

    Protected Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Dim iRet As Int32
        iRet = oUser.CLEAR_OOF_DETAILS(CInt(UserID))
        Response.Redirect("~/home.aspx")
    End Sub

End Class
