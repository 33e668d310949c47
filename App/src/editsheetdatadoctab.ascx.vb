Imports BrateZo
Imports System
Imports System.IO
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Data
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Partial Public Class Controls_EditSheetDataDocTab
    Inherits System.Web.UI.UserControl


    ''' <summary>
    ''' Data-access object for documents; OnInit creates it and the menu click and grid command
    ''' handlers recreate it, while GridTab_ItemDataBound uses whichever instance is current to
    ''' fetch row tooltips.
    ''' </summary>
    Private _ObjDatadoc As DocumentData
    ''' <summary>
    ''' Wraps the table of active document classes loaded in OnInit, which Page_Load reads as
    ''' Tables(0) to build one menu item per class.
    ''' </summary>
    Private _oSet As DataSet = Nothing
    Private _oResults As DataTable
    Private _oMenu As Menu = Nothing
    Private _oItem As MenuItem = Nothing
    Private _oSelectedItem As MenuItem = Nothing
    Private _oSelectedValue As String = Nothing
    Private _oDataTable As DataTable = Nothing
    Private DOcNO As Integer
    Private TabNo As Integer
    Private TabID As String
    Private TimePeriod As String
    Private NodeNo As String
    ''' <summary>
    ''' Both settings are read from appSettings when the control is constructed and are passed to
    ''' every DocumentData instance created here.
    ''' </summary>
    Private Connection As String = ConfigurationManager.AppSettings.Get("ConnectionString")
    Private Provider As String = ConfigurationManager.AppSettings.Get("Provider")

    ''' <summary>
    ''' Runs before Load and before postback events, so the dynamically created menu and its click
    ''' handler exist in time for the MenuItemClick event to be raised on postback.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        TabNo = CInt(Request.QueryString.Get("TableNo"))
        TabID = Request.QueryString.Get("ID")
        TimePeriod = Request.QueryString.Get("TimePeriod")
        NodeNo = Request.QueryString.Get("NodeNo")

        Try
            MyBase.OnInit(e)
            'build menu that controls data view
            'load all the document classes of the table
            _ObjDatadoc = New DocumentData(Provider, Connection)
            _oDataTable = New DataTable

            ' The assignment replaces the empty table created on the previous line.
            _oDataTable = _ObjDatadoc.GET_ALL_ACTIVE_DOCCLASS_FOR_TABLE(TabNo)
            _oSet = New DataSet
            _oSet.Tables.Add(_oDataTable)

            _oMenu = New Menu
            _oMenu.Orientation = Orientation.Horizontal
            _oMenu.BorderStyle = BorderStyle.Outset
            _oMenu.StaticMenuItemStyle.BackColor = Color.ForestGreen
            _oMenu.StaticMenuItemStyle.BorderStyle = BorderStyle.Outset
            _oMenu.StaticMenuItemStyle.BorderWidth = 1
            _oMenu.StaticMenuStyle.BackColor = Color.LightGray
            _oMenu.StaticMenuStyle.BorderWidth = 1
            _oMenu.ToolTip = "Click here"
            _oMenu.StaticSelectedStyle.BackColor = Color.MediumSeaGreen
            _oMenu.Font.Bold = True
            _oMenu.Font.Name = "verdana"
            _oMenu.Font.Size = 10
            _oMenu.ForeColor = Color.WhiteSmoke
            _oMenu.BorderWidth = 1

            _oSelectedItem = New System.Web.UI.WebControls.MenuItem

            ' The client script's return value decides whether the click goes ahead, so a false
            ' result suppresses the postback and the server-side MenuItemClick.
            _oMenu.Attributes.Add("onClick", "javascript:return CheckDataChangeInEditDataSheet();")
            AddHandler _oMenu.MenuItemClick, AddressOf _oMenu_MenuItemClick
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The menu is not declared in markup, so its items are added again on every request, first
    ''' load and postback alike; only the first load also selects and binds data.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Dim mNodeCount As Integer
            For mNodeCount = 0 To _oSet.Tables(0).Rows.Count - 1
                ' Text is the class description padded with non-breaking spaces (one before, two
                ' after), and the value is DOC_Class, which the click handler later reads back as
                ' SelectedValue.
                _oItem = New MenuItem("&nbsp;" + _oSet.Tables(0).Rows(mNodeCount).Item("Class_Desc") + "&nbsp;" + "&nbsp;", _oSet.Tables(0).Rows(mNodeCount).Item("DOC_Class"))
                _oItem.Selectable = True
                _oMenu.Items.Add(_oItem)

                If Not IsPostBack Then
                    ' On first load the first class is selected and its documents are bound; if
                    ' the class table has no rows the loop never runs and the grid is left as
                    ' declared in markup.
                    If mNodeCount = 0 Then
                        _oItem.Selected = True
                        _oResults = _ObjDatadoc.GET_DOCUMENT_FOR_DATA(CStr(TabNo), TabID, TimePeriod, _oSet.Tables(0).Rows(0).Item("DOC_Class"))
                        ' A missing table and an empty table are treated the same way: the grid is
                        ' hidden and the no-documents label is shown.
                        If Not IsNothing(_oResults) Then
                            If _oResults.Rows.Count > 0 Then
                                GridTab.Visible = True
                                GridTab.DataSource = _oResults
                                GridTab.DataBind()
                                lblNoDocClass.Visible = False
                            Else
                                GridTab.Visible = False
                                lblNoDocClass.Visible = True
                            End If
                        Else
                            GridTab.Visible = False
                            lblNoDocClass.Visible = True
                        End If
                    End If
                End If
            Next mNodeCount
            'add the menu of document classes to the tab strip
            pnlTabStrip.Controls.Add(_oMenu)


            'provide link to define new doc and attach

            If _ObjDatadoc.TableHasActiveDocClass(TabNo, "Y") = True Then
                btnAddDoc.Visible = True
            Else
                btnAddDoc.Visible = False
            End If



        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' The query string is read again because the handler fetches documents for the clicked class
    ''' using the table, ID and time period, then shows or hides the grid exactly as the first load
    ''' does.
    ''' </summary>
    Private Sub _oMenu_MenuItemClick(ByVal sender As Object, ByVal e As MenuEventArgs)
        TabNo = CInt(Request.QueryString("TableNo"))
        TabID = Request.QueryString("ID")
        TimePeriod = Request.QueryString("TimePeriod")

        Try
            PnlImage.Visible = False
            _oSelectedItem = _oMenu.SelectedItem

            ' SelectedValue is the DOC_Class stored as the item's value in Page_Load.
            _oSelectedValue = _oMenu.SelectedValue
            _ObjDatadoc = New DocumentData(Provider, Connection)
            _oResults = _ObjDatadoc.GET_DOCUMENT_FOR_DATA(CStr(TabNo), TabID, TimePeriod, _oSelectedValue)
            ' my is never assigned, so it holds the default Color value, Color.Empty.
            Dim my As Color
            If Not IsNothing(_oResults) Then
                If _oResults.Rows.Count > 0 Then

                    GridTab.Visible = True
                    GridTab.DataSource = _oResults
                    GridTab.DataBind()
                    lblNoDocClass.Visible = False
                    GridTab.SelectedItemStyle.BackColor = my
                    DocDivData.Visible = True

                Else
                    GridTab.Visible = False
                    lblNoDocClass.Visible = True
                End If
            Else
                GridTab.Visible = False
                lblNoDocClass.Visible = True
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Cell 0 of each data row holds the document number, which is used to load its stored blob and
    ''' submission URL and then either redirect to the download page or show the image in PnlImage.
    ''' </summary>
    Protected Sub GridTab_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles GridTab.ItemCommand
        Dim blob As Byte() = Nothing
        Dim reader As IDataReader
        Dim data_extension As String = Nothing
        PnlImage.Visible = False
        Try
            ' Only data rows (Item, AlternatingItem, SelectedItem) are handled; commands from
            ' header, footer and other rows do nothing.
            If ((e.Item.ItemType = ListItemType.SelectedItem) Or (e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item)) Then
                _ObjDatadoc = New DocumentData(Provider, Connection)
                DOcNO = CInt(e.Item.Cells(0).Text)
                reader = _ObjDatadoc.GetImageFromDB(DOcNO)
                If Not IsNothing(reader) Then
                    Try
                        ' Every returned row is read, and each non-null value overwrites the
                        ' earlier one, so the last row's values win.
                        While reader.Read()
                            If Not IsDBNull(reader("DOC_BLOB")) Then
                                blob = CType(reader("DOC_BLOB"), Byte())
                            End If
                            If Not IsDBNull(reader("SUBMISSION_URL")) Then
                                data_extension = reader("SUBMISSION_URL").ToString()
                                If data_extension.LastIndexOf(".") >= 0 Then
                                    ' Keeps the text from the last dot to the end, so
                                    ' "scans/report.TIFF" gives ".TIFF"; a URL with no dot gives
                                    ' an empty string, which matches no image type and leads to
                                    ' the redirect.
                                    data_extension = data_extension.Substring(data_extension.LastIndexOf("."), data_extension.Length - data_extension.LastIndexOf("."))
                                Else
                                    data_extension = String.Empty
                                End If
                            End If
                        End While
                    Finally
                        reader.Close()
                    End Try
                End If
                ' If SUBMISSION_URL was null, data_extension stays Nothing and nothing is shown or
                ' redirected.
                If Not IsNothing(blob) AndAlso Not IsNothing(data_extension) Then
                    ' The comparisons ignore case, so anything except jpg, jpeg, bmp, gif, tif or
                    ' tiff is sent to the download page instead of being displayed.
                    If (String.Compare(data_extension, ".jpg", True) <> 0 And String.Compare(data_extension, ".jpeg", True) <> 0 And String.Compare(data_extension, ".bmp", True) <> 0 And String.Compare(data_extension, ".gif", True) <> 0 And String.Compare(data_extension, ".tif", True) <> 0) And String.Compare(data_extension, ".tiff", True) <> 0 Then
                        'download template directly
                        Response.Redirect("../document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=" & DOcNO)
                    Else
                        Dim myImage As System.Drawing.Image
                        Dim bitmap1 As Bitmap
                        Dim ms As MemoryStream
                        'TIFF is not a supported web browser image file format so must save to
                        'a bitmap and save image in ..\ajaxpro\temp and assign show image aspx to the
                        'saved file so it can be viewed
                        Dim FileName As String
                        If String.Compare(data_extension, ".tif", True) = 0 Or String.Compare(data_extension, ".tiff", True) = 0 Then
                            data_extension = ".bmp"
                            bitmap1 = New Bitmap(New MemoryStream(blob, 0, blob.Length))
                            myImage = bitmap1
                            FileName = Page.User.Identity.Name & "_" & TabID & TimePeriod & CStr(DOcNO)
                            FileName = FileName.Replace(":", "").Replace(" ", "").Replace("-", "").Replace("/", "").Replace("\", "")
                            Try
                                ' The BMP is written only when this call returns True.
                                If _ObjDatadoc.RemoveExistingImage(FileName, data_extension) = True Then
                                    myImage.Save(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\" & FileName & ".bmp", System.Drawing.Imaging.ImageFormat.Bmp)
                                    '**** set the file attribute to temporary ************
                                    '**** this will prevent accumulation of files in the temp directory ***
                                    File.SetAttributes(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\" & FileName & ".bmp", FileAttributes.Temporary)

                                End If
                            Finally
                                ' Disposing bitmap1 also releases myImage, since both refer to the
                                ' same object.
                                bitmap1.Dispose()
                            End Try
                            ' showimage.aspx reads the content type and bytes from SharedValues,
                            ' so both must be set before the image URL is assigned.
                            SharedValues.Content = data_extension
                            SharedValues.ImageData = ReadFileToByteArray(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\" & FileName & ".bmp")
                            PnlImage.Visible = True
                            ImageFromDB.ImageUrl = "../showimage.aspx"
                        Else
                            'if file is not tif then pass the byte array blob to the show image page
                            SharedValues.Content = data_extension
                            SharedValues.ImageData = blob
                            PnlImage.Visible = True
                            ImageFromDB.ImageUrl = "../showimage.aspx"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Reads the whole file in a single Read call into a buffer sized to the stream length, then
    ''' returns a copy through a MemoryStream; an empty file gives a zero-length array.
    ''' </summary>
    Public Function ReadFileToByteArray(ByVal fileName As String) As Byte()
        'read the file as a stream into a byte array

        Dim fs As New FileStream(fileName, FileMode.OpenOrCreate, FileAccess.Read)
        Dim iLen As Long = fs.Length
        Dim data() As Byte
        ReDim data(iLen - 1)
        fs.Read(data, 0, data.Length)
        fs.Close()

        Dim ms As MemoryStream = New MemoryStream(data)

        Return ms.ToArray()

    End Function

    Protected Sub btnAddDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddDoc.Click


        ' The parameters are passed on under the names TABNO, ID, TP and NodeNo.
        Response.Redirect("../document/DefineDataDocument.aspx?TABNO=" & TabNo & "&ID=" & TabID & "&TP=" & TimePeriod & "&NodeNo=" & NodeNo)

    End Sub

    Protected Sub GridTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridTab.SelectedIndexChanged
        GridTab.SelectedItemStyle.BackColor = Color.LightGray

    End Sub

    ''' <summary>
    ''' For each data row, sets the tooltip from the document synopsis for the number in cell 0 and
    ''' wires two client image buttons to a running row counter kept in session state.
    ''' </summary>
    Protected Sub GridTab_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GridTab.ItemDataBound
        Dim ttip As DataGridItem
        Dim docproperty, docread As HtmlImage
        If ((e.Item.ItemType = ListItemType.SelectedItem) Or (e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item)) Then
            ttip = e.Item
            e.Item.ToolTip = _ObjDatadoc.GET_DOC_SYNOPSIS_TAB(CInt(e.Item.Cells(0).Text))

            ' The counter lives in the session and is not reset here, so numbering carries over
            ' between binds; three rows bound twice get 1, 2, 3 and then 4, 5, 6.
            If Session("rowcnt") Is Nothing Then
                Session.Add("rowcnt", 1)
            Else
                ' Session.Add with an existing key replaces the stored value.
                Session.Add("rowcnt", Session("rowcnt") + 1)
            End If

            docproperty = CType(e.Item.FindControl("ImgDocProperty"), HtmlImage)

            ' The counter value is passed as the argument to the client functions closeme and
            ' openReadWindow.
            docproperty.Attributes.Add("onclick", "javascript:closeme(" & Session("rowcnt") & " );")
            docread = CType(e.Item.FindControl("ImgDocReadButton"), HtmlImage)
            docread.Attributes.Add("onclick", "javascript:openReadWindow(" & Session("rowcnt") & " );")


        End If
    End Sub


    ''' <summary>
    ''' Although named for ImageFromDB, this handles ImgDownload.Click; it needs a selected grid
    ''' row, whose cell 0 supplies the document number.
    ''' </summary>
    Protected Sub ImageFromDB_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgDownload.Click

        DOcNO = CInt(GridTab.SelectedItem.Cells(0).Text)
        Response.Redirect("../document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=" & DOcNO)

    End Sub

    ''' <summary>
    ''' Uses the selected row's document number for the same download redirect as ImageFromDB_Click.
    ''' </summary>
    Protected Sub lblMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMsg.Click
        DOcNO = CInt(GridTab.SelectedItem.Cells(0).Text)

        Response.Redirect("../document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=" & DOcNO)
    End Sub
End Class
