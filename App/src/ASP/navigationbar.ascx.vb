' Generated class of ~/Main Controls/navigationbar.ascx, which the pages and the master build directly. It builds the
' controls of its code-behind in this order (the node pages read the favourites tree as Controls(4).Controls(1)),
' then the links of the bar; the master pages load the site-wide scripts through it.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class main_controls_navigationbar_ascx
        Inherits Global.navigationbar

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Main Controls/navigationbar.ascx"
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                ' Returning False stops ASP.NET from wiring Page_Load-style handlers by method
                ' name, so any handler on this control must be attached explicitly.
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            lnkMyViewHome = New LinkButton With {.ID = "lnkMyViewHome", .Text = "My View", .CssClass = "gNavLink"}
            lnkMyViewNodal = New LinkButton With {.ID = "lnkMyViewNodal", .Text = "My View", .Visible = False}
            btnLogout = New LinkButton With {.ID = "btnLogout", .Text = "Log out", .CssClass = "gNavLink"}
            btnLogout1 = New LinkButton With {.ID = "btnLogout1", .Text = "Log out", .Visible = False}
            Favourites1 = New controls_favourites_ascx()
            Favourites1.InitializeAsUserControl(Page)
            Favourites1.ID = "Favourites1"
            ' The string alternates path and label, so after the split even indexes hold relative
            ' URLs and odd indexes hold the text shown for them.
            Dim pages As String = "home.aspx|Home|MyDoc.aspx|My Documents|MyAlert.aspx|My Alerts|FavouritesNodes/MyInformation.aspx?FEV=INFH|My Information|MyFevDocs.aspx|My Favourites|Searches/AdvanceSearch.aspx|Advanced Search|User/OutofOffice.aspx|Out of Office"
            ' The administration pairs are appended only when a session exists and its UserType is
            ' "A"; without a session only the common links are built.
            If Context.Session IsNot Nothing AndAlso CStr(Context.Session("UserType")) = "A" Then pages &= "|User/UserList.aspx|Users|Nodes/ListNodeType.aspx|Node Types|Document/ListDocumentClass.aspx|Document Classes|Document/ListDocumentClassTemplate.aspx|Class Templates|Admin/AuditEnq.aspx|Audit|Admin/ConfigSMTP.aspx|SMTP Settings"
            Dim p() As String = pages.Split("|"c)
            ' Stepping by two reads one pair per pass, e.g. p(0) "home.aspx" and p(1) "Home" give
            ' an anchor to the resolved ~/home.aspx labelled Home.
            For i As Integer = 0 To p.Length - 1 Step 2
                links &= "<a class=""gNavLink"" href=""" & ResolveUrl("~/" & p(i)) & """>" & p(i + 1) & "</a><br />"
            Next
            For Each c As Control In New Control() {lnkMyViewHome, lnkMyViewNodal, btnLogout, btnLogout1, Favourites1}
                CType(Me, IParserAccessor).AddParsedSubObject(c)
            Next
            ' The delegate replaces default child rendering, so RenderBar has to render every
            ' child itself.
            SetRenderMethodDelegate(AddressOf RenderBar)
            ' Each include is registered under a key, so the page emits it once however many times
            ' the same key is registered.
            Page.ClientScript.RegisterClientScriptInclude("Lanmetec", ResolveUrl("~/JavaScripts/Lanmetec.js"))
            Page.ClientScript.RegisterClientScriptInclude("LanmetecNodal", ResolveUrl("~/JavaScripts/LanmetecNodal.js"))
        End Sub

        Private links As String

        ''' <summary>
        ''' Writes the prebuilt links first inside the bar div, then each child control followed by
        ''' a space.
        ''' </summary>
        Private Sub RenderBar(ByVal w As HtmlTextWriter, ByVal c As Control)
            w.Write("<div class=""gNavBar"">" & links)
            For Each ctl As Control In c.Controls
                ctl.RenderControl(w)
                w.Write(" ")
            Next
            w.Write("</div>")
        End Sub
    End Class
End Namespace
