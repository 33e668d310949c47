Namespace ASP
Partial Public Class Heart
    Inherits System.Web.UI.MasterPage

End Class
End Namespace
