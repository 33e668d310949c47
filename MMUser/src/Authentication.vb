Option Strict Off
Imports System
Imports System.Data

''' <summary>
''' Sign-in checks on MMUSER for the login page, and the login time kept on logout.
''' </summary>
Public Class Authentication
    Dim _Helper As Object
    Dim _Provider As String

    Public Sub New(ByVal Provider As String, ByVal Connection As String)

        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = Connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = Connection
        End Select

    End Sub

    ' How the SQL text names a parameter that DataRequest.AddParameter added.
    Private Function Param(ByVal name As String) As String
        If _Provider = "Oracle" Then Return ":P" & name
        Return "@" & name
    End Function

    ''' <summary>
    ''' Returns the USER_ID of the active user whose code and password fit, 0 for the super
    ''' administrator (the password is the SuperAdminPassword setting, when that is set), else -1.
    ''' </summary>
    Public Function AuthenticateUser(ByVal UserCode As String, ByVal Password As String) As Integer

        Dim SuperAdminPassword As String = System.Configuration.ConfigurationManager.AppSettings("SuperAdminPassword")
        If Len(SuperAdminPassword) > 0 AndAlso UCase(Password) = UCase(SuperAdminPassword) Then Return 0

        Dim dt As DataTable
        Dim E As New LANMETEC.ENCRYPTION.Encryption
        Dim request As New PrivaNor.DataRequest(_Provider)
        With request
            .RequestCommand = "SELECT USER_ID, USER_PASSWORD FROM MMUSER WHERE USER_CODE = " & Param("USER_CODE") & " AND USER_ACTIVE = 'Y'"
            .RequestCommandType = CommandType.Text
            .AddParameter("USER_CODE", UCase(UserCode), PrivaNor.DataRequest.datatype.str)
        End With

        dt = _Helper.ExecuteDataTable(request)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso E.EncodeEncryption(UCase(Password)) = dt.Rows(0)("USER_PASSWORD").ToString Then
            Return CInt(dt.Rows(0)("USER_ID"))
        End If
        Return -1
    End Function

    ''' <summary>
    ''' The user's USER_TYPE ("A" for an administrator), "" when there is no such user.
    ''' </summary>
    Public Function GetUserRole(ByVal UserID As Integer) As String
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "SEL_MMUSER_FOR_USERID"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)

        Return _Helper.ExecuteAndReadString(request, "USER_TYPE")
    End Function

    Public Function Update_MMUser_LoginTime(ByVal UserID As Integer, ByVal LoginTime As Date) As Integer
        Dim request As New PrivaNor.DataRequest(_Provider)

        With request
            .RequestCommand = "UPDATE MMUSER SET LAST_LOGIN = " & Param("LAST_LOGIN") & " WHERE USER_ID = " & Param("USER_ID")
            .RequestCommandType = CommandType.Text
            .AddParameter("LAST_LOGIN", LoginTime, PrivaNor.DataRequest.datatype.dte)
            .AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)
            .RequestTransactional = False
        End With

        Return _Helper.ExecuteNonQuery(request)
    End Function

End Class
