Namespace ASP
Partial Public Class controls_alerts_ascx

End Class
End Namespace
