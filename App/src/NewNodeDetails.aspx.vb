' Binds a shared new-node table to a grid on every page load, and sends the browser to an
' exception page whenever the page raises an error.
Partial Public Class Nodes_NewNodeDetails
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Read when the page object is created, so each request binds whatever table SharedValues
    ''' holds at that moment.
    ''' </summary>
    Dim Dt As DataTable = SharedValues.NewNodeTable


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        GrdNewNode.DataSource = Dt
        GrdNewNode.DataBind()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload


    End Sub


    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error

        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
