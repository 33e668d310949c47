Partial Class testpage
    Inherits System.Web.UI.Page

End Class
