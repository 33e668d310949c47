''' <summary>
''' A web page that requests read-write session state and gives typed access to the request's
''' profile and application object, with Load handlers wired to the page and its embedded user
''' control.
''' </summary>
Public Class MyDoc
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents NodalDisplayArea As Global.ASP.controls_documents_ascx

    Protected WithEvents hdnNodeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' CType throws InvalidCastException if the current profile is not a DefaultProfile.
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ' CType fails the same way when the application object is a different type.
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load


    End Sub
    Protected Sub NodalDisplayArea_Load(sender As Object, e As System.EventArgs) Handles NodalDisplayArea.Load

    End Sub

End Class
