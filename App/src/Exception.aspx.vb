' Writes the server's last error into the ErrorDets box, then abandons the session.
Imports System.Web
Imports System.Web.UI

Partial Public Class External_Exception
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim lastError As System.Exception
        ErrorDets.Text = ""
        Try

            lastError = Server.GetLastError

            ErrorDets.Text = ErrorDets.Text & "Error Details : " & lastError.Message.ToString
            ' A Nothing error or inner exception throws here and is swallowed, which leaves the
            ' text empty or holding only the first part; Session.Abandon still runs.
            ErrorDets.Text = ErrorDets.Text & " - " & lastError.InnerException.Message.ToString & " - " & lastError.Source.ToString()

        Catch ex As Exception

        End Try
        Session.Abandon()

    End Sub

End Class
