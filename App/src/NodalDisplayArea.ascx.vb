' Fills in a node's synopsis and icon when the control loads. Page_Load takes the user ID from the
' signed-in identity, the provider and connection string from app settings, and Nodal_ID from the
' query string, then asks MM_Nodes.Nodes for that node's display row. A non-empty synopsis is
' HTML-encoded into the label; otherwise the synopsis table is hidden. An icon is put in
' SharedValues.ImageData and flagged in ImgExist; otherwise the image is shrunk to zero and
' hidden.
Imports System
Imports System.Web
Imports System.Web.Caching
Imports System.Web.UI
Imports System.Web.UI.WebControls

#Region " ObjectDataSource Control Class "

Public Class NodalDisplayArea
    Inherits System.Web.UI.UserControl

    Protected WithEvents sSynopsis As System.Web.UI.WebControls.Label
    Protected WithEvents sSynTab As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Alerts1 As ASP.nodal_display_alerts_ascx
    Protected WithEvents Nodes1 As ASP.nodal_display_nodes_ascx
    Protected WithEvents Documents1 As ASP.nodal_display_documents_ascx
    Protected WithEvents MyData1 As ASP.nodal_display_mydata_ascx
    Protected WithEvents ImgExist As System.Web.UI.WebControls.HiddenField
    Protected WithEvents imgNode As System.Web.UI.WebControls.Image
    Protected WithEvents Metrics1 As ASP.nodal_display_metrics_ascx

    Dim oNodes As MM_Nodes.Nodes
    Dim Nodal_ID As Integer
    Dim UserID As Integer
    Dim Provider As String
    Dim Connection As String

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Me.Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        'Primary Key
        UserID = CInt(Page.User.Identity.Name)
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")

        ' With no Nodal_ID parameter the field keeps its default of 0, and 0 is what gets passed
        ' to the query.
        If Request.QueryString("Nodal_ID") <> "" Then
            Nodal_ID = CInt(Request.QueryString("Nodal_ID"))
        End If

        oNodes = New MM_Nodes.Nodes(Provider, Connection)

        Dim dr As IDataReader = oNodes.GetNodalDisplayInformationforNode(Nodal_ID)

        If dr IsNot Nothing Then
            Try
                If dr.Read() Then
                If Not IsDBNull(dr("Synopsis")) Then
                    ' Encoded so that any markup stored in the synopsis shows as text instead of
                    ' rendering.
                    sSynopsis.Text = HttpUtility.HtmlEncode(dr("Synopsis").ToString)
                    If dr("Synopsis").ToString = "" Then
                        sSynTab.Style.Add("display", "none")
                    End If
                Else
                    sSynTab.Style.Add("display", "none")
                End If
                If Not IsDBNull(dr("ICON")) Then
                    SharedValues.ImageData = CType(dr("ICON"), Byte())
                    imgNode.ImageUrl = "..\showimage.aspx"
                    ImgExist.Value = "1"
                    dr.Close()
                Else
                    ' Cleared when the node has no icon, so the shared value does not keep bytes
                    ' from an earlier node.
                    SharedValues.ImageData = Nothing
                    imgNode.Height = Unit.Pixel(0)
                    imgNode.Width = Unit.Pixel(0)
                    imgNode.Style.Add("display", "none")
                    ImgExist.Value = ""
                    dr.Close()
                End If
                End If
            Finally
                dr.Close()
            End Try
        End If

    End Sub

End Class

#End Region
