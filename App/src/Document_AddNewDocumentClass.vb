' An ASP.NET page that creates a new document class record or edits an existing one, choosing edit
' mode whenever the DOC_CLASS query-string value is present. Each request builds Document, User
' and Audit helpers from application settings and fills the creation-details label; the first
' request in edit mode also copies the stored record into the form. Saving reads the form into
' page fields, validates them, then updates, or checks for a duplicate and inserts. An audit entry
' is then written, and the page redirects to the list only when both writes succeed; otherwise
' lblError shows the problem.
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports MM_Document
Imports MM_AUDIT
Imports MM_User

''' <summary>
'''  This class does the function of creating the document class
''' </summary>
Partial Public Class Document_AddNewDocumentClass
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Parsed from the signed-in identity's name with CInt, so a non-numeric name throws and is
    ''' routed through Page_Error.
    ''' </summary>
    Private UserID As Integer
    Private Connection As String
    Private Provider As String
    Private oDocClass As Document
    Private oAudit As Audit
    Private oUser As User

    ''' <summary>
    ''' These hold one save's values; btnSave_Click sets them before InsertDocClassData or
    ''' UpdateDocClassData reads them, and CreateDate and CreatedBy are set only on the insert path.
    ''' </summary>
    Private DocClass As String
    Private ClassDesc As String
    Private ClassActive As String
    Private CreateDate As DateTime
    Private CreatedBy As String
    Private ClassDoctype As String

    ''' <summary>
    ''' Any unhandled exception on the page raises this event, sending the user to the shared
    ''' exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The helpers are rebuilt on every request, postbacks included, because page fields do not
        ' survive between requests.
        UserID = CInt(Page.User.Identity.Name)
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oDocClass = New Document(Provider, Connection)
        oUser = New User(Provider, Connection)
        oAudit = New Audit(Provider, Connection)

        ' Runs before the postback test, so the label is refreshed on postbacks too.
        LoadCreationDetail()

        If Not Page.IsPostBack Then

            If Not Request.QueryString("DOC_CLASS") Is Nothing Then

                DocClass = Request.Params("DOC_CLASS")
                LoadDocClassData(DocClass)

            End If

            ListDocumentType()

        End If

    End Sub
    ''' <summary>
    ''' Only the first row is used, and the reader is closed in Finally even if a column lookup
    ''' throws.
    ''' </summary>
    Private Sub LoadDocClassData(ByVal DOC_CLASS As String)

        Dim oReader As IDataReader
        oReader = oDocClass.GetDocClassDataForClassCode(DOC_CLASS)

        If Not oReader Is Nothing Then
            Try
                If oReader.Read() Then
                    txtClassCode.Text = oReader("DOC_CLASS").ToString()
                    txtDescription.Text = oReader("CLASS_DESC").ToString()
                    ' A DropDownList throws if the stored value is not one of its items.
                    drpStatus.SelectedValue() = oReader("CLASS_ACTIVE").ToString()
                    drpDocumentType.SelectedValue = oReader("DOC_TYPE").ToString()

                    ' Locking the code keeps an edit from changing the record's key.
                    txtClassCode.ReadOnly = True
                End If
            Finally
                oReader.Close()
            End Try
        End If

    End Sub
    Private Sub LoadCreationDetail()

        Dim strCreationDetail As String
        If Not Request.QueryString("DOC_CLASS") Is Nothing Then

            strCreationDetail = oDocClass.GetDocClassCreationDetails(Request.QueryString("DOC_CLASS"))
            ' In edit mode the label is shown only when the lookup returns non-empty text.
            If Len(strCreationDetail) > 0 Then

                lblCreationDetails.Text = strCreationDetail
                lblCreationDetails.Visible = True

            End If
        Else
            lblCreationDetails.Text() = "Created by " & oUser.GetUserNameForUserID(UserID) & " on " & Now.ToString()
        End If

    End Sub
    ''' <summary>
    ''' Only the first missing field is reported; if both are blank, just "Enter Class Code"
    ''' appears, and Len(Trim(Nothing)) is 0, so Nothing also fails.
    ''' </summary>
    Private Function IsValidInput() As Boolean

        Dim bIsValid As Boolean = True
        If Len(Trim(DocClass)) = 0 Then
            lblError.Text = "Enter Class Code"
            lblError.Visible = True
            bIsValid = False

        ElseIf Len(Trim(ClassDesc)) = 0 Then

            lblError.Text = "Enter Description"
            lblError.Visible = True
            bIsValid = False
        End If
        Return bIsValid

    End Function
    Private Sub InsertDocClassData()

        Dim iCount As Integer
        iCount = oDocClass.INSERT_MMDOCUMENTCLASS(DocClass, ClassDesc, _
            ClassActive, CreateDate, CreatedBy, ClassDoctype)
        ' A return of -1 means failure; the audit entry is written only after a successful insert.
        If iCount = -1 Then

            lblError.Text = "Error occured while processing your request."
            lblError.Visible = True
        Else

            iCount = oAudit.INSERT_AUDIT(UserID, Now(), "C", DocClass, _
                  "Document Class created - Description = " & ClassDesc & _
                  ", Active = " & ClassActive, "", "", "", "C")
            If iCount = -1 Then

                lblError.Text = "Error occured while processing audit information."
                lblError.Visible = True
            Else

                Response.Redirect("ListDocumentClass.aspx")
            End If
        End If

    End Sub
    Private Sub UpdateDocClassData()

        Dim iCount As Integer
        iCount = oDocClass.UPDATE_MMDOCUMENTCLASS(DocClass, ClassDesc, _
            ClassActive, ClassDoctype)
        If iCount = -1 Then

            lblError.Text = "Error occured while processing your request."
            lblError.Visible = True
        Else
            ' The final audit argument is "A" here, where the insert path passes "C".
            iCount = oAudit.INSERT_AUDIT(UserID, Now(), "C", DocClass, _
                                    "Document Class updated - Description = " & ClassDesc & _
                                    ", Active = " & ClassActive, "", "", "", "A")
            If iCount = -1 Then

                lblError.Text = "Error occured while processing audit information."
                lblError.Visible = True
            Else

                Response.Redirect("ListDocumentClass.aspx")
            End If
        End If
    End Sub
    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' The code is trimmed and upper-cased, so " abc " is saved and duplicate-checked as "ABC".
        DocClass = txtClassCode.Text.ToUpper().Trim()
        ClassDesc = txtDescription.Text.Trim()
        ClassActive = drpStatus.SelectedValue
        ClassDoctype = drpDocumentType.SelectedValue

        If Not IsValidInput() Then

            Exit Sub
        End If


        ' The mode is chosen the same way as on load, by whether DOC_CLASS is in the query string.
        If Not Request.QueryString("DOC_CLASS") Is Nothing Then

            UpdateDocClassData()

        Else


            If Len(Trim(txtClassCode.Text)) > 0 Then

                If oDocClass.DocumentClassCodeExists(DocClass) Then

                    lblError.Text = "Duplicate Class Code."
                    lblError.Visible = True
                    Exit Sub
                End If

            End If


            ' The creation time is the server clock at save, and the creator is the numeric user
            ' ID stored as text.
            CreateDate = Now()
            CreatedBy = CStr(UserID)
            InsertDocClassData()

        End If


    End Sub
    Private Sub ListDocumentType()

    End Sub
End Class
