''' <summary>
''' Navigation bar user control that builds an authentication helper from the Provider and
''' ConnectionString app settings on each load. Visitors with no session user type are signed out of
''' forms authentication and sent to the login page; otherwise the control stores their user type
''' and numeric user id for the click handlers. The logout links record a login time, sign out, end
''' the session and lower the shared Users counter. The view links look up the user's saved view and
''' redirect to it under the application path.
''' </summary>
Public Class navigationbar
    Inherits System.Web.UI.UserControl

    Protected UserType As String
    ''' <summary>
    ''' Set from the forms identity name in Page_Load, which runs before postback click handlers, so
    ''' every handler below sees it filled.
    ''' </summary>
    Protected UserID As Integer

    Protected WithEvents lnkMyViewHome As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkMyViewNodal As System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnLogout As System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnLogout1 As System.Web.UI.WebControls.LinkButton

    Dim oFunction As MM_User.Authentication
    Protected WithEvents Favourites1 As ASP.controls_favourites_ascx
    Private oUser As MM_User.User


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strProv As String = ConfigurationManager.AppSettings("Provider")
        Dim StrConn As String = ConfigurationManager.AppSettings("ConnectionString")
        oFunction = New MM_User.Authentication(strProv, StrConn)

        ' With no user type in session, the forms ticket is also cleared so the still-valid cookie
        ' cannot outlive the session data.
        If Session("UserType") = Nothing Then
            System.Web.Security.FormsAuthentication.SignOut()
            Response.Redirect("~/login.aspx")
        Else
            'place your page load code here
            UserType = Session("UserType").ToString()

            UserID = Me.Page.User.Identity.Name 'Session ID. the user id which login

            LoadNavigationBarForUserType()

            LoadUserFavourites()
        End If

    End Sub

    'Need to control menubar display depend on user type
    Private Sub LoadNavigationBarForUserType()
 
    End Sub

    Private Sub LoadUserFavourites()
  
    End Sub

    ''' <summary>
    ''' Logout in system and update recent login time when logout
    ''' </summary>
    ''' <param name="sender">System sender</param>
    ''' <param name="e">System events</param>
    Protected Sub btnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        ' The current time is written as the user's login time before the session and ticket are
        ' cleared.
        oFunction.Update_MMUser_LoginTime(UserID, Now)


        System.Web.Security.FormsAuthentication.SignOut()


        Session.Abandon()
        ' The lock makes the read, decrement and write of the shared Users counter one step across
        ' requests; the check keeps it from going below zero, so 3 becomes 2 and 0 stays 0.
        Application.Lock()
        If CType(Application("Users"), Integer) > 0 Then
            Application("Users") = CType(Application("Users"), Integer) - 1
        End If
        Application.UnLock()

        Response.Redirect("~/login.aspx")
    End Sub

    ''' <summary>
    ''' Logout in system and update recent login time when logout
    ''' </summary>
    ''' <param name="sender">System sender</param>
    ''' <param name="e">System Events</param>
    Protected Sub btnLogout1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout1.Click
        ' Reuses the full logout sequence so both links behave identically.
        btnLogout_Click(sender, e)


    End Sub

    ''' <summary>
    ''' show exception page when error occured
    ''' </summary>
    ''' <param name="sender">System Sender</param>
    ''' <param name="e">System event</param>
    Protected Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Error

        ' Any unhandled error in this control sends the browser to the exception page, resolved
        ' relative to the current request URL.
        Response.Redirect("../External/Exception.aspx")

    End Sub

    Protected Sub lnkMyViewHome_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkMyViewHome.Click

        oUser = New MM_User.User(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        ' An empty saved view means no redirect happens and the current page simply completes its
        ' postback.
        If oUser.GetMyView(UserID) <> "" Then
            Dim CurrentPage As String = Request.Url.ToString()


            If CurrentPage.Contains("home.aspx") = False And CurrentPage.Contains("NodalDisplay.aspx") = False Then

                ' Passing False leaves the response running rather than ending it at once; the
                ' saved view is fetched again to build the target.
                Response.Redirect(Request.ApplicationPath & "/" & oUser.GetMyView(UserID), False)

            Else
                Response.Redirect(Request.ApplicationPath & "/" & oUser.GetMyView(UserID), False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Performs the same saved view lookup and redirect as the home link.
    ''' </summary>
    Protected Sub lnkMyViewNodal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkMyViewNodal.Click
        oUser = New MM_User.User(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        If oUser.GetMyView(UserID) <> "" Then

            Dim CurrentPage As String = Request.Url.ToString()

            If CurrentPage.Contains("home.aspx") = False And CurrentPage.Contains("NodalDisplay.aspx") = False Then

                Response.Redirect(Request.ApplicationPath & "/" & oUser.GetMyView(UserID), False)

            Else
                Response.Redirect(Request.ApplicationPath & "/" & oUser.GetMyView(UserID), False)
            End If
        End If

    End Sub

End Class
