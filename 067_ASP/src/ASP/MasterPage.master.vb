Namespace ASP
Partial Class Heart
    Inherits System.Web.UI.MasterPage

End Class
End Namespace
