' Shows release notes on each page load: it reads a base folder from the local machine registry,
' reads the whole notes file under that folder into one string, and puts it into a text box. The
' Profile and ApplicationInstance properties only cast context objects to typed forms, and the
' load handler uses neither.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.MD5
Imports AjaxPro
Imports System.Web.Security
Imports System.Web.Profile
Imports Microsoft.Win32

Public Class UpdateNotes
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected WithEvents Head1 As HtmlHead
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents txtReleaseNotes As TextBox
    Protected WithEvents form1 As HtmlForm

    Protected Version As String = ""
    '*** Returns strongly-typed Profile object
    '***-----------------------------------------
    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            Return CType(Context.Profile, DefaultProfile)
        End Get
    End Property
    '*** Returns strongly-typed Application object
    '***--------------------------------------------
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AjaxPro.Utility.RegisterTypeForAjax(GetType(UpdateNotes))
        Dim Listing As System.IO.StreamReader
        Dim strLine As String
        Dim UpdatePath As String = ""

        ' The key is opened read-only, and if it is absent OpenSubKey returns Nothing, so the
        ' GetValue call below throws.
        Dim Reg As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", False)
        ' The value is joined to the file name without a separator, so it must end in a backslash,
        ' e.g. "C:\Lanmetec\" gives "C:\Lanmetec\MMupdater\Releasenotes.nte".
        UpdatePath = Reg.GetValue("Path")
        Reg.Close()
        ' A missing folder value or file makes this constructor throw before the text box is
        ' filled.
        Listing = New IO.StreamReader(UpdatePath & "MMupdater\Releasenotes.nte")

        ' ReadToEnd returns the entire file, line breaks included, as a single string.
        strLine = Listing.ReadToEnd
        Listing.Close()

        ' This runs on every request, postbacks included, so any text typed into the box is
        ' replaced by the file contents.
        txtReleaseNotes.Text = strLine

    End Sub
End Class
