Imports System.Web
Imports System.Web.Security

''' <summary>
''' Test-only HTTP module: a request that carries the header X-Test-User (a user id), or a cookie of that name (a
''' browser's, for its popups too), is signed in as login.aspx signs
''' a user in after its licence check: forms identity = the user id; Session UserID, UserType (Authentication.GetUserRole),
''' OOFS and Updater. The licence check itself is not touched; the tests begin behind it.
''' </summary>
Public Class SignInModule
    Implements IHttpModule

    Public Sub Init(ByVal app As HttpApplication) Implements IHttpModule.Init
        AddHandler app.AuthenticateRequest, AddressOf Authenticate
        AddHandler app.PostAcquireRequestState, AddressOf FillSession
    End Sub

    Private Shared Function TestUser(ByVal app As HttpApplication) As String
        Return If(app.Request.Headers("X-Test-User"), app.Request.Cookies("X-Test-User")?.Value)
    End Function

    Private Sub Authenticate(ByVal sender As Object, ByVal e As EventArgs)
        Dim app As HttpApplication = CType(sender, HttpApplication)
        Dim user As String = TestUser(app)
        If String.IsNullOrEmpty(user) Then Return
        Dim ticket As New FormsAuthenticationTicket(user, False, 20)
        app.Context.User = New System.Security.Principal.GenericPrincipal(New FormsIdentity(ticket), New String() {})
    End Sub

    Private Sub FillSession(ByVal sender As Object, ByVal e As EventArgs)
        Dim app As HttpApplication = CType(sender, HttpApplication)
        Dim user As String = TestUser(app)
        If String.IsNullOrEmpty(user) OrElse app.Context.Session Is Nothing Then Return
        If CStr(app.Session("UserID")) = user Then Return
        Dim settings = System.Configuration.ConfigurationManager.AppSettings
        Dim auth As New MM_User.Authentication(settings("Provider"), settings("ConnectionString"))
        app.Session("UserType") = auth.GetUserRole(CInt(user))
        app.Session("UserID") = CInt(user)
        app.Session("OOFS") = "Yes"
        app.Session("Updater") = "Yes"
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
