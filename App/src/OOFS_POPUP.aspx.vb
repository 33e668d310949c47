' Registers the page with AjaxPro on every load so that browser script can call UPDATE_OOFS. That
' call reads the provider and connection string from app settings and builds an MM_User.User from
' them. It then runs CLEAR_OOF_DETAILS for the UserID held in session.
Imports System.Web.UI
Imports System.Configuration
Imports System.Web.SessionState
Imports System.Web.SessionState.HttpSessionState

Public Class OOFS_POPUP
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each load emits the client proxy script that lets the page's JavaScript reach the
        ' AjaxMethod below.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(OOFS_POPUP))
    End Sub

    ''' <summary>
    ''' ReadWrite makes Session available inside the Ajax request, and the UserID lookup depends on
    ''' that.
    ''' </summary>
    <AjaxPro.AjaxMethod(AjaxPro.HttpSessionStateRequirement.ReadWrite)> _
    Public Function UPDATE_OOFS(ByVal x As String) As String

        Dim Result As Integer

        Dim provider As String
        Dim strConnString As String

        provider = ConfigurationManager.AppSettings.Item("Provider")
        strConnString = ConfigurationManager.AppSettings.Item("ConnectionString")

        Dim Obj_User As New MM_User.User(provider, strConnString)

        ' A missing UserID converts to 0 through CInt, while a non-numeric value throws.
        Result = Obj_User.CLEAR_OOF_DETAILS(CInt(Session.Item("UserID")))

        Return ""

    End Function
End Class
