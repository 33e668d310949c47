' Renders a chart as a GIF image: the query string's type code picks which Matrix generator turns
' the id into an image stream, which is decoded into a bitmap and written to the response, while
' any unhandled page error redirects to an exception page.
Imports MM_Matrix
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Web.UI

Public Class GenerateChartImage
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Dim Connection As String
    Dim Provider As String


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")

        Dim Matrix As New MM_Matrix.Matrix(Provider, Connection, "42")
        Dim Data As New ArrayList
        Dim Stream As Stream = New MemoryStream

        ' A missing parameter returns Nothing, which VB compares as equal to "", so both id and
        ' type must be present and non-empty.
        If Not Request.QueryString.Get("id") = "" And Not Request.QueryString.Get("type") = "" Then


            Data.Add(Request.QueryString.Get("id"))

            ' An unrecognised type keeps the empty MemoryStream, so Length is 0 and nothing is
            ' written.
            Select Case Trim(Request.QueryString.Get("type"))

                Case "S"
                    Stream = Matrix.GenerateStackBar(Data)
                Case "B"
                    Stream = Matrix.GenerateBarGraph(Data)
                Case "P"
                    Stream = Matrix.GeneratePieGraph(Data)

            End Select

            If Stream.Length > 0 Then
                ' The stream is disposed only after Save, because the Bitmap reads from it while
                ' in use.
                Using img As Bitmap = New Bitmap(Stream)
                    Response.ContentType = "image/gif"
                    img.Save(Response.OutputStream, ImageFormat.Gif)
                End Using
            End If
            Stream.Dispose()

        End If
    End Sub
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error
        Response.Redirect("./External/Exception.aspx")
    End Sub

End Class
