Namespace ASP
Partial Class NodalDisplayArea
    Inherits System.Web.UI.UserControl

End Class
End Namespace
