' Code-behind for a web page with session access, which declares its head, form and tab strip
' controls and gives typed access to the request's profile and application objects.
Option Strict On
Option Explicit On


Public Class Document_DataDocTab
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Add Web Form Designer DO NOT DELETE OR MOVE OR TOUCH!"

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents DataDocTabStrip1 As Global.ASP.controls_datadoctabstrip_ascx
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

    ''' <summary>
    ''' DirectCast throws InvalidCastException if Context.Profile is not a DefaultProfile; Shadows
    ''' hides any inherited member with this name.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As Web.Profile.DefaultProfile
        Get
            Return DirectCast(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Same cast pattern as Profile, applied to the request's application instance.
    ''' </summary>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return DirectCast(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property


    ''' <summary>
    ''' Handles MyBase.Load wires this handler to the page's Load event; its body is empty.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
