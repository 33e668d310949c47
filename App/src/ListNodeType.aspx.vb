' Shows node types in a data grid. Each request, Page_Load reads the numeric user ID and the
' connection settings and builds an MM_Nodes.Nodes object. On the first load only, it binds the
' grid from that object, and postbacks keep the grid from view state. Any unhandled page error
' sends the browser to the shared exception page.
Imports System.Data
Imports System.Configuration

Public Class Nodes_ListNodeType
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblNoNodeType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents GrdNodeType As Global.System.Web.UI.WebControls.DataGrid

#Region "Global Declaration"
    Dim UserID As Integer
    Dim Connection As String
    Dim Provider As String
    Dim oNode As MM_Nodes.Nodes
#End Region

    Protected ReadOnly Property [Profile]() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property [ApplicationInstance]() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CInt throws if the identity name is not numeric, and that error reaches Page_Error.
        UserID = CInt(Page.User.Identity.Name)
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ' This is built on every request, before LoadNodeType, which depends on it.
        oNode = New MM_Nodes.Nodes(Provider, Connection)
        LoadCreationDetail()
        If Not Page.IsPostBack Then
            LoadNodeType()
        End If
    End Sub
#End Region

#Region "Load Document Type"
    Private Sub LoadCreationDetail()
    End Sub
    Private Sub LoadNodeType()
        Dim DtNodeType As New DataTable
        DtNodeType = oNode.SELECT_ALL_MMNODETYPE
        ' Only Nothing shows the label, so an empty table binds an empty grid with the label
        ' hidden.
        If DtNodeType IsNot Nothing Then
            GrdNodeType.DataSource = DtNodeType
            GrdNodeType.DataBind()
            lblNoNodeType.Visible = False
        Else
            lblNoNodeType.Visible = True
        End If
    End Sub
#End Region

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' The path is relative to this page's folder.
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
