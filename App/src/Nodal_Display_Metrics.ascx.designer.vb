' The controls of ~/Nodal Display/Metrics.ascx that its generated class assigns and the Home metrics control
' (Controls_Metrics) doesn't declare.
Partial Public Class Nodal_Display_Metrics
    Protected WithEvents hdnNodeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
