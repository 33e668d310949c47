' Declares the page's display control and hidden node field, which the derived page assigns while
' building controls.
Partial Public Class FavouritesNodes_MyInformation
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents NodalDisplayArea As ASP.controls_mydata_ascx
    Protected WithEvents hdnNodeID As System.Web.UI.HtmlControls.HtmlInputHidden

#End Region

End Class
