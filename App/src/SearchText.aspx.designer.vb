' The controls of ~/Searches/SearchText.aspx that its generated class assigns; the page's code is not in the
' repository.
Partial Public Class Searches_SearchText
    Inherits System.Web.UI.Page
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents txtSearchText As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents hdnType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
