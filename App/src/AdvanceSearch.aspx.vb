' Runs a weighted keyword search for the signed-in user over nodes, documents, table definitions
' and table data, and renders the hits as an HTML table. On every postback Page_Load calls
' txtSearchStringTextChanged. That method splits the input into quoted phrases and single words,
' gathers the nodes and tables the user may reach, and picks result kinds from the checkboxes. It
' then scores matches at 3 points per phrase hit in PhraseTable and 1 per word hit in WordTable.
' Result_table merges both tables by result identity, turns each score into a percentage of the
' best possible score, and writes rows at 25 percent or more into AdvancedSearchdiv. The scoring
' methods share page fields set earlier in that sequence, so they must run in the order
' txtSearchStringTextChanged calls them.
Imports System.Text

Partial Class Searches_AdvanceSearch
    Inherits System.Web.UI.Page

    Protected TableNo As Integer
    ''' <summary>
    ''' Connection string read from app settings on each load and handed to the three helper objects
    ''' built in Page_Load.
    ''' </summary>
    Dim con As String
    ''' <summary>
    ''' Integer form of the authenticated user name; it keys the grant and ownership lookups in
    ''' NodesIAccess.
    ''' </summary>
    Dim UserID As Integer
    ''' <summary>
    ''' Provider name from app settings; besides building the helpers, it decides whether the search
    ''' text is uppercased.
    ''' </summary>
    Dim Provider As String
    Dim objSearch As MM_Searches.Search
    Dim OCommon As MM_CommonFunctions.CommonFunctions
    Dim ONodes As MM_Nodes.Nodes

    ''' <summary>
    ''' Search text after apostrophe doubling, and after uppercasing on non-Oracle providers.
    ''' </summary>
    Dim SearchString As String
    ''' <summary>
    ''' Quoted phrases and unquoted non-stop words, rebuilt by Make_SearchString on each search;
    ''' phrases weigh 3 points and words 1.
    ''' </summary>
    Dim PhraseArrayList As ArrayList
    Dim WordArrayList As ArrayList
    ''' <summary>
    ''' Distinct node numbers the user can reach, filled by NodesIAccess; it is created with the
    ''' page instance, so it starts empty on every request.
    ''' </summary>
    Dim NodeNumList As New ArrayList
    ''' <summary>
    ''' Result kinds to query, in the order AddTypelist appends them; both scoring methods loop over
    ''' it for every term.
    ''' </summary>
    Dim TypeList As New ArrayList
    ''' <summary>
    ''' Per-term match tallies keyed by ResultId and Type, plus Timeperiod and Id for table data,
    ''' merged by Result_table.
    ''' </summary>
    Dim PhraseTable As DataTable
    Dim WordTable As DataTable
    ''' <summary>
    ''' Highest score a result could get from distinct terms: one per word plus three per phrase. It
    ''' divides each Point in Result_table, which only runs after this is checked to be greater than
    ''' zero.
    ''' </summary>
    Dim TotalPoint As Integer
    ''' <summary>
    ''' Mirror chkSynopsis and chkDeleted; passed to every match query except the table data one.
    ''' </summary>
    Dim SearchSynopsis As Boolean
    Dim IncludeDeleted As Boolean
    ''' <summary>
    ''' Value of the owner dropdown; -1 when the placeholder entry is selected.
    ''' </summary>
    Dim OwnedBy As Integer
    ''' <summary>
    ''' Node list text built from NodeNumList by MakeNodeList and passed to every match query except
    ''' the table data one.
    ''' </summary>
    Dim NodeList As String
    ''' <summary>
    ''' Table ids that the table data query searches: seeded from Sel_TableList, then extended with
    ''' table definitions matched by terms, so an id can appear more than once.
    ''' </summary>
    Dim tablist As New ArrayList
    ''' <summary>
    ''' Date bounds from the hidden fields, with their first two slash-separated parts swapped
    ''' before use.
    ''' </summary>
    Dim FDate As String
    Dim SDate As String
    ''' <summary>
    ''' Set by AddTypelist: SearchDocData when the document-data box is checked, SearchDocAndDocData
    ''' when it is checked together with a document box.
    ''' </summary>
    Dim SearchDocData As Boolean
    Dim SearchDocAndDocData As Boolean

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Identity.Name is converted implicitly to Integer, so a non-numeric name raises an error,
        ' which Page_Error turns into a redirect to the exception page.
        UserID = Page.User.Identity.Name
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        con = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        ' Helpers are rebuilt on every request from the same provider and connection settings;
        ' nothing about them is kept between postbacks.
        objSearch = New MM_Searches.Search(Provider, con)
        ONodes = New MM_Nodes.Nodes(Provider, con)
        OCommon = New MM_CommonFunctions.CommonFunctions(Provider, con)

        ' Call javascript function when clicking the checkboxes.
        chkTablesData.Attributes.Add("onclick", "checkTable()")
        chkTables.Attributes.Add("onclick", "checkTableData()")
        txtSearchString.Attributes.Add("onKeyPress", "OnKeyEnter(this)")
        ' Populate the data in controls.
        If IsPostBack = False Then
            ' The owner list is bound only on the first request; view state keeps its items and
            ' selection on later postbacks.
            FillDrpOwner()

            ' A search string left in session by another page pre-fills the box; clearing it
            ' afterwards keeps a later visit from reusing it.
            If Not IsNothing(Session("SearchString")) Then
                txtSearchString.Text = Session("SearchString").ToString
            End If
            Session("SearchString") = ""
        Else
            ' Every postback reruns the whole search from the current form values, whatever
            ' control caused it. The search handler therefore needs no body, and a Cancel click
            ' runs the search once before its redirect.
            Call txtSearchStringTextChanged()


        End If
    End Sub
#Region "Controls Populate Function"
    Private Sub FillDrpOwner()
        Dim dt As DataTable
        Dim dr As DataRow

        dt = objSearch.GetAllUser()

        ' The placeholder is filled by column position, so the query's first two columns must be
        ' the id and the name; otherwise FindByValue("-1") below returns Nothing and setting
        ' Selected fails.
        dr = dt.NewRow
        dr(0) = "-1"
        dr(1) = "--Select--"
        dt.Rows.InsertAt(dr, 0)

        drpOwner.DataSource = dt
        drpOwner.DataTextField = "USER_NAME"
        drpOwner.DataValueField = "USER_ID"
        drpOwner.DataBind()

        drpOwner.Items.FindByValue("-1").Selected = True
    End Sub
#End Region

    ''' <summary>
    ''' Searching runs from Page_Load on each postback, so this handler adds nothing beyond causing
    ''' the postback.
    ''' </summary>
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click

    End Sub

#Region "Calculate Point"

    ''' <summary>
    ''' Add the nodes the user can access to NodeNumList.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NodesIAccess()
        Dim dt, dt1 As DataTable
        Dim dr, dr1 As DataRow

        ' Add the nodes owned and granted to user to NoteList
        dt = OCommon.GetAllGrantedNodesForUser(UserID)
        ' A grant with GRANT_DOWN = "Y" covers the node and its whole subtree; any other value
        ' covers only the granted node.
        For Each dr In dt.Rows
            If dr.Item("GRANT_DOWN") = "Y" Then
                GetGrantedNodesDownLevel(dr.Item("GRANT_REF"))
            Else
                AddItemToList(dr.Item("GRANT_REF"))
            End If
        Next

        ' Add the node where user is owner and not deleted in Nodelist
        dt1 = ONodes.GetAllNodeThatIControl(UserID).Tables(0)
        ' Controlled nodes are added after the grants; AddItemToList skips numbers already
        ' present, so the list stays free of duplicates.
        For Each dr1 In dt1.Rows
            AddItemToList(dr1.Item("NODE_NUM"))
        Next
    End Sub

    ''' <summary>
    ''' Add the node and all nodes below it to NodeNumList.
    ''' </summary>
    ''' <param name="Node"></param>
    ''' <remarks></remarks>
    Private Sub GetGrantedNodesDownLevel(ByVal Node As Integer)
        Dim dt As DataTable
        Dim dr As DataRow

        ' The starting node is added before its children are queried. Each child row then adds
        ' NODE_FROM and recurses into NODE_To, so descendants are collected depth first. If the
        ' rows returned are 10 to 11 and then 11 to 12, a grant on 10 yields 10, 11, 12.
        AddItemToList(Node)
        dt = OCommon.SELECT_MMNODESTRUCTURE_CHILDNODES(Node, Nothing, False)
        For Each dr In dt.Rows
            AddItemToList(dr.Item("NODE_FROM"))
            GetGrantedNodesDownLevel(dr.Item("NODE_To"))
        Next
    End Sub

    ''' <summary>
    ''' Add the node number to NodeNumList if it is not in the list yet.
    ''' </summary>
    ''' <param name="NodeNumber"></param>
    ''' <remarks></remarks>
    Private Sub AddItemToList(ByVal NodeNumber As Integer)
        ' IndexOf compares boxed Integers by value, so each number is kept once; inserting at
        ' Count appends, which keeps first-seen order. The check is a linear scan of the list.
        If NodeNumList.IndexOf(NodeNumber) = -1 Then
            NodeNumList.Insert(NodeNumList.Count, NodeNumber)
        End If
    End Sub

    ''' <summary>
    '''Allocate value to Type Check list for including which are checked.
    ''' By pass that not check.
    ''' Document + Document Text + all Document Text
    ''' </summary>
    Private Function AddTypelist() As ArrayList

        ' Exactly one document kind is always added. AllDocumentText is added when both document
        ' boxes are checked and Documents when only chkDocuments is. DocumentText is added when
        ' chkDocuments is clear, even if no other box is checked.
        If chkDocuments.Checked Then
            If chkFullDocument.Checked Then
                TypeList.Add("AllDocumentText")
            Else
                TypeList.Add("Documents")
            End If
        Else
            TypeList.Add("DocumentText")
        End If

        ' Appending Tables before TablesData means tables matched for a term join tablist before
        ' the table data query for that same term runs.
        If chkNodes.Checked Then TypeList.Add("Nodes")
        If chkTables.Checked Then TypeList.Add("Tables")
        If chkTablesData.Checked Then TypeList.Add("TablesData")
        If chkDocData.Checked Then
            SearchDocData = True
            TypeList.Add("TableDocData")
        Else
            SearchDocData = False
        End If

        ' SearchDocAndDocData makes Cal_WordPoint stop adding to rows it has already recorded; it
        ' is true only when chkDocData is checked together with a document box.
        If chkDocData.Checked And (chkDocuments.Checked Or chkFullDocument.Checked) Then
            SearchDocAndDocData = True
        Else
            SearchDocAndDocData = False
        End If
        ' The returned list is the TypeList field itself, which both scoring methods read, so this
        ' must run once per request or the kinds would be appended again.
        Return TypeList

    End Function

    ''' <summary>
    ''' Explore the search string enter by user, and assign phrases to PhraseArrayList, single word to _ WordArrayList
    ''' </summary>
    ''' <param name="SearchString"></param>
    ''' <remarks></remarks>
    Protected Sub Make_SearchString(ByVal SearchString As String)


        ' OrigString keeps the full input so phrases can be stripped from it after the loop below
        ' has consumed SearchString.
        Dim OrigString As String = SearchString
        PhraseArrayList = New ArrayList
        WordArrayList = New ArrayList
        Dim FlagChk As Boolean
        Dim pos As Integer


        Dim StopWords() As String
        Dim AfterQuote As String

        ' Stop words are upper case and compared exactly with =, which lines up with the
        ' uppercased text that non-Oracle providers produce; the empty entry drops the blanks that
        ' repeated spaces leave after Split.
        StopWords = New String(12) {"THE", "ON", "AT", "IT", "IS", "A", "BY", "AND", "OR", "IN", "TO", "AS", ""}
        ' Get the Phrase in the Serach String
        Dim PosSec As Integer
        Dim j As Integer
        While SearchString.Length > 0
            pos = (SearchString.IndexOf(""""))
            If pos <> -1 Then
                ' Example: for "ab cd" ef, pos is 0, AfterQuote is ab cd" ef, PosSec is 5 and the phrase
                ' is ab cd.
                AfterQuote = SearchString.Substring(pos + 1, SearchString.Length - (pos + 1))
                PosSec = AfterQuote.IndexOf("""")
                If PosSec <> -1 Then
                    PhraseArrayList.Add(SearchString.Substring(pos + 1, PosSec))
                Else
                    ' An opening quote with no closing quote ends phrase extraction; that text,
                    ' quote included, then falls through to the word split.
                    Exit While
                End If

                ' The rest starts PosSec + pos + 3 characters in, skipping both quotes and the one
                ' character after the closing quote. For x "ab cd" ef, pos is 2 and PosSec is 5,
                ' so the text resumes at index 10 and gives ef.
                If (SearchString.Length - (PosSec + pos + 3)) > 0 Then
                    SearchString = SearchString.Substring(PosSec + pos + 3, SearchString.Length - (PosSec + pos + 3))
                Else
                    SearchString = ""
                End If
            Else
                Exit While
            End If
        End While

        'Remove the Phrase in Orgin String
        For j = 0 To PhraseArrayList.Count - 1
            ' Every quoted occurrence of a phrase is removed at once. A phrase quoted twice is
            ' stripped on the first pass yet still counted twice in PhraseArrayList.
            OrigString = OrigString.Replace("""" & PhraseArrayList(j) & """", "")
        Next

        ' Get the word in the Origin string and assign to Word Arraylist
        Dim SearchByWordList As Array = OrigString.Split(" ")

        ' Splitting on single spaces gives empty entries for leading, trailing or doubled spaces;
        ' these equal the empty stop word and are dropped below.
        FlagChk = False
        For i As Integer = 0 To SearchByWordList.Length - 1
            For y As Integer = 0 To StopWords.Length - 1
                If SearchByWordList(i) = StopWords(y) Then
                    FlagChk = True
                    Exit For
                End If
            Next
            ' A word is kept only if no stop word equals it; repeated words are kept, so each copy
            ' is queried and scored again.
            If FlagChk = False Then
                WordArrayList.Add(SearchByWordList(i))
            Else
                FlagChk = False
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Base on Phrase Arraylist to and Search String to find the matching result. 
    ''' Group the data to PhraseTable with Sum the point for each item.
    ''' </summary>
    ''' <param name="SearchString">Phrase Arraylist</param>
    ''' <remarks></remarks>
    Protected Sub Cal_PharasePoint(ByVal SearchString As ArrayList)
        Dim PhraseIndex, j, aa As Integer
        Dim dt As DataTable
        Dim FlagChk As Boolean
        Dim Type As String

        ' Columns cover every kind's fields; each row fills only the ones for its kind and leaves
        ' the rest DBNull.
        PhraseTable = New DataTable
        PhraseTable.Columns.Add("ResultId", GetType(String))
        PhraseTable.Columns.Add("Desc", GetType(String))
        PhraseTable.Columns.Add("Multi_Rec", GetType(String))
        PhraseTable.Columns.Add("Sharable", GetType(String))
        PhraseTable.Columns.Add("Tab_Synopsis", GetType(String))
        PhraseTable.Columns.Add("Node_Type", GetType(String))
        PhraseTable.Columns.Add("Node_Synopsis", GetType(String))
        PhraseTable.Columns.Add("Doc_Ref", GetType(String))
        PhraseTable.Columns.Add("Doc_Type", GetType(String))
        PhraseTable.Columns.Add("Doc_Status", GetType(String))
        PhraseTable.Columns.Add("Version", GetType(String))
        PhraseTable.Columns.Add("Doc_Synopsis", GetType(String))
        PhraseTable.Columns.Add("Timeperiod", GetType(String))
        PhraseTable.Columns.Add("Id", GetType(String))
        PhraseTable.Columns.Add("TABLENO", GetType(Integer))
        PhraseTable.Columns.Add("NODE_NO", GetType(Integer))
        PhraseTable.Columns.Add("NAME", GetType(String))
        PhraseTable.Columns.Add("Type", GetType(String))
        PhraseTable.Columns.Add("PhrasePoint", GetType(Integer))
        PhraseTable.Columns.Add("Submission_Date", GetType(Date))


        ' Reads PhraseArrayList and TypeList, so Make_SearchString and AddTypelist must already
        ' have run; each phrase and kind pair issues one query.
        For PhraseIndex = 0 To PhraseArrayList.Count - 1
            For j = 0 To TypeList.Count - 1
                FlagChk = False
                If TypeList(j) = "Nodes" Then
                    dt = objSearch.Match_Node_AdvResult(NodeList, PhraseArrayList(PhraseIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate) : Type = "Nodes"
                ElseIf TypeList(j) = "Documents" Or TypeList(j) = "TableDocData" Or TypeList(j) = "AllDocumentText" Or TypeList(j) = "DocumentText" Then
                    ' The two calls differ only in the eighth argument, which always equals
                    ' SearchDocData.
                    If SearchDocData = False Then
                        dt = objSearch.Match_Doc_AdvResult(NodeList, PhraseArrayList(PhraseIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate, False, TypeList(j), SearchDocAndDocData)
                    Else
                        dt = objSearch.Match_Doc_AdvResult(NodeList, PhraseArrayList(PhraseIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate, True, TypeList(j), SearchDocAndDocData)
                    End If
                    Type = "Documents"
                ElseIf TypeList(j) = "Tables" Then
                    dt = objSearch.Match_Tab_AdvResult(NodeList, PhraseArrayList(PhraseIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate) : Type = "Tables"
                ElseIf TypeList(j) = "TablesData" Then
                    ' Table data is searched within tablist instead of NodeList, and without the
                    ' synopsis, deleted, owner or date filters.
                    dt = objSearch.Match_MMData_AdvResult(tablist, PhraseArrayList(PhraseIndex)) : Type = "TablesData"
                End If

                ' Each returned row scores 3: an existing row with the same identity gains 3,
                ' otherwise a new row starts at 3. Column 0 of the query result is taken as
                ' ResultId.
                For i As Integer = 0 To dt.Rows.Count - 1
                    For aa = 0 To PhraseTable.Rows.Count - 1
                        If Type = "TablesData" Then
                            ' Table data rows can share a table number, so Timeperiod and ID are
                            ' compared as well to tell records apart. AndAlso means rows of other
                            ' kinds, whose Timeperiod and Id are DBNull, are never compared on
                            ' those columns.
                            If PhraseTable.Rows(aa).Item("Type") = Type AndAlso (PhraseTable.Rows(aa).Item("ResultId") = dt.Rows(i).Item(0) And PhraseTable.Rows(aa).Item("TimePeriod") = dt.Rows(i).Item("TimePeriod") And PhraseTable.Rows(aa).Item("ID") = dt.Rows(i).Item("ID")) Then

                                FlagChk = True
                                PhraseTable.Rows(aa).Item("PhrasePoint") = PhraseTable.Rows(aa).Item("PhrasePoint") + 3
                                PhraseTable.AcceptChanges()
                            End If
                        Else
                            ' Other kinds match on ResultId and Type alone, so the same ResultId
                            ' under two kinds stays as two rows.
                            If PhraseTable.Rows(aa).Item("ResultId") = dt.Rows(i).Item(0) And PhraseTable.Rows(aa).Item("Type") = Type Then

                                FlagChk = True
                                PhraseTable.Rows(aa).Item("PhrasePoint") = PhraseTable.Rows(aa).Item("PhrasePoint") + 3
                                PhraseTable.AcceptChanges()
                            End If
                        End If
                    Next aa

                    ' FlagChk is cleared after each source row, so it only records whether that
                    ' row met an existing one.
                    If FlagChk = False Then
                        Dim dr As DataRow
                        dr = PhraseTable.NewRow()
                        dr.Item("ResultId") = dt.Rows(i).Item(0)
                        dr.Item("Desc") = dt.Rows(i).Item(1)
                        If TypeList(j) = "Nodes" Then
                            dr.Item("Node_Type") = dt.Rows(i).Item("Node_Type")
                            dr.Item("Node_Synopsis") = dt.Rows(i).Item("Synopsis")
                        ElseIf TypeList(j) = "Documents" Or TypeList(j) = "TableDocData" Or TypeList(j) = "DocumentText" Or TypeList(j) = "AllDocumentText" Then
                            dr.Item("Doc_Ref") = dt.Rows(i).Item("Doc_Ref")
                            dr.Item("Doc_Type") = dt.Rows(i).Item("Doc_Type")
                            dr.Item("Doc_Status") = dt.Rows(i).Item("Doc_Status")
                            dr.Item("Version") = dt.Rows(i).Item("Version")
                            dr.Item("Doc_Synopsis") = dt.Rows(i).Item("Synopsis")
                            dr.Item("Submission_Date") = dt.Rows(i).Item("Submission_Date")
                            dr.Item("TABLENO") = dt.Rows(i).Item("TABLENO")
                        ElseIf TypeList(j) = "Tables" Then
                            dr.Item("Multi_Rec") = dt.Rows(i).Item("Multi_Rec")
                            dr.Item("Sharable") = dt.Rows(i).Item("Sharable")
                            dr.Item("Tab_Synopsis") = dt.Rows(i).Item("Synopsis")
                            ' A newly found table is added to tablist, so the TablesData query
                            ' later in this same phrase pass also searches it.
                            tablist.Add(dt.Rows(i).Item(0))
                        ElseIf TypeList(j) = "TablesData" Then
                            dr.Item("Timeperiod") = dt.Rows(i).Item("Timeperiod")
                            dr.Item("Id") = dt.Rows(i).Item("Id")
                            dr.Item("TABLENO") = dt.Rows(i).Item("TABLENO")
                            dr.Item("NODE_NO") = dt.Rows(i).Item("NODE_NO")
                            dr.Item("NAME") = dt.Rows(i).Item("NAME")
                        End If
                        dr.Item("Type") = Type
                        dr.Item("PhrasePoint") = 3
                        PhraseTable.Rows.Add(dr)

                        PhraseTable.AcceptChanges()
                    Else
                        FlagChk = False
                    End If
                Next i
            Next j

        Next PhraseIndex

    End Sub

    ''' <summary>
    ''' Base on Word Arraylist to and Search String to find the matching result. 
    ''' Group the data to WordTable with Sum the point for each item.
    ''' </summary>
    ''' <param name="SearchString">Word Arraylist</param>
    ''' <remarks></remarks>
    Protected Sub Cal_WordPoint(ByVal SearchString As ArrayList)

        Dim WordIndex, j, bb, N As Integer
        Dim dt As DataTable
        Dim FlagChk As Boolean
        Dim Type As String

        WordTable = New DataTable
        WordTable.Columns.Add("ResultId", GetType(String))
        WordTable.Columns.Add("Desc", GetType(String))
        WordTable.Columns.Add("Multi_Rec", GetType(String))
        WordTable.Columns.Add("Sharable", GetType(String))
        WordTable.Columns.Add("Tab_Synopsis", GetType(String))
        WordTable.Columns.Add("Node_Type", GetType(String))
        WordTable.Columns.Add("Node_Synopsis", GetType(String))
        WordTable.Columns.Add("Doc_Ref", GetType(String))
        WordTable.Columns.Add("Doc_Type", GetType(String))
        WordTable.Columns.Add("Doc_Status", GetType(String))
        WordTable.Columns.Add("Version", GetType(String))
        WordTable.Columns.Add("Doc_Synopsis", GetType(String))
        WordTable.Columns.Add("Timeperiod", GetType(String))
        WordTable.Columns.Add("Id", GetType(String))
        WordTable.Columns.Add("TABLENO", GetType(Integer))
        WordTable.Columns.Add("NODE_NO", GetType(Integer))
        WordTable.Columns.Add("NAME", GetType(String))
        WordTable.Columns.Add("Type", GetType(String))
        WordTable.Columns.Add("WordPoint", GetType(Integer))
        WordTable.Columns.Add("Submission_Date", GetType(Date))


        ' Same pass as Cal_PharasePoint but over WordArrayList: each hit is worth 1 point and
        ' results go to WordTable.
        For WordIndex = 0 To WordArrayList.Count - 1

            For j = 0 To TypeList.Count - 1
                FlagChk = False
                If TypeList(j) = "Nodes" Then
                    dt = objSearch.Match_Node_AdvResult(NodeList, WordArrayList(WordIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate) : Type = "Nodes"
                ElseIf TypeList(j) = "Documents" Or TypeList(j) = "TableDocData" Or TypeList(j) = "DocumentText" Or TypeList(j) = "AllDocumentText" Then

                    If SearchDocData = False Then
                        dt = objSearch.Match_Doc_AdvResult(NodeList, WordArrayList(WordIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate, False, TypeList(j), SearchDocAndDocData)
                    Else
                        dt = objSearch.Match_Doc_AdvResult(NodeList, WordArrayList(WordIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate, True, TypeList(j), SearchDocAndDocData)
                    End If
                    Type = "Documents"

                ElseIf TypeList(j) = "Tables" Then

                    dt = objSearch.Match_Tab_AdvResult(NodeList, WordArrayList(WordIndex), SearchSynopsis, IncludeDeleted, OwnedBy, FDate, SDate) : Type = "Tables"

                    ' Every table matched for a word is added to tablist before any TablesData
                    ' query for that word, not only tables new to WordTable; the new-row branch
                    ' below adds new ones again.
                    For N = 0 To dt.Rows.Count - 1

                        tablist.Add(dt.Rows(N).Item(0))

                    Next

                ElseIf TypeList(j) = "TablesData" Then
                    dt = objSearch.Match_MMData_AdvResult(tablist, WordArrayList(WordIndex)) : Type = "TablesData"
                End If

                For i As Integer = 0 To dt.Rows.Count - 1
                    For bb = 0 To WordTable.Rows.Count - 1
                        If Type = "TablesData" Then
                            If WordTable.Rows(bb).Item("Type") = Type AndAlso (WordTable.Rows(bb).Item("ResultId") = dt.Rows(i).Item(0) And WordTable.Rows(bb).Item("TimePeriod") = dt.Rows(i).Item("TimePeriod") And WordTable.Rows(bb).Item("ID") = dt.Rows(i).Item("ID")) Then
                                FlagChk = True
                                WordTable.Rows(bb).Item("WordPoint") = WordTable.Rows(bb).Item("WordPoint") + 1
                                WordTable.AcceptChanges()
                            End If
                        Else
                            If WordTable.Rows(bb).Item("ResultId") = dt.Rows(i).Item(0) And WordTable.Rows(bb).Item("Type") = Type Then

                                FlagChk = True

                                ' While SearchDocAndDocData is True, a non-table-data row matched
                                ' again keeps its current point, whether the match comes from
                                ' another document kind or a later word. For example, two words
                                ' that both match node 7 leave its WordPoint at 1, not 2.
                                If SearchDocAndDocData = True Then
                                    WordTable.Rows(bb).Item("WordPoint") = WordTable.Rows(bb).Item("WordPoint")
                                Else
                                    WordTable.Rows(bb).Item("WordPoint") = WordTable.Rows(bb).Item("WordPoint") + 1
                                End If
                                WordTable.AcceptChanges()
                            End If
                        End If
                    Next bb

                    If FlagChk = False Then
                        Dim dr As DataRow
                        dr = WordTable.NewRow()
                        dr.Item("ResultId") = dt.Rows(i).Item(0)
                        dr.Item("Desc") = dt.Rows(i).Item(1)
                        If TypeList(j) = "Nodes" Then
                            dr.Item("Node_Type") = dt.Rows(i).Item("Node_Type")
                            dr.Item("Node_Synopsis") = dt.Rows(i).Item("Synopsis")
                        ElseIf TypeList(j) = "Documents" Or TypeList(j) = "TableDocData" Or TypeList(j) = "DocumentText" Or TypeList(j) = "AllDocumentText" Then
                            dr.Item("Doc_Ref") = dt.Rows(i).Item("Doc_Ref")
                            dr.Item("Doc_Type") = dt.Rows(i).Item("Doc_Type")
                            dr.Item("Doc_Status") = dt.Rows(i).Item("Doc_Status")
                            dr.Item("Version") = dt.Rows(i).Item("Version")
                            dr.Item("Doc_Synopsis") = dt.Rows(i).Item("Synopsis")
                            dr.Item("Submission_Date") = dt.Rows(i).Item("Submission_Date")
                            dr.Item("TABLENO") = dt.Rows(i).Item("TABLENO")
                        ElseIf TypeList(j) = "Tables" Then
                            dr.Item("Multi_Rec") = dt.Rows(i).Item("Multi_Rec")
                            dr.Item("Sharable") = dt.Rows(i).Item("Sharable")
                            dr.Item("Tab_Synopsis") = dt.Rows(i).Item("Synopsis")
                            tablist.Add(dt.Rows(i).Item(0))

                        ElseIf TypeList(j) = "TablesData" Then
                            dr.Item("Timeperiod") = dt.Rows(i).Item("Timeperiod")
                            dr.Item("Id") = dt.Rows(i).Item("Id")
                            dr.Item("TABLENO") = dt.Rows(i).Item("TABLENO")
                            dr.Item("NODE_NO") = dt.Rows(i).Item("NODE_NO")
                            dr.Item("NAME") = dt.Rows(i).Item("NAME")

                        End If
                        dr.Item("Type") = Type
                        ' New rows start at 1, the weight of one word.
                        dr.Item("WordPoint") = 1
                        WordTable.Rows.Add(dr)
                        WordTable.AcceptChanges()
                    Else
                        FlagChk = False
                    End If

                Next i

            Next j
        Next WordIndex


    End Sub

    ''' <summary>
    ''' Add the item that appear in the search result in healfly and Summary that points
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Result_table() As String
        Dim i, aa, bb As Integer
        Dim NewRow As DataRow
        Dim FlagChk As Boolean
        Dim sb As New StringBuilder
        Dim ResultTable As DataTable

        ' ResultTable has the union of the two score tables' columns plus Point and Percentage.
        ResultTable = New DataTable
        ResultTable.Columns.Add("ResultId", GetType(String))
        ResultTable.Columns.Add("Point", GetType(Integer))
        ResultTable.Columns.Add("Percentage", GetType(Double))
        ResultTable.Columns.Add("Desc", GetType(String))
        ResultTable.Columns.Add("Multi_Rec", GetType(String))
        ResultTable.Columns.Add("Sharable", GetType(String))
        ResultTable.Columns.Add("Tab_Synopsis", GetType(String))
        ResultTable.Columns.Add("Node_Type", GetType(String))
        ResultTable.Columns.Add("Node_Synopsis", GetType(String))
        ResultTable.Columns.Add("Doc_Ref", GetType(String))
        ResultTable.Columns.Add("Doc_Type", GetType(String))
        ResultTable.Columns.Add("Doc_Status", GetType(String))
        ResultTable.Columns.Add("Version", GetType(String))
        ResultTable.Columns.Add("Doc_Synopsis", GetType(String))
        ResultTable.Columns.Add("Timeperiod", GetType(String))
        ResultTable.Columns.Add("TABLENO", GetType(Integer))
        ResultTable.Columns.Add("NODE_NO", GetType(Integer))
        ResultTable.Columns.Add("NAME", GetType(String))
        ResultTable.Columns.Add("Id", GetType(String))
        ResultTable.Columns.Add("Type", GetType(String))
        ResultTable.Columns.Add("Submission_Date", GetType(Date))
        ' Add all items in WordTable to ResultTable
        For i = 0 To WordTable.Rows.Count - 1

            ' Word rows are copied first, so each one starts with its word score as Point.
            NewRow = ResultTable.NewRow()
            NewRow("ResultId") = WordTable.Rows(i).Item("ResultId")
            NewRow("Point") = WordTable.Rows(i).Item("WordPoint")
            NewRow("Desc") = WordTable.Rows(i).Item("Desc")
            NewRow("Multi_Rec") = WordTable.Rows(i).Item("Multi_Rec")
            NewRow("Sharable") = WordTable.Rows(i).Item("Sharable")
            NewRow("Tab_Synopsis") = WordTable.Rows(i).Item("Tab_Synopsis")
            NewRow("Node_Type") = WordTable.Rows(i).Item("Node_Type")
            NewRow("Node_Synopsis") = WordTable.Rows(i).Item("Node_Synopsis")
            NewRow("Doc_Ref") = WordTable.Rows(i).Item("Doc_Ref")
            NewRow("Doc_Type") = WordTable.Rows(i).Item("Doc_Type")
            NewRow("Doc_Status") = WordTable.Rows(i).Item("Doc_Status")
            NewRow("Version") = WordTable.Rows(i).Item("Version")
            NewRow("Doc_Synopsis") = WordTable.Rows(i).Item("Doc_Synopsis")
            NewRow("Tableno") = WordTable.Rows(i).Item("Tableno")
            NewRow("NODE_NO") = WordTable.Rows(i).Item("NODE_NO")
            NewRow("Timeperiod") = WordTable.Rows(i).Item("Timeperiod")
            NewRow("Id") = WordTable.Rows(i).Item("Id")
            NewRow("Type") = WordTable.Rows(i).Item("Type")
            NewRow("NAME") = WordTable.Rows(i).Item("NAME")
            NewRow("Submission_Date") = WordTable.Rows(i).Item("Submission_Date")
            ResultTable.Rows.Add(NewRow)
            ResultTable.AcceptChanges()
        Next

        ' Add ADD point if phraseTable item is equal WordTable item or add PhrasePoint to ResultTable
        For aa = 0 To PhraseTable.Rows.Count - 1

            ' Each phrase row adds its PhrasePoint to every result row with the same identity,
            ' using the same identity rules as the scoring methods.
            For bb = 0 To ResultTable.Rows.Count - 1
                If ResultTable.Rows(bb).Item("Type") = "TablesData" Then
                    If ResultTable.Rows(bb).Item("Type") = PhraseTable.Rows(aa).Item("Type") AndAlso (ResultTable.Rows(bb).Item("ResultId") = PhraseTable.Rows(aa).Item(0) And ResultTable.Rows(bb).Item("TimePeriod") = PhraseTable.Rows(aa).Item("TimePeriod") And ResultTable.Rows(bb).Item("ID") = PhraseTable.Rows(aa).Item("ID")) Then
                        FlagChk = True
                        ResultTable.Rows(bb).Item("Point") = ResultTable.Rows(bb).Item("Point") + PhraseTable.Rows(aa).Item("PhrasePoint")
                        ResultTable.AcceptChanges()
                    End If
                Else
                    If ResultTable.Rows(bb).Item("ResultId") = PhraseTable.Rows(aa).Item("ResultId") And ResultTable.Rows(bb).Item("Type") = PhraseTable.Rows(aa).Item("Type") Then
                        FlagChk = True
                        ResultTable.Rows(bb).Item("Point") = ResultTable.Rows(bb).Item("Point") + PhraseTable.Rows(aa).Item("PhrasePoint")
                        ResultTable.AcceptChanges()

                    End If

                End If
            Next

            ' A phrase hit with no matching word hit becomes a new row whose Point is its phrase
            ' score.
            If FlagChk = False Then
                Dim drd As DataRow
                drd = ResultTable.NewRow()
                drd("ResultId") = PhraseTable.Rows(aa).Item("ResultId")
                drd("Point") = PhraseTable.Rows(aa).Item("PhrasePoint")
                drd("Desc") = PhraseTable.Rows(aa).Item("Desc")
                drd("Multi_Rec") = PhraseTable.Rows(aa).Item("Multi_Rec")
                drd("Sharable") = PhraseTable.Rows(aa).Item("Sharable")
                drd("Tab_Synopsis") = PhraseTable.Rows(aa).Item("Tab_Synopsis")
                drd("Node_Type") = PhraseTable.Rows(aa).Item("Node_Type")
                drd("Node_Synopsis") = PhraseTable.Rows(aa).Item("Node_Synopsis")
                drd("Doc_Ref") = PhraseTable.Rows(aa).Item("Doc_Ref")
                drd("Doc_Type") = PhraseTable.Rows(aa).Item("Doc_Type")
                drd("Doc_Status") = PhraseTable.Rows(aa).Item("Doc_Status")
                drd("Version") = PhraseTable.Rows(aa).Item("Version")
                drd("Doc_Synopsis") = PhraseTable.Rows(aa).Item("Doc_Synopsis")
                drd("Timeperiod") = PhraseTable.Rows(aa).Item("Timeperiod")
                drd("Id") = PhraseTable.Rows(aa).Item("Id")
                drd("Type") = PhraseTable.Rows(aa).Item("Type")
                drd("Tableno") = PhraseTable.Rows(aa).Item("Tableno")
                drd("NODE_NO") = PhraseTable.Rows(aa).Item("NODE_NO")
                drd("NAME") = PhraseTable.Rows(aa).Item("NAME")
                drd("Submission_Date") = PhraseTable.Rows(aa).Item("Submission_Date")
                ResultTable.Rows.Add(drd)
                ResultTable.AcceptChanges()
            Else
                FlagChk = False
            End If
        Next

        ' Calculate the percentage of each item in result table.
        For b As Integer = 0 To ResultTable.Rows.Count - 1
            ' Percentage is the score over TotalPoint. For the words REPORT and SALES plus one
            ' phrase, TotalPoint is 2 + 3 = 5, so an item hit by one word and the phrase has 4
            ' points, or 80 percent. A row matched more than once per term can pass 100.
            ResultTable.Rows(b).Item("Percentage") = (ResultTable.Rows(b).Item("Point") * 100) / TotalPoint
        Next
        ' Sort the Result table by percentage sum.
        ResultTable.DefaultView.Sort = "Percentage" & " DESC"
        ' ToTable copies the rows into a new table in the view's order, highest percentage first.
        ResultTable = ResultTable.DefaultView.ToTable()
        ResultTable.AcceptChanges()

        ' Create the Result table show on webpage and show only items that percentage >=25
        sb.Append("<table >")
        FlagChk = False
        If ResultTable.Rows.Count > 0 Then
            For i = 0 To ResultTable.Rows.Count - 1
                ' Only rows at 25 percent or more are rendered. With four words and no phrase, a
                ' single-word hit is exactly 25 and shows; with five words it is 20 and is hidden.
                If ResultTable.Rows(i).Item("Percentage") >= 25 Then
                    FlagChk = True
                    If ResultTable.Rows(i).Item("Type") = "Tables" Then
                        ' Data values go through Encode, and values placed in link query strings
                        ' go through QueryValue, before being joined into the markup; CInt rounds
                        ' the displayed percentage to a whole number.
                        sb.Append("<tr><td width='2%'><img src='../images/" & ImageName("Tables") & "' width='16' height='13'  style='border:0;' /></td><td" & "><a href='../Table/AddNewTableDefinition.aspx?RefNo=" & QueryValue(ResultTable.Rows(i).Item("ResultId")) & "' class='searchLink' title='" & Encode(Synopsis(ResultTable.Rows(i).Item("Tab_Synopsis"))) & "'>TABLE" & " (" & Encode(ResultTable.Rows(i).Item("ResultId")) & ")- " & Encode(ResultTable.Rows(i).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(i).Item("Percentage")) & "%</td></tr>")
                        ' Sharable and Multi_Rec read as Yes or Multi Record only for the exact
                        ' value Y.
                        sb.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'>Sharable=" & IIf(ResultTable.Rows(i).Item("Sharable") = "Y", "Yes", "No") & ", Record Type=" & IIf(ResultTable.Rows(i).Item("Multi_Rec") = "Y", "Multi Record", "Single Record") & "</td></tr>")
                    ElseIf ResultTable.Rows(i).Item("Type") = "Nodes" Then
                        sb.Append("<tr><td width='2%'><img src='../images/" & ImageName("Nodes") & "' width='16' height='13'  style='border:0;' /></td><td " & "><a href='../nodes/nodesproperties.aspx?nodeid=" & QueryValue(ResultTable.Rows(i).Item("ResultId")) & "' class='searchLink' title='" & Encode(Synopsis(ResultTable.Rows(i).Item("Node_Synopsis"))) & "'>NODE" & " (" & Encode(ResultTable.Rows(i).Item("ResultId")) & ")- " & Encode(ResultTable.Rows(i).Item("Node_Type")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(i).Item("Percentage")) & "%</td></tr>")
                        sb.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'>" & Encode(ResultTable.Rows(i).Item("Desc")) & "</td></tr>")
                    ElseIf ResultTable.Rows(i).Item("Type") = "TablesData" Then
                        ' Table data links carry the table number, record Id, Timeperiod and node
                        ' number that together identify the record; a DBNull NAME is shown as
                        ' empty text.
                        sb.Append("<tr><td width='2%'><img src='../images/" & ImageName("TablesData") & "' width='16' height='13'  style='border:0;' /></td><td " & "><a href='../table/editdatasheet.aspx?tableno=" & QueryValue(ResultTable.Rows(i).Item("tableno")) & "&ID=" & QueryValue(ResultTable.Rows(i).Item("Id")) & "&TimePeriod=" & QueryValue(ResultTable.Rows(i).Item("Timeperiod")) & "&NodeNo=" & QueryValue(ResultTable.Rows(i).Item("Node_No")) & "' class='searchLink' >TABLE DATA (" & Encode(ResultTable.Rows(i).Item("Tableno")) & ")- " & Encode(IIf(Not IsDBNull(ResultTable.Rows(i).Item("NAME")), ResultTable.Rows(i).Item("NAME"), "")) & "-" & Encode(ResultTable.Rows(i).Item("Timeperiod")) & "- " & Encode(ResultTable.Rows(i).Item("Id")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(i).Item("Percentage")) & "%</td></tr>")
                    Else
                        ' Any row that is not a table, node or table data row is a document. A
                        ' document with a table number links to the data-document page, and one
                        ' without links to the document properties page.
                        If Not IsDBNull(ResultTable.Rows(i).Item("TABLENO")) Then
                            sb.Append("<tr><td width='2%'><img src='../images/" & ImageName(ResultTable.Rows(i).Item("Doc_Type")) & "' width='16' height='13'  style='border:0;' /></td><td " & "><a href='../Document/DefineDataDocument.aspx?RefNo=" & QueryValue(ResultTable.Rows(i).Item("ResultId")) & "' class='searchLink' title='" & Encode(Synopsis(ResultTable.Rows(i).Item("Doc_Synopsis"))) & "'>")
                        Else
                            sb.Append("<tr><td width='2%'><img src='../images/" & ImageName(ResultTable.Rows(i).Item("Doc_Type")) & "' width='16' height='13'  style='border:0;' /></td><td " & "><a href='../Document/DocumentProperties.aspx?RefNo=" & QueryValue(ResultTable.Rows(i).Item("ResultId")) & "' class='searchLink' title='" & Encode(Synopsis(ResultTable.Rows(i).Item("Doc_Synopsis"))) & "'>")
                        End If
                        ' DocumentType turns the numeric Doc_Type into a label such as PDF.
                        sb.Append(DocumentType(ResultTable.Rows(i).Item("Doc_Type")))
                        sb.Append("(" & Encode(ResultTable.Rows(i).Item("ResultId")) & ")- " & Encode(ResultTable.Rows(i).Item("Desc")) & " (" & Encode(ResultTable.Rows(i).Item("Doc_Ref")) & ") ")
                        sb.Append("</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(i).Item("Percentage")) & "%</td></tr>")

                        sb.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'> Version : " & Encode(ResultTable.Rows(i).Item("Version")))
                        If Not IsDBNull(ResultTable.Rows(i).Item("Submission_Date")) Then
                            ' The date is appended through the default Date-to-String conversion,
                            ' so its format follows the server culture.
                            sb.Append("- Submitted on " & ResultTable.Rows(i).Item("Submission_Date"))
                        End If

                        ' Single-letter Doc_Status codes map to readable text; any other code adds
                        ' nothing after the version.
                        If ResultTable.Rows(i).Item("Doc_Status") = "I" Then
                            sb.Append("- Checked In")
                        ElseIf ResultTable.Rows(i).Item("Doc_Status") = "O" Then
                            sb.Append("- Checked out")
                        ElseIf ResultTable.Rows(i).Item("Doc_Status") = "H" Then
                            sb.Append("- Hidden")
                        ElseIf ResultTable.Rows(i).Item("Doc_Status") = "D" Then
                            sb.Append("- Deleted")
                        ElseIf ResultTable.Rows(i).Item("Doc_Status") = "N" Then
                            sb.Append("- New document being created")
                        ElseIf ResultTable.Rows(i).Item("Doc_Status") = "R" Then
                            sb.Append("- Pending Review")
                        ElseIf ResultTable.Rows(i).Item("Doc_Status") = "A" Then
                            sb.Append("- Pending Approval")
                        ElseIf ResultTable.Rows(i).Item("Doc_Status") = "C" Then
                            sb.Append("- Complete")
                        End If
                        sb.Append("</td></tr>")
                    End If
                End If
            Next
        End If
        ' FlagChk now means at least one row passed the 25 percent cut; if none did, the no-match
        ' message is shown instead.
        If FlagChk = False Then
            sb.Append("<tr><td class='gText' >ERROR: No items matching search criteria</td></tr>")
        End If
        sb.Append("</table>")
        AdvancedSearchdiv.InnerHtml = sb.ToString
        ' The markup goes straight into AdvancedSearchdiv; the function returns the string "0",
        ' which the caller does not use.
        Result_table = 0
    End Function

#End Region

#Region "Misc. functions"

    ''' <summary>
    ''' Turns any value into HTML-encoded text; Convert.ToString yields an empty string for DBNull
    ''' and Nothing, so empty columns render as blanks.
    ''' </summary>
    Private Function Encode(ByVal value As Object) As String
        ' Attributes in this markup are single-quoted, so apostrophes are encoded as &#39; on top
        ' of HtmlEncode.
        Return Server.HtmlEncode(Convert.ToString(value)).Replace("'", "&#39;")
    End Function

    ''' <summary>
    ''' URL-encodes a value for a query string, then HTML-encodes it because the link sits inside a
    ''' single-quoted href attribute.
    ''' </summary>
    Private Function QueryValue(ByVal value As Object) As String
        Return Encode(Server.UrlEncode(Convert.ToString(value)))
    End Function

    ''' <summary>
    ''' Return the Document type name regarding to Type value
    ''' </summary>
    ''' <param name="Doc_Type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DocumentType(ByVal Doc_Type As String) As String
        Dim strDoctype As String = ""

        ' Doc_Type arrives as text and is compared with numbers, so VB converts it to a number
        ' first; codes 1 to 18 and 99 have labels, and any other number gives an empty string.
        If Doc_Type = 1 Then
            strDoctype = "WORD"
        ElseIf Doc_Type = 2 Then
            strDoctype = "EXCEL"
        ElseIf Doc_Type = 3 Then
            strDoctype = "POWERPOINT"
        ElseIf Doc_Type = 4 Then
            strDoctype = "GRAPHICS"
        ElseIf Doc_Type = 5 Then
            strDoctype = "PROJECT PLAN"
        ElseIf Doc_Type = 6 Then
            strDoctype = "ACCESS DATABASE"
        ElseIf Doc_Type = 7 Then
            strDoctype = "SCRIPTS"
        ElseIf Doc_Type = 8 Then
            strDoctype = "VISIOS"
        ElseIf Doc_Type = 9 Then
            strDoctype = "MIND MAPS"
        ElseIf Doc_Type = 10 Then
            strDoctype = "CSV/TEXT"
        ElseIf Doc_Type = 11 Then
            strDoctype = "XML"
        ElseIf Doc_Type = 12 Then
            strDoctype = "HTML"
        ElseIf Doc_Type = 13 Then
            strDoctype = "ZIP"
        ElseIf Doc_Type = 14 Then
            strDoctype = "PDF"
        ElseIf Doc_Type = 15 Then
            strDoctype = "Movie Files"
        ElseIf Doc_Type = 16 Then
            strDoctype = "Sound Files"
        ElseIf Doc_Type = 17 Then
            strDoctype = "Database Backups"
        ElseIf Doc_Type = 18 Then
            strDoctype = "Autocad Images"
        ElseIf Doc_Type = 99 Then
            strDoctype = "OTHER"
        ElseIf Doc_Type = "" Then
            strDoctype = "ALL"
        End If

        Return strDoctype
    End Function

    ''' <summary>
    ''' Reurn synocsys if Synocsys is existing(different null)
    ''' </summary>
    ''' <param name="synopsys"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Synopsis(ByVal synopsys) As String
        ' Null or empty synopses come back as the literal word Nothing, which then shows as the
        ' link tooltip.
        Dim strSynopsys As String = "Nothing"
        If Not IsDBNull(synopsys) Then
            If synopsys.ToString.Length > 0 Then
                strSynopsys = synopsys
            End If
        End If
        Synopsis = strSynopsys
    End Function

    ''' <summary>
    ''' Return icon image name of result matching regarding to ResultType parameter
    ''' </summary>
    ''' <param name="ResultType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ImageName(ByVal ResultType) As String
        Dim file As String = ""
        ' The three named kinds are tested first, because comparing a word such as Tables with a
        ' number would need a numeric conversion that the text cannot pass. Doc_Type codes then
        ' choose an icon, with several sharing Document.ico, and any other value gives an empty
        ' file name.
        If ResultType = "Tables" Then
            file = "Table.gif"
        ElseIf ResultType = "TablesData" Then
            file = "DatabaseTable.ico"
        ElseIf ResultType = "Nodes" Then
            file = "InsertColumn.ico"
        ElseIf ResultType = 1 Then
            file = "WordExport.ico"
        ElseIf ResultType = 2 Then
            file = "ExcelExport.ico"
        ElseIf ResultType = 3 Then
            file = "Document.ico"
        ElseIf ResultType = 4 Then
            file = "Document.ico"
        ElseIf ResultType = 5 Then
            file = "Document.ico"
        ElseIf ResultType = 6 Then
            file = "Document.ico"
        ElseIf ResultType = 7 Then
            file = "Document.ico"
        ElseIf ResultType = 8 Then
            file = "Document.ico"
        ElseIf ResultType = 9 Then
            file = "Document.ico"
        ElseIf ResultType = 10 Then
            file = "Document.ico"
        ElseIf ResultType = 11 Then
            file = "Document.ico"
        ElseIf ResultType = 12 Then
            file = "HtmlDocument.ico"
        ElseIf ResultType = 13 Then
            file = "winzip.ico"
        ElseIf ResultType = 14 Then
            file = "reader.ico"
        ElseIf ResultType = 15 Then
            file = "movie.ico"
        ElseIf ResultType = 16 Then
            file = "sound.ico"
        ElseIf ResultType = 17 Then
            file = "databasebackup.ico"
        ElseIf ResultType = 18 Then
            file = "autocad.ico"
        ElseIf ResultType = 99 Then
            file = "Document.ico"
        ElseIf ResultType = "" Then
            file = "Document.ico"
        End If
        Return file
    End Function

    ''' <summary>
    ''' This checkbos are hide before user search.
    ''' When user click button Cancel after user click search, then redirect to AdvanceSearch page.
    ''' If search, then click on Cancel button, it only hide the search results, return back to criteria selecting pane.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' A posted value of 1 means a search had run on this page before this click.
        If Request.Form(hdnCancel.UniqueID) = "1" Then
            ' Page_Load has already rerun the search on this postback by the time this handler
            ' redirects.
            Response.Redirect("AdvanceSearch.aspx")
        Else
            Response.Redirect("../home.aspx")
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled error on the page redirects to the shared exception page, including a
        ' failed conversion of the user name, owner value or dates.
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub txtSearchStringTextChanged()
        ' Apostrophes are doubled, as in SQL string literals, before the text reaches the match
        ' queries; only non-Oracle providers also uppercase it, which lines up with the upper-case
        ' stop words.
        If Provider = "Oracle" Then
            SearchString = txtSearchString.Text.Replace("'", "''")
        Else
            SearchString = txtSearchString.Text.ToUpper.Replace("'", "''")
        End If

        ' Setting hdnCancel to 1 makes the next Cancel click post back 1, so Cancel returns to a
        ' fresh search page instead of home; the Search button is hidden once a search has run.
        hdnCancel.Value = 1
        btnSearch.Visible = False

        ' An empty search box skips everything below, so no query is issued and no result markup
        ' is written.
        If SearchString <> "" Then

            ' Explore the search string enter by the user to assign the single word to WordArrayList and PhraseArrayList
            Make_SearchString(SearchString)
            If chkSynopsis.Checked = True Then
                SearchSynopsis = True
            Else
                SearchSynopsis = False
            End If

            If chkDeleted.Checked = True Then
                IncludeDeleted = True
            Else
                IncludeDeleted = False
            End If

            ' SelectedValue is converted to Integer; the placeholder entry gives -1.
            OwnedBy = drpOwner.SelectedValue

            FDate = hdnFDate.Value
            SDate = hdnSDate.Value
            Dim FDateParts As Array
            Dim SDateParts As Array

            FDateParts = FDate.Split("/")
            SDateParts = SDate.Split("/")

            ' Non-empty dates have their first two slash-separated parts swapped, so a/b/c becomes
            ' b/a/c; a non-empty value with fewer than three parts fails here.
            If FDate <> "" Then FDate = FDateParts(1) & "/" & FDateParts(0) & "/" & FDateParts(2)
            If SDate <> "" Then SDate = SDateParts(1) & "/" & SDateParts(0) & "/" & SDateParts(2)

            ' For TOTAL "NET PROFIT" THE, Make_SearchString yields one phrase and one word, since
            ' THE is a stop word, so TotalPoint is 1 + 3 = 4. Input made only of stop words gives
            ' 0 and takes the message branch.
            TotalPoint = WordArrayList.Count + (PhraseArrayList.Count * 3)
            If TotalPoint > 0 Then
                Dim AccessTableList As DataTable
                Dim k As Integer

                ' The node set must come first, because MakeNodeList and Sel_TableList both read
                ' NodeNumList, and tablist is seeded with the tables Sel_TableList returns before
                ' scoring.
                Call NodesIAccess()

                NodeList = objSearch.MakeNodeList(NodeNumList)

                AccessTableList = objSearch.Sel_TableList(NodeNumList)

                For k = 0 To AccessTableList.Rows.Count - 1
                    tablist.Add(AccessTableList.Rows(k).Item(0))
                Next k

                ' AddTypelist fills TypeList and the two document-data flags that the scoring
                ' methods read, so it must precede them; both score tables must then exist before
                ' Result_table merges them.
                Call AddTypelist()

                Call Cal_PharasePoint(PhraseArrayList)
                Call Cal_WordPoint(WordArrayList)

                Call Result_table()

            Else
                Dim sb As New StringBuilder
                sb.Append("<table>")
                sb.Append("<tr><td class='gText' >ERROR: No items matching search criteria</td></tr>")
                sb.Append("</table>")
                AdvancedSearchdiv.InnerHtml = sb.ToString
            End If
        End If
    End Sub

    Protected Sub chkDocuments_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDocuments.CheckedChanged

    End Sub
#End Region
End Class
