' Holds five child controls, exposes the request's profile and application object as typed
' properties, and sends the browser to an exception page when the control raises an error.
Imports System.Web.Profile
Imports System.Web.UI

Public Class DocumentArea
    Inherits UserControl

    Protected WithEvents Alerts1 As Global.ASP.controls_alerts_ascx
    Protected WithEvents Nodes1 As Global.ASP.controls_nodes_ascx
    Protected WithEvents Documents1 As Global.ASP.controls_documents_ascx
    Protected WithEvents MyData1 As Global.ASP.controls_mydata_ascx
    Protected WithEvents Metrics1 As Global.ASP.controls_metrics_ascx

    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            ' CType throws an InvalidCastException if the configured profile is not a
            ' DefaultProfile.
            Return CType(Me.Context.Profile, DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' The relative path resolves against the requesting page's URL, one folder up.
        Response.Redirect("../External/Exception.aspx") 'Redirect the user to the exception page
    End Sub


End Class
