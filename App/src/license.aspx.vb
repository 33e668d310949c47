Imports System
Imports Microsoft.Win32
Imports System.Web.HttpContext
Imports System.Web.Profile
Imports System.Web.SessionState
Imports System.Data.SqlClient
Imports BribeNo.DecodeSerialKey

''' <summary>
''' Code-behind for the licence page. It reads a machine identifier, takes six serial-key segments,
''' shifts each one and passes them to a decoder that decides whether to continue to login.aspx.
''' </summary>
Public Class license
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' These fields are set only inside btnOK_Click. Because each request gets a new page object,
    ''' they start empty on every postback.
    ''' </summary>
    Private Secret1_HashCode As String
    Private Secret2_HashCode As String
    Private Secret3_HashCode As String
    Private Secret4_HashCode As String
    Private Secret5_HashCode As String
    Private Secret6_HashCode As String
    Private Secret1 As String
    Private Secret2 As String
    Private Secret3 As String
    Private Secret4 As String
    Private Secret5 As String
    Private secret6 As String

    ''' <summary>
    ''' Runs on every request, postbacks included, so the read-only box is refilled with ProductId
    ''' each time. If the key or value is missing, the exception is caught, the box is left as it
    ''' was, and Validation then fails its length check.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim regKey As RegistryKey

            regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\")
            txt_licenseto.Text = regKey.GetValue("ProductId")

        Catch objEx As Exception

        End Try
    End Sub
    Protected Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click

        Try

            If (Validation()) Then
                ' Each segment is parsed as hex, has 0x7C added and is turned back into hex.
                ' Because Secret1 is a String, the Long sum is first stored as decimal text and
                ' Hex then converts it again: "00A0" gives 160+124=284, stored as "284", and Hex
                ' gives "11C". "FFFF" becomes "1007B", five digits. Text that is not hex throws,
                ' and the outer Catch ends the click with no message.
                Secret1 = UCase(txt_key1.Text)
                Secret1_HashCode = "7C"
                Secret1 = Convert.ToInt64(Secret1, 16) + Convert.ToInt64(Secret1_HashCode, 16)
                Secret1 = Hex(Secret1)

                Secret2 = UCase(txt_key2.Text)
                Secret2_HashCode = "7C"
                Secret2 = Convert.ToInt64(Secret2, 16) + Convert.ToInt64(Secret2_HashCode, 16)
                Secret2 = Hex(Secret2)

                Secret3 = UCase(txt_key3.Text)
                Secret3_HashCode = "7C"
                Secret3 = Convert.ToInt64(Secret3, 16) + Convert.ToInt64(Secret3_HashCode, 16)
                Secret3 = Hex(Secret3)

                Secret4 = UCase(txt_key4.Text)
                Secret4_HashCode = "7C"
                Secret4 = Convert.ToInt64(Secret4, 16) + Convert.ToInt64(Secret4_HashCode, 16)
                Secret4 = Hex(Secret4)

                Secret5 = UCase(txt_key5.Text)
                Secret5_HashCode = "7C"
                Secret5 = Convert.ToInt64(Secret5, 16) + Convert.ToInt64(Secret5_HashCode, 16)
                Secret5 = Hex(Secret5)

                secret6 = UCase(txt_key6.Text)
                Secret6_HashCode = "7C"
                secret6 = Convert.ToInt64(secret6, 16) + Convert.ToInt64(Secret6_HashCode, 16)
                secret6 = Hex(secret6)

                ' A new decoder is built on every click from the Provider and ConnectionString
                ' application settings.
                Dim decode As New BribeNo.DecodeSerialKey(System.Configuration.ConfigurationSettings.AppSettings("Provider"), _
                        System.Configuration.ConfigurationSettings.AppSettings("ConnectionString"))
                Dim compexpdate As String
                ' On True, Server.Transfer runs login.aspx on the server, so the browser's address
                ' stays on the licence page.
                If decode.DecodeKey(Me.Secret1, Me.Secret2, Me.Secret3, Me.Secret4, Me.Secret5, Me.secret6, txt_licenseto.Text, compexpdate) = True Then

                    Server.Transfer("login.aspx")
                Else
                    lblMsg.Text = StrError

                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    Protected Sub btnGetSerialKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSerialKey.Click
        ' Sends a client redirect, so the browser requests GetSerialKey.aspx and nothing from this
        ' form is posted to it.
        Response.Redirect("GetSerialKey.aspx")
    End Sub


    ''' <summary>
    ''' Checks run in order and stop at the first failure, which sets the message and focuses that
    ''' box. Only lengths are tested: the licence text must be exactly 23 characters and each key
    ''' box non-empty; hex content is not checked here.
    ''' </summary>
    Private Function Validation() As Boolean
        If txt_licenseto.Text.Length <> 23 Then
            lblMsg.Text = "Incorrect response code."
            txt_licenseto.Focus()
            Return False
        ElseIf txt_key1.Text.Length = 0 Then
            lblMsg.Text = "Enter serial code1. "
            txt_key1.Focus()
            Return False
        ElseIf txt_key2.Text.Length = 0 Then
            lblMsg.Text = "Enter serial code2. "
            txt_key2.Focus()
            Return False
        ElseIf txt_key3.Text.Length = 0 Then

            lblMsg.Text = "Enter serial code3. "
            txt_key3.Focus()
            Return False
        ElseIf txt_key4.Text.Length = 0 Then
            lblMsg.Text = "Enter serial code4. "
            txt_key4.Focus()
            Return False
        ElseIf txt_key5.Text.Length = 0 Then
            lblMsg.Text = "Enter serial code5. "
            txt_key5.Focus()
            Return False
        ElseIf txt_key6.Text.Length = 0 Then
            lblMsg.Text = "Enter serial code6. "
            txt_key6.Focus()
            Return False
        Else
            Return True
        End If


    End Function
End Class
