' Wraps user-account data access (MMUSER rows, out-of-office forwarding and release-note records)
' behind one class that picks a database helper once, in its constructor. Each public method
' builds a fresh data request for the stored provider name. It sets either a stored procedure with
' typed parameters or inline SQL text, then hands the request to the helper's Execute method for
' the result shape it needs: a non-query count, a single integer or string, a DataTable, a DataSet
' or a reader. The helper is held as Object, so with Option Strict Off every call on it binds at
' run time. The constructor must succeed before any other call; Dispose only drops the helper
' reference.
Option Strict Off
Imports System
Imports System.Data

Public Class User
    Implements IDisposable
    ''' <summary>
    ''' Typed Object so either helper type fits; ConnectionString and the Execute methods are
    ''' resolved at run time, so a member the helper lacks only fails when that line runs.
    ''' </summary>
    Dim _Helper As Object
    ''' <summary>
    ''' Passed into every data request; the constructor only ever sets it to "Oracle" or
    ''' "SqlServer".
    ''' </summary>
    Dim _Provider As String
#Region "Constructor"

    Public Sub New(ByVal Provider As String, ByVal Connection As String)

        ' Only these two exact strings are handled; any other value matches no case and leaves
        ' both fields Nothing, so every later method fails when it calls the helper.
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

#End Region

#Region "Destructor"
    Private disposedValue As Boolean = False
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' The flag makes repeat calls harmless: the reference is dropped on the first call and
        ' later calls change nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the reference is released; nothing on the helper is closed or disposed
                ' here.
                _Helper = Nothing

            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

#Region "Public Methods"

    Public Function INSERT_MMUSER(ByVal UserCode As String, ByVal UserName As String, ByVal Department As String, ByVal UserPassword As String, ByVal Active As String, ByVal CreatedDate As Date, ByVal CreatedBy As Integer, ByVal UserType As String, ByVal Email As String) As Integer


        Dim request As PrivaNor.DataRequest

        request = New PrivaNor.DataRequest(_Provider)

        Dim E As LANMETEC.ENCRYPTION.Encryption = New LANMETEC.ENCRYPTION.Encryption

        With request

            .RequestCommand = "INS_MMUSER"
            .RequestCommandType = CommandType.StoredProcedure

            ' The user code is stored uppercased, so "abc" and "ABC" reach the procedure as the
            ' same code.
            .AddParameter("USER_CODE", UserCode.ToUpper, PrivaNor.DataRequest.datatype.str)
            .AddParameter("USER_NAME", UserName, PrivaNor.DataRequest.datatype.str)
            .AddParameter("DEPARTMENT", Department, PrivaNor.DataRequest.datatype.str)
            ' The password is uppercased before encoding, the same form UPDATE_MMUSER produces, so
            ' both paths hand the encoder the same form of a password.
            .AddParameter("USER_PASSWORD", E.EncodeEncryption(UserPassword.ToUpper), PrivaNor.DataRequest.datatype.str)
            .AddParameter("USER_ACTIVE", Active, PrivaNor.DataRequest.datatype.chr)
            .AddParameter("CREATE_DATE", CreatedDate, PrivaNor.DataRequest.datatype.dte)
            .AddParameter("CREATE_BY", CreatedBy, PrivaNor.DataRequest.datatype.str)
            .AddParameter("USER_TYPE ", UserType, PrivaNor.DataRequest.datatype.chr)
            .AddParameter("EMAIL", Email, PrivaNor.DataRequest.datatype.str)

            .RequestTransactional = False

        End With

        ' Returns whatever count the helper reports for the non-transactional procedure call.
        Return _Helper.ExecuteNonQuery(request)
    End Function

    Public Function HasUserEmailID(ByVal USER_ID As Integer) As Boolean

        Dim Retval As Boolean
        Dim dt As New DataTable

        Dim request As New PrivaNor.DataRequest(_Provider)

        ' USER_ID is an Integer, so the concatenated text is always a plain number.
        request.RequestCommand = "Select Email from MMUSER Where USER_ID = " & USER_ID
        request.RequestCommandType = CommandType.Text

        dt = _Helper.ExecuteDataTable(request)

        ' True only when a row exists and its Email text is non-empty; a DBNull Email becomes an
        ' empty string through ToString, so a user with no email gives False, as does an unknown
        ' ID.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso Len(dt.Rows(0)("Email").ToString) > 0 Then
            Retval = True
        Else
            Retval = False
        End If
        Return Retval

    End Function

    ''' <summary>
    ''' Updates the row identified by UserID using the same encoding rules as INSERT_MMUSER;
    ''' creation date and creator are not sent, so they keep their stored values.
    ''' </summary>
    Public Function UPDATE_MMUSER(ByVal UserID As Integer, ByVal UserCode As String, ByVal UserName As String, ByVal Department As String, ByVal UserPassword As String, ByVal Active As String, ByVal UserType As String, ByVal Email As String) As Integer

        Dim request As PrivaNor.DataRequest
        request = New PrivaNor.DataRequest(_Provider)

        Dim E As LANMETEC.ENCRYPTION.Encryption = New LANMETEC.ENCRYPTION.Encryption

        With request

            .RequestCommand = "UPD_MMUSER"
            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)
            .AddParameter("USER_NAME", UserName, PrivaNor.DataRequest.datatype.str)
            .AddParameter("DEPARTMENT", Department, PrivaNor.DataRequest.datatype.str)
            .AddParameter("USER_PASSWORD", E.EncodeEncryption(UserPassword.ToUpper), PrivaNor.DataRequest.datatype.str)
            .AddParameter("USER_ACTIVE", Active, PrivaNor.DataRequest.datatype.chr)
            .AddParameter("USER_TYPE ", UserType, PrivaNor.DataRequest.datatype.chr)
            .AddParameter("EMAIL", Email, PrivaNor.DataRequest.datatype.str)

            .RequestTransactional = False

        End With

        Return _Helper.ExecuteNonQuery(request)

    End Function


    Public Function DELETE_MMUSER(ByVal USER_ID As Integer) As Integer
        Dim request As PrivaNor.DataRequest
        request = New PrivaNor.DataRequest(_Provider)

        With request

            .RequestCommand = "DEL_MMUSER"

            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("USER_ID", USER_ID, PrivaNor.DataRequest.datatype.num)

            .RequestTransactional = False

        End With

        Return _Helper.ExecuteNonQuery(request)

    End Function

    Public Function CheckUserExists(ByVal UserCode As String) As Boolean

        Dim Retval As Integer
        Dim request As New PrivaNor.DataRequest(_Provider)
        With request

            .RequestCommand = "SEL_MMUSER_CHK_DUPLICATUSER"

            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("UserCode", UserCode, PrivaNor.DataRequest.datatype.str)

            .RequestTransactional = False

        End With
        ' The procedure's UserCount column is read as an integer; any count above zero, including
        ' several duplicates, gives True.
        Retval = _Helper.ExecuteAndReadInteger(request, "UserCount")
        If Retval > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function GetUniqueDepartments() As DataTable
        Dim request As PrivaNor.DataRequest
        request = New PrivaNor.DataRequest(_Provider)

        With request

            .RequestCommand = "SEL_MMUSER_DEPARTMENTS"
            .RequestCommandType = CommandType.StoredProcedure
            .RequestTransactional = False

        End With

        Return _Helper.ExecuteDataTable(request)
    End Function


    Public Function GetAllLanmetecUsers() As DataSet
        Dim request As New PrivaNor.DataRequest(_Provider)


        request.RequestCommand = "SEL_MMUSER_ALL"
        request.RequestCommandType = CommandType.StoredProcedure
        request.RequestTransactional = False


        Return _Helper.ExecuteDataSet(request)
    End Function

    Public Function GetAllUserFavourites(ByVal UserID As String) As DataTable
        Dim request As PrivaNor.DataRequest

        request = New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "SEL_USERS_FAVOURITES"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)
        request.RequestTransactional = False

        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function GetUserNameForUserID(ByVal UserID As Integer) As String
        Dim UserName As String = ""

        ' ID 0 is answered without a query, using the fixed label "Super User".
        If UserID = 0 Then
            UserName = "Super User"
        Else
            Dim request As New PrivaNor.DataRequest(_Provider)

            request.RequestCommandType = CommandType.Text
            request.RequestCommand = "Select USER_NAME from MMUSER where USER_ID=" & UserID.ToString

            UserName = _Helper.ExecuteAndReadString(request, "USER_NAME")
        End If

        Return UserName
    End Function

    Public Function GetUserNameForUserCode(ByVal UserCode As String) As String
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommandType = CommandType.Text
        ' Doubling each single quote keeps the code inside the SQL literal, so AB'C is sent as
        ' 'AB''C'.
        request.RequestCommand = "Select USER_NAME from MMUSER where USER_CODE='" & Replace(UserCode, "'", "''") + "'"

        Return _Helper.ExecuteAndReadString(request, "USER_NAME")
    End Function


    Public Function GetCreationDetailsForUser(ByVal UserID As String) As String
        Dim retstring As String
        Dim dt As New DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommandType = CommandType.Text
        ' Self-join: u2 is the user asked about and u1 is the user whose USER_ID equals
        ' u2.CREATE_BY, so the row carries the creator's name and the target's creation date. Val
        ' turns the string into a number, e.g. "42" to 42 and "" or "x" to 0.
        request.RequestCommand = "SELECT u1.USER_NAME, u2.CREATE_DATE FROM MMUSER u1 INNER JOIN MMUSER u2 ON u1.USER_ID = u2.CREATE_BY WHERE u2.USER_ID =" & Val(UserID)

        dt = _Helper.ExecuteDataTable(request)

        If dt.Rows.Count > 0 Then
            ' dd/MM/yyyy puts the day first; HH:mm tt is a 24-hour time followed by the AM/PM
            ' designator, e.g. 14:05 PM.
            retstring = "Created by " + dt.Rows(0).Item("USER_NAME").ToString + " on " + Format(CDate(dt.Rows(0).Item("CREATE_DATE")), "dd/MM/yyyy") + " at " + Format(CDate(dt.Rows(0).Item("CREATE_DATE")), "HH:mm tt")
        Else
            Dim date1 As String
            ' No joined row means the creator's ID matched no user, or the target itself does not
            ' exist; the fallback reads the raw date text and credits the super user.
            request = New PrivaNor.DataRequest(_Provider)
            request.RequestCommandType = CommandType.Text
            request.RequestCommand = "SELECT CREATE_DATE FROM MMUSER where USER_ID =" & Val(UserID)
            date1 = _Helper.ExecuteAndReadString(request, "CREATE_DATE")

            ' The date part is the string exactly as the helper returned it, not reformatted;
            ' CDate throws if that string is empty or not a date, and nothing here catches it.
            retstring = "Created By Super User on " & date1 & " at " & Format(CDate(date1), "HH:mm tt")
        End If
        Return retstring
    End Function

    Public Function GetLastLoginTimeOfUser(ByVal UserID As String) As String
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommandType = CommandType.Text
        ' Val makes a non-numeric ID query for USER_ID 0 instead of failing.
        request.RequestCommand = "SELECT LAST_LOGIN from MMUSER WHERE USER_ID =" & Val(UserID)

        Return _Helper.ExecuteAndReadString(request, "LAST_LOGIN")
    End Function

    ''' <summary>
    ''' Unlike GetUserNameForUserID, ID 0 is queried like any other rather than mapped to "Super
    ''' User".
    ''' </summary>
    Public Function GetLoginUsername(ByVal userid As Integer) As String
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommandType = CommandType.Text
        request.RequestCommand = "SELECT USER_NAME from MMUSER WHERE USER_ID =" & userid

        Return _Helper.ExecuteAndReadString(request, "USER_NAME")
    End Function

    ''' <summary>
    ''' Same procedure and parameter as GetUserDetailsUserID, but the result comes back as an
    ''' IDataReader; IDataReader is IDisposable, so the caller should dispose it after reading.
    ''' </summary>
    Public Function GetUserDetailsForUserID(ByVal UserID As Integer) As IDataReader
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "SEL_MMUSER_FOR_USERID"

        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)

        Return _Helper.ExecuteReader(request)
    End Function

    Public Function GetUserDetailsUserID(ByVal UserID As Integer) As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "SEL_MMUSER_FOR_USERID"

        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)

        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function GetActiveUsers() As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)


        request.RequestCommand = "SEL_ACTIVE_USERS"


        request.RequestCommandType = CommandType.StoredProcedure


        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function GetActiveDeptt_Exclude_CurLogin(ByVal UserID As Integer) As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "SEL_ACTIVE_DEPARTMENTS_EX_CUR_LOGIN"

        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)

        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function GetUserCodeForUserId(ByVal UserId As Integer) As String
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommandType = CommandType.Text
        request.RequestCommand = "Select USER_CODE from MMUSER where USER_ID=" & UserId

        Return _Helper.ExecuteAndReadString(request, "USER_CODE")
    End Function

    ''' <summary>
    ''' Sends the caller's UserID as the procedure's only parameter.
    ''' </summary>
    Public Function GetActiveUsers_Exclude_CurLogin(ByVal UserID As Integer) As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)


        request.RequestCommand = "SEL_ACTIVE_USERS_EX_CUR_LOGIN"


        request.RequestCommandType = CommandType.StoredProcedure


        request.AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)

        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function GetUserStatus(ByVal UserCode As String) As String
        Dim Retstring As String = ""
        Dim request As New PrivaNor.DataRequest(_Provider)
        ' The code is trimmed before quoting, so " abc " looks up 'abc'.
        request.RequestCommand = "SELECT USER_ACTIVE FROM MMUSER WHERE USER_CODE = '" & Replace(UserCode.Trim, "'", "''") & "'"
        request.RequestCommandType = CommandType.Text
        Retstring = _Helper.ExecuteAndReadString(request, "USER_ACTIVE")
        ' Only an exact "Y" gives "Yes"; "y", an empty result for an unknown code and any other
        ' value all give "No".
        Retstring = IIf(Retstring = "Y", "Yes", "No")
        Return Retstring
    End Function


    ''' <summary>
    ''' Uses SQL Server system tables whatever the provider. It counts sessions on the database
    ''' named Lanmetec.
    ''' </summary>
    Public Function GetOpenConnection() As Integer

        Dim request As PrivaNor.DataRequest = New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "use Master select count(*) as ConCount  from sysprocesses where dbid = (select dbid from sysdatabases where name='Lanmetec')"

        request.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteAndReadInteger(request, "ConCount")
    End Function


    ''' <summary>
    ''' Stores the view string exactly as given and leaves RequestTransactional at its default;
    ''' GetMyView later reads the same MMVIEW column back and rewrites it into a page address.
    ''' </summary>
    Public Function UpdateMyView(ByVal UserID As Integer, ByVal MMView As String) As Integer

        Dim request As PrivaNor.DataRequest

        request = New PrivaNor.DataRequest(_Provider)

        With request

            .RequestCommand = "UPD_MMVIEW_FOR_USER"
            .RequestCommandType = CommandType.StoredProcedure

            .AddParameter("USER_ID", UserID, PrivaNor.DataRequest.datatype.num)
            .AddParameter("MMView", MMView, PrivaNor.DataRequest.datatype.str)


        End With

        Return _Helper.ExecuteNonQuery(request)

    End Function

    Public Function GetMyView(ByVal UserID As Integer) As String
        Try
            Dim request As New PrivaNor.DataRequest(_Provider)

            request.RequestCommand = "Select MMVIEW from MMUSER Where USER_ID =" & UserID
            request.RequestCommandType = CommandType.Text

            ' If the helper returns Nothing, Contains below throws and the Catch yields an empty
            ' string.
            Dim sMyView As String = _Helper.ExecuteAndReadString(request, "MMView")

            ' Only views naming one of these two pages are parsed; any other stored value is
            ' returned unchanged.
            If sMyView.Contains("NodalDisplay.aspx") OrElse sMyView.Contains("home.aspx") Then
                ' Split with a Char array breaks on any one of $, comma or |; in each section, the
                ' element before the first delimiter is skipped.
                Dim delim As Char() = "$,|".ToCharArray
                If IsDBNull(sMyView) Then
                    Return ""
                Else
                    ' Sections are separated by '^': section 0 is the page, and sections 1 to 5
                    ' carry the settings. Fewer than six sections, or too few parts in sections 1
                    ' to 4, throw IndexOutOfRange, which the Catch turns into an empty result.
                    Dim values() As String = sMyView.Split("^"c)
                    Dim strpage As String = values(0)
                    Dim st As String = values(1)

                    Dim stvalues() As String = st.Split(delim)
                    Dim vAM As String = stvalues(1)
                    Dim vATV As String = stvalues(2)

                    Dim strnodal As String = values(2)
                    Dim nodalvalues() As String = strnodal.Split(delim)
                    Dim vNM As String = nodalvalues(1)
                    Dim vNAV As String = nodalvalues(2)
                    Dim vNTV As String = nodalvalues(3)
                    Dim vNLV As String = nodalvalues(4)

                    Dim strdetail As String = values(3)
                    Dim detailvalues() As String = strdetail.Split(delim)
                    Dim vDM As String = detailvalues(1)
                    Dim vDAV As String = detailvalues(2)
                    Dim vDTV As String = detailvalues(3)

                    Dim strdetNodLight As String = values(4)
                    Dim detNodLightvalues() As String = strdetNodLight.Split(delim)
                    Dim vDetNodeLightView As String = detNodLightvalues(1)
                    Dim vDetNodeLightAV As String = detNodLightvalues(2)
                    Dim vDetNodeLightTV As String = detNodLightvalues(3)

                    Dim strLanmetecView As String = values(5)
                    Dim stLanmetecView() As String = strLanmetecView.Split(delim)

                    Dim vLanmetecView As String
                    ' Only the last section may lack a value; it then becomes empty and no MM pair
                    ' is written.
                    If stLanmetecView.Length > 1 Then
                        vLanmetecView = stLanmetecView(1)
                    Else
                        vLanmetecView = ""
                    End If

                    ' List order differs from section order: section 4's three values come before
                    ' section 3's, so the Dt pairs precede the D pairs in the output.
                    Dim arr As New ArrayList
                    arr.Insert(0, vAM)
                    arr.Insert(1, vATV)
                    arr.Insert(2, vNM)
                    arr.Insert(3, vNAV)
                    arr.Insert(4, vNTV)
                    arr.Insert(5, vNLV)
                    arr.Insert(6, vDetNodeLightView)
                    arr.Insert(7, vDetNodeLightAV)
                    arr.Insert(8, vDetNodeLightTV)
                    arr.Insert(9, vDM)
                    arr.Insert(10, vDAV)
                    arr.Insert(11, vDTV)
                    arr.Insert(12, vLanmetecView)

                    Dim sViewValue As String = ""
                    For i As Integer = 0 To arr.Count - 1
                        ' Empty values are left out entirely. Every written pair except MM ends in
                        ' &, so when MM is empty the result ends with a trailing &.
                        If arr(i).ToString <> "" Then
                            Select Case i
                                Case 0
                                    sViewValue = sViewValue & "AM=" & vAM & "&"
                                Case 1
                                    sViewValue = sViewValue & "ATV=" & vATV & "&"
                                Case 2
                                    sViewValue = sViewValue & "NM=" & vNM & "&"
                                Case 3
                                    sViewValue = sViewValue & "NAV=" & vNAV & "&"
                                Case 4
                                    sViewValue = sViewValue & "NTV=" & vNTV & "&"
                                Case 5
                                    sViewValue = sViewValue & "NLV=" & vNLV & "&"
                                Case 6
                                    sViewValue = sViewValue & "DtM=" & vDetNodeLightView & "&"
                                Case 7
                                    sViewValue = sViewValue & "DtAV=" & vDetNodeLightAV & "&"
                                Case 8
                                    sViewValue = sViewValue & "DtTV=" & vDetNodeLightTV & "&"
                                Case 9
                                    sViewValue = sViewValue & "DM=" & vDM & "&"
                                Case 10
                                    sViewValue = sViewValue & "DAV=" & vDAV & "&"
                                Case 11
                                    sViewValue = sViewValue & "DTV=" & vDTV & "&"
                                Case 12
                                    sViewValue = sViewValue & "MM=" & vLanmetecView
                            End Select
                        End If
                    Next

                    ' home.aspx is tested first. Example: "home.aspx^a|1|^n|2|||^d||||^l||||^m|x"
                    ' gives AM=1, NM=2 and MM=x, every other value being empty, so the result is
                    ' "home.aspx?AM=1&NM=2&MM=x". For a NodalDisplay.aspx view, the page is joined
                    ' with & instead of ?.
                    If sMyView.Contains("home.aspx") Then
                        Return strpage & "?" & sViewValue
                    ElseIf sMyView.Contains("NodalDisplay.aspx") Then
                        Return strpage & "&" & sViewValue
                    Else : Return ""
                    End If
                End If
            Else : Return sMyView
            End If


        Catch ex As Exception
            ' Any exception while reading or parsing returns an empty string rather than
            ' propagating.
            Return ""
        End Try
    End Function
#End Region

#Region "Forward For"

    Public Function SEL_OOF_USER_DETAILS() As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)

        ' Active users with neither a forwarding target nor forwarding text set.
        request.RequestCommand = "SELECT USER_ID,USER_CODE,USER_NAME FROM MMUSER WHERE USER_ACTIVE='Y' AND FORWARD_USER_ID IS NULL AND FORWARD_DESC IS NULL"

        request.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteDataTable(request)
    End Function
    Public Function SEL_EXIST_OOF_USER_DETAILS(ByVal OOF_USERID As Integer) As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)

        ' Returns the forwarding target and text for this user only while the user is active and a
        ' target is set; an inactive or unforwarded user yields an empty table.
        request.RequestCommand = "SELECT FORWARD_USER_ID,FORWARD_DESC FROM MMUSER WHERE USER_ACTIVE='Y' AND NOT FORWARD_USER_ID IS NULL AND USER_ID=" & OOF_USERID

        request.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteDataTable(request)
    End Function
    Public Function SEL_REV_APROV_OOF_USER(ByVal OOF_USERCODE As String) As DataTable
        Dim request As New PrivaNor.DataRequest(_Provider)

        ' Looks the user up by code and, unlike SEL_EXIST_OOF_USER_DETAILS, does not require the
        ' user to be active.
        request.RequestCommand = "SELECT FORWARD_USER_ID,FORWARD_DESC FROM MMUSER WHERE NOT FORWARD_USER_ID IS NULL AND USER_CODE='" & Replace(OOF_USERCODE, "'", "''") & "'"

        request.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteDataTable(request)
    End Function



    Public Function UPD_OOF_USER_DETAILS(ByVal DELEGATE_TO As String, ByVal OOFDESC As String, ByVal OOF_USERID As Integer) As Integer
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "UPD_OOF_USER_DETAILS"
        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("USER_ID", OOF_USERID, PrivaNor.DataRequest.datatype.num)
        ' The target ID is sent as a string parameter, and the description as a memo parameter.
        request.AddParameter("FORWARD_USER_ID", DELEGATE_TO, PrivaNor.DataRequest.datatype.str)
        request.AddParameter("FORWARD_DESC", OOFDESC, PrivaNor.DataRequest.datatype.memo)

        Return _Helper.ExecuteNonQuery(request)
    End Function
    Public Function CLEAR_OOF_DETAILS(ByVal OOF_USERID As Integer) As Integer
        Dim request As New PrivaNor.DataRequest(_Provider)

        request.RequestCommand = "UPDCLEAR_OOF_DETAILS"
        request.RequestCommandType = CommandType.StoredProcedure

        request.AddParameter("USER_ID", OOF_USERID, PrivaNor.DataRequest.datatype.num)

        Return _Helper.ExecuteNonQuery(request)
    End Function

#End Region
#Region "RELEASE_NOTES_USER"
    Public Function SEL_RELEASE_NOTE_USER(ByVal RELEASE_NO As String, ByVal USERID As String) As Integer
        Dim request As New PrivaNor.DataRequest(_Provider)

        ' Counts MMRELEASE rows for this release and user pair, with both values quote-doubled;
        ' zero means no row is recorded yet for that pair.
        request.RequestCommand = "SELECT COUNT(*) as count FROM MMRELEASE WHERE RELEASE_NO='" & Replace(RELEASE_NO, "'", "''") & "'AND USERID='" & Replace(USERID, "'", "''") & "'"
        request.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteAndReadInteger(request, "count")
    End Function
    Public Function INSERT_MMRELEASE(ByVal RELEASE_NO As String, ByVal USERID As String) As Integer
        Dim request As New PrivaNor.DataRequest(_Provider)

        ' Adds one release and user pair as a new row; SEL_RELEASE_NOTE_USER is the matching count
        ' for the same pair.
        request.RequestCommand = "INSERT INTO MMRELEASE(RELEASE_NO,USERID)VALUES('" & Replace(RELEASE_NO, "'", "''") & "','" & Replace(USERID, "'", "''") & "')"
        request.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteNonQuery(request)
    End Function
#End Region

End Class
