Imports Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Web
Imports System.Configuration
Imports System.Drawing
Imports System.Drawing.Imaging
Imports BrateZo
Imports System.Data
Imports System.Data.Common


''' <summary>
''' Page that looks up one document by tab, ID and time period from the query string, then shows it
''' either as an inline image or as a download link.
''' </summary>
Public Class Document_OpenDataDocBlobContent
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents lblNoDocClass As System.Web.UI.WebControls.Label
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label
    Protected WithEvents lnkDoc As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DivDoc As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ImageFromDB As System.Web.UI.WebControls.ImageMap
    Protected WithEvents PnlImage As System.Web.UI.WebControls.Panel
    Protected WithEvents DivImage As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' TabNo, TabID and TimePeriod come from the TABNO, ID and TP query values and key both the
    ''' lookup and the temp image name.
    ''' </summary>
    Dim TabNo As Integer
    Dim TabID As String
    Dim TimePeriod As String
    Dim UserID As String
    ''' <summary>
    ''' Connection and Provider are read here and again in Page_Load, which then builds _ObjDatadoc
    ''' from them.
    ''' </summary>
    Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
    Dim Provider As String = ConfigurationManager.AppSettings("Provider")
    Dim _ObjDatadoc As DocumentData




    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        UserID = Me.Page.User.Identity.Name
        _ObjDatadoc = New DocumentData(Provider, Connection)

        ' If TABNO is missing or not numeric, TryParse leaves TabNo at 0 and the lookup still
        ' runs.
        Integer.TryParse(Request.QueryString("TABNO"), TabNo)
        TabID = Request.QueryString("ID")
        TimePeriod = Request.QueryString("TP")

        ' Only the first returned row is used; if there are no rows, the no-document label is
        ' shown instead.
        Dim dt As DataTable = _ObjDatadoc.GET_SINGLE_DOC_FOR_DATA(TabNo, TabID, TimePeriod)
        If dt.Rows.Count > 0 Then
            ' A null DOC_NO shows nothing at all, not even lblNoDocClass.
            If Not IsDBNull(dt.Rows(0).Item("DOC_NO")) Then

                Dim DocNo As Integer = dt.Rows(0).Item("DOC_NO")

                Dim _dr As IDataReader = _ObjDatadoc.GetImageFromDB(DocNo)

                Dim _Img As Byte() = Nothing
                Dim Ext As String = Nothing
                If Not IsNothing(_dr) Then
                    ' If the reader returns several rows, the values from the last row win,
                    ' because each row overwrites _Img and Ext.
                    While _dr.Read()

                        If Not IsDBNull(_dr("DOC_BLOB")) Then
                            _Img = CType(_dr("DOC_BLOB"), Byte())
                        End If
                        If Not IsDBNull(_dr("SUBMISSION_URL")) Then
                            Ext = _dr("SUBMISSION_URL").ToString
                            ' Keeps the text from the last dot onward, dot included, so
                            ' "C:\docs\scan.TIFF" gives ".TIFF".
                            If Ext.LastIndexOf(".") >= 0 Then Ext = Ext.Substring(Ext.LastIndexOf("."), Ext.Length - Ext.LastIndexOf("."))
                        End If

                    End While
                    _dr.Close()
                End If
                ' Both the blob and an extension are needed; if either is missing, no panel is
                ' shown.
                If Not IsNothing(_Img) AndAlso Not IsNothing(Ext) Then


                    ' The True argument makes each comparison case-insensitive, so any extension
                    ' outside jpg, jpeg, bmp, tif and tiff gets a download link.
                    If (String.Compare(Ext, ".jpg", True) <> 0) And (String.Compare(Ext, ".jpeg", True) <> 0) And (String.Compare(Ext, ".bmp", True) <> 0) And (String.Compare(Ext, ".tif", True) <> 0) And (String.Compare(Ext, ".tiff", True) <> 0) Then


                        Dim Filnm As String = dt.Rows(0).Item("SUBMISSION_URL").ToString
                        ' Keeps the part after the last backslash, so "C:\docs\report.pdf" gives
                        ' "report.pdf".
                        Filnm = Filnm.Substring(Filnm.LastIndexOf("\") + 1)

                        ' The description and file name are HTML-encoded, while the <br /> break
                        ' is added as markup.
                        lnkDoc.Text = HttpUtility.HtmlEncode(dt.Rows(0).Item("DOC_DESC").ToString()) & "<br />" & "(Attached File:- " & HttpUtility.HtmlEncode(Filnm) & " )"
                        lnkDoc.PostBackUrl = "../document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=" & DocNo

                        DivDoc.Visible = True
                        ' Collapsing the image area leaves only the link area taking space.
                        DivImage.Style.Add("height", "0px")

                    ElseIf String.Compare(Ext, ".tif", True) = 0 Or String.Compare(Ext, ".tiff", True) = 0 Then
                        ' A TIFF is re-saved as BMP, so Ext is changed first, and
                        ' RemoveExistingImage and the content value then use the new extension.
                        Ext = ".bmp"
                        Dim ImgName As String
                        Dim bit As New Bitmap(New MemoryStream(_Img, 0, _Img.Length))
                        Dim newbit As Image = bit
                        ImgName = Me.Page.User.Identity.Name
                        ' For example, user "DOM\jo", TabID "A1", TP "Q1" and DocNo 7 give
                        ' "DOM\jo_A1Q17", and the next line strips this to "DOMjo_A1Q17".
                        ImgName = ImgName & "_" & TabID & TimePeriod & DocNo

                        ImgName = ImgName.Replace(":", "").Replace(" ", "").Replace("-", "").Replace("/", "").Replace("\", "")
                        ' The BMP is written only when RemoveExistingImage returns True, but the
                        ' file is read back below either way.
                        If _ObjDatadoc.RemoveExistingImage(ImgName, Ext) Then
                            newbit.Save(AppDomain.CurrentDomain.BaseDirectory + "ajaxpro\temp\" + ImgName + ".bmp", ImageFormat.Bmp)
                            File.SetAttributes(AppDomain.CurrentDomain.BaseDirectory + "ajaxpro\temp\" + ImgName + ".bmp", FileAttributes.Temporary)
                        End If
                        ' newbit refers to the same object as bit, so this one Dispose releases
                        ' both.
                        bit.Dispose()
                        ' The extension and bytes go into SharedValues before ImageFromDB is
                        ' pointed at showimage.aspx.
                        SharedValues.Content = Ext
                        SharedValues.ImageData = ReadFileToByteArray(AppDomain.CurrentDomain.BaseDirectory + "ajaxpro\temp\" + ImgName + ".bmp")

                        ImageFromDB.ImageUrl = "../showimage.aspx"

                        PnlImage.Visible = True
                        DivDoc.Style.Add("height", "0px")

                    Else
                        ' JPEG and BMP blobs are passed on unchanged.
                        SharedValues.Content = Ext
                        SharedValues.ImageData = _Img
                        ImageFromDB.ImageUrl = "../showimage.aspx"

                        PnlImage.Visible = True
                        DivDoc.Style.Add("height", "0px")
                    End If
                End If


            End If
        Else
            lblNoDocClass.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Sizes a buffer to the file length, with CInt limiting it to the Integer range, fills it with
    ''' a single Read, then returns a copy of it through a MemoryStream.
    ''' </summary>
    Public Function ReadFileToByteArray(ByVal fileName As String) As Byte()
        Dim oStream As New System.IO.FileStream(fileName, FileMode.OpenOrCreate, FileAccess.Read)
        Dim fileLength As Long
        fileLength = oStream.Length
        Dim oByte(CInt(fileLength) - 1) As Byte
        oStream.Read(oByte, 0, oByte.Length)
        oStream.Close()

        Dim oMemory As New MemoryStream(oByte)
        Return oMemory.ToArray
    End Function

End Class
