Imports System.Data
Imports Xunit

' Issue 15, the document jobs, over HTTP through the test site, signed in as the seeded administrator (user 1).
Public Class WebDocumentTests
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Doc As New MM_Document.Document(P, Cn)
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    Private ReadOnly Author As Integer = NewUser("AU"), Web As New Site(CStr(Author))
    Private Const C As String = "ctl00$ContentPlaceHolder1$"

    ''' <summary>A user of type C with a mail address; the tests sign in as their own users so they see only their nodes.</summary>
    Private Function NewUser(name As String) As Integer
        Dim code = name & Tag, r As New PrivaNor.DataRequest(P)
        r.RequestCommand = "INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE, EMAIL) VALUES (@c, @n, 'Y', 'C', @m)"
        r.RequestCommandType = CommandType.Text
        r.AddParameter("c", code) : r.AddParameter("n", name) : r.AddParameter("m", code & "@example.com")
        Call New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}.ExecuteNonQuery(r)
        Return New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID(code)
    End Function

    Private Function NewNode() As Integer
        Return New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, Author, Author, Nothing, Nothing)
    End Function

    ''' <summary>A document class of type 10 (text files), code "D" + Tag.</summary>
    Private Function NewClass() As String
        Doc.INSERT_MMDOCUMENTCLASS("D" & Tag, "Class " & Tag, "Y", Now, "1", "10")
        Return "D" & Tag
    End Function

    Private Function TextFile(name As String, text As String) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Tag & name)
        IO.File.WriteAllText(path, text)
        Return path
    End Function

    Private Shared Function F(ParamArray kv As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To kv.Length - 1 Step 2
            d(C & kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    ''' <summary>Creates a document on DocumentProperties and checks it in with its first file; gives its number.</summary>
    Private Function CreateAndCheckIn(node As Integer, cls As String, ref As String, file As String) As Integer
        Web.Get("Document/DocumentProperties.aspx?Nval=" & node)
        Web.Post(F("drpDocumentNode", CStr(node), "drpDocumentClass", cls, "drpDocumentType", "10", "txtDocumentReference", ref,
                   "txtDocumentDescription", "Desc " & ref, "txtDocumentVersion", "1.0", "btnCheckIn", "Check In"))
        Dim no = CInt(Text.RegularExpressions.Regex.Match(Web.Url, "DOC_NO=(\d+)").Groups(1).Value)
        Web.Post(F("txtDocumentVersion", "1.1", "drpNextAction", "1", "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", file}})
        Return no
    End Function

    <Fact>
    Public Sub DocumentProperties_CreatesTheDocumentAndCheckInStoresItsFile()
        Dim node = NewNode(), cls = NewClass(), file = TextFile("spec.txt", "first text " & Tag)
        Dim no = CreateAndCheckIn(node, cls, "R" & Tag, file)
        Assert.Contains("DocumentProperties.aspx?RefNo=" & no, Web.Url)
        Assert.Equal("I", Doc.Select_Document_Status(no))
        Assert.Equal(IO.File.ReadAllBytes(file), CType(Doc.GET_DOC_BLOB(no).Rows(0)("DOC_BLOB"), Byte()))
    End Sub
End Class
