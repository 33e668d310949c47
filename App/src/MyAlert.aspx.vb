Option Strict Off

''' <summary>
''' The compiled page class derives from this and assigns both control fields.
''' </summary>
Public Class MyAlert
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''NodalDisplayArea control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NodalDisplayArea As Global.ASP.controls_alerts_ascx

    '''<summary>
    '''hdnNodeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnNodeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Hides Page.Profile to give typed access. CType throws InvalidCastException if the profile is
    ''' not a DefaultProfile, and passes Nothing through.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As Web.Profile.DefaultProfile
        Get
            'Profile
            Return CType(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Typed as the compiled Global.asax class; the cast fails if another application type is
    ''' running.
    ''' </summary>
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            'Application
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


End Class
