' Serves a form for requesting a license key. Each load reads the Windows ProductId from the
' machine's registry into the response-code box, and the first load also fills the country list.
' On submit, Validation checks the fields in a fixed order and stops at the first gap. If every
' check passes, GetMailMessage builds a plain-text body, and the click handler sends it over SMTP
' using the recipient, sender, host and port from application settings. A sent mail shows a
' thank-you in lblError and a failed one redirects the browser, while the PreRender handlers
' refill an empty user count and expiry date after any event has run.
Imports System.Net.Mail
Imports System.Text
Imports MM_Mail
Imports MM_ReadRegistrySetting
Imports System.Configuration

Partial Public Class GetSerialKey
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Read from the MAIL_SMTP_IP setting inside the submit handler just before sending; it stays
    ''' empty on requests that never reach that point.
    ''' </summary>
    Private SMTPHost As String = ""
    ''' <summary>
    ''' Sender address for the request mail, read from the AdminEmail setting in the submit handler.
    ''' </summary>
    Private AdminMailID As String = ""
    ''' <summary>
    ''' Created fresh for each submit, and its MailSent flag is read right after the send to choose
    ''' between the thank-you message and the redirect.
    ''' </summary>
    Private ObjMail As MM_Mail.Mail
    Private ObjMMReg As MM_ReadRegistrySetting.ReadRegistrySetting

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'Get Machine ID and load into text box
            Dim objReg As Microsoft.Win32.RegistryKey
            ' OpenSubKey returns Nothing when the key is absent, so GetValue then throws and the
            ' empty Catch swallows it. In that case, and on any registry error, txtResponseCode
            ' keeps whatever it already held.
            objReg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\")
            ' This runs on every request, postbacks included, and Load comes before the click
            ' event. So any value posted in this box is replaced by the ProductId before the click
            ' handler copies it into the mail.
            txtResponseCode.Text = CType(objReg.GetValue("ProductId"), String)
        Catch ex As Exception
        End Try

        ' Cleared on every request and set again only by Validation or by the send result. A
        ' message therefore shows only in the response to the request that produced it.
        lblError.Text = ""
        lblError.Visible = False

        ' Only the first request fills the list. Clearing and refilling it on a postback would
        ' drop the country the user had picked before the click handler reads it.
        If Not IsPostBack Then
            LoadItems()
        End If
    End Sub


    ''' <summary>
    ''' The list is cleared first, so calling this again never duplicates entries. The placeholder
    ''' must stay at index 0 because Validation treats that index as no choice. Each entry is added
    ''' by text alone, so its value equals its text.
    ''' </summary>
    Private Sub LoadItems()
        DropDownLstCountry.Items.Clear()

        DropDownLstCountry.Items.Add("--Country--")
        DropDownLstCountry.Items.Add("Afghanistan")
        DropDownLstCountry.Items.Add("Albania")
        DropDownLstCountry.Items.Add("Algeria")
        DropDownLstCountry.Items.Add("Andorra")
        DropDownLstCountry.Items.Add("Angola")
        DropDownLstCountry.Items.Add("Antigua and Barbuda")
        DropDownLstCountry.Items.Add("Argentina")
        DropDownLstCountry.Items.Add("Armenia")
        DropDownLstCountry.Items.Add("Australia")
        DropDownLstCountry.Items.Add("Austria")
        DropDownLstCountry.Items.Add("Azerbaijan")
        DropDownLstCountry.Items.Add("Bahamas")
        DropDownLstCountry.Items.Add("Bahrain")
        DropDownLstCountry.Items.Add("Bangladesh")
        DropDownLstCountry.Items.Add("Barbados")
        DropDownLstCountry.Items.Add("Belarus")
        DropDownLstCountry.Items.Add("Belgium")
        DropDownLstCountry.Items.Add("Belize")
        DropDownLstCountry.Items.Add("Benin")
        DropDownLstCountry.Items.Add("Bhutan")
        DropDownLstCountry.Items.Add("Bolivia")
        DropDownLstCountry.Items.Add("Bosnia and Herzegovina")
        DropDownLstCountry.Items.Add("Botswana")
        DropDownLstCountry.Items.Add("Brazil")
        DropDownLstCountry.Items.Add("Brunei")
        DropDownLstCountry.Items.Add("Bulgaria")
        DropDownLstCountry.Items.Add("Burkina Faso")
        DropDownLstCountry.Items.Add("Burundi")
        DropDownLstCountry.Items.Add("Cambodia")
        DropDownLstCountry.Items.Add("Cameroon")
        DropDownLstCountry.Items.Add("Canada")
        DropDownLstCountry.Items.Add("Cape Verde")
        DropDownLstCountry.Items.Add("Central African Republic")
        DropDownLstCountry.Items.Add("Chad")
        DropDownLstCountry.Items.Add("Chile")
        DropDownLstCountry.Items.Add("China")
        DropDownLstCountry.Items.Add("Colombia")
        DropDownLstCountry.Items.Add("Comoros")
        DropDownLstCountry.Items.Add("Congo (Brazzaville)")
        DropDownLstCountry.Items.Add("Congo, Democratic Republic of the")
        DropDownLstCountry.Items.Add("Costa Rica")
        DropDownLstCountry.Items.Add("Croatia")
        DropDownLstCountry.Items.Add("Cuba")
        DropDownLstCountry.Items.Add("Cyprus")
        DropDownLstCountry.Items.Add("Czech Republic")
        DropDownLstCountry.Items.Add("Cote dIvoire")
        DropDownLstCountry.Items.Add("Denmark")
        DropDownLstCountry.Items.Add("Djibouti")
        DropDownLstCountry.Items.Add("Dominica")
        DropDownLstCountry.Items.Add("Dominican Republic")
        DropDownLstCountry.Items.Add("East Timor")
        DropDownLstCountry.Items.Add("Ecuador")
        DropDownLstCountry.Items.Add("Egypt")
        DropDownLstCountry.Items.Add("El Salvador")
        DropDownLstCountry.Items.Add("Equatorial Guinea")
        DropDownLstCountry.Items.Add("Eritrea")
        DropDownLstCountry.Items.Add("Estonia")
        DropDownLstCountry.Items.Add("Ethiopia")
        DropDownLstCountry.Items.Add("Fiji")
        DropDownLstCountry.Items.Add("Finland")
        DropDownLstCountry.Items.Add("France")
        DropDownLstCountry.Items.Add("Gabon")
        DropDownLstCountry.Items.Add("Gambia, The")
        DropDownLstCountry.Items.Add("Georgia")
        DropDownLstCountry.Items.Add("Germany")
        DropDownLstCountry.Items.Add("Ghana")
        DropDownLstCountry.Items.Add("Greece")
        DropDownLstCountry.Items.Add("Grenada")
        DropDownLstCountry.Items.Add("Guatemala")
        DropDownLstCountry.Items.Add("Guinea-Bissau")
        DropDownLstCountry.Items.Add("Guyana")
        DropDownLstCountry.Items.Add("Haiti")
        DropDownLstCountry.Items.Add("Honduras")
        DropDownLstCountry.Items.Add("Hungary")
        DropDownLstCountry.Items.Add("Iceland")
        DropDownLstCountry.Items.Add("India")
        DropDownLstCountry.Items.Add("Indonesia")
        DropDownLstCountry.Items.Add("Iran")
        DropDownLstCountry.Items.Add("Iraq")
        DropDownLstCountry.Items.Add("Ireland")
        DropDownLstCountry.Items.Add("Israel")
        DropDownLstCountry.Items.Add("Italy")
        DropDownLstCountry.Items.Add("Jamaica")
        DropDownLstCountry.Items.Add("Japan")
        DropDownLstCountry.Items.Add("Jordan")
        DropDownLstCountry.Items.Add("Kazakhstan")
        DropDownLstCountry.Items.Add("Kenya")
        DropDownLstCountry.Items.Add("Kiribati")
        DropDownLstCountry.Items.Add("Korea, North")
        DropDownLstCountry.Items.Add("Korea, South")
        DropDownLstCountry.Items.Add("Kuwait")
        DropDownLstCountry.Items.Add("Kyrgyzstan")
        DropDownLstCountry.Items.Add("Laos")
        DropDownLstCountry.Items.Add("Latvia")
        DropDownLstCountry.Items.Add("Lebanon")
        DropDownLstCountry.Items.Add("Lesotho")
        DropDownLstCountry.Items.Add("Liberia")
        DropDownLstCountry.Items.Add("Libya")
        DropDownLstCountry.Items.Add("Liechtenstein")
        DropDownLstCountry.Items.Add("Lithuania")
        DropDownLstCountry.Items.Add("Luxembourg")
        DropDownLstCountry.Items.Add("Macedonia")
        DropDownLstCountry.Items.Add("Madagascar")
        DropDownLstCountry.Items.Add("Malawi")
        DropDownLstCountry.Items.Add("Malaysia")
        DropDownLstCountry.Items.Add("Maldives")
        DropDownLstCountry.Items.Add("Mali")
        DropDownLstCountry.Items.Add("Malta")
        DropDownLstCountry.Items.Add("Marshall Islands")
        DropDownLstCountry.Items.Add("Mauritania")
        DropDownLstCountry.Items.Add("Mauritius")
        DropDownLstCountry.Items.Add("Mexico")
        DropDownLstCountry.Items.Add("Micronesia")
        DropDownLstCountry.Items.Add("Moldova")
        DropDownLstCountry.Items.Add("Monaco")
        DropDownLstCountry.Items.Add("Mongolia")
        DropDownLstCountry.Items.Add("Morocco")
        DropDownLstCountry.Items.Add("Mozambique")
        DropDownLstCountry.Items.Add("Myanmar")
        DropDownLstCountry.Items.Add("Namibia")
        DropDownLstCountry.Items.Add("Nauru")
        DropDownLstCountry.Items.Add("Nepal")
        DropDownLstCountry.Items.Add("Netherlands")
        DropDownLstCountry.Items.Add("New Zealand")
        DropDownLstCountry.Items.Add("Nicaragua")
        DropDownLstCountry.Items.Add("Niger")
        DropDownLstCountry.Items.Add("Nigeria")
        DropDownLstCountry.Items.Add("Norway")
        DropDownLstCountry.Items.Add("Oman")
        DropDownLstCountry.Items.Add("Pakistan")
        DropDownLstCountry.Items.Add("Palau")
        DropDownLstCountry.Items.Add("Panama")
        DropDownLstCountry.Items.Add("Papua New Guinea")
        DropDownLstCountry.Items.Add("Paraguay")
        DropDownLstCountry.Items.Add("Peru")
        DropDownLstCountry.Items.Add("Philippines")
        DropDownLstCountry.Items.Add("Poland")
        DropDownLstCountry.Items.Add("Portugal")
        DropDownLstCountry.Items.Add("Qatar")
        DropDownLstCountry.Items.Add("Romania")
        DropDownLstCountry.Items.Add("Russia")
        DropDownLstCountry.Items.Add("Rwanda")
        DropDownLstCountry.Items.Add("Saint Kitts and Nevis")
        DropDownLstCountry.Items.Add("Saint Lucia")
        DropDownLstCountry.Items.Add("Saint Vincent and The Grenadines")
        DropDownLstCountry.Items.Add("Samoa")
        DropDownLstCountry.Items.Add("San Marino")
        DropDownLstCountry.Items.Add("Sao Tome and Principe")
        DropDownLstCountry.Items.Add("Saudi Arabia")
        DropDownLstCountry.Items.Add("Senegal")
        DropDownLstCountry.Items.Add("Serbia and Montenegro")
        DropDownLstCountry.Items.Add("Seychelles")
        DropDownLstCountry.Items.Add("Sierra Leone")
        DropDownLstCountry.Items.Add("Singapore")
        DropDownLstCountry.Items.Add("Slovakia")
        DropDownLstCountry.Items.Add("Slovenia")
        DropDownLstCountry.Items.Add("Solomon Islands")
        DropDownLstCountry.Items.Add("Somalia")
        DropDownLstCountry.Items.Add("South Africa")
        DropDownLstCountry.Items.Add("Spain")
        DropDownLstCountry.Items.Add("Sri Lanka")
        DropDownLstCountry.Items.Add("Sudan")
        DropDownLstCountry.Items.Add("Suriname")
        DropDownLstCountry.Items.Add("Swaziland")
        DropDownLstCountry.Items.Add("Sweden")
        DropDownLstCountry.Items.Add("Switzerland")
        DropDownLstCountry.Items.Add("Syria")
        DropDownLstCountry.Items.Add("Taiwan")
        DropDownLstCountry.Items.Add("Tajikistan")
        DropDownLstCountry.Items.Add("Tanzania")
        DropDownLstCountry.Items.Add("Thailand")
        DropDownLstCountry.Items.Add("Togo")
        DropDownLstCountry.Items.Add("Tonga")
        DropDownLstCountry.Items.Add("Trinidad and Tobago")
        DropDownLstCountry.Items.Add("Tunisia")
        DropDownLstCountry.Items.Add("Turkey")
        DropDownLstCountry.Items.Add("Turkmenistan")
        DropDownLstCountry.Items.Add("Tuvalu")
        DropDownLstCountry.Items.Add("Uganda")
        DropDownLstCountry.Items.Add("Ukraine")
        DropDownLstCountry.Items.Add("United Arab Emirates")
        DropDownLstCountry.Items.Add("United Kingdom")
        DropDownLstCountry.Items.Add("United States")
        DropDownLstCountry.Items.Add("Uruguay")
        DropDownLstCountry.Items.Add("Uzbekistan")
        DropDownLstCountry.Items.Add("Vanuatu")
        DropDownLstCountry.Items.Add("Vatican City")
        DropDownLstCountry.Items.Add("Venezuela")
        DropDownLstCountry.Items.Add("Vietnam")
        DropDownLstCountry.Items.Add("Western Sahara")
        DropDownLstCountry.Items.Add("Yemen")
        DropDownLstCountry.Items.Add("Zambia")
        DropDownLstCountry.Items.Add("Zimbabwe")
    End Sub

    ''' <summary>
    ''' Nothing is sent unless Validation returns True. On False it has already set the message and
    ''' focus, so this handler simply ends.
    ''' </summary>
    Protected Sub btnSUBMIT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSUBMIT.Click
        If (Validation()) Then
            ' A one-element recipient array holding the MAILID_FOR_LECENSE_REQUEST setting, which
            ' is the form the multi-recipient send call takes.
            Dim ToReceipent() As String = New String(0) {}
            ToReceipent.SetValue(ConfigurationManager.AppSettings.Get("MAILID_FOR_LECENSE_REQUEST"), 0)
            Dim mailsubject As String
            Dim mailBody As String
            mailsubject = "Request for Lanmetec License Key"
            SMTPHost = ConfigurationManager.AppSettings.Get("MAIL_SMTP_IP")
            mailBody = GetMailMessage()
            AdminMailID = ConfigurationManager.AppSettings.Get("AdminEmail")
            ObjMMReg = New MM_ReadRegistrySetting.ReadRegistrySetting
            If SMTPHost.Trim.Length = 0 Then
            End If
            If AdminMailID.Trim.Length = 0 Then
            End If

            ObjMail = New MM_Mail.Mail

            ' The port setting is converted with CInt, so a non-numeric value throws here and ends
            ' the request before any result is shown.
            ObjMail.SendMailToMultipleReceipent(SMTPHost, AdminMailID, ToReceipent, Nothing, mailsubject, mailBody, Nothing, CInt(ConfigurationManager.AppSettings.Get("MAIL_SMTP_PORT")))

            ' Success is judged by MailSent, not by an exception. Return leaves the thank-you text
            ' in lblError for this render.
            If ObjMail.MailSent Then
                lblError.Text = "Thank You.   Your Request for a Lanmetec License has been sent to Contoso Licensing.<br>You will be contacted soon with your licence key, to the email address you specified."
                lblError.Visible = True
                Return
            Else
                ' On failure the browser leaves this site for an external licensing page, with the
                ' response code appended as the serial query value. Response.Redirect ends the
                ' current request, so nothing after it on this page runs.
                Response.Redirect("http://licensing.example/licence.html?serial=" + txtResponseCode.Text)
            End If
        End If
    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Leaves the form without validating or sending anything.
        Response.Redirect("License.aspx")
    End Sub

    ''' <summary>
    ''' Builds the body line by line with CRLF endings. A license block carries the response code,
    ''' user count and expiry date, and a personal block carries each contact field. Values are
    ''' inserted exactly as the controls hold them, so Address2, which Validation does not require,
    ''' can leave its label with nothing after it.
    ''' </summary>
    Private Function GetMailMessage() As String
        Dim MailBody As String
        Dim slmmail As New StringBuilder
        slmmail.Append("-----------------------------------------------------------------------------" + vbCrLf)
        slmmail.Append("                             LICENSE INFORMATION                             " + vbCrLf)
        slmmail.Append("-----------------------------------------------------------------------------" + vbCrLf)
        slmmail.Append("Response Code: " + txtResponseCode.Text + vbCrLf)

        slmmail.Append("No. of users: " + txtNoofUsers.Text + vbCrLf)

        slmmail.Append("Expiry date: " + txtFDate.Text + vbCrLf)


        slmmail.Append("-----------------------------------------------------------------------------" + vbCrLf)
        slmmail.Append("                             PERSONAL INFORMATION                             " + vbCrLf)
        slmmail.Append("-----------------------------------------------------------------------------" + vbCrLf)
        slmmail.Append("First name: " + txtFirstName.Text + vbCrLf)

        slmmail.Append("Last name: " + txtLastName.Text + vbCrLf)
        slmmail.Append("Email address: " + txtEmailAddress.Text + vbCrLf)

        slmmail.Append("Company: " + TxtCompany.Text + vbCrLf)
        slmmail.Append("Address1: " + txtAddress1.Text + vbCrLf)

        slmmail.Append("Address2: " + txtAddress2.Text + vbCrLf)

        slmmail.Append("City: " + txtCity.Text + vbCrLf)

        slmmail.Append("State: " + txtState.Text + vbCrLf)

        slmmail.Append("Zip postal Code: " + txtZipCode.Text + vbCrLf)
        ' The Text of a list control is its selected value, and that value equals the country name
        ' because LoadItems adds items by text only.
        slmmail.Append("Country: " + DropDownLstCountry.Text + vbCrLf)

        slmmail.Append("Phone No: " + txtPhone.Text + vbCrLf)

        MailBody = slmmail.ToString
        Return MailBody
    End Function

    ''' <summary>
    ''' Checks run in page order and the first failure wins. It sets one message, moves focus to
    ''' that control and returns False, so the user sees one problem per submit. Most fields are
    ''' tested only for zero length, so input made only of spaces passes.
    ''' </summary>
    Private Function Validation() As Boolean

        lblError.Visible = False
        lblError.Text = ""
        ' This fails only when the user has cleared the box, since txtNoofUsers_PreRender refills
        ' an empty box with 10 on each render.
        If txtNoofUsers.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the No. of users"
            txtNoofUsers.Focus()
            Return False
        End If
        If txtFDate.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the Expiry date"
            txtFDate.Focus()
            Return False

        End If
        ' Length is the only test applied to the date, and the text is never parsed. Any string of
        ' 8 or more characters passes, even one that is not a date. A 6-character value, such as a
        ' date with a two-digit year, fails.
        If txtFDate.Text.Length < 8 Then
            lblError.Visible = True
            lblError.Text = "Please enter the correct date in DD/MM/YYYY format"
            txtFDate.Focus()
            Return False

        End If
        If txtFirstName.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the First name"
            txtFirstName.Focus()
            Return False

        End If
        If txtLastName.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the Last name"
            txtLastName.Focus()
            Return False

        End If

        If txtEmailAddress.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the Email ID"
            txtEmailAddress.Focus()
            Return False

        End If
        ' The comparison ignores case, so addresses that differ only in letter case match. The
        ' primary address is already known to be non-empty here, so an empty confirmation fails
        ' this check and gets this message.
        If String.Compare(txtEmailAddress.Text, txtReEmailAddress.Text, True) <> 0 Then
            lblError.Visible = True
            lblError.Text = "Please check the Email ID"
            txtReEmailAddress.Focus()
            Return False

        End If

        If txtReEmailAddress.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please Re-enter the Email ID"
            txtReEmailAddress.Focus()
            Return False

        End If

        If TxtCompany.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter Company Name"
            TxtCompany.Focus()
            Return False

        End If

        If txtAddress1.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter Address1"
            txtAddress1.Focus()
            Return False

        End If

        If txtCity.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the city"
            txtCity.Focus()
            Return False

        End If
        If txtState.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the state"
            txtState.Focus()
            Return False

        End If

        If txtZipCode.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the zip postal code"
            txtZipCode.Focus()
            Return False

        End If
        ' Index 0 is the placeholder that LoadItems adds first, so it counts as no country chosen.
        If DropDownLstCountry.SelectedIndex = 0 Then
            lblError.Visible = True
            lblError.Text = "Please select a country from list"
            DropDownLstCountry.Focus()
            Return False

        End If
        If txtPhone.Text.Length = 0 Then
            lblError.Visible = True
            lblError.Text = "Please enter the phone no"
            txtPhone.Focus()
            Return False

        End If
        Return True
    End Function

    ''' <summary>
    ''' PreRender runs after the click handler, so this default is applied after Validation has
    ''' already seen the box. A user who clears the date and submits gets the missing-date message,
    ''' then sees the box refilled with today plus 30 days in dd/MM/yyyy form.
    ''' </summary>
    Protected Sub txtFDate_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFDate.PreRender
        If txtFDate.Text = "" Then
            txtFDate.Text = Format(DateAdd("d", 30, Now()), "dd/MM/yyyy")
        End If
    End Sub

    Protected Sub txtFDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFDate.TextChanged

    End Sub

    ''' <summary>
    ''' Works like the date default: an empty user count becomes 10 on every render, including the
    ''' first request. The form therefore opens with 10 users, and a cleared box is refilled after
    ''' Validation reports it.
    ''' </summary>
    Protected Sub txtNoofUsers_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoofUsers.PreRender
        If txtNoofUsers.Text = "" Then
            txtNoofUsers.Text = CStr(10)
        End If
    End Sub

    Protected Sub txtNoofUsers_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoofUsers.TextChanged

    End Sub

End Class
