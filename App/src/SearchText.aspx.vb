''' <summary>
''' The search popup that a list's search button opens (SearchText.aspx?Type=list): the text entered is searched
''' for in that list by ~/Searches/SpecificItemSearch.aspx, which opens in the window that opened the popup.
''' </summary>
Partial Public Class Searches_SearchText

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then hdnType.Value = Request.QueryString("Type")
    End Sub

    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim url As String = ResolveUrl("~/Searches/SpecificItemSearch.aspx") & "?q=" & Server.UrlEncode(txtSearchText.Text) & "&Type=" & Server.UrlEncode(hdnType.Value)
        ClientScript.RegisterStartupScript(Me.GetType(), "Search", "window.opener.location.href='" & url & "&Mainpage=' + encodeURIComponent(window.opener.location.href); window.close();", True)
    End Sub
End Class
