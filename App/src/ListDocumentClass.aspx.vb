Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration


Public Class Document_ListDocumentClass
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblNoDocClass As System.Web.UI.WebControls.Label
    Protected WithEvents GrdDocumentClass As System.Web.UI.WebControls.DataGrid

    Private UserID As Integer
    Private Connection As String
    Private Provider As String
    Private oDocClass As MM_Document.Document
    Private oSearch As MM_Searches.Search

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The authenticated user name must be numeric. An empty or non-numeric name throws here,
        ' and Page_Error then redirects.
        UserID = CInt(Page.User.Identity.Name)

        ' variables are created and set from web.config file so if Provider or connection string is changed, 
        'it is only changed in one place 
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")

        'Document object is created and parameters (provider, connection) are passed to constroctor
        oDocClass = New MM_Document.Document(Provider, Connection)

        'Search object is created and parameters (provider, connection) are passed to constroctor    
        oSearch = New MM_Searches.Search(Provider, Connection)

        ' The grid is bound only on the first request. On postback the DataGrid rebuilds its rows
        ' from view state, and SharedValues.SharedDocClass keeps its earlier value.
        If (Not Page.IsPostBack) Then
            LoadDocClassData()

        End If
    End Sub
    Private Sub LoadDocClassData()
        ' Build a datatable as a datasource for grid control and search control 
        Dim oDocClassDT As New DataTable

        'Execute SELECT_MMDOCUMENTCLASS_ALL stored procedure , put result into datatable
        oDocClassDT = oDocClass.SELECT_MMDOCUMETNCLASS_ALL()

        'Search object builds the search items from the document class datatable
        SharedValues.SharedDocClass = oSearch.GetSerchItem(oDocClassDT)


        ' if DocumentClass datatable returns nothing, corresponding label is set with desired message
        'and the label is made visible, otherwise grid is bound to data source 
        Try
            ' Only a Nothing table shows the label. An empty table binds a grid with no rows.
            If oDocClassDT Is Nothing Then
                lblNoDocClass.Text = "No Doc Class defined"
                lblNoDocClass.Visible = True
            Else
                ' The table must supply DOC_CLASS, CLASS_DESC and CLASS_ACTIVE, which the grid
                ' columns read.
                GrdDocumentClass.DataSource = oDocClassDT
                GrdDocumentClass.DataBind()

            End If
        Catch ex As Exception
            Throw

        End Try


    End Sub

    ''' <summary>
    ''' Any exception not caught on the page, including the conversion of UserID, ends up here.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error

        'if error is reported redirect to exception page where generic message is displayed, otherwise there is no 
        'notification 
        Response.Redirect("../External/Exception.aspx")

    End Sub


End Class
