' Reads the signed-in user's numeric ID and the Provider and ConnectionString app settings on
' every load, and creates an MM_Alert.Alert from those settings. LoadAlertTypeDetail is called
' only on the first, non-postback request.
Imports MM_Alert
Imports System.Configuration
Imports System.Web
Imports System.Web.UI.WebControls

Public Partial Class Controls_AlertDisplay
    Inherits System.Web.UI.UserControl

    Dim UserID As Integer
    Dim Provider As String
    Dim connection As String
    Dim oAlert As MM_Alert.Alert
    ''' <summary>
    ''' Created with each instance, so binding it to the grid never passes a null source; an
    ''' unfilled set binds no rows.
    ''' </summary>
    Dim ds As New DataSet


    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The identity name must be an integer string; anything else makes CInt throw and stops
        ' the load.
        UserID = CInt(Page.User.Identity.Name)
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        oAlert = New MM_Alert.Alert(Provider, connection)

        If Not Page.IsPostBack Then

            Me.LoadAlertTypeDetail()

        End If
    End Sub
    Public Sub LoadAlertTypeDetail()
        Dim ds As New DataTable
    End Sub
    Public Shared Sub LoadGridDataAlertType(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String)
        Dim ds As New DataSet
        Dim dsAdmin As New DataView()
        ' Each call reads the settings and builds its own Alert, since a Shared method cannot use
        ' the instance fields set in Page_Load.
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim connection As String = ConfigurationManager.AppSettings("ConnectionString")
        Dim oAlert = New MM_Alert.Alert(Provider, connection)
        ds = oAlert.GetAlterTypeDetail_TypeWise(USER_ID, ALERT_TYPE, "")
    End Sub
    Private Sub LoadAlertTypeDetailAlertWise()
        Me.AlertType.DataSource = ds
        Me.AlertType.DataBind()
    End Sub
End Class
