Imports System.IO
Imports System.IO.Stream
Imports System.Web.UI
Imports System.Threading
Imports System.Text
Imports System.Runtime.InteropServices
Imports MM_Document
Imports MM_CommonFunctions
Imports MMComLib11Vx
Imports MM_External


Partial Public Class Table_ExcelLinkForm
    Inherits System.Web.UI.Page

    Dim NodeArray As New ArrayList
    Dim ObjCommon As CommonFunctions
    Dim Dtable As DataTable
    Dim DocumentTable As New DataTable
    Dim ProviderString As String
    Dim ConnString As String
    Dim UserCode As String
    Dim ExcelWorkBook As Object 'Excel.Workbook
    Dim ExcelSheet As Object 'Excel.Sheets
    Dim ExcelWorkSheet As Object 'Excel.Worksheet
    Dim ExcelRange As Object 'Excel.Range
    Dim CommanClass_MMData As New CommanClass_MMData
    Dim splitArr() As String
    Dim arr As String
    Dim path As String
    Dim filepath As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Conn As String = Request.QueryString("Connection")
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_ExcelLinkForm))
        Dim ValidQuery As Boolean = IsNumeric(Request.QueryString.Get("Table")) And IsNumeric(Request.QueryString.Get("Node"))
        If Not ValidQuery Then
            Throw New Exception("Some exceptions arise due to errorious query string behaviour")
        ElseIf ValidQuery Then
            ObjCommon = New CommonFunctions(Connection.Provider, Connection.Strings)
            CreateNodeArray(Request.QueryString.Get("Node"))
            Dim Dtb As DataTable = ExtractDocumentOnNode()
            If Dtb.Rows.Count > 0 Then
                Dim Dr As DataRow = Dtb.NewRow
                Dr("DOC_DESC") = " -- Please Select --"
                Dr("DOC_NO") = -1
                Dtb.Rows.InsertAt(Dr, 0)
            End If
            If IsNumeric(Request.QueryString.Item("DocNo")) Then
                radImportedDocument.Checked = True
            Else
                radExternalProjectPlan.Checked = True
            End If

            drpImportedDocument.Attributes.Add("onChange", "javascript:FileName='';")
            drpImportedDocument.DataSource = Dtb
            drpImportedDocument.DataTextField = "DOC_DESC"
            drpImportedDocument.DataValueField = "DOC_NO"
            drpImportedDocument.DataBind()
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    '' <summary>
    '' FUNCTION NAME        : Sub CreateNodeArray
    '' FUNCTION DESCRIPTION : Filling the Sub Forms Names based on Parent Form Name
    '' ARGUMENTS LIST
    ''    ARGUMENT           : DESCRIPTION
    ''     StartNode          : Parent document's NodePK is passed
    '' </summary>

    Private Sub CreateNodeArray(ByVal StartNode As Integer)
        NodeArray.Insert(NodeArray.Count, StartNode)
        Dtable = ObjCommon.SELECT_MMNODESTRUCTURE_CHILDNODES(StartNode, Nothing, False)
        Dim DRow As DataRow
        For Each DRow In Dtable.Rows
            CreateNodeArray(CInt(DRow("NODE_TO")))
        Next
    End Sub

    '' <summary>
    '' FUNCTION NAME        : Function ExtractDocumentOnNode
    '' FUNCTION DESCRIPTION : Function is used to extract the Documents of Child Node of Parent Document.
    ''                        Sub node created from the node structure get accumulated up along with Parent
    ''                        Node.The method is invokable in excel,word and Access Program.
    '' RETURN TYPE          : TYPE                      DESCRIPTION
    ''                        DataTable                 Datatable is returned containing All DocumentNO
    '' </summary>

    Private Function ExtractDocumentOnNode() As DataTable
        Dim ChildNode As Integer
        For Each ChildNode In NodeArray
            Dtable = ObjCommon.GetDocumentFiles(ChildNode, 2)
            DocumentTable.Merge(Dtable)
        Next
        Return DocumentTable
    End Function

    '' <summary>
    '' FUNCTION NAME        : Function MM_CheckFileInfo
    '' FUNCTION DESCRIPTION : Function is used to check the FileInfo
    '' RETURN TYPE          : TYPE                      DESCRIPTION
    ''                        String                     returns string
    '' </summary>
    Public Function MM_CheckFileInfo(ByVal filename As String) As String
        Dim strResult As String
        strResult = CommanClass_MMData.MM_CheckFileExistance(filename)
        If strResult = "True" Then
            strResult = CommanClass_MMData.MM_MapDriveExcel(filename)
            If strResult = "True" Then
                strResult = CommanClass_MMData.MM_CheckFileExtensions(filename, ".xls")
                If strResult = "True" Then
                    Return CStr(True)
                Else
                    Return CStr(False)
                End If
            Else
                Return CStr(False)
            End If
        Else
            Return CStr(False)
        End If

    End Function

    '' <summary>
    '' METHOD NAME        : CreateExcelDoc
    '' METHOD DESCRIPTION : Creates Excel Doc and returns the RangeNames of the Excel Doc
    '' RETURN TYPE          : TYPE                      DESCRIPTION
    ''                        String                     
    '' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function CreateExcelDoc(ByVal DocNo As Integer) As String
        _Excel.ConnectionStr = Connection.Strings
        _Excel.Provider = Connection.Provider
        _Excel.UserIdentity = User.Identity.Name
        Dim strResult, msg As String
        strResult = CreateExcelDocNew(DocNo)
        msg = CommanClass_MMData.GetExcelRangeForInternalData(strResult)
        Call DeleteFile(strResult)
        Return msg
    End Function

    '' <summary>
    '' METHOD NAME        : DeleteFile
    '' METHOD DESCRIPTION : DELETES THE SPECIFIED FILE
    '' </summary>
    Public Sub DeleteFile(ByVal FilePath As String)
        'Check whether file exists
        If File.Exists(FilePath) Then
            'to delete file
            File.Delete(FilePath)
        End If

    End Sub
    '' <summary>
    '' METHOD NAME        : ExcelTestConnection
    '' METHOD DESCRIPTION : TEST CONNECTION FOR EXCEL 
    '' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function ExcelTestConnection(ByVal DocNo As String, ByVal RangeName As String) As String
        _Excel.ConnectionStr = Connection.Strings
        _Excel.Provider = Connection.Provider
        _Excel.UserIdentity = User.Identity.Name
        Return (_Excel.ExcelTestConnection(DocNo, RangeName))
    End Function
    '' <summary>
    '' METHOD NAME        : GetRangeNames1
    '' METHOD DESCRIPTION : GET RAGNES NAME 
    '' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function GetRangeNames1(ByVal filename As String) As String
        _Excel.ConnectionStr = Connection.Strings
        _Excel.Provider = Connection.Provider
        _Excel.UserIdentity = User.Identity.Name
        Return CommanClass_MMData.GetExcelRangeForInternalData(filename)
    End Function

    '' <summary>
    '' METHOD NAME        : GetRangeNamesForExtDoc
    '' METHOD DESCRIPTION : GET RANGES FOR EXTERNAL DOC
    '' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function GetRangeNamesForExtDoc(ByVal filename As String) As String
        Return GetExcelRange(filename)
    End Function
    '' <summary>
    '' METHOD NAME        : TestExcelConnection
    '' METHOD DESCRIPTION : TEST EXCEL CONNECTION
    '' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function TestExcelConnection(ByVal filename As String, ByVal range As String) As String
        _Excel.ConnectionStr = Connection.Strings
        _Excel.Provider = Connection.Provider
        _Excel.UserIdentity = User.Identity.Name
        Return CommanClass_MMData.TestExcelConnection(filename, range)
    End Function
    '' <summary>
    '' METHOD NAME        : MM_GetFileName
    '' METHOD DESCRIPTION : GET FILE NAME
    '' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function MM_GetFileName(ByVal filename As String) As String
        Return filename.Substring(filename.LastIndexOf("\") + 1)
    End Function

    '' <summary>
    '' FUNCTION NAME        : GetExcelRange
    '' FUNCTION DESCRIPTION : Fetches the names of the ranges from the selected
    ''                         Excel file
    '' RETURN TYPE          : TYPE                      DESCRIPTION
    ''                        list                      Concatenated range names
    '' </summary>
    Friend Function GetExcelRange(ByVal Filename As String) As Object
        Dim ExcelApp As Object = Nothing
        Dim i As Integer = 0
        Dim list As New StringBuilder
        Try
            ExcelApp = CreateObject("Excel.Application")
            filepath = Filename
            Thread.Sleep(6000)
            ExcelWorkBook = ExcelApp.Workbooks.Open(Filename:=filepath)
            Thread.Sleep(100)
            ExcelSheet = ExcelWorkBook.Worksheets
            If ExcelWorkBook.Names.Count = 0 Then
                System.Diagnostics.Trace.TraceWarning("Error: No name ranges in this excel file")
                Return list.ToString()
            End If
            While Not i = ExcelWorkBook.Names.Count
                If i = 0 Then
                    list.Append(ExcelWorkBook.Names.Item(i + 1).Name)
                Else
                    list.Append("," & ExcelWorkBook.Names.Item(i + 1).Name)
                End If
                i = i + 1
            End While
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.Message)
            Return ""
        Finally
            If ExcelApp IsNot Nothing Then
                If ExcelApp.ActiveWorkbook IsNot Nothing Then
                    ExcelApp.ActiveWorkbook.Close()
                End If
                ExcelApp.Quit()
            End If
            ExcelApp = Nothing
        End Try


        Return list.ToString()
    End Function

    '' <summary>
    '' FUNCTION NAME        : CreateExcelDocNew
    '' FUNCTION DESCRIPTION : Creates excel doc on application server
    '' RETURN TYPE          : TYPE                      DESCRIPTION
    ''                        String                    Path of excel doc on app server
    '' </summary>

    Friend Function CreateExcelDocNew(ByVal DocNo As Integer) As String
        Dim FileData As DataTable
        Dim bytes() As Byte = Nothing
        Dim writeStream As FileStream
        Dim writer As BinaryWriter
        Dim filename As String = ""
        Dim SubmittedFileName As String
        Dim objDocument As New Document(Connection.Provider, Connection.Strings)
        FileData = objDocument.GET_DOC_BLOB(DocNo)
        SubmittedFileName = objDocument.GetSubmittedFileName(DocNo)

        If Not (FileData Is Nothing) Then
            UserCode = User.Identity.Name

            SubmittedFileName = UserCode & Rnd() & Mid(SubmittedFileName, SubmittedFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)
            filename = AppDomain.CurrentDomain.BaseDirectory & "temp\" & SubmittedFileName
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
            writeStream = New FileStream(filename, FileMode.CreateNew)
            writer = New BinaryWriter(writeStream)
            Try
                bytes = CType(FileData.Rows(0)(1), Byte())
                Dim i As Integer
                For i = 0 To bytes.Length - 1
                    writer.Write(bytes(i))
                Next i
            Catch
                writer.Close()
                writeStream.Close()
                DeleteFile(filename)
                Throw
            Finally
                writer.Close()
                writeStream.Close()
                writeStream.Dispose()
            End Try
        End If
        Return (filename)
    End Function

End Class
