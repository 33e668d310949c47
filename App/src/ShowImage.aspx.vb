' Streams shared image bytes as this page's response instead of its HTML markup.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ShowImage
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Clear()
        Response.AddHeader("Content-Type", SharedValues.Content)
        If SharedValues.ImageData IsNot Nothing Then
            Response.BinaryWrite(SharedValues.ImageData)
            ' Ending here stops the empty HTML page from being rendered after the image bytes.
            Response.End()
        End If
    End Sub
End Class
