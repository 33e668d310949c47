' Declares a session-enabled web page with a hyperlink and a form, plus read-only properties that
' cast the request context's profile and application instance to specific types.
Imports System.Web.UI.Page
Imports System.Web.SessionState

Public Class MyTest
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents hylnkMyLink As System.Web.UI.WebControls.HyperLink

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' CType throws InvalidCastException when the context profile is not a DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Casts the running application object to the site's global application class.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

End Class
