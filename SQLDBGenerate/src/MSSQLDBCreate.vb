' The setup dialog that SQLDBInstaller shows: the database and mail settings. OK keeps them in the shared members
' that the installer reads and tries a connection with them; ConnectionFailed tells the installer that the connection failed.
Public Class MSSQLDBCreate
    Inherits Form

    ''' <summary>
    ''' Stays False until OK is clicked, and Cancel leaves it at whatever the last OK set, since
    ''' only btnOK_Click assigns it.
    ''' </summary>
    Public Shared ConnectionFailed As Boolean
    ''' <summary>
    ''' Shared, so these values outlive the form instance. All are strings, Port and SleepTime
    ''' included, and they are set only when OK is clicked.
    ''' </summary>
    Public Shared DBProvider, SqlVersion, Server, DataBase, UserName, Password, OracleServiceName, SMTP, Port, SleepTime As String

    Private cboProvider As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private cboSqlVersion As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private txtServer, txtDataBase, txtUserName, txtPassword, txtOracleServiceName, txtSMTP, txtPort, txtSleepTime As New TextBox
    ''' <summary>
    ''' Its DialogResult closes the dialog with OK whether or not the connection test in the Click
    ''' handler succeeded.
    ''' </summary>
    Private WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Dim grid As New TableLayoutPanel With {.ColumnCount = 2, .Dock = DockStyle.Fill, .AutoSize = True}
        cboProvider.Items.AddRange(New Object() {"SqlServer", "Oracle"})
        cboSqlVersion.Items.AddRange(New Object() {"8", "9"})
        cboProvider.SelectedIndex = 0
        ' Selects "SqlServer" and version "9" by default.
        cboSqlVersion.SelectedIndex = 1
        txtPassword.UseSystemPasswordChar = True
        Dim captions() As String = {"Database provider", "SQL Server version (8 = 2000, 9 = 2005)", "Server", "Database", _
            "User name", "Password", "Oracle service name", "SMTP server", "SMTP port", "Service interval (seconds)"}
        Dim boxes() As Control = {cboProvider, cboSqlVersion, txtServer, txtDataBase, txtUserName, txtPassword, _
            txtOracleServiceName, txtSMTP, txtPort, txtSleepTime}
        ' captions and boxes are paired by index, so both arrays must keep the same order and
        ' length. With two columns, each label and its box fill one row.
        For i As Integer = 0 To boxes.Length - 1
            grid.Controls.Add(New Label With {.Text = captions(i), .AutoSize = True})
            boxes(i).Width = 200
            grid.Controls.Add(boxes(i))
        Next
        ' The two buttons share the row after the last field.
        grid.Controls.Add(btnOK)
        grid.Controls.Add(btnCancel)
        Controls.Add(grid)
        Text = "Lanmetec Setup"
        AutoSize = True
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        DBProvider = cboProvider.Text
        SqlVersion = cboSqlVersion.Text
        Server = txtServer.Text.Trim
        DataBase = txtDataBase.Text.Trim
        UserName = txtUserName.Text.Trim
        ' Password is kept as typed, unlike the trimmed text fields.
        Password = txtPassword.Text
        OracleServiceName = txtOracleServiceName.Text.Trim
        SMTP = txtSMTP.Text.Trim
        Port = txtPort.Text.Trim
        SleepTime = txtSleepTime.Text.Trim
        Dim con As IDbConnection
        ' Any provider text other than "Oracle" tests a SQL Server connection. That string names
        ' only the server and login, so DataBase plays no part in the test, while Oracle uses the
        ' service name instead of Server.
        If DBProvider = "Oracle" Then
            con = New OracleClient.OracleConnection("Data Source=" & OracleServiceName & ";User Id=" & UserName & ";Password=" & Password & ";")
        Else
            con = New SqlClient.SqlConnection("Server=" & Server & ";UID=" & UserName & ";Password=" & Password & ";")
        End If
        Try
            ' Only whether Open succeeds is recorded; the exception itself is dropped.
            con.Open()
            ConnectionFailed = False
        Catch ex As Exception
            ConnectionFailed = True
        Finally
            ' Disposing closes the connection when Open succeeded, so the test leaves nothing
            ' open.
            con.Dispose()
        End Try
    End Sub
End Class
