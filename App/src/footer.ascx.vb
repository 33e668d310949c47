' Footer user control that loads the product version from application settings into a protected
' field on each load and redirects to an exception page when the control raises an error.
Imports System.Configuration.ConfigurationManager

Partial Public Class footer
    Inherits System.Web.UI.UserControl
    Protected Version As String
    ''' <summary>
    ''' Shadows the inherited member so callers get the profile already cast to the default profile
    ''' type.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' AppSettings is reachable unqualified through the ConfigurationManager import; a missing
        ' key leaves Version as Nothing.
        Version = AppSettings("ProductVersion")
    End Sub

End Class
