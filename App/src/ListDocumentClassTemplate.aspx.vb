' Lists document class templates in a grid, filtered by a dropdown of nodes available to the
' signed-in user. Every request reads the connection settings, creates the document and search
' objects, and refreshes a shared node-access table. Only the first request fills the dropdown and
' shows all templates. A dropdown change rebinds the grid to either all templates or one node's
' templates. As each row is created, the access table decides whether that row gets a link to the
' add-template page.
Imports MM_Document.Document
Imports MM_Searches.Search
Imports System.Data
Imports System.Web.UI
Imports ZenleVan
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState


Partial Class Document_ListDoumentClassTemplate
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private UserID As Integer
    Private Connection As String
    Private Provider As String
    Private oDocClassTemplate As MM_Document.Document
    Private oSearch As MM_Searches.Search
    ''' <summary>
    ''' This instance is replaced by NodeIAcessList on every load, which happens before
    ''' LoadAllNodesForUser uses it.
    ''' </summary>
    Private XMLDoc As New ControlsXMLDocument(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    Private XMLDocClassTemplate As XmlDataSource
    Protected NavigateToDoc As String

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


    ''' <summary>
    ''' Runs on postbacks too, so the objects and the shared access table are rebuilt before any
    ''' event handler or grid binding uses them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'variable decleartions
        UserID = Page.User.Identity.Name
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")

        'create new object for the Search calss

        oDocClassTemplate = New MM_Document.Document(Provider, Connection)

        oSearch = New MM_Searches.Search(Provider, Connection)

        ' Must come before the grid binds, because GrdDocClassTemplate_ItemCreated reads
        ' SharedNodeIAcess for each row it builds.
        NodeIAcessList()


        ' On postbacks the dropdown and grid keep their contents from view state, and
        ' drpForNode_SelectedIndexChanged rebinds the grid when needed.
        If Page.IsPostBack = False Then
            LoadAllNodesForUser()
            BindMMNodeClassAll()
        End If

    End Sub

    'THIS PROCEDURE LOADS THE DROPDOWN WITH ALL THE COMPANY NODES
    Private Sub LoadAllNodesForUser()
        Try
            XMLDocClassTemplate = New XmlDataSource()
            ' Caching is turned off so the list reflects this call's data rather than a stored
            ' copy.
            XMLDocClassTemplate.CacheDuration = 0
            XMLDocClassTemplate.EnableCaching = False
            XMLDocClassTemplate.ID = "ListDocClassTemp"

            XMLDocClassTemplate.Data = XMLDoc.XMLComboDataString(UserID, False, True)

            'bind drop down list with data
            drpForNode.DataSource = XMLDocClassTemplate
            ' Each item's value and text come from the ID and Name fields of the XML data.
            drpForNode.DataValueField = ("ID")
            drpForNode.DataTextField = ("Name")
            drpForNode.DataBind()


            ' The source is needed only for the bind, and the list keeps its items afterwards.
            XMLDocClassTemplate = Nothing

        Catch ex As Exception
            Throw
        End Try
    End Sub

    'THIS PROCEDURE GET'S DATA AND BINDS THEM TO THE GRID
    Private Sub BindMMNodeClassAll()
        Dim DTM_DOC_TEMP As New DataTable
        DTM_DOC_TEMP = oDocClassTemplate.DCT_GetMMNodeClassAll

        '08-11-05 Sharing sql ref template 
        SharedValues.SharedDocClassTemp = oSearch.GetDocClassTemp(DTM_DOC_TEMP)
        ' Exceptions from binding are swallowed, but failures in fetching the table or setting
        ' SharedDocClassTemp above still propagate to Page_Error.
        Try

            ' A null table skips binding, but GridVisibility still hides the grid and shows the
            ' empty label.
            If Not (DTM_DOC_TEMP Is Nothing) Then
                GrdDocClassTemplate.DataSource = DTM_DOC_TEMP
                GrdDocClassTemplate.DataBind()
            End If
            GridVisibility(DTM_DOC_TEMP)
        Catch ex As Exception
        End Try
    End Sub

    'THIS PROCEDURE GET'S DATA AND BINDS THEM TO THE GRID
    Private Sub BindMMNodeForNode()
        Dim DTM_DOC_TEMP As New DataTable
        Try
            DTM_DOC_TEMP = oDocClassTemplate.DCT_GetNodeClassForNode(drpForNode.SelectedValue)

            ' Unlike the all-templates path, an empty table is not bound, so the grid keeps its
            ' old rows and GridVisibility simply hides it.
            If Not (DTM_DOC_TEMP Is Nothing) AndAlso (DTM_DOC_TEMP.Rows.Count > 0) Then
                GrdDocClassTemplate.DataSource = DTM_DOC_TEMP
                GrdDocClassTemplate.DataBind()


            End If
            GridVisibility(DTM_DOC_TEMP)

        Catch ex As Exception
            Throw
        End Try
    End Sub


    'this procedure makes the datagrid visibility true based on whether datatable has rows
    Private Sub GridVisibility(ByVal DTable As DataTable)
        If DTable IsNot Nothing AndAlso DTable.Rows.Count > 0 Then
            GrdDocClassTemplate.Visible = True
            lblNoDocClassTemplate.Visible = False
        Else
            GrdDocClassTemplate.Visible = False
            lblNoDocClassTemplate.Visible = True
        End If
    End Sub

    Protected Sub drpForNode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpForNode.SelectedIndexChanged
        ' "-1" selects every template, and any other value is passed on as the node to filter by.
        If drpForNode.SelectedValue = "-1" Then
            BindMMNodeClassAll()
        Else
            BindMMNodeForNode()
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    'populate shared dataset variables
    Private Sub NodeIAcessList()
        XMLDoc = New ControlsXMLDocument(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        ' The access table is fetched by Session("UserID"), not by the identity name that
        ' Page_Load stores in UserID.
        SharedValues.SharedNodeIAcess = XMLDoc.XMLGridDataString(Session("UserID"), Nothing)


    End Sub

    ''' <summary>
    ''' DataItem is set only while binding, so rows rebuilt from view state on a postback leave
    ''' NavigateToDoc unchanged.
    ''' </summary>
    Protected Sub GrdDocClassTemplate_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GrdDocClassTemplate.ItemCreated
        Dim flag As Boolean
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            If Not e.Item.DataItem Is Nothing Then
                If Not SharedValues.SharedNodeIAcess Is Nothing Then
                    ' Scans for a row whose first column equals the grid row's first column. For
                    ' example, a row with node 5 sets flag only if the access table holds 5.
                    For x As Integer = 0 To (SharedValues.SharedNodeIAcess.Rows.Count - 1)
                        If SharedValues.SharedNodeIAcess.Rows(x).Item(0) = _
                        CInt(e.Item.DataItem(0)) Then
                            flag = True
                            Exit For
                        End If
                    Next
                    If flag = True Then
                        ' Only DocClass is URL-encoded. For example, node 5 with class "A&B" gives
                        ' NodeNum=5&DocClass=A%26B.
                        NavigateToDoc = "./AddNewDocumentClassTemplate.aspx?NodeNum=" & e.Item.DataItem(0) & "&DocClass=" & _
                                      Server.UrlEncode(e.Item.DataItem(2))
                    Else
                        ' Clearing the value keeps a previous row's link from carrying over to a
                        ' row the user cannot access.
                        NavigateToDoc = ""
                    End If
                End If
            End If
        End If

    End Sub
End Class
