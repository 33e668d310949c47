''' <summary>
''' The metrics panel of the nodal display: the Home metrics control (~/Controls/Metrics.ascx) on the page of the
''' node that the query string names, whose number it keeps in hdnNodeID for the page's scripts.
''' </summary>
Partial Public Class Nodal_Display_Metrics
    Inherits Controls_Metrics

    Protected Sub Nodal_Display_Metrics_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        hdnNodeID.Value = Request.QueryString("Nodal_ID")
    End Sub
End Class
