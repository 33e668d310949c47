Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Configuration

''' <summary>
''' Shows a horizontal tab menu, one tab per active document class of the table named in the query
''' string, and a grid of that class's documents for the record given by ID and TimePeriod. OnInit
''' builds the menu and wires its click handler, and Page_Load fills the tabs each request. The
''' first tab's documents are bound on the first load, and tab clicks rebind. Choosing a grid row
''' shows an image document inline through showimage.aspx, or redirects to the download page for
''' other file types.
''' </summary>
Public Class Controls_DataDocTabStrip
    Inherits System.Web.UI.UserControl

    Protected WithEvents pnlTabStrip As System.Web.UI.WebControls.Panel
    Protected WithEvents GridTab As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DocDivData As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ImageFromDB As System.Web.UI.WebControls.ImageMap
    Protected WithEvents lblMsg As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ImgDownload As System.Web.UI.WebControls.ImageButton
    Protected WithEvents PnlImage As System.Web.UI.WebControls.Panel
    Protected WithEvents Div1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblNoDocClass As System.Web.UI.WebControls.Label
    Protected WithEvents btnClose As System.Web.UI.WebControls.Button
    Protected WithEvents RefNo As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Read from app settings each time the control is constructed, that is, once per request.
    ''' </summary>
    Private Connection As String = ConfigurationManager.AppSettings("ConnectionString")
    Private Provider As String = ConfigurationManager.AppSettings("Provider")
    Private _ObjDatadoc As BrateZo.DocumentData

    Private _oSet As DataSet = Nothing
    Private _oResults As DataTable
    Private _oMenu As Menu = Nothing
    Private _oItem As MenuItem = Nothing
    Private _oSelectedItem As MenuItem = Nothing
    Private _oSelectedValue As String = Nothing
    Private _oDataTable As DataTable = Nothing
    ''' <summary>
    ''' DocNo always comes from the first cell of a grid row, so the grid's first column must hold
    ''' the document number.
    ''' </summary>
    Private DocNo As Integer
    Private TabNo As Integer
    Private TabID As String
    Private TimePeriod As String
    Private Rowid As Integer
    ''' <summary>
    ''' The menu is rebuilt and its handler attached on every request, postbacks included.
    ''' MenuItemClick can only be raised for a menu that exists again after Load. Query values are
    ''' read before MyBase.OnInit, so they are set by the time any later stage of the control runs.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        Me.TabNo = CInt(Request.QueryString("TableNo"))
        Me.TabID = Request.QueryString("ID")
        Me.TimePeriod = Request.QueryString("TimePeriod")
        Try

            MyBase.OnInit(e)
            _ObjDatadoc = New BrateZo.DocumentData(Me.Provider, Me.Connection)

            _oDataTable = New DataTable
            ' The class table is wrapped in a DataSet so Page_Load can reach it as Tables(0).
            _oDataTable = _ObjDatadoc.GET_ALL_ACTIVE_DOCCLASS_FOR_TABLE(TabNo)
            _oSet = New DataSet
            _oSet.Tables.Add(_oDataTable)

            _oMenu = New Menu()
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
            _oSelectedItem = New MenuItem()
            AddHandler _oMenu.MenuItemClick, AddressOf _oMenu_MenuItemClick
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clearing rowcnt restarts the per-row counter kept by GridTab_ItemDataBound, so the
    ''' first-load bind numbers rows from 1.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (Session("rowcnt") Is Nothing) Then
            Session("rowcnt") = Nothing
        End If
        Try


            For i As Integer = 0 To _oSet.Tables(0).Rows.Count - 1

                ' Tab text is the class description padded with non-breaking spaces. The tab value
                ' is DOC_Class, which the click handler passes back as the selected class.
                _oItem = New MenuItem("&nbsp;" + _oSet.Tables(0).Rows(i)("Class_Desc") + "&nbsp;" + "&nbsp;", _oSet.Tables(0).Rows(i)("DOC_Class"))

                _oItem.Selectable = True
                _oMenu.Items.Add(_oItem)
                ' Only the first load selects tab 0 and binds its documents. On postback the grid
                ' relies on its own view state until a tab click rebinds it.
                If Not IsPostBack Then
                    If i = 0 Then
                        _oItem.Selected = True

                        _oResults = Me._ObjDatadoc.GET_DOCUMENT_FOR_DATA(Me.TabNo, TabID, TimePeriod, _oSet.Tables(0).Rows(0)("DOC_Class"))
                        ' A missing table and an empty table are treated alike: the grid is hidden
                        ' and the no-documents label is shown.
                        If Not IsNothing(_oResults) Then
                            If _oResults.Rows.Count > 0 Then
                                Me.GridTab.Visible = True
                                Me.GridTab.DataSource = _oResults
                                Me.GridTab.DataBind()
                                Me.lblNoDocClass.Visible = False
                            Else
                                Me.GridTab.Visible = False
                                Me.lblNoDocClass.Visible = True
                            End If
                        Else
                            Me.GridTab.Visible = False
                            Me.lblNoDocClass.Visible = True
                        End If


                    End If

                End If



            Next

            ' The menu joins the panel only after all items are added. An exception in the loop
            ' skips this line, because the Catch below does nothing.
            Me.pnlTabStrip.Controls.Add(_oMenu)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The query values are read again, matching what OnInit stored. The image panel is hidden so
    ''' an image from another class does not stay on screen.
    ''' </summary>
    Private Sub _oMenu_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs)
        TabNo = CInt(Request.QueryString("TableNo"))
        TabID = Request.QueryString("ID")
        TimePeriod = Request.QueryString("TimePeriod")


        Try
            ' Reset so the rebinding below numbers its rows from 1 again.
            If Not (Session("rowcnt") Is Nothing) Then
                Session("rowcnt") = Nothing
            End If
            Me.PnlImage.Visible = False
            Me._oSelectedItem = _oMenu.SelectedItem
            Me._oSelectedValue = _oMenu.SelectedValue.ToString()
            _ObjDatadoc = New BrateZo.DocumentData(Me.Provider, Me.Connection)

            _oResults = Me._ObjDatadoc.GET_DOCUMENT_FOR_DATA(Me.TabNo, TabID, TimePeriod, _oSelectedValue)
            If Not IsNothing(_oResults) Then
                If _oResults.Rows.Count > 0 Then
                    Me.GridTab.Visible = True
                    Me.GridTab.DataSource = _oResults
                    Me.GridTab.DataBind()
                    Me.lblNoDocClass.Visible = False
                    ' Clears the highlight that GridTab_SelectedIndexChanged applies, since the
                    ' selection belonged to the previous class.
                    Me.GridTab.SelectedItemStyle.BackColor = Color.Empty
                Else
                    Me.GridTab.Visible = False
                    Me.lblNoDocClass.Visible = True
                End If
            Else
                Me.GridTab.Visible = False
                Me.lblNoDocClass.Visible = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Handles only data rows, not headers or footers. If the reader returns several rows, the last
    ''' non-null DOC_BLOB and SUBMISSION_URL win. With no blob, or a null URL leaving imagetype as
    ''' Nothing, nothing is shown.
    ''' </summary>
    Protected Sub GridTab_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles GridTab.ItemCommand
        Dim bytImage() As Byte = Nothing
        Dim IdrImage As IDataReader
        Dim imagetype As String = Nothing
        Me.PnlImage.Visible = False
        Dim desttiff As String
        Dim TiffImage As Bitmap
        Try
            If e.Item.ItemType = ListItemType.SelectedItem Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
                Me._ObjDatadoc = New BrateZo.DocumentData(Me.Provider, Me.Connection)

                Me.DocNo = CInt(e.Item.Cells(0).Text)

                IdrImage = Me._ObjDatadoc.GetImageFromDB(Me.DocNo)
                If Not IsNothing(IdrImage) Then
                    Try

                    While IdrImage.Read()

                        If Not IsDBNull(IdrImage("DOC_BLOB")) Then
                            bytImage = DirectCast(IdrImage("DOC_BLOB"), Byte())
                        End If
                        If Not IsDBNull(IdrImage("SUBMISSION_URL")) Then
                            imagetype = IdrImage("SUBMISSION_URL").ToString
                            ' The extension is taken from the last dot to the end, e.g.
                            ' "scan.page.TIF" gives ".TIF". A URL with no dot gives "", which the
                            ' checks below route to the download page.
                            If imagetype.LastIndexOf(".") >= 0 Then
                                imagetype = imagetype.Substring(imagetype.LastIndexOf("."), imagetype.Length - imagetype.LastIndexOf("."))
                            Else
                                imagetype = String.Empty
                            End If
                        End If

                    End While
                    Finally
                        ' The reader is closed even if reading throws.
                        IdrImage.Close()
                    End Try
                End If
                If Not IsNothing(bytImage) Then


                    If Not IsNothing(imagetype) Then

                        ' The comparisons ignore case. Anything other than jpg, jpeg, bmp, gif,
                        ' tif or tiff leaves the page for the download page.
                        If String.Compare(imagetype, ".jpg", True) <> 0 And String.Compare(imagetype, ".jpeg", True) <> 0 And String.Compare(imagetype, ".bmp", True) <> 0 And String.Compare(imagetype, ".gif", True) <> 0 And String.Compare(imagetype, ".tif", True) <> 0 And String.Compare(imagetype, ".tiff", True) <> 0 Then
                            Response.Redirect("../document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=" + CStr(Me.DocNo))
                        ElseIf (String.Compare(imagetype, ".tif", True) = 0 Or String.Compare(imagetype, ".tiff", True) = 0) Then

                            ' TIFF data is decoded from memory and written out as a BMP file, and
                            ' the content type passed on becomes ".bmp".
                            imagetype = ".bmp"
                            Using TiffStream As New MemoryStream(bytImage, 0, bytImage.Length)
                            TiffImage = New Bitmap(TiffStream)
                            Using TiffImage
                            ' The file name joins the user name, TabID, TimePeriod and DocNo, then
                            ' strips colons, spaces, hyphens and both slashes. For example, user
                            ' "ab", ID "7", period "Q1-5" and document 12 give "ab_7Q1512".
                            desttiff = Me.Page.User.Identity.Name & "_" & TabID & TimePeriod & DocNo
                            desttiff = desttiff.Replace(":", "").Replace(" ", "").Replace("-", "").Replace("/", "").Replace("\", "")
                            ' The BMP is written only when RemoveExistingImage returns True. The
                            ' read below happens either way, so it uses whatever file is at that
                            ' path.
                            If Me._ObjDatadoc.RemoveExistingImage(desttiff, imagetype) Then
                                TiffImage.Save(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\" & desttiff & ".bmp", ImageFormat.Bmp)
                                IO.File.SetAttributes(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\" & desttiff & ".bmp", FileAttributes.Temporary)
                            End If
                            ' Content and ImageData are set before ImageFromDB is pointed at
                            ' showimage.aspx. This is the same pair the non-TIFF branch sets from
                            ' the raw bytes.
                            SharedValues.Content = imagetype
                            SharedValues.ImageData = ReadFileToByteArray(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\" & desttiff & ".bmp")
                            End Using
                            End Using
                            Me.PnlImage.Visible = True

                            Me.ImageFromDB.ImageUrl = "../showimage.aspx"
                        Else
                            SharedValues.Content = imagetype
                            SharedValues.ImageData = bytImage
                            Me.PnlImage.Visible = True


                            Me.ImageFromDB.ImageUrl = "../showimage.aspx"
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores the selected document number and highlights the row. ImageFromDB_Click and
    ''' lblMsg_Click read SelectedItem again, so they need a row to have been selected first.
    ''' </summary>
    Protected Sub GridTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridTab.SelectedIndexChanged
        Me.DocNo = CInt(Me.GridTab.SelectedItem.Cells(0).Text)
        Me.GridTab.SelectedItemStyle.BackColor = System.Drawing.Color.LightGray

    End Sub
    ''' <summary>
    ''' Sets each data row's tooltip to the document synopsis. The session counter numbers data rows
    ''' from 1 in bind order, and Session.Add on an existing key replaces its value. With three
    ''' rows, the script calls receive 1, 2 and 3. The counter is cleared before each bind in this
    ''' control.
    ''' </summary>
    Protected Sub GridTab_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GridTab.ItemDataBound
        If e.Item.ItemType = ListItemType.SelectedItem Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim linkgrid As DataGridItem = e.Item
            e.Item.ToolTip = _ObjDatadoc.GET_DOC_SYNOPSIS_TAB(CInt(e.Item.Cells(0).Text))
            If Session("rowcnt") Is Nothing Then
                Session.Add("rowcnt", 1)
            Else
                Session.Add("rowcnt", Session("rowcnt") + 1)

            End If
            Dim image As HtmlImage = CType(e.Item.FindControl("ImgDocProperty"), HtmlImage)
            image.Attributes.Add("onclick", "javascript:confirmation(" & Session("rowcnt") & " );")
            Dim ReadButton As HtmlImage = CType(e.Item.FindControl("ImgDocReadButton"), HtmlImage)
            ReadButton.Attributes.Add("onclick", "javascript:openReadWindow(" & Session("rowcnt") & " );")
        End If
    End Sub
    ''' <summary>
    ''' The whole file is read into a buffer sized to its length with one Read call. A zero-length
    ''' file gives an empty array. The result is a copy made by MemoryStream.ToArray.
    ''' </summary>
    Public Function ReadFileToByteArray(ByVal fileName As String) As Byte()


        Using fs As FileStream = New FileStream(fileName, FileMode.OpenOrCreate, FileAccess.Read)
        Dim lngfile As Long = fs.Length
        Dim fileData(CInt(lngfile) - 1) As Byte

        fs.Read(fileData, 0, fileData.Length)

        Return New MemoryStream(fileData).ToArray()
        End Using

    End Function
    ''' <summary>
    ''' TabNo here is the value OnInit read from the TableNo query parameter.
    ''' </summary>
    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("../DataGridDataEntry/DataSummary.aspx?TabNo=" & Me.TabNo)
    End Sub

    ''' <summary>
    ''' The image button and the link below do the same thing: they send the selected row's document
    ''' to the download page.
    ''' </summary>
    Protected Sub ImageFromDB_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgDownload.Click
        Me.DocNo = CInt(Me.GridTab.SelectedItem.Cells(0).Text)
        Response.Redirect("../document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=" + CStr(Me.DocNo))
    End Sub

    Protected Sub lblMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMsg.Click
        Me.DocNo = CInt(Me.GridTab.SelectedItem.Cells(0).Text)
        Response.Redirect("../document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=" + CStr(Me.DocNo))
    End Sub
End Class
