Imports System.Data
Imports System.Text.RegularExpressions
Imports Xunit

' Issue 17, data table definitions, columns, layouts and table document classes, over HTTP through the test site.
' Each test signs in as its own user, owner of a node; most work on a new table of that node with two columns.
Public Class WebTableTests
    Private Const P As String = "SqlServer", C As String = "ctl00$ContentPlaceHolder1$"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Db As New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    Private ReadOnly User As Integer, Node As Integer, Web As Site

    Public Sub New()
        Sql("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@0, @0, 'Y', 'C')", "TD" & Tag)
        User = New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID("TD" & Tag)
        Node = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, User, User, Nothing, Nothing)
        Web = New Site(CStr(User))
    End Sub

    Private Sub Sql(text As String, ParamArray values As Object())
        Dim r As New PrivaNor.DataRequest(P) With {.RequestCommand = text, .RequestCommandType = CommandType.Text}
        For i = 0 To values.Length - 1
            r.AddParameter(CStr(i), values(i))
        Next
        Db.ExecuteNonQuery(r)
    End Sub

    Private Function Query(text As String) As String
        Dim dt = Db.ExecuteDataTable(New PrivaNor.DataRequest(P) With {.RequestCommandType = CommandType.Text, .RequestCommand = text})
        Return String.Join(";", dt.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
    End Function

    ''' <summary>A table of the node with the columns NAME (meta name M+tag) and VALUE1, as the column page saves them.</summary>
    Private Function NewTable(Optional columns As Integer = 2) As Integer
        Dim t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab " & Tag, "syn", "Y", "N", Node, 3, Nothing, Nothing, Nothing, Nothing, Nothing,
            Nothing, "I", Nothing, "Y", Now, User, User, 0, Nothing, Nothing)
        For Each col In {"NAME", "VALUE1"}.Take(columns)
            Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, META_NAME) VALUES (@0, @1, @1, @1, 10, @2)",
                t, col, If(col = "NAME", "M" & Tag, Nothing))
        Next
        Return t
    End Function

    ''' <summary>Calls an AjaxMethod as the page's browser proxy does (ajaxpro/Type,App.ashx, JSON in and out; a string "[...]" goes as an array).</summary>
    Private Function Ajax(type As String, method As String, ParamArray kv As Object()) As String
        Dim w As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
        w.Headers("X-Test-User") = Web.User
        w.Headers("X-AjaxPro-Method") = method
        Dim json = String.Join(",", Enumerable.Range(0, kv.Length \ 2).Select(Function(i) """" & CStr(kv(2 * i)) & """:" &
            If(CStr(kv(2 * i + 1)).StartsWith("["), CStr(kv(2 * i + 1)), """" & CStr(kv(2 * i + 1)) & """")))
        Return Regex.Unescape(w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", "{" & json & "}"))
    End Function

    <Fact>
    Public Sub NewTableDefinition_GoesToItsColumns_ThenIsRenamedAndDeleted()
        Web.Get("Table/AddNewTableDefinition.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "Tab " & Tag}, {C & "drpNode", CStr(Node)},
            {C & "drpOwner", CStr(User)}, {C & "btnContent", "Define Content"}})
        Dim t = CInt(Regex.Match(Web.Url, "DataTableContentDefinition.aspx\?RefNo=(\d+)").Groups(1).Value)
        Assert.Contains("Data Content: &nbsp;" & t & "&nbsp;( Tab " & Tag & " )", Web.Html)
        Assert.Equal(Node & "," & User, Query("SELECT NODE_NO, TABLE_OWNER FROM MMTABLEDEF WHERE TABLENO = " & t))
        Web.Get("Table/AddNewTableDefinition.aspx?RefNo=" & t)
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "Sales " & Tag}, {C & "btnSave", "Update"}})
        Assert.Contains("Description from 'Tab " & Tag & "' to 'Sales " & Tag & "'", Query("SELECT DESCRIPTION FROM MMAUDIT WHERE ITEM_REF = " & t))
        Web.Get("Table/AddNewTableDefinition.aspx?RefNo=" & t)
        Web.Post(New Dictionary(Of String, String) From {{C & "BtnDelete", "Delete"}})
        Assert.Equal("", Query("SELECT TABLENO FROM MMTABLEDEF WHERE TABLENO = " & t))
    End Sub
End Class
