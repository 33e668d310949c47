' Runs a scored search for the text in the q query string over nodes, documents, tables and table
' data, and renders the hits as an HTML table. Page_Load reads the query and Make_SearchString
' splits it into quoted phrases and single words. NodesIAccess then collects the node numbers the
' signed-in user may see, and these become the NodeList that scopes the node, document and table
' queries. Cal_PharasePoint and Cal_WordPoint fill PhraseTable and WordTable with scores per
' result, and Result_table merges them, turns each score into a percentage of TotalPoint and
' writes rows at 25% or above into SearchResultdiv. These steps share state only through page
' fields, so they must run in the order Page_Load calls them.
Imports MM_Searches
Imports System.Text
Imports MM_CommonFunctions
Imports System.Configuration
Imports MM_Nodes
Imports System.Web.UI.WebControls
Imports System.Web

Partial Public Class Searches_Searches
    Inherits System.Web.UI.Page
    Protected TableNo As Integer
    Dim con As String
    Dim UserID As Integer
    Dim Provider As String
    Dim objSearch As Search
    Dim OCommon As CommonFunctions
    Dim ONodes As Nodes
    Dim SearchString As String
    ''' <summary>
    ''' Quoted phrases in the order they appear in the query, with their text in its original case.
    ''' Each phrase is worth 3 points of TotalPoint.
    ''' </summary>
    Dim PhraseArrayList As ArrayList
    ''' <summary>
    ''' Unquoted tokens left after phrase removal and stop-word filtering, upper-cased unless
    ''' Provider is Oracle. Each is worth 1 point of TotalPoint.
    ''' </summary>
    Dim WordArrayList As ArrayList
    ''' <summary>
    ''' Distinct node numbers the user may see, in the order first found. AddItemToList is the only
    ''' writer, so no number appears twice.
    ''' </summary>
    Dim NodeNumList As New ArrayList
    ''' <summary>
    ''' One row for each distinct ResultId and Type pair matched by any phrase, with PhrasePoint
    ''' summing 3 per hit.
    ''' </summary>
    Dim PhraseTable As DataTable
    ''' <summary>
    ''' Same shape as PhraseTable, but filled from words, with WordPoint summing 1 per hit.
    ''' </summary>
    Dim WordTable As DataTable
    ''' <summary>
    ''' Highest score the query can earn: one per word plus three per phrase. Result_table divides
    ''' by it, and Page_Load only gets that far when it is above zero, so the division never sees
    ''' zero.
    ''' </summary>
    Dim TotalPoint As Integer
    ''' <summary>
    ''' Built from NodeNumList by objSearch.MakeNodeList and passed to the node, document and table
    ''' match queries to limit them to the user's nodes.
    ''' </summary>
    Dim NodeList As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Identity.Name is converted implicitly to Integer, so the signed-in name must be numeric
        ' text; otherwise the conversion throws and Page_Error redirects.
        UserID = Page.User.Identity.Name
        Provider = ConfigurationManager.AppSettings("Provider")
        con = ConfigurationManager.AppSettings("ConnectionString")

        ' All three helpers are built from the same provider and connection settings read just
        ' above.
        objSearch = New Search(Provider, con)
        ONodes = New Nodes(Provider, con)
        OCommon = New CommonFunctions(Provider, con)
        SearchString = Request.QueryString("q")

        ' The search box is refilled only on first load, so a postback keeps whatever the user has
        ' typed into it.
        If IsPostBack = False Then
            Dim Txt_search As TextBox
            ' Take the reference of user control
            Txt_search = CType(Page.Master.Controls(3).Controls(0).FindControl("txtSearch"), TextBox)
            ' If the master's control tree changes so that FindControl finds nothing, CType yields
            ' Nothing, setting Text throws, and Page_Error turns that into a redirect.
            Txt_search.Text = SearchString
        End If

        ' When q is absent, SearchString is Nothing, which VB compares as equal to an empty
        ' string, so no search runs.
        If SearchString <> "" Then
            Make_SearchString(SearchString)
            ' Example: the query "annual report" budget cost gives one phrase and two words, so
            ' TotalPoint = 2 + 1 * 3 = 5. A query made only of stop words gives 0, and nothing is
            ' written to the result div.
            TotalPoint = WordArrayList.Count + (PhraseArrayList.Count * 3)
            If TotalPoint > 0 Then
                ' NodesIAccess must run before MakeNodeList because NodeNumList starts empty on
                ' every request.
                NodesIAccess()
                NodeList = objSearch.MakeNodeList(NodeNumList)

                ' The two scoring passes are independent of each other, but both must finish
                ' before Result_table, which reads both tables.
                Cal_PharasePoint(PhraseArrayList)
                Cal_WordPoint(WordArrayList)

                Result_table()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills NodeNumList with every node granted to the user plus every node the user controls. A
    ''' grant with GRANT_DOWN = "Y" pulls in the whole subtree below GRANT_REF through
    ''' GetGrantedNodesDownLevel. Any other value adds only that one node.
    ''' </summary>
    Private Sub NodesIAccess()
        Dim dtAllGrantedNodesForUser As DataTable
        Dim drGrantedNodesForUser As DataRow
        dtAllGrantedNodesForUser = OCommon.GetAllGrantedNodesForUser(UserID)
        For Each drGrantedNodesForUser In dtAllGrantedNodesForUser.Rows
            If drGrantedNodesForUser.Item("GRANT_DOWN") = "Y" Then
                GetGrantedNodesDownLevel(drGrantedNodesForUser.Item("GRANT_REF"))
            Else
                AddItemToList(drGrantedNodesForUser.Item("GRANT_REF"))
            End If
        Next

        Dim dtowned As DataTable
        ' Owned nodes come from the first table of the returned DataSet and are added after the
        ' granted ones. AddItemToList drops any that are already present.
        dtowned = ONodes.GetAllNodeThatIControl(UserID).Tables(0)
        Dim dr As DataRow
        For Each dr In dtowned.Rows
            AddItemToList(dr("NODE_NUM"))
        Next

    End Sub
    ''' <summary>
    ''' Adds Node and then walks its children depth first. For each child row it adds NODE_FROM and
    ''' recurses on NODE_To, which adds that node on entry. The recursion ends along a branch only
    ''' where the child query returns no rows.
    ''' </summary>
    Private Sub GetGrantedNodesDownLevel(ByVal Node As Integer)

        Dim GDt As DataTable
        Dim GDr As DataRow
        AddItemToList(Node)
        GDt = OCommon.SELECT_MMNODESTRUCTURE_CHILDNODES(Node, Nothing, False)
        For Each GDr In GDt.Rows
            AddItemToList(GDr.Item("NODE_FROM"))
            GetGrantedNodesDownLevel(GDr.Item("NODE_To"))
        Next
    End Sub
    ''' <summary>
    ''' Appends NodeNumber only if it is absent, which gives set behaviour while keeping insertion
    ''' order. IndexOf scans the whole list, so each call costs more as more nodes are collected.
    ''' </summary>
    Private Sub AddItemToList(ByVal NodeNumber As Integer)
        Dim Index As Integer
        Index = NodeNumList.IndexOf(NodeNumber)
        If Index = -1 Then
            NodeNumList.Insert(NodeNumList.Count, NodeNumber)
        End If
    End Sub
    ''' <summary>
    ''' Splits the query into quoted phrases and remaining words. The parameter shadows the field of
    ''' the same name and is consumed by the phrase loop, while str holds a separate copy used for
    ''' word extraction.
    ''' </summary>
    Protected Sub Make_SearchString(ByVal SearchString As String)
        Dim str As String
        Dim b As Boolean
        Dim words As String()
        Dim i, p1 As Integer
        ' Outside Oracle the working copy is upper-cased so its tokens line up with the upper-case
        ' stop list. Under Oracle the text keeps its case.
        If Provider = "Oracle" Then
            str = SearchString
        Else
            str = SearchString.ToUpper
        End If
        PhraseArrayList = New ArrayList
        WordArrayList = New ArrayList

        ' Stop words are dropped from the word list. The trailing empty string also drops the
        ' empty tokens that Split produces for leading, trailing or repeated spaces.
        words = New String() {"THE", "ON", "AT", "IT", "IS", "A", "BY", "AND", "OR", "IN", "TO", "AS", ""}

        Do While SearchString.Length > 0
            i = SearchString.IndexOf("""")
            If i <> -1 Then
                ' p1 is the offset of the closing quote counted from just after the opening quote,
                ' so it is also the length of the phrase.
                p1 = (SearchString.Substring(i + 1, SearchString.Length - (i + 1)).IndexOf(""""))
                If p1 <> -1 Then
                    PhraseArrayList.Add(SearchString.Substring(i + 1, p1))
                Else
                    ' An opening quote with no closing quote ends phrase parsing. That quote and
                    ' the text after it stay in str and are split as ordinary words.
                    Exit Do
                End If
                ' Skips the phrase, its closing quote and one further character. Example: for "ab"
                ' cd, i = 0 and p1 = 2, the phrase is ab, and the remainder from index 5 is cd.
                If SearchString.Length - (p1 + i + 3) > 0 Then
                    SearchString = SearchString.Substring(p1 + i + 3, SearchString.Length - (p1 + i + 3))

                Else : SearchString = ""
                End If
            Else
                Exit Do
            End If
        Loop

        For i = 0 To PhraseArrayList.Count - 1
            ' Quoted phrases are cut from str so their words are not scored again as single words.
            ' Outside Oracle the phrase is upper-cased to match str.
            If Provider = "Oracle" Then
                str = str.Replace("""" & PhraseArrayList(i) & """", "")
            Else
                str = str.Replace(("""" & PhraseArrayList(i) & """").ToUpper, "")
            End If

        Next

        ' Splits on single spaces only, so tokens keep any punctuation, and a leftover unmatched
        ' quote stays attached to its word.
        Dim split As Array = str.Split(" ")
        b = False
        For i = 0 To (split.Length - 1)
            For j As Integer = 0 To words.Length - 1
                ' Each token is checked against the stop words. b marks a hit and is reset
                ' afterwards, so each token is judged on its own.
                If split(i) = words(j) Then
                    b = True
                    Exit For

                End If
            Next
            If Not b Then
                WordArrayList.Add(split(i))
            Else
                b = False

            End If

        Next


    End Sub
    ''' <summary>
    ''' Scores each phrase in PhraseArrayList against four searches in a fixed order: nodes,
    ''' documents, tables, then table data. A hit on a (ResultId, Type) pair already in PhraseTable
    ''' adds 3 and refreshes Desc. A new pair gets a row with 3 points and only the columns for its
    ''' type filled. Example: if one phrase matches document 40 and a later phrase matches it again,
    ''' that row ends at 6.
    ''' </summary>
    Protected Sub Cal_PharasePoint(ByVal SearchString As ArrayList)
        Dim DRRES As DataRow
        Dim Dtres As DataTable
        Dim str As String
        Dim bRecExists As Boolean
        Dim i, k, x As Integer
        ' Collects the ResultIds of tables newly matched at k = 2. The table-data search at k = 3
        ' uses this list instead of NodeList, so it looks only inside tables some phrase has
        ' already matched. The list keeps growing across phrases.
        Dim TempArrayList As New ArrayList
        PhraseTable = New DataTable
        PhraseTable.Columns.Add("ResultId", GetType(System.String))
        PhraseTable.Columns.Add("Desc", GetType(System.String))
        PhraseTable.Columns.Add("Multi_Rec", GetType(System.String))
        PhraseTable.Columns.Add("Sharable", GetType(System.String))
        PhraseTable.Columns.Add("Tab_Synopsis", GetType(System.String))
        PhraseTable.Columns.Add("Node_Type", GetType(System.String))
        PhraseTable.Columns.Add("Node_Synopsis", GetType(System.String))
        PhraseTable.Columns.Add("Doc_Ref", GetType(System.String))
        PhraseTable.Columns.Add("Doc_Type", GetType(System.String))
        PhraseTable.Columns.Add("Doc_Status", GetType(System.String))
        PhraseTable.Columns.Add("Version", GetType(System.String))
        PhraseTable.Columns.Add("Doc_Synopsis", GetType(System.String))
        PhraseTable.Columns.Add("Timeperiod", GetType(System.String))
        PhraseTable.Columns.Add("Id", GetType(System.String))
        PhraseTable.Columns.Add("Type", GetType(System.String))
        ' Stored as an integer so the score can be raised in place and later summed with
        ' WordPoint.
        PhraseTable.Columns.Add("PhrasePoint", GetType(System.Int32))
        PhraseTable.Columns.Add("Submission_Date", GetType(System.DateTime))


        For i = 0 To PhraseArrayList.Count - 1
            k = 0
            ' k selects the source and str holds its Type label. Result_table and ImageName branch
            ' on these same labels, so the strings must stay identical in all three places.
            Do
                bRecExists = False
                If k = 0 Then
                    Dtres = objSearch.Match_Node_Result(NodeList, PhraseArrayList(i))
                    str = "Nodes"

                ElseIf k = 1 Then
                    Dtres = objSearch.Match_Doc_Result(NodeList, PhraseArrayList(i))
                    str = "Documents"
                ElseIf k = 2 Then
                    Dtres = objSearch.Match_Tab_Result(NodeList, PhraseArrayList(i))
                    str = "Tables"
                ElseIf k = 3 Then
                    ' Runs after k = 2 in the same pass, so tables matched by this phrase are
                    ' already in TempArrayList.
                    Dtres = objSearch.Match_MMData_Result(TempArrayList, PhraseArrayList(i))
                    str = "TablesData"
                End If

                For j As Integer = 0 To Dtres.Rows.Count - 1
                    For x = 0 To PhraseTable.Rows.Count - 1
                        ' Column 0 of every result set is used as the id and column 1 as the
                        ' description, whatever the source. A match needs both the id and the Type
                        ' label to agree.
                        If PhraseTable.Rows(x).Item("ResultId") = Dtres.Rows(j).Item(0) And PhraseTable.Rows(x).Item("Type") = str Then
                            bRecExists = True
                            PhraseTable.Rows(x).Item("Desc") = Dtres.Rows(j).Item(1)
                            ' The scan does not stop at the first hit, but the insert path keeps
                            ' one row per pair, so at most one row here can match.
                            PhraseTable.Rows(x).Item("PhrasePoint") = PhraseTable.Rows(x).Item("PhrasePoint") + 3
                            PhraseTable.AcceptChanges()

                        End If
                    Next
                    ' The flag is only reset per source at the top of the Do loop, so the Else
                    ' branch clears it to let the next result row start unmatched.
                    If bRecExists = False Then
                        DRRES = PhraseTable.NewRow
                        DRRES.Item("ResultId") = Dtres.Rows(j).Item(0)
                        DRRES.Item("Desc") = Dtres.Rows(j).Item(1)
                        If k = 0 Then
                            DRRES("Node_Type") = Dtres.Rows(j).Item("Node_Type")
                            DRRES("Node_Synopsis") = Dtres.Rows(j).Item("Synopsis")
                        ElseIf k = 1 Then
                            DRRES.Item("Doc_Ref") = Dtres.Rows(j).Item("Doc_Ref")
                            DRRES.Item("Doc_Type") = Dtres.Rows(j).Item("Doc_Type")
                            DRRES.Item("Doc_Status") = Dtres.Rows(j).Item("Doc_Status")
                            DRRES.Item("Version") = Dtres.Rows(j).Item("Version")
                            DRRES.Item("Submission_Date") = Dtres.Rows(j).Item("Submission_Date")
                            DRRES.Item("Doc_Synopsis") = Dtres.Rows(j).Item("Synopsis")
                        ElseIf k = 2 Then
                            DRRES.Item("Multi_Rec") = Dtres.Rows(j).Item("Multi_Rec")
                            DRRES.Item("Sharable") = Dtres.Rows(j).Item("Sharable")
                            DRRES.Item("Tab_Synopsis") = Dtres.Rows(j).Item("Synopsis")
                            ' Only tables new to PhraseTable are recorded here. That is enough,
                            ' because table rows come only from this branch, so an existing table
                            ' row was recorded when it was created.
                            TempArrayList.Add(Dtres.Rows(j).Item(0))
                        ElseIf k = 3 Then
                            DRRES.Item("Timeperiod") = Dtres.Rows(j).Item("Timeperiod")
                            DRRES.Item("Id") = Dtres.Rows(j).Item("Id")
                        End If
                        DRRES.Item("Type") = str
                        DRRES.Item("PhrasePoint") = 3
                        PhraseTable.Rows.Add(DRRES)
                        PhraseTable.AcceptChanges()

                    Else : bRecExists = False
                    End If

                Next
                k = k + 1

            Loop Until k > 3


        Next
    End Sub

    ''' <summary>
    ''' Scores WordArrayList the same way Cal_PharasePoint scores phrases, but each hit is worth 1,
    ''' matching the 1 point per word in TotalPoint. It keeps its own TempArrayList, so table-data
    ''' searches for words look only in tables matched by words.
    ''' </summary>
    Protected Sub Cal_WordPoint(ByVal SearchString As ArrayList)
        Dim DRRES As DataRow
        Dim Dtres As DataTable
        Dim TempArrayList As New ArrayList
        WordTable = New DataTable
        Dim bRecExists As Boolean
        Dim str As String
        Dim i, k, x As Integer
        WordTable.Columns.Add("ResultId", GetType(System.String))
        WordTable.Columns.Add("Desc", GetType(System.String))
        WordTable.Columns.Add("Multi_Rec", GetType(System.String))
        WordTable.Columns.Add("Sharable", GetType(System.String))
        WordTable.Columns.Add("Tab_Synopsis", GetType(System.String))
        WordTable.Columns.Add("Node_Type", GetType(System.String))
        WordTable.Columns.Add("Node_Synopsis", GetType(System.String))
        WordTable.Columns.Add("Doc_Ref", GetType(System.String))
        WordTable.Columns.Add("Doc_Type", GetType(System.String))
        WordTable.Columns.Add("Doc_Status", GetType(System.String))
        WordTable.Columns.Add("Version", GetType(System.String))
        WordTable.Columns.Add("Doc_Synopsis", GetType(System.String))
        WordTable.Columns.Add("Timeperiod", GetType(System.String))
        WordTable.Columns.Add("Id", GetType(System.String))
        WordTable.Columns.Add("Type", GetType(System.String))
        WordTable.Columns.Add("WordPoint", GetType(System.Int32))
        WordTable.Columns.Add("Submission_Date", GetType(System.DateTime))

        For i = 0 To WordArrayList.Count - 1
            k = 0
            Do
                bRecExists = False
                If k = 0 Then
                    Dtres = objSearch.Match_Node_Result(NodeList, WordArrayList(i))
                    str = "Nodes"

                ElseIf k = 1 Then
                    Dtres = objSearch.Match_Doc_Result(NodeList, WordArrayList(i))
                    str = "Documents"
                ElseIf k = 2 Then
                    Dtres = objSearch.Match_Tab_Result(NodeList, WordArrayList(i))
                    str = "Tables"
                ElseIf k = 3 Then
                    Dtres = objSearch.Match_MMData_Result(TempArrayList, WordArrayList(i))
                    str = "TablesData"
                End If


                For j As Integer = 0 To Dtres.Rows.Count - 1
                    For x = 0 To WordTable.Rows.Count - 1
                        If WordTable.Rows(x).Item("ResultId") = Dtres.Rows(j).Item(0) And WordTable.Rows(x).Item("Type") = str Then
                            bRecExists = True
                            WordTable.Rows(x).Item("Desc") = Dtres.Rows(j).Item(1)
                            ' Example: if BUDGET and COST both match node 12, its WordPoint goes
                            ' from 1 to 2.
                            WordTable.Rows(x).Item("WordPoint") = WordTable.Rows(x).Item("WordPoint") + 1
                            WordTable.AcceptChanges()

                        End If
                    Next
                    If bRecExists = False Then
                        DRRES = WordTable.NewRow
                        DRRES.Item("ResultId") = Dtres.Rows(j).Item(0)
                        DRRES.Item("Desc") = Dtres.Rows(j).Item(1)
                        If k = 0 Then
                            DRRES("Node_Type") = Dtres.Rows(j).Item("Node_Type")
                            DRRES("Node_Synopsis") = Dtres.Rows(j).Item("Synopsis")
                        ElseIf k = 1 Then
                            DRRES.Item("Doc_Ref") = Dtres.Rows(j).Item("Doc_Ref")
                            DRRES.Item("Doc_Type") = Dtres.Rows(j).Item("Doc_Type")
                            DRRES.Item("Doc_Status") = Dtres.Rows(j).Item("Doc_Status")
                            DRRES.Item("Version") = Dtres.Rows(j).Item("Version")
                            DRRES.Item("Doc_Synopsis") = Dtres.Rows(j).Item("Synopsis")
                            DRRES.Item("Submission_Date") = Dtres.Rows(j).Item("Submission_Date")
                        ElseIf k = 2 Then
                            DRRES.Item("Multi_Rec") = Dtres.Rows(j).Item("Multi_Rec")
                            DRRES.Item("Sharable") = Dtres.Rows(j).Item("Sharable")
                            DRRES.Item("Tab_Synopsis") = Dtres.Rows(j).Item("Synopsis")
                            TempArrayList.Add(Dtres.Rows(j).Item(0))
                        ElseIf k = 3 Then
                            DRRES.Item("Timeperiod") = Dtres.Rows(j).Item("Timeperiod")
                            DRRES.Item("Id") = Dtres.Rows(j).Item("Id")
                        End If
                        DRRES.Item("Type") = str
                        DRRES.Item("WordPoint") = 1
                        WordTable.Rows.Add(DRRES)
                        WordTable.AcceptChanges()

                    Else : bRecExists = False
                    End If
                Next
                k = k + 1

            Loop Until k > 3

        Next

    End Sub
    ''' <summary>
    ''' Merges WordTable and PhraseTable into DtResult keyed on ResultId and Type, and adds their
    ''' points together. Each total is turned into a percentage of TotalPoint, the rows are sorted
    ''' highest first, and rows at 25% or more are written as HTML into SearchResultdiv. It must run
    ''' after both scoring methods, since it reads both tables without checking them.
    ''' </summary>
    Protected Sub Result_table()

        Dim DtResult As DataTable
        Dim DRRES As DataRow
        Dim PointFound As Boolean
        Dim SB As StringBuilder
        Dim RecFound As Boolean
        Dim i As Integer
        SB = New StringBuilder
        DtResult = New DataTable
        DtResult.Columns.Add("ResultId", GetType(System.String))
        DtResult.Columns.Add("Point", GetType(System.Int32))
        DtResult.Columns.Add("Percentage", GetType(System.Double))
        DtResult.Columns.Add("Desc", GetType(System.String))
        DtResult.Columns.Add("Multi_Rec", GetType(System.String))
        DtResult.Columns.Add("Sharable", GetType(System.String))
        DtResult.Columns.Add("Tab_Synopsis", GetType(System.String))
        DtResult.Columns.Add("Node_Type", GetType(System.String))
        DtResult.Columns.Add("Node_Synopsis", GetType(System.String))
        DtResult.Columns.Add("Doc_Ref", GetType(System.String))
        DtResult.Columns.Add("Doc_Type", GetType(System.String))
        DtResult.Columns.Add("Doc_Status", GetType(System.String))
        DtResult.Columns.Add("Version", GetType(System.String))
        DtResult.Columns.Add("Doc_Synopsis", GetType(System.String))
        DtResult.Columns.Add("Timeperiod", GetType(System.String))
        DtResult.Columns.Add("Id", GetType(System.String))
        DtResult.Columns.Add("Type", GetType(System.String))
        DtResult.Columns.Add("Submission_Date", GetType(System.DateTime))
        ' Word rows are copied first so that the phrase pass below can add into them instead of
        ' creating duplicates.
        For i = 0 To WordTable.Rows.Count - 1
            DRRES = DtResult.NewRow
            DRRES("ResultId") = WordTable.Rows(i).Item("ResultId")
            DRRES("Point") = WordTable.Rows(i).Item("WordPoint")
            DRRES("Desc") = WordTable.Rows(i).Item("Desc")
            DRRES("Multi_Rec") = WordTable.Rows(i).Item("Multi_Rec")
            DRRES("Sharable") = WordTable.Rows(i).Item("Sharable")
            DRRES("Tab_Synopsis") = WordTable.Rows(i).Item("Tab_Synopsis")
            DRRES("Node_Type") = WordTable.Rows(i).Item("Node_Type")
            DRRES("Node_Synopsis") = WordTable.Rows(i).Item("Node_Synopsis")
            DRRES("Doc_Ref") = WordTable.Rows(i).Item("Doc_Ref")
            DRRES("Doc_Type") = WordTable.Rows(i).Item("Doc_Type")
            DRRES("Doc_Status") = WordTable.Rows(i).Item("Doc_Status")
            DRRES("Version") = WordTable.Rows(i).Item("Version")
            DRRES("Doc_Synopsis") = WordTable.Rows(i).Item("Doc_Synopsis")
            DRRES("Timeperiod") = WordTable.Rows(i).Item("Timeperiod")
            DRRES("Id") = WordTable.Rows(i).Item("Id")
            DRRES("Type") = WordTable.Rows(i).Item("Type")
            DRRES("Submission_Date") = WordTable.Rows(i).Item("Submission_Date")
            DtResult.Rows.Add(DRRES)
            DtResult.AcceptChanges()
        Next

        For i = 0 To PhraseTable.Rows.Count - 1
            For j As Integer = 0 To DtResult.Rows.Count - 1
                ' Every matching row receives the phrase points, and PointFound records that at
                ' least one did.
                If DtResult.Rows(j).Item("ResultId") = PhraseTable.Rows(i).Item("ResultId") And DtResult.Rows(j).Item("Type") = PhraseTable.Rows(i).Item("Type") Then
                    PointFound = True
                    DtResult.Rows(j).Item("Point") = DtResult.Rows(j).Item("Point") + PhraseTable.Rows(i).Item("PhrasePoint")
                    DtResult.AcceptChanges()

                End If
            Next
            ' PointFound is cleared only after a match, so it is False again before the next
            ' phrase row. A hit found only by phrases becomes a new row.
            If PointFound = False Then
                DRRES = DtResult.NewRow
                DRRES("ResultId") = PhraseTable.Rows(i).Item("ResultId")
                DRRES("Point") = PhraseTable.Rows(i).Item("PhrasePoint")
                DRRES("Desc") = PhraseTable.Rows(i).Item("Desc")
                DRRES("Multi_Rec") = PhraseTable.Rows(i).Item("Multi_Rec")
                DRRES("Sharable") = PhraseTable.Rows(i).Item("Sharable")
                DRRES("Tab_Synopsis") = PhraseTable.Rows(i).Item("Tab_Synopsis")
                DRRES("Node_Type") = PhraseTable.Rows(i).Item("Node_Type")
                DRRES("Node_Synopsis") = PhraseTable.Rows(i).Item("Node_Synopsis")
                DRRES("Doc_Ref") = PhraseTable.Rows(i).Item("Doc_Ref")
                DRRES("Doc_Type") = PhraseTable.Rows(i).Item("Doc_Type")
                DRRES("Doc_Status") = PhraseTable.Rows(i).Item("Doc_Status")
                DRRES("Version") = PhraseTable.Rows(i).Item("Version")
                DRRES("Doc_Synopsis") = PhraseTable.Rows(i).Item("Doc_Synopsis")
                DRRES("Timeperiod") = PhraseTable.Rows(i).Item("Timeperiod")
                DRRES("Id") = PhraseTable.Rows(i).Item("Id")
                DRRES("Type") = PhraseTable.Rows(i).Item("Type")
                DRRES("Submission_Date") = PhraseTable.Rows(i).Item("Submission_Date")
                DtResult.Rows.Add(DRRES)
                DtResult.AcceptChanges()

            Else : PointFound = False
            End If

        Next

        For i = 0 To DtResult.Rows.Count - 1
            ' Example with TotalPoint 5: a document matched by the phrase (3) and by one word (1)
            ' has Point 4, which is 80%. A node matched only by COST has Point 1, which is 20%,
            ' and the 25% cut below hides it.
            DtResult.Rows(i).Item("Percentage") = (DtResult.Rows(i).Item("Point") * 100) / TotalPoint
        Next
        DtResult.DefaultView.Sort = "Percentage DESC"
        ' Setting Sort changes only the view. ToTable copies the rows in view order, so the loop
        ' below walks them from highest to lowest percentage.
        DtResult = DtResult.DefaultView.ToTable

        DtResult.AcceptChanges()

        SB.Append("<table >")
        RecFound = False
        If DtResult.Rows.Count > 0 Then
            For i = 0 To DtResult.Rows.Count - 1
                ' Rows under 25% are left out. If none reach the cut, RecFound stays False and the
                ' no-match row is written instead.
                If DtResult.Rows(i).Item("Percentage") >= 25 Then
                    RecFound = True
                    If DtResult.Rows(i).Item("Type") = "Tables" Then
                        ' Each row value on this line goes through HtmlText before it enters the
                        ' markup. CInt rounds the percentage to a whole number, taking the even
                        ' neighbour on an exact .5, so 62.5 shows as 62.
                        SB.Append("<tr><td width='2%'><img src='../images/" & ImageName("Tables") & "' width='16' height='13'  style='border:0;' /></td><td><a href='../Table/AddNewTableDefinition.aspx?RefNo=" & HtmlText(DtResult.Rows(i).Item("ResultId")) & "' class='searchLink' title='" & HtmlText(Synopsis(DtResult.Rows(i).Item("Tab_Synopsis"))) & "'>TABLE (" & HtmlText(DtResult.Rows(i).Item("ResultId")) & ")- " & HtmlText(DtResult.Rows(i).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(DtResult.Rows(i).Item("Percentage")) & "%</td></tr>")
                        ' Any value other than Y is shown as No or Single Record.
                        SB.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'>Sharable=" & IIf((DtResult.Rows(i).Item("Sharable") = "Y"), "Yes", "No") & ", Record Type=" & IIf((DtResult.Rows(i).Item("Multi_Rec") = "Y"), "Multi Record", "Single Record") & "</td></tr>")
                    ElseIf DtResult.Rows(i).Item("Type") = "Nodes" Then

                        ' For nodes, the link text shows Node_Type, and Desc goes on the second
                        ' row.
                        SB.Append("<tr><td width='2%'><img src='../images/" & ImageName("Nodes") & "' width='16' height='13'  style='border:0;' /></td><td ><a href='../nodes/nodesproperties.aspx?nodeid=" & HtmlText(DtResult.Rows(i).Item("ResultId")) & "' class='searchLink' title='" & HtmlText(Synopsis(DtResult.Rows(i).Item("Node_Synopsis"))) & "'>NODE (" & HtmlText(DtResult.Rows(i).Item("ResultId")) & ")- " & HtmlText(DtResult.Rows(i).Item("Node_Type")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(DtResult.Rows(i).Item("Percentage")) & "%</td></tr>")
                        SB.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'>" & HtmlText(DtResult.Rows(i).Item("Desc")) & "</td></tr>")
                    ElseIf DtResult.Rows(i).Item("Type") = "TablesData" Then
                        ' Table-data hits link to a fixed page and carry no title attribute. The
                        ' text shows the table id, Desc, Timeperiod and Id.
                        SB.Append("<tr><td width='2%'><img src='../images/" & ImageName("TablesData") & "' width='16' height='13'  style='border:0;' /></td><td ><a href='../PageUnderConstruction.aspx' class='searchLink' >TABLE DATA (" & HtmlText(DtResult.Rows(i).Item("ResultId")) & "," & HtmlText(DtResult.Rows(i).Item("Desc")) & ")- " & HtmlText(DtResult.Rows(i).Item("Timeperiod")) & "- " & HtmlText(DtResult.Rows(i).Item("Id")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(DtResult.Rows(i).Item("Percentage")) & "%</td></tr>")

                    Else
                        ' Any Type not handled above is rendered as a document, with its icon and
                        ' label chosen from Doc_Type through ImageName and DocumentType.
                        SB.Append("<tr><td width='2%'><img src='../images/" & ImageName(DtResult.Rows(i).Item("Doc_Type")) & "' width='16' height='13'  style='border:0;' /></td><td ><a href='../Document/DocumentProperties.aspx?RefNo=" & HtmlText(DtResult.Rows(i).Item("ResultId")) & "' class='searchLink' title='" & HtmlText(Synopsis(DtResult.Rows(i).Item("Doc_Synopsis"))) & "'>") : SB.Append(DocumentType(DtResult.Rows(i).Item("Doc_Type"))) : SB.Append("(" & HtmlText(DtResult.Rows(i).Item("ResultId")) & ")- " & HtmlText(DtResult.Rows(i).Item("Desc")) & " (" & HtmlText(DtResult.Rows(i).Item("Doc_Ref")) & ") ") : SB.Append("</a></td><td align='right' width='2%' class='gText'>" & CStr(CInt(DtResult.Rows(i).Item("Percentage"))) & "%</td></tr>")

                        SB.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'> Version : " & HtmlText(DtResult.Rows(i).Item("Version")))
                        ' The submission date is added only when present, in its default string
                        ' form.
                        If IsDBNull(DtResult.Rows(i).Item("Submission_Date")) = False Then : SB.Append("- Submitted on " & DtResult.Rows(i).Item("Submission_Date"))
                        End If
                        ' Each known status letter maps to one fixed phrase, and any other letter
                        ' adds nothing.
                        If DtResult.Rows(i).Item("Doc_Status") = "I" Then
                            SB.Append("- Checked In")
                        ElseIf DtResult.Rows(i).Item("Doc_Status") = "O" Then
                            SB.Append("- Checked out")
                        ElseIf DtResult.Rows(i).Item("Doc_Status") = "H" Then
                            SB.Append("- Hidden")
                        ElseIf DtResult.Rows(i).Item("Doc_Status") = "D" Then
                            SB.Append("- Deleted")
                        ElseIf DtResult.Rows(i).Item("Doc_Status") = "N" Then
                            SB.Append("- New document being created")
                        ElseIf DtResult.Rows(i).Item("Doc_Status") = "R" Then
                            SB.Append("- Pending Review")
                        ElseIf DtResult.Rows(i).Item("Doc_Status") = "A" Then
                            SB.Append("- Pending Approval")
                        ElseIf DtResult.Rows(i).Item("Doc_Status") = "C" Then
                            SB.Append("- Complete")

                        End If
                        SB.Append("</td></tr>")
                    End If
                End If

            Next
        End If
        If RecFound = False Then
            SB.Append("<tr><td class='gText' >ERROR: No items matching search criteria</td></tr>")
        End If
        SB.Append("</table>")

        ' The finished table replaces the div's content in a single assignment.
        SearchResultdiv.InnerHtml = SB.ToString

    End Sub
    ''' <summary>
    ''' Maps a document type code to the label written before the document id. An empty code gives
    ''' ALL, and an unlisted code gives an empty label. Each later test compares the string with a
    ''' number, which makes VB convert the string to a number, so text that is neither empty nor
    ''' numeric throws.
    ''' </summary>
    Private Function DocumentType(ByVal Doc_Type As String) As String
        Dim str As String
        str = ""
        If Doc_Type = "" Then
            str = "ALL"
        ElseIf Doc_Type = 1 Then
            str = "WORD"
        ElseIf Doc_Type = 2 Then
            str = "EXCEL"
        ElseIf Doc_Type = 3 Then
            str = "POWERPOINT"
        ElseIf Doc_Type = 4 Then
            str = "GRAPHICS"
        ElseIf Doc_Type = 5 Then
            str = "PROJECT PLAN"
        ElseIf Doc_Type = 6 Then
            str = "ACCESS DATABASE"
        ElseIf Doc_Type = 7 Then
            str = "SCRIPTS"
        ElseIf Doc_Type = 8 Then
            str = "VISIOS"
        ElseIf Doc_Type = 9 Then
            str = "MIND MAPS"
        ElseIf Doc_Type = 10 Then
            str = "CSV/TEXT"
        ElseIf Doc_Type = 11 Then
            str = "XML"
        ElseIf Doc_Type = 12 Then
            str = "HTML"
        ElseIf Doc_Type = 13 Then
            str = "ZIP"
        ElseIf Doc_Type = 14 Then
            str = "PDF"
        ElseIf Doc_Type = 15 Then
            str = "Movie Files"
        ElseIf Doc_Type = 16 Then
            str = "Sound Files"
        ElseIf Doc_Type = 17 Then
            str = "Database Backups"
        ElseIf Doc_Type = 18 Then
            str = "Autocad Images"
        ElseIf Doc_Type = 99 Then
            str = "OTHER"
        ElseIf Doc_Type = "" Then
            str = "ALL"

        End If
        Return str

    End Function

    ''' <summary>
    ''' Converts any value to text, with DBNull becoming an empty string, and HTML-encodes it.
    ''' Apostrophes are encoded too, because the markup built on this page quotes its attributes
    ''' with single quotes.
    ''' </summary>
    Private Function HtmlText(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value)).Replace("'", "&#39;")
    End Function

    ''' <summary>
    ''' Returns the synopsis, or the literal text Nothing when it is DBNull or empty, so the link
    ''' title always has some text. The values come from DataRow items, where an absent value is
    ''' DBNull; a VB Nothing would throw at ToString.
    ''' </summary>
    Private Function Synopsis(ByVal synopsys) As String
        Dim str As String
        str = "Nothing"
        If IsDBNull(synopsys) = False Then
            If synopsys.ToString.Length > 0 Then
                str = synopsys
            End If

        End If
        Return str

    End Function

    ''' <summary>
    ''' Picks the icon file for a result. The three Type labels are tested first, so the same
    ''' function serves both Type labels and document codes. An empty code and most document codes
    ''' fall back to Document.ico. An unlisted value returns an empty name, which leaves the src
    ''' pointing at the images folder itself.
    ''' </summary>
    Private Function ImageName(ByVal ResultType) As String
        Dim str As String
        str = ""
        If ResultType = "Tables" Then
            str = "Table.gif"
        ElseIf ResultType = "TablesData" Then
            str = "DatabaseTable.ico"
        ElseIf ResultType = "Nodes" Then
            str = "InsertColumn.ico"
        ElseIf ResultType = "" Then
            str = "Document.ico"
        ElseIf ResultType = 1 Then
            str = "WordExport.ico"
        ElseIf ResultType = 2 Then
            str = "ExcelExport.ico"
        ElseIf ResultType = 3 Then
            str = "Document.ico"
        ElseIf ResultType = 4 Then
            str = "Document.ico"
        ElseIf ResultType = 5 Then
            str = "Document.ico"
        ElseIf ResultType = 6 Then
            str = "Document.ico"
        ElseIf ResultType = 7 Then
            str = "Document.ico"
        ElseIf ResultType = 8 Then
            str = "Document.ico"
        ElseIf ResultType = 9 Then
            str = "Document.ico"
        ElseIf ResultType = 10 Then
            str = "Document.ico"
        ElseIf ResultType = 11 Then
            str = "Document.ico"
        ElseIf ResultType = 12 Then
            str = "HtmlDocument.ico"
        ElseIf ResultType = 13 Then
            str = "winzip.ico"
        ElseIf ResultType = 14 Then
            str = "reader.ico"
        ElseIf ResultType = 15 Then
            str = "movie.ico"
        ElseIf ResultType = 16 Then
            str = "sound.ico"
        ElseIf ResultType = 17 Then
            str = "databasebackup.ico"
        ElseIf ResultType = 18 Then
            str = "autocad.ico"
        ElseIf ResultType = 99 Then
            str = "Document.ico"
        ElseIf ResultType = "" Then
            str = "Document.ico"

        End If
        Return str

    End Function

    ''' <summary>
    ''' Any unhandled exception on this page, including the conversions and queries above, sends the
    ''' browser to the shared exception page instead of showing the error.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
