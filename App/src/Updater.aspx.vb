Imports AjaxPro
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Page_Load shows the first pending release-notes .txt file from the MMupdater folder. The two
''' AjaxPro methods accept or reject that release by renaming its files, so it drops out of the
''' *.txt listing on the next load.
''' </summary>
Public Class Updater
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtReleaseNotes As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Version As String = ""

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' The browser calls this through the AjaxPro proxy that Page_Load registers. It returns
    ''' "Success" or the text of an exception raised outside the inner Try.
    ''' </summary>
    <AjaxPro.AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function Downloader() As String

        Try

            Dim File As String
            Dim releasenotes As String = ""

            ' OpenSubKey returns Nothing when the key is absent. GetValue then throws, and the
            ' outer Catch returns the exception text.
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", False)
            ' The path is joined to MMupdater with no separator, so the stored value must end in a
            ' backslash for the folder to resolve inside it.
            Dim sPath As String = key.GetValue("Path")
            ' Only the first file the listing returns is handled, because the Exit For below ends
            ' the loop on success or failure. An empty folder skips the loop and still returns
            ' Success.
            For Each File In System.IO.Directory.GetFiles(sPath & "MMupdater", "*.txt")
                Try
                    ' Any earlier Releasenotes.nte is deleted first, since File.Move throws when
                    ' its target already exists.
                    Dim fi As New FileInfo(sPath & "MMupdater\Releasenotes.nte")
                    If fi.Exists Then
                        fi.Delete()
                    End If
                    System.IO.File.Move(sPath & "MMupdater\" & Path.GetFileName(File), sPath & "MMupdater\Releasenotes.nte")


                    ' Mid keeps the name minus its last three characters, so v2.txt becomes "v2."
                    ' and then gains msi. As a result, v2.msi is renamed to v2.ms2 when it exists.
                    Dim finst As New FileInfo(sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "msi")
                    If finst.Exists Then
                        System.IO.File.Move(sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "msi", sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "ms2")
                    End If
                Catch ex As Exception
                    ' Errors in the moves are swallowed here, so the caller still receives
                    ' Success.
                    Exit Try
                End Try

                Exit For

            Next
        Catch ex As Exception

            Return ex.ToString

        End Try

        Return "Success"

    End Function

    ''' <summary>
    ''' Picks the same first .txt file as Downloader but parks the release instead. For v2.txt it
    ''' renames v2.txt to v2.rtxt and v2.msi to v2.rmsi, so neither matches the *.txt listing again.
    ''' </summary>
    <AjaxPro.AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function Rejecter() As String
        Try
            Dim File As String
            Dim releasenotes As String = ""
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", False)
            Dim sPath As String = key.GetValue("Path")
            For Each File In System.IO.Directory.GetFiles(sPath & "MMupdater", "*.txt")
                Try
                    Dim finst As New FileInfo(sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "txt")
                    If finst.Exists Then
                        System.IO.File.Move(sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "txt", sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "rtxt")
                    End If

                    finst = New FileInfo(sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "msi")
                    If finst.Exists Then
                        System.IO.File.Move(sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "msi", sPath & "MMupdater\" & Mid(Path.GetFileName(File), 1, Len(Path.GetFileName(File)) - 3) & "rmsi")
                    End If
                Catch ex As Exception
                    ' Errors are swallowed here too, and the method reports Success.
                    Exit Try
                End Try

                Exit For
            Next

        Catch ex As Exception
            Return ex.ToString
        Finally

        End Try

        Return "Success"

    End Function


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registration emits the client proxy that the Update and Reject buttons call as
        ' Updater.Downloader and Updater.Rejecter.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Updater))
        Dim notesText As String
        Dim infoReader As StreamReader
        Dim File As String
        Dim releasenotes As String = ""
        ' Runs on every request with no outer handler, so a missing key or folder fails the whole
        ' page.
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", False)
        Dim sPath As String = key.GetValue("Path")
        For Each File In System.IO.Directory.GetFiles(sPath & "MMupdater", "*.txt")
            Try
                infoReader = New StreamReader(sPath & "MMupdater\" & Path.GetFileName(File))
                notesText = infoReader.ReadToEnd()
                infoReader.Close()
                ' The full path goes into the hidden box, and the notes text goes into the visible
                ' one.
                TextBox1.Text = sPath & "MMupdater\" & Path.GetFileName(File)
                txtReleaseNotes.Text = notesText
            Catch ex As Exception
                ' A read error leaves both boxes empty. The Exit For below still ends the loop, so
                ' later files are not tried.
                Exit Try
            End Try

            Exit For
        Next


    End Sub
End Class
