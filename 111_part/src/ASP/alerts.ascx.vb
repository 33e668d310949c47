' Generated class of ~/Nodal Display/Alerts.ascx, which NodalDisplayArea builds directly. Its markup is not in the
' repository, so it builds no controls of its own.
Namespace ASP
    Public Class nodal_display_alerts_ascx
        Inherits Global.Nodal_Display_Alerts
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Nodal Display/Alerts.ascx"
        End Sub
    End Class
End Namespace
