' The controls of ~/Nodal Display/Metrics.ascx that its generated class assigns; the control's code is not in the
' repository.
Partial Public Class Nodal_Display_Metrics
    Inherits System.Web.UI.UserControl
    Protected WithEvents drpDocumentAccess As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents MMDIV As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents hdnDivList As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFileList As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnNodeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
