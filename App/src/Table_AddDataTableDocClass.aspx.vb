' Lets a user add or edit one document class of a data table. Page_Load reads the connection
' settings, builds the PseudoTables and User helpers, and titles the page from the TABLENO query
' value. On the first load, a DOCCLASS query value selects edit mode. In edit mode the stored row
' is fetched into DataDocClassDT, and LoadDataDocClass then copies it into the controls. Saving
' validates the input, calls INS_UPD_MMTABLEDOCCLASS with "E" for edit or "N" for add, and returns
' to the class list only when the call reports success.
Imports MM_User
Imports BrateZo
Imports System.Data

Partial Public Class Table_AddDataTableDocClass
    Inherits System.Web.UI.Page
    Dim ObjPseudoTable As PseudoTables
    Dim ObjUser As User
    Dim Connection As String
    Dim Provider As String
    Dim UserId As String
    Dim TableNo, DocClass, ClassDesc, ClassActive As String
    Dim CreatedOn As DateTime
    Dim CreatedBy As String
    ''' <summary>
    ''' Filled only on the first load in edit mode; on postbacks it is a new, empty table.
    ''' </summary>
    Dim DataDocClassDT As New DataTable
    Dim ClassDoctype As String

    ''' <summary>
    ''' Any unhandled exception on this page, such as a failed conversion below, ends in this
    ''' redirect.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Redirect to Exception Page
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")

        'Store user name
        UserId = Page.User.Identity.Name

        'Object Creation
        ObjPseudoTable = New PseudoTables(Provider, Connection)
        ObjUser = New User(Provider, Connection)

        'Get Table No and Document Class from querystring
        TableNo = Request.QueryString.Get("TABLENO").ToString
        ' A missing or non-numeric TABLENO raises an exception here, which Page_Error turns into a
        ' redirect.
        lblTitle.Text = "Data Table Document Class Maintenance :  " & TableNo & " - " & ObjPseudoTable.GetTableDescription(CInt(TableNo))

        If Not IsPostBack Then
            ' Must run before LoadDataDocClass, which reads the row this call loads into
            ' DataDocClassDT.
            LoadDataDocClassCreationDetail()
            If Not IsNothing(Request.QueryString("DOCCLASS")) Then
                'Document class is passed from querystring
                DocClass = Request.QueryString("DOCCLASS")
                LoadDataDocClass()
            End If
            ListDocumentType()
        End If
    End Sub

    Private Sub LoadDataDocClassCreationDetail()
        lblCreationDetails.Visible = True
        ' In add mode the current user and the current time are shown as the creator, so the
        ' identity name must convert to an integer user id.
        If Not IsNothing(Request.QueryString("DOCCLASS")) Then
            'Update Data DocClass
            DataDocClassDT = ObjPseudoTable.SEL_MMTABLEDOCCLASS_FOR_TABDOCLASS(TableNo, Request.QueryString("DOCCLASS"))
            ' Expects at least one matching row. "HH:mm tt" pairs a 24-hour clock with the AM/PM
            ' marker, so 2:05 in the afternoon shows as "14:05 PM".
            lblCreationDetails.Text = "Created by " & ObjUser.GetUserNameForUserID(CInt(DataDocClassDT.Rows(0)("CREATED_BY"))) & " on " & Format(CDate(DataDocClassDT.Rows(0)("CREATE_DATE")), "dd/MM/yyyy") & " at " & Format(CDate(DataDocClassDT.Rows(0)("CREATE_DATE")), "HH:mm tt")
        Else
            'Add Data DocClass
            lblCreationDetails.Text = "Created by " & ObjUser.GetUserNameForUserID(CInt(UserId)) & " on " & Format(Now(), "dd/MM/yyyy") & " at " & Format(Now(), "HH:mm tt")
        End If
    End Sub


    Private Sub LoadDataDocClass()
        If Not IsNothing(Request.QueryString("DOCCLASS")) Then
            'Load data for update mode
            ClassActive = DataDocClassDT.Rows(0).Item("CLASS_ACTIVE").ToString
            ClassDesc = DataDocClassDT.Rows(0).Item("CLASS_DESC").ToString
            txtClassCode.Text = DocClass
            txtDescription.Text = ClassDesc
            drpStatus.SelectedValue = ClassActive
            drpDocumentType.SelectedValue = DataDocClassDT.Rows(0).Item("DOC_TYPE").ToString
            ' The class code identifies the row being edited, so it is locked in edit mode.
            txtClassCode.Enabled = False
        Else
            'Data for add mode
            txtClassCode.Enabled = True
        End If
    End Sub

    Private Sub InsertUpdateDataDocClass()
        'Update or save the Data DocClass
        DocClass = txtClassCode.Text
        ClassDesc = txtDescription.Text
        ClassActive = drpStatus.SelectedValue
        ClassDoctype = drpDocumentType.SelectedValue

        Dim ReturnCode As Integer

        If IsValidData() Then
            ' The mode is decided again on each postback from the query string. Add mode
            ' upper-cases the code and passes the user as creator; edit mode passes an empty
            ' creator.
            If Not IsNothing(Request.QueryString("DOCCLASS")) Then
                'Update data DocClass
                ReturnCode = ObjPseudoTable.INS_UPD_MMTABLEDOCCLASS(TableNo, DocClass, ClassDesc, ClassActive, ClassDoctype, "E", "")
            Else
                'Add data DocClass
                ReturnCode = ObjPseudoTable.INS_UPD_MMTABLEDOCCLASS(TableNo, DocClass.ToUpper, ClassDesc, ClassActive, ClassDoctype, "N", UserId)
            End If

            ' Only a return of 1 counts as success; any other value keeps the user on the page
            ' with the error shown.
            If ReturnCode <> 1 Then
                'There has been a database error.
                lblError.Text = "Error while performing database operation"
                lblError.Visible = True
            Else
                lblError.Text = ""
                lblError.Visible = False
                Response.Redirect("../table/ListDataTableDocClass.aspx?TableNo=" & TableNo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Code presence and duplicate checks apply only in add mode, while the description check
    ''' applies in both modes. The duplicate check uses the code as typed, so "abc" is checked as
    ''' "abc" but saved as "ABC".
    ''' </summary>
    Private Function IsValidData() As Boolean
        If IsNothing(Request.QueryString("DOCCLASS")) Then
            'Check for blank field
            If txtClassCode.Text.Trim.Length = 0 Then
                lblError.Text = "Enter Class Code."
                lblError.Visible = True
                Return False
            End If

            'Check for duplication
            If ObjPseudoTable.IsDuplicateDataDocClass(TableNo, DocClass) Then
                lblError.Text = "Duplicate document class.  Enter another class code."
                lblError.Visible = True
                Return False
            End If
        End If

        'Checking for blank description
        If txtDescription.Text.Trim.Length = 0 Then
            lblError.Text = "Enter description."
            lblError.Visible = True
            Return False
        End If

        Return True
    End Function

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        InsertUpdateDataDocClass()
    End Sub

    ''' <summary>
    ''' Leaves without saving and returns to the definition page of the same table.
    ''' </summary>
    Protected Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'Goes back to Table Definition Maintenance
        Response.Redirect("../table/AddNewTableDefinition.aspx?RefNo=" & TableNo)
    End Sub

    Private Sub ListDocumentType()
    End Sub

End Class
