' Serves a page for linking an MS Project plan to a node, either from a document already held
' under that node's tree or from an external plan. On load it checks the Table and Node query
' values, walks the node tree from the given node, merges every visited node's documents and binds
' them to the drop-down. The AjaxPro-exposed methods set the connection and user on
' MM_External._Project and call it under one shared lock, so one request's settings cannot be
' replaced by another's before the call runs. ProjectTestConnectionNew writes a stored document to
' a temp file and opens it through MS Project automation.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Partial Public Class Table_MSProjectLinkForm
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Node numbers in depth-first pre-order, start node first, filled by CreateNodeArray and read
    ''' by ExtractDocumentOnNode.
    ''' </summary>
    Dim NodeArray As New ArrayList
    Dim ObjCommon As MM_CommonFunctions.CommonFunctions
    ''' <summary>
    ''' Scratch table reused and overwritten by every CreateNodeArray and ExtractDocumentOnNode
    ''' call.
    ''' </summary>
    Dim Dtable As DataTable
    Dim DocumentTable As New DataTable
    ''' <summary>
    ''' Shared by all page instances, so every request's Ajax calls take turns on the same lock.
    ''' </summary>
    Private Shared ReadOnly ProjectLock As New Object

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Lets client script call the AjaxMethod functions of this page.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_MSProjectLinkForm))

        ' Both values must be numeric; otherwise the thrown exception is handled by Page_Error.
        Dim IsParametersValid As Boolean = (IsNumeric(Request.QueryString.Get("Table"))) And (IsNumeric(Request.QueryString.Get("Node")))
        If Not IsParametersValid Then

            Throw New Exception("Some exceptions arise due to errorious query string behaviour")

        ElseIf IsParametersValid Then
            ObjCommon = New MM_CommonFunctions.CommonFunctions(Connection.Provider, Connection.Strings)
            CreateNodeArray(Request.QueryString.Get("Node"))

            'Fetches the selected node's defined document,

            Dim dt As DataTable = ExtractDocumentOnNode()

            ' The placeholder row is added only when documents exist; its value -1 marks "nothing
            ' chosen".
            If dt.Rows.Count > 0 Then

                Dim row As DataRow = dt.NewRow()

                row("DOC_DESC") = " -- Please Select --"

                row("DOC_NO") = -1

                dt.Rows.InsertAt(row, 0)

            End If
            ' A numeric DocNo preselects the imported-document option, anything else the external
            ' plan option.
            If IsNumeric(Request.QueryString("DocNo")) Then
                radImportedDocument.Checked = True
            Else
                radExternalProjectPlan.Checked = True
            End If
            ' attaching the doc name with drop down list

            drpImportedDocument.DataSource = dt

            drpImportedDocument.DataTextField = "DOC_DESC"

            drpImportedDocument.DataValueField = "DOC_NO"

            drpImportedDocument.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' Sends any unhandled page error, including a bad query string, to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
    ''' <summary>
    ''' Recurses into each child before moving on, so node 1 with children 2 and 3, where 2 has
    ''' child 4, gives 1, 2, 4, 3.
    ''' </summary>
    Private Sub CreateNodeArray(ByVal StartNode As Integer)
        ' Inserting at Count appends to the end.
        NodeArray.Insert(NodeArray.Count, StartNode)
        Dtable = ObjCommon.SELECT_MMNODESTRUCTURE_CHILDNODES(StartNode, Nothing, False)
        Dim Dr As DataRow
        For Each Dr In Dtable.Rows
            CreateNodeArray(Dr("NODE_TO"))
        Next
    End Sub

    Private Function ExtractDocumentOnNode() As DataTable
        Dim NodeNumber As Integer
        ' Depends on CreateNodeArray having run first; the rows from every node end up in
        ' DocumentTable.
        For Each NodeNumber In NodeArray
            Dtable = ObjCommon.GetDocumentFiles(NodeNumber, 5)
            DocumentTable.Merge(Dtable)
        Next
        Return DocumentTable
    End Function

    <AjaxPro.AjaxMethod()> Public Function CreateProjectDoc(ByVal DocNo As Integer) As String

        Dim DocumentName As String
        ' Setting the three values and making the call form one locked step.
        SyncLock ProjectLock
            MM_External._Project.ConnectionStr = Connection.Strings
            MM_External._Project.Provider = Connection.Provider
            MM_External._Project.UserIdentity = User.Identity.Name

            DocumentName = MM_External._Project.CreateProjectDoc(DocNo)
        End SyncLock

        Return DocumentName

    End Function

    <AjaxPro.AjaxMethod()> Public Function ProjectTestConnection(ByVal DocNo As String) As String

        SyncLock ProjectLock
            MM_External._Project.ConnectionStr = Connection.Strings
            MM_External._Project.Provider = Connection.Provider
            MM_External._Project.UserIdentity = User.Identity.Name

            ' Returning inside SyncLock still releases the lock.
            Return MM_External._Project.ProjectTestConnection(DocNo)
        End SyncLock

    End Function

    <AjaxPro.AjaxMethod()> Public Function ProjectTestExtDoc(ByVal DocNo As String) As String

        Dim objDoc As New MMComLib11Vx.CommanClass_MMData

        SyncLock ProjectLock
            MM_External._Project.ConnectionStr = Connection.Strings
            MM_External._Project.Provider = Connection.Provider
            MM_External._Project.UserIdentity = User.Identity.Name

            Return MM_External._Project.TestConnectionProject(DocNo)
        End SyncLock
    End Function

    ' This function performs test connection for MS Project
    Public Function ProjectTestConnectionNew(ByVal DocNo As String) As String

        Dim azContent() As Byte = Nothing
        Dim strFileName As String
        Dim lonFileSize As Integer
        Dim FStream As FileStream = Nothing
        Dim BWriter As BinaryWriter
        Dim I As Integer
        Dim PathofFile As String = ""
        Dim strPrjTxt As New System.Text.StringBuilder
        Dim objProject As Object
        Dim objActiveProject As Object

        lonFileSize = 0
        Try
            Dim objDoc As MM_Document.Document 'From DataAccess Document.dll

            ' Late-bound COM automation, so members on objProject are resolved only at run time.
            objProject = Server.CreateObject("MsProject.Application")
            objDoc = New MM_Document.Document(Connection.Provider, Connection.Strings)
            ' check for blob
            Dim ds As DataTable


            ds = objDoc.GET_DOC_BLOB(CInt(DocNo))

            strFileName = objDoc.GetSubmittedFileName(CInt(DocNo))

            If (Not (ds) Is Nothing) Then

                ' A random prefix is added to the bare file name. LastIndexOfAny is 0-based and Mid
                ' is 1-based, hence +2. For example, "C:\a\plan.mpp" gives 4, so Mid starts at 6,
                ' which is "plan.mpp".
                strFileName = Rnd() & Mid(strFileName, strFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)

                PathofFile = AppDomain.CurrentDomain.BaseDirectory & "temp\" & strFileName
                ' The old file is removed first because FileMode.CreateNew throws if the file
                ' already exists.
                If IO.File.Exists(PathofFile) = True Then
                    IO.File.Delete(PathofFile)
                End If

                FStream = New FileStream(PathofFile, FileMode.CreateNew)

                BWriter = New BinaryWriter(FStream)

                ' The file content is taken from column index 1 of the first row.
                azContent = CType(ds.Rows(0).Item(1), Byte())


                For I = 0 To azContent.Length - 1

                    BWriter.Write(azContent(I))

                Next I

                BWriter.Close()

                FStream.Close()
                FStream.Dispose()

            End If

            Thread.Sleep(3000)
            objProject.FileOpen(PathofFile)

            Thread.Sleep(100)
            objProject.Visible = False
            objActiveProject = objProject.ActiveProject
            ' The argument 0 is MS Project's do-not-save option.
            objProject.FileCloseAll(0)
            Return "Test Connection Succeed!!!"
        Catch ex As Exception
            Return "Error: Connection Failed, " & ex.Message
        Finally
            ' Runs on success and on failure: it drops the COM references and deletes the temp
            ' file.
            objActiveProject = Nothing
            objProject = Nothing
            If FStream IsNot Nothing Then
                FStream.Close()
            End If
            If IO.File.Exists(PathofFile) = True Then
                IO.File.Delete(PathofFile)
            End If
        End Try
    End Function

    Protected Sub MenuLinkForms_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLinkForms.Load

    End Sub
End Class
