Namespace ASP
Partial Class MyData
    Inherits System.Web.UI.UserControl

End Class
End Namespace
