' Reads the RefNo request parameter into ParamString on load, and redirects any unhandled page
' error to the shared exception page.
Partial Public Class Table_DataTableDefinition
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Protected ParamString As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without RefNo, ParamString stays 0; a non-numeric RefNo makes CInt throw, which raises
        ' Page_Error.
        If Not (Request.Params("RefNo") Is Nothing) Then ParamString = CInt(Request.Params("RefNo").ToString)

    End Sub
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error

        Response.Redirect("../External/Exception.aspx")

    End Sub
End Class
