Imports System.Web
Imports System.Web.UI

Partial Public Class External_Exception
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strErr As System.Exception
        ErrorDets.Text = ""
        Try

            strErr = Server.GetLastError

            ErrorDets.Text = ErrorDets.Text & "Error Details : " & strErr.Message.ToString
            ' Without an inner exception this line throws; the empty Catch keeps the text added so
            ' far and still reaches Session.Abandon.
            ErrorDets.Text = ErrorDets.Text & " - " & strErr.InnerException.Message.ToString & " - " & strErr.Source.ToString()

        Catch ex As Exception

        End Try
        Session.Abandon()

    End Sub

End Class
