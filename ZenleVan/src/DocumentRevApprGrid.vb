' Builds the editable rows of two ASP.NET DataGrids on a document review screen. It has a set of
' ITemplate classes, each making one input control per grid cell, and a composite control that
' assembles a reviewer grid from such templates. Each InstantiateIn creates and configures its
' control, attaches a DataBinding handler and adds the control to the cell. When the grid binds a
' row, that handler finds the DataGridItem through NamingContainer and copies one column of its
' DataItem into the control. Several templates take a mode string: "A" or "R" unlocks the
' comment-entry fields and locks status and notes, and any other value does the reverse.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Data
#Region " Document Review Approver Grid "
''' <summary>
''' Template for the page or section cell: a solid-bordered text box, limited to 10 characters, that
''' shows the row's PAGE_SECTION value.
''' </summary>
Public Class MMDocRejectionApprovalGridTemplate_For_PageTaskSection
    Implements ITemplate
    'Variable Declaration
    Dim txtPageTaskSection As TextBox
    ''' <summary>
    ''' Mode code chosen by the page. The parameterless constructor leaves it Nothing, which VB
    ''' string comparison treats as an empty string, so the control falls to the disabled branch.
    ''' </summary>
    Private _GridModeType As String
    'Code for Template Control 
    Public Sub New()
    End Sub
    'New Sub for calling this class with GridModeType Empty in DocumentReviewApproval .aspx page 
    Public Sub New(ByVal GridModeType As String)
        _GridModeType = GridModeType
    End Sub
    ''' <summary>
    ''' The grid calls this once per item row on a single shared template instance, so a new text
    ''' box is made each time and the field only ever holds the most recent one.
    ''' </summary>
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        txtPageTaskSection = New TextBox
        ' A fixed ID works in every row because each DataGridItem is a naming container, so the
        ' rendered client IDs differ per row.
        txtPageTaskSection.ID = "txtPageTaskSection"
        AddHandler txtPageTaskSection.DataBinding, AddressOf BindPageTaskSectionColumnData
        txtPageTaskSection.BorderStyle = BorderStyle.Solid
        txtPageTaskSection.CssClass = "gTextField"
        txtPageTaskSection.MaxLength = 10

        ' Modes A and R let the reviewer type here; any other mode, including none, shows the
        ' value read-only.
        If _GridModeType = "A" Or _GridModeType = "R" Then
            txtPageTaskSection.Enabled = True
        Else
            txtPageTaskSection.Enabled = False
        End If
        ' Each edit is handed to the browser-side SaveToShareTable script; the box does not post
        ' back on change.
        txtPageTaskSection.Attributes.Add("OnChange", "Javascript:SaveToShareTable(this);")


        container.Controls.Add(txtPageTaskSection)
    End Sub
    ''' <summary>
    ''' Runs when the grid binds the row. NamingContainer is the DataGridItem whose DataItem is the
    ''' source row, and PAGE_SECTION must hold a value CStr can convert, which excludes DBNull.
    ''' </summary>
    Sub BindPageTaskSectionColumnData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As TextBox
        Dim Container As DataGridItem
        ctl = CType(Sender, TextBox)
        Container = CType(ctl.NamingContainer, DataGridItem)
        ctl.Text = CStr(DataBinder.Eval(Container.DataItem, "PAGE_SECTION"))
    End Sub
End Class
''' <summary>
''' Template for the comment type cell: a drop-down with a fixed list of single-letter type codes,
''' headed by a prompt entry whose value is -1.
''' </summary>
Public Class MMDocRejectionApprovalGridTemplate_For_Type

    Implements ITemplate
    Private _GridModeType As String
    'Variable Declaration
    Dim drpType As DropDownList
    'Code for Template Control 
    Public Sub New()
    End Sub
    Public Sub New(ByVal GridModeType As String)
        _GridModeType = GridModeType
    End Sub
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        drpType = New DropDownList
        drpType.ID = "drpType"


        ' Built in code so every row gets the same list. Items appear in the order the rows are
        ' added: -1, G, T, C, Q, S, which differs from the numbering of the row variables.
        Dim dt As DataTable = New DataTable
        dt.Columns.Add("TypeCode")
        dt.Columns.Add("TypeValue")
        Dim rowselect As DataRow
        rowselect = dt.NewRow
        rowselect("TypeCode") = "-1"
        rowselect("TypeValue") = "--Select Type"
        dt.Rows.Add(rowselect)
        Dim row1 As DataRow
        Dim row2 As DataRow
        Dim row3 As DataRow
        Dim row4 As DataRow
        Dim row5 As DataRow
        row1 = dt.NewRow
        row1("TypeCode") = "G"
        row1("TypeValue") = "General Comment"
        dt.Rows.Add(row1)
        row5 = dt.NewRow
        row5("TypeCode") = "T"
        row5("TypeValue") = "Typo in document"
        dt.Rows.Add(row5)
        row2 = dt.NewRow
        row2("TypeCode") = "C"
        row2("TypeValue") = "Critical Comment"
        dt.Rows.Add(row2)
        row3 = dt.NewRow
        row3("TypeCode") = "Q"
        row3("TypeValue") = "Question"
        dt.Rows.Add(row3)
        row4 = dt.NewRow
        row4("TypeCode") = "S"
        row4("TypeValue") = "Suggestion"
        dt.Rows.Add(row4)

        ' Items are loaded here while the list is not yet inside a grid row, so NamingContainer
        ' would still be Nothing.
        drpType.DataSource = dt
        drpType.DataValueField = "TypeCode"
        drpType.DataTextField = "TypeValue"
        drpType.DataBind()

        ' Same rule as the page or section box: editable only in modes A and R.
        If _GridModeType = "A" Or _GridModeType = "R" Then
            drpType.Enabled = True
        Else
            drpType.Enabled = False
        End If
        ' Attached only after the local DataBind above, so BindTypeColumnData runs only later,
        ' when the grid binds the row and a DataItem exists.
        AddHandler drpType.DataBinding, AddressOf BindTypeColumnData
        drpType.CssClass = "gDropDownList"
        drpType.Attributes.Add("OnChange", "Javascript:SaveToShareTable(this);")

        container.Controls.Add(drpType)
    End Sub
    ''' <summary>
    ''' Selects the item whose code equals the row's TYPE. For example, TYPE "Q" selects the fifth
    ''' item, Question. A TYPE outside -1, G, T, C, Q, S cannot be selected, and the list control
    ''' raises ArgumentOutOfRangeException.
    ''' </summary>
    Sub BindTypeColumnData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As DropDownList
        Dim Container As DataGridItem
        ctl = CType(Sender, DropDownList)
        Container = CType(ctl.NamingContainer, DataGridItem)
        ctl.SelectedValue = CStr(DataBinder.Eval(Container.DataItem, "TYPE"))

    End Sub
End Class
''' <summary>
''' Template for the review comment cell: a 30-pixel-high multi-line text box filled from the row's
''' COMMENT column.
''' </summary>
Public Class MMDocRejectionApprovalGridTemplate_For_ReviewComment
    Implements ITemplate
    'Variable Declaration
    Dim txtReviewComment As TextBox
    Private _GridModeType As String
    'Code for Template Control 
    Public Sub New(ByVal GridModeType As String)
        _GridModeType = GridModeType
    End Sub

    Public Sub New()
    End Sub

    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        txtReviewComment = New TextBox
        txtReviewComment.ID = "txtReviewComment"
        txtReviewComment.TextMode = TextBoxMode.MultiLine
        txtReviewComment.Height = Unit.Pixel(30)

        ' Editable in modes A and R, read-only otherwise, matching the other comment-entry fields.
        If _GridModeType = "A" Or _GridModeType = "R" Then
            txtReviewComment.Enabled = True
        Else
            txtReviewComment.Enabled = False
        End If
        txtReviewComment.Attributes.Add("OnChange", "Javascript:SaveToShareTable(this);")

        AddHandler txtReviewComment.DataBinding, AddressOf BindReviewCommentColumnData


        container.Controls.Add(txtReviewComment)
    End Sub
    ''' <summary>
    ''' Copies COMMENT into the box through the row's DataItem; the same DBNull rule as PAGE_SECTION
    ''' applies.
    ''' </summary>
    Sub BindReviewCommentColumnData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As TextBox
        Dim Container As DataGridItem
        ctl = CType(Sender, TextBox)
        Container = CType(ctl.NamingContainer, DataGridItem)
        ctl.Text = CStr(DataBinder.Eval(Container.DataItem, "COMMENT"))
    End Sub
End Class

''' <summary>
''' Template for the status cell: a drop-down offering Pending (P), Accepted (A) and Rejected (R)
''' after a -1 prompt, selected from the row's STATUS.
''' </summary>
Public Class MMDocRejectionApprovalGridTemplate_For_Status
    Implements ITemplate
    'Variable Declaration
    Dim drpStatus As DropDownList
    Private _GridModeType As String
    'Code for Template Control 
    Public Sub New()
    End Sub
    'New Sub for calling this class with GridModeType Empty in DocumentReviewApproval .aspx page 
    Public Sub New(ByVal GridModeType As String)
        _GridModeType = GridModeType

    End Sub
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        drpStatus = New DropDownList
        drpStatus.Height = Unit.Pixel(50)
        drpStatus.ID = "drpStatus"
        ' Columns are declared text first and value second here, unlike the type list. The fields
        ' are mapped by name below, so this order has no effect.
        Dim dt As DataTable = New DataTable
        dt.Columns.Add("StatusValue")
        dt.Columns.Add("StatusCode")
        Dim drowselect As DataRow
        Dim drowpending As DataRow
        Dim drowaccepted As DataRow
        Dim drowrejected As DataRow

        drowselect = dt.NewRow
        drowselect("StatusValue") = "--Select Status"
        drowselect("StatusCode") = "-1"
        dt.Rows.Add(drowselect)

        drowpending = dt.NewRow
        drowpending("StatusValue") = "Pending"
        drowpending("StatusCode") = "P"
        dt.Rows.Add(drowpending)
        drowaccepted = dt.NewRow
        drowaccepted("StatusValue") = "Accepted"
        drowaccepted("StatusCode") = "A"
        dt.Rows.Add(drowaccepted)

        drowrejected = dt.NewRow
        drowrejected("StatusValue") = "Rejected"
        drowrejected("StatusCode") = "R"
        dt.Rows.Add(drowrejected)

        ' The reverse of the comment fields: in modes A and R the status is locked, and in any
        ' other mode it can be changed.
        If _GridModeType = "A" Or _GridModeType = "R" Then
            drpStatus.Enabled = False
        Else
            drpStatus.Enabled = True
        End If
        ' Items are bound before the DataBinding handler is attached, for the same reason as in
        ' the type list.
        drpStatus.DataSource = dt
        drpStatus.DataTextField = "StatusValue"
        drpStatus.DataValueField = "StatusCode"
        drpStatus.DataBind()

        drpStatus.Attributes.Add("OnChange", "Javascript:SaveToShareTable(this);")

        AddHandler drpStatus.DataBinding, AddressOf BindStatusColumnData
        drpStatus.CssClass = "gDropDownList"


        container.Controls.Add(drpStatus)
    End Sub
    ''' <summary>
    ''' STATUS must be -1, P, A or R for SelectedValue to accept it; for example, "A" shows
    ''' Accepted.
    ''' </summary>
    Sub BindStatusColumnData(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As DropDownList
        Dim container As DataGridItem
        ctrl = CType(sender, DropDownList)
        container = CType(ctrl.NamingContainer, DataGridItem)

        ctrl.SelectedValue = CStr(DataBinder.Eval(container.DataItem, "STATUS"))
    End Sub
End Class
''' <summary>
''' Template for the responder cell. It takes no mode because the box is disabled in every case.
''' </summary>
Public Class MMDocRejectionApprovalGridTemplate_For_ResponseBy
    Implements ITemplate
    'Variable Declaration
    Dim txtResponseBy As TextBox
    'Code for Template Control 
    Public Sub New()
    End Sub
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        txtResponseBy = New TextBox
        txtResponseBy.ID = "txtResponseBy"
        txtResponseBy.CssClass = "gTextField"
        txtResponseBy.Enabled = False


        AddHandler txtResponseBy.DataBinding, AddressOf BindResponseByColumnData
        container.Controls.Add(txtResponseBy)
    End Sub
    ''' <summary>
    ''' Fills the box with RESPONSE_BY, or leaves it empty when that value is DBNull, since CStr
    ''' cannot convert DBNull.
    ''' </summary>
    Sub BindResponseByColumnData(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As TextBox
        Dim container As DataGridItem
        ctrl = CType(sender, TextBox)
        container = CType(ctrl.NamingContainer, DataGridItem)
        'checking whether the responseby column is empty or not if empty then giving the empty string other wise the userCode
        Dim ItemRow As Object = container.DataItem.Row()
        ' The test reads ItemArray(5), the sixth column by position, while the value is read by
        ' name. The data table must therefore keep RESPONSE_BY at that position for this test to
        ' guard the CStr below.
        If IsDBNull(ItemRow.ItemArray(5)) = True Then
            ctrl.Text = ""
        Else
            ctrl.Text = CStr(DataBinder.Eval(container.DataItem, "RESPONSE_BY"))
        End If
    End Sub
End Class
''' <summary>
''' Template for the approver's accept or reject notes: a 30-pixel multi-line text box filled from
''' STATUS_RESPONSE.
''' </summary>
Public Class MMDocRejectionApprovalGridTemplate_For_AcceptRejectNotes
    Implements ITemplate
    'Variable Declaration
    Dim txtAcceptRejectNotes As TextBox
    Private _GridModeType As String
    'Code for Template Control 
    Public Sub New()

    End Sub
    Public Sub New(ByVal GridModeType As String)
        _GridModeType = GridModeType
    End Sub

    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements
        txtAcceptRejectNotes = New TextBox
        txtAcceptRejectNotes.ID = "txtAcceptRejectNotes"
        txtAcceptRejectNotes.TextMode = TextBoxMode.MultiLine

        ' Follows the status list: locked in modes A and R, editable in all other modes.
        If _GridModeType = "A" Or _GridModeType = "R" Then
            txtAcceptRejectNotes.Enabled = False
        Else
            txtAcceptRejectNotes.Enabled = True
        End If

        txtAcceptRejectNotes.Height = Unit.Pixel(30)
        txtAcceptRejectNotes.Attributes.Add("OnChange", "Javascript:SaveToShareTable(this);")
        AddHandler txtAcceptRejectNotes.DataBinding, AddressOf BindAcceptRejectNotesColumnData
        container.Controls.Add(txtAcceptRejectNotes)
    End Sub
    ''' <summary>
    ''' Same DBNull guard as the responder cell, applied to STATUS_RESPONSE.
    ''' </summary>
    Sub BindAcceptRejectNotesColumnData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As TextBox
        Dim Container As DataGridItem
        ctl = CType(Sender, TextBox)
        Container = CType(ctl.NamingContainer, DataGridItem)
        'checking whether the status_response column is empty or not if empty then giving the empty string other wise the StatusResponse
        Dim ItemRow As Object = Container.DataItem.Row()
        ' Position 6 is the seventh column and must be STATUS_RESPONSE for the guard to cover the
        ' value read by name below.
        If IsDBNull(ItemRow.ItemArray(6)) = True Then
            ctl.Text = ""
        Else
            ctl.Text = CStr(DataBinder.Eval(Container.DataItem, "STATUS_RESPONSE"))
        End If
    End Sub
End Class
'Creating a templateControl for  Delete column on the datagrid
Public Class MMDocRejectionApprovalGridTemplate_For_DeleteCol
    Implements ITemplate
    'Variable Declaration
    Dim chkDelete As CheckBox
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Puts one check box in each row. It has no DataBinding handler, so binding never sets it, and
    ''' a click is handled in the browser by DeleteReviewCommentRow.
    ''' </summary>
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements
        chkDelete = New CheckBox
        chkDelete.ID = "chkDeleteReviewComment"
        chkDelete.Attributes.Add("onClick", "Javascript:DeleteReviewCommentRow(this);")
        chkDelete.CssClass = "gBoldText"
        container.Controls.Add(chkDelete)
    End Sub

End Class
#End Region

#Region " DocumentReviewApprovalGrid & SubGrids "

'MMDocumentReviewApprovalGrid class - where DataSource is set, child controls are created 
'and DataGrid dg is bound to DataSource.
<ToolboxData("<{0}:MMDocumentReviewApprovalGrid runat=server></{0}:MMDocumentReviewApprovalGrid>")> _
Public Class MMDocumentReviewApprovalGrid
    Inherits CompositeControl
    ''' <summary>
    ''' Inner grid created with the control. CreateChildControls rebuilds its columns and rebinds
    ''' it, and Items exposes its rows.
    ''' </summary>
    Private dg As New DataGrid
    Public Sub New()

    End Sub 'New
    <Bindable(True), _
    Category("Behavior"), _
    Description("DataSource To Bound"), _
    DefaultValue("NULL")> _
    Public Property DataSource() As DataTable
        Get
            ' Kept in ViewState so the table is carried across postbacks. An unset entry reads
            ' back as Nothing, and CreateChildControls then builds no grid.
            Dim field As DataTable = CType(ViewState("DataSource"), DataTable)
            If (field Is Nothing) Then
                Return Nothing
            Else
                Return field
            End If
        End Get
        Set(ByVal Value As DataTable)
            ViewState("DataSource") = Value
        End Set
    End Property 'DataSource
   
    <Bindable(True), _
    Category("Behavior"), _
    Description("DataSource To Bound"), _
    DefaultValue("NULL")> _
    Public Property UserDataSource() As DataTable
        Get
            ' List of users offered in every row's reviewer drop-down, also carried in ViewState.
            Dim field As DataTable = CType(ViewState("UserDataSource"), DataTable)
            If (field Is Nothing) Then
                Return Nothing
            Else
                Return field
            End If
        End Get
        Set(ByVal Value As DataTable)
            ViewState("UserDataSource") = Value
        End Set
    End Property
    'Property declared to get the NavigateURL of the Status
    <Bindable(True), _
     Category("Behavior"), _
     Description("NavigateURL for the Status"), _
     DefaultValue("")> _
     Public Property NavigateURLForStatus() As String
        Get
            ' CStr of a missing ViewState entry yields Nothing, so an unset URL reads back as
            ' Nothing rather than an empty string.
            Dim val As String = CStr(ViewState("NavigateURLForStatus"))
            If val Is Nothing Then Return Nothing Else Return val
        End Get
        Set(ByVal Value As String)
            ViewState("NavigateURLForStatus") = Value
        End Set
    End Property
    <Bindable(True), _
    Category("Behavior"), _
    Description("DataSource To Bound"), _
    DefaultValue("NULL")> _
    Public ReadOnly Property Items() As DataGridItemCollection
        Get
            ' Rows of the inner grid. They are filled only after CreateChildControls has bound it,
            ' and the page reads row controls through them.
            Dim field As DataGridItemCollection = dg.Items
            If (field Is Nothing) Then
                Return Nothing
            Else
                Return field
            End If
        End Get
    End Property
    ''' <summary>
    ''' Calls CreateChildControls directly so every explicit DataBind rebuilds the columns from the
    ''' current DataSource before the base binding runs.
    ''' </summary>
    Public Overrides Sub DataBind()
        CreateChildControls()
        MyBase.DataBind()
    End Sub 'DataBind
    Protected Overrides Sub CreateChildControls()

        ' Without a DataSource nothing is added, so the control renders empty.
        If (DataSource Is Nothing) Then
            Exit Sub
        Else
            ' Controls and columns are cleared first so that a second call does not append another
            ' set of seven columns.
            dg.Controls.Clear()
            dg.AutoGenerateColumns = False

            dg.Columns.Clear()

            dg.HeaderStyle.CssClass = "gGridColorHeader"
            dg.BorderStyle = BorderStyle.Solid
            dg.BorderColor = Color.Black
            dg.HorizontalAlign = HorizontalAlign.Center
            dg.Width = Unit.Percentage(100)


            ' Columns end up in this order: Reviewer Name, Reviewer Code, Active, Review, Approve,
            ' Status, Delete. Approve is declared before Review but added after it, so cell index
            ' 3 is Review and index 4 is Approve.
            Dim ReviewerName As New TemplateColumn
            Dim ReviewerCode As New TemplateColumn
            Dim Active As New TemplateColumn
            Dim Approve As New TemplateColumn
            Dim Review As New TemplateColumn
            Dim Status As New TemplateColumn
            Dim Delete As New TemplateColumn

            ' This column holds the user drop-down built from UserDataSource, with the row's
            ' USER_CODE selected.
            ReviewerName.ItemTemplate = New MMDocReviewApprovalGridTemplate_For_ReviewerCodeCol(UserDataSource)
            ReviewerName.HeaderText = "Reviewer Name"
            ReviewerName.HeaderStyle.Width = 300
            ReviewerName.ItemStyle.Width = 300
            ReviewerName.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            ReviewerName.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            dg.Columns.Add(ReviewerName)

            ' This column shows the row's User_Name in a disabled text box.
            ReviewerCode.ItemTemplate = New MMDocReviewApprovalGridTemplate_For_ReviewNameCol()
            ReviewerCode.HeaderText = "Reviewer Code"
            ReviewerCode.HeaderStyle.Width = 300
            ReviewerCode.ItemStyle.Width = 300
            ReviewerCode.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            ReviewerCode.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            dg.Columns.Add(ReviewerCode)

            Active.ItemTemplate = New MMDocReviewApprovalGridTemplate_For_ActiveCol()
            Active.HeaderText = "Active"
            Active.HeaderStyle.Width = 200
            Active.ItemStyle.Width = 200
            Active.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Active.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            dg.Columns.Add(Active)


      
            Review.ItemTemplate = New MMDocReviewApprovalGridTemplate_For_ReviewCol()
            Review.HeaderText = "Review?"
            Review.HeaderStyle.Width = 100
            Review.ItemStyle.Width = 100
            Review.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Review.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            dg.Columns.Add(Review)

            Approve.ItemTemplate = New MMDocReviewApprovalGridTemplate_For_ApproveCol()
            Approve.HeaderText = "Approve?"
            Approve.HeaderStyle.Width = 100
            Approve.ItemStyle.Width = 100
            Approve.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Approve.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            dg.Columns.Add(Approve)

            Status.ItemTemplate = New MMDocReviewApprovalGridTemplate_For_StatusCol()
            Status.HeaderText = "Status"
            Status.HeaderStyle.Width = 200
            Status.ItemStyle.Width = 200
            Status.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Status.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            dg.Columns.Add(Status)

            Delete.ItemTemplate = New MMDocReviewApprovalGridTemplate_For_DeleteCol()
            Delete.HeaderText = "Delete?"
            Delete.HeaderStyle.Width = 100
            Delete.ItemStyle.Width = 100
            Delete.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Delete.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            dg.Columns.Add(Delete)

            ' Binding here runs each template's InstantiateIn and DataBinding handler once for
            ' every row of DataSource.
            dg.DataSource = DataSource
            dg.DataBind()
            ' Added after binding; the same dg instance is reused on every call.
            Controls.Add(dg)


        End If
    End Sub

End Class

''' <summary>
''' Template for the reviewer selection cell: a drop-down listing every user in the table given to
''' the constructor, showing USER_NAME with USER_CODE as the value.
''' </summary>
Public Class MMDocReviewApprovalGridTemplate_For_ReviewerCodeCol
    Implements ITemplate
    'Variable Declaration
    Dim DrpDownUser As DropDownList
    ''' <summary>
    ''' Shared by every row. With the parameterless constructor it stays Nothing and the list has no
    ''' source.
    ''' </summary>
    Private Dtable As DataTable

    Public Sub New()

    End Sub
    'Custom Constructors
    Public Sub New(ByVal Dt As DataTable)
        Dtable = Dt
    End Sub

    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        DrpDownUser = New DropDownList
        DrpDownUser.ID = "ddlUserCode"
        DrpDownUser.DataTextField = "USER_NAME"
        DrpDownUser.DataValueField = "USER_CODE"
        DrpDownUser.DataSource = Dtable
        AddHandler DrpDownUser.DataBinding, AddressOf BindReviewerCodeColData
        DrpDownUser.CssClass = "gDropDownList"
        ' The repeated javascript: prefixes act as statement labels in the browser handler, so
        ' SelectStatusForGrid, CheckUserCode and SaveToShareTable all run, in that order.
        DrpDownUser.Attributes.Add("OnChange", "Javascript:SelectStatusForGrid(this.id);javascript:CheckUserCode(this);javascript:SaveToShareTable(this);")
        DrpDownUser.Attributes.Add("onfocus", "javascript:Save(this);")


        container.Controls.Add(DrpDownUser)
    End Sub
    ''' <summary>
    ''' Selects the row's USER_CODE, which must match a USER_CODE in the users table for the
    ''' drop-down to accept it.
    ''' </summary>
    Sub BindReviewerCodeColData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As DropDownList
        Dim Container As DataGridItem
        ctl = CType(Sender, DropDownList)
        Container = CType(ctl.NamingContainer, DataGridItem)
        ctl.SelectedValue = CStr(DataBinder.Eval(Container.DataItem, "USER_CODE"))

    End Sub
End Class
''' <summary>
''' Template for a disabled text box holding the row's User_Name.
''' </summary>
Public Class MMDocReviewApprovalGridTemplate_For_ReviewNameCol
    Implements ITemplate
    'Variable Declaration
    Dim txtUserName As TextBox

    Public Sub New()
    End Sub
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        txtUserName = New TextBox
        txtUserName.ID = "txtusername"
        AddHandler txtUserName.DataBinding, AddressOf BindUserNameColumnData
        txtUserName.Enabled = False
        txtUserName.BorderStyle = BorderStyle.Solid
        txtUserName.CssClass = "gTextField"
        container.Controls.Add(txtUserName)
    End Sub
    Sub BindUserNameColumnData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As TextBox
        Dim Container As DataGridItem
        ctl = CType(Sender, TextBox)
        Container = CType(ctl.NamingContainer, DataGridItem)
        ctl.Text = CStr(DataBinder.Eval(Container.DataItem, "User_Name"))
    End Sub
End Class
''' <summary>
''' Template for a disabled text box showing USER_ACTIVE as text.
''' </summary>
Public Class MMDocReviewApprovalGridTemplate_For_ActiveCol
    Implements ITemplate
    'Variable Declaration
    Dim txtUserActive As TextBox

    Public Sub New()
    End Sub
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements;
        txtUserActive = New TextBox
        txtUserActive.ID = "txtUserActive"
        AddHandler txtUserActive.DataBinding, AddressOf BindUserActiveColumnData
        txtUserActive.Enabled = False
        txtUserActive.BorderStyle = BorderStyle.Solid
        txtUserActive.CssClass = "gTextField"
        container.Controls.Add(txtUserActive)
    End Sub
    Sub BindUserActiveColumnData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As TextBox
        Dim Container As DataGridItem
        ctl = CType(Sender, TextBox)
        Container = CType(ctl.NamingContainer, DataGridItem)
        ctl.Text = CStr(DataBinder.Eval(Container.DataItem, "USER_ACTIVE"))
    End Sub
End Class

''' <summary>
''' Template for the approve check box, bound from APPROVE; clicks go to the UpdateApproveCol
''' browser script.
''' </summary>
Public Class MMDocReviewApprovalGridTemplate_For_ApproveCol
    Implements ITemplate
    'Variable Declaration
    Dim chkApprove As CheckBox

    Public Sub New()
    End Sub
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements
        chkApprove = New CheckBox
        chkApprove.ID = "chkApprove"
        chkApprove.CssClass = "gBoldText"

        chkApprove.Attributes.Add("onclick", "javascript:UpdateApproveCol(this);")
        AddHandler chkApprove.DataBinding, AddressOf BindApproveColumnData


        container.Controls.Add(chkApprove)
    End Sub
    Sub BindApproveColumnData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctl As CheckBox
        Dim Container As DataGridItem
        ctl = CType(Sender, CheckBox)
        Container = CType(ctl.NamingContainer, DataGridItem)
        ' APPROVE must be a Boolean or a number for CBool: 0 leaves the box clear, any other
        ' number checks it, and DBNull cannot be converted.
        ctl.Checked = CBool(DataBinder.Eval(Container.DataItem, "APPROVE"))

    End Sub

End Class

''' <summary>
''' Template for the review check box. Focus calls SaveReviewCol and a click calls UpdateReviewCol
''' in the browser.
''' </summary>
Public Class MMDocReviewApprovalGridTemplate_For_ReviewCol
    Implements ITemplate
    'Variable Declaration
    Dim chkReview As CheckBox
    Public Sub New()
    End Sub
    Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        'Declaring table elements
        chkReview = New CheckBox
        chkReview.ID = "chkReview"
        chkReview.CssClass = "gBoldText"
        chkReview.Attributes.Add("onfocus", "javascript:SaveReviewCol(this);")
        chkReview.Attributes.Add("onclick", "javascript:UpdateReviewCol(this);")
        AddHandler chkReview.DataBinding, AddressOf BindReviewColData
        container.Controls.Add(chkReview)
    End Sub
    ''' <summary>
    ''' Applies the same CBool rule as the approve box, here to REVIEW.
    ''' </summary>
    Sub BindReviewColData(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctl As CheckBox
        Dim Container As DataGridItem
        ctl = CType(sender, CheckBox)
        Container = CType(ctl.NamingContainer, DataGridItem)
        'get the reveiw value 
        ctl.Checked = CBool(DataBinder.Eval(Container.DataItem, "REVIEW"))
    End Sub
End Class
#End Region
