' Runs a keyword search over one kind of item, chosen by the Type query value, and writes the
' scored matches as an HTML table into SearchResultdiv. Page_Load splits the q query value into
' quoted phrases and single words. Two scoring methods then call a matcher for each term and tally
' the hits for each item, three points per phrase in PhraseTable and one per word in WordTable.
' Result_table merges both tallies by ResultId and Type, turns the points into a percentage of
' TotalPoint, sorts them in descending order and shows only items at 25 percent or more. The steps
' must run in that order, because the term lists, TotalPoint and ItemList are page fields set
' early and read by the later steps.
Imports System.Configuration

Partial Public Class Searches_SpecificItemSearch
    Inherits System.Web.UI.Page


    Protected TableNo As Integer


    Dim con As String
    Dim UserID As Integer
    Dim Provider As String
    Dim objSearch As MM_Searches.Search
    Dim OCommon As MM_CommonFunctions.CommonFunctions
    Dim ONodes As MM_Nodes.Nodes

    ''' <summary>
    ''' Quoted phrases and leftover words parsed from q by Make_SearchString. Both lists are rebuilt
    ''' on each call, summed into TotalPoint and iterated by the two scoring methods.
    ''' </summary>
    Dim SearchString As String
    Dim PhraseArrayList As ArrayList
    Dim WordArrayList As ArrayList
    Dim NodeNumList As New ArrayList
    ''' <summary>
    ''' Per-item tallies built by Cal_PharasePoint and Cal_WordPoint and merged by Result_table.
    ''' Each holds one row per ResultId and Type, with the points earned so far.
    ''' </summary>
    Dim PhraseTable As DataTable
    Dim WordTable As DataTable
    ''' <summary>
    ''' Highest reachable score: one point per word plus three per phrase. Result_table divides by
    ''' it, so it must be set before that call.
    ''' </summary>
    Dim TotalPoint As Integer
    ''' <summary>
    ''' Item list taken from SharedValues according to SearchType. Most matcher calls take it as
    ''' their first argument.
    ''' </summary>
    Dim ItemList As String
    Dim SearchType As String
    Dim ID As Integer
    ''' <summary>
    ''' Handles every load by reading settings and query values, parsing the terms, choosing
    ''' ItemList, scoring phrases and words, and rendering. Each step reads fields that the step
    ''' before it filled.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        UserID = CInt(Page.User.Identity.Name)
        ' Provider and ConnectionString come from AppSettings and go to each helper's constructor.
        ' Provider also decides case handling in Make_SearchString, where only the value Oracle
        ' keeps the text as typed.
        Provider = ConfigurationManager.AppSettings("Provider")
        con = ConfigurationManager.AppSettings("ConnectionString")
        objSearch = New MM_Searches.Search(Provider, con)
        ONodes = New MM_Nodes.Nodes(Provider, con)
        OCommon = New MM_CommonFunctions.CommonFunctions(Provider, con)

        ' q holds the search text. Type selects the matcher, the ItemList source and the way each
        ' result is rendered.
        SearchString = Request.QueryString("q")
        SearchType = Request.QueryString("Type")
        If SearchString <> "" Then

            Call Make_SearchString(SearchString)
            ' Example: for the text the "red car" blue, the phrase red car and the word BLUE
            ' remain, so TotalPoint = 1 + 1 * 3 = 4.
            TotalPoint = WordArrayList.Count + (PhraseArrayList.Count * 3)
            ' Zero when every word was a stop-word and no phrase was found. Result_table is then
            ' skipped, so neither a result table nor the error row is written.
            If (TotalPoint > 0) Then
                ' Each known Type turns its SharedValues entry into ItemList through its own list
                ' builder. Users and NodeType leave ItemList unset because their matchers below
                ' take only the term.
                If SearchType = "Nodes" Then
                    ItemList = objSearch.MakeNodeList(SharedValues.SharedSearchNode)
                ElseIf SearchType = "Documents" Then
                    ItemList = objSearch.MakeNodeList(SharedValues.SharedSearchDoc)
                ElseIf SearchType = "Tables" Then
                    ItemList = objSearch.MakeNodeList(SharedValues.SharedSearchTab)
                ElseIf SearchType = "Users" Then
                ElseIf SearchType = "DocClass" Then
                    ItemList = objSearch.MakeDocClassList(SharedValues.SharedDocClass)
                ElseIf SearchType = "TableDocClass" Then
                    ItemList = objSearch.MakeTableDocClassList(SharedValues.SharedTableDocClass)
                ElseIf SearchType = "DocClassTemp" Then
                    ItemList = objSearch.MakeDocClassList(SharedValues.SharedDocClassTemp)
                ElseIf SearchType = "" Then
                ElseIf SearchType = "NodeType" Then
                Else

                    ' Any other Type is looked up in SharedValues.SharedChildDoc, where column 0
                    ' holds the type name and column 1 its item list. The loop doesn't stop at a
                    ' hit, so the last matching row wins. With no table or no match, ItemList
                    ' stays unset.
                    If Not IsNothing(SharedValues.SharedChildDoc) Then
                        For i As Integer = 0 To SharedValues.SharedChildDoc.Rows.Count - 1
                            If SharedValues.SharedChildDoc.Rows(i).Item(0) = SearchType Then
                                ItemList = CStr(SharedValues.SharedChildDoc.Rows(i).Item(1))
                            End If
                        Next
                    End If

                End If

                ' The two tallies fill separate tables, so their order doesn't matter, but both
                ' must finish before Result_table merges them.
                Call Cal_PharasePoint(PhraseArrayList, SearchType)
                Call Cal_WordPoint(WordArrayList, SearchType)
                Result_table()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills PhraseArrayList with the text between each pair of double quotes and WordArrayList
    ''' with the remaining space-separated tokens that aren't stop-words. Phrases keep the case they
    ''' were typed in. Words are upper-cased unless Provider is Oracle. Example for another
    ''' provider: the "red car" blue gives the phrase red car and, once THE and an empty token are
    ''' dropped, the single word BLUE.
    ''' </summary>
    Protected Sub Make_SearchString(ByVal SearchString As String)
        Dim arrayTemp As Array
        Dim i As Integer
        Dim WordText As String

        Dim WordFound As Boolean

        Dim WordArray() As String
        ' WordText is the copy used to extract words. The SearchString parameter is consumed piece
        ' by piece by the phrase loop below.
        If Provider = "Oracle" Then
            WordText = SearchString
        Else
            WordText = SearchString.ToUpper
        End If

        PhraseArrayList = New ArrayList
        WordArrayList = New ArrayList

        ' Stop-words that never become search words. The entries are upper case, like the text
        ' given to providers other than Oracle.
        ReDim WordArray(12)
        WordArray(0) = "THE"
        WordArray(1) = "ON"
        WordArray(2) = "AT"
        WordArray(3) = "IT"
        WordArray(4) = "IS"

        WordArray(5) = "A"
        WordArray(6) = "BY"
        WordArray(7) = "AND"
        WordArray(8) = "OR"
        WordArray(9) = "IN"

        WordArray(10) = "TO"
        WordArray(11) = "AS"
        WordArray(12) = ""
        Dim QuoteStart As Integer
        Dim PhraseLength As Integer
        Dim WordIndex As Integer

        ' A nonzero Length converts to True, so the loop runs while text remains. Each pass takes
        ' the next quoted phrase and cuts the string after it. An opening quote with no closing
        ' quote ends the loop, and the quote stays in WordText, so "abc becomes the word "ABC.
        While SearchString.Length
            QuoteStart = SearchString.IndexOf("""")
            If QuoteStart <> -1 Then
                ' PhraseLength is measured from the character after the opening quote, so it equals the
                ' phrase length. For `ab "cd ef" gh`, QuoteStart is 3 and PhraseLength is 5, giving the
                ' phrase "cd ef".
                PhraseLength = SearchString.Substring(QuoteStart + 1, (SearchString.Length - (QuoteStart + 1))).IndexOf("""")
                If PhraseLength <> -1 Then
                    PhraseArrayList.Add(SearchString.Substring(QuoteStart + 1, PhraseLength))
                Else
                    Exit While
                End If

                ' The cut starts at QuoteStart + PhraseLength + 3. That skips the opening quote, the
                ' phrase, the closing quote and one more character, normally the separating space.
                ' In the example above that is index 11, leaving "gh". When the closing quote is
                ' the last character, as in `"ab"` (4 - 5 = -1), the remaining length would be
                ' negative, so the string is emptied instead.
                If ((SearchString.Length - (PhraseLength + QuoteStart + 3)) > 0) Then
                    SearchString = SearchString.Substring(PhraseLength + QuoteStart + 3, (SearchString.Length - (PhraseLength + QuoteStart + 3)))
                Else
                    SearchString = ""
                End If
            Else
                Exit While
            End If
        End While

        ' Removes each quoted phrase, quotes included, from WordText so that its words aren't
        ' matched again one by one. For other providers the pattern is upper-cased to match
        ' WordText. Removing "RED CAR" from THE "RED CAR" BLUE leaves THE and BLUE separated by
        ' two spaces.
        For i = 0 To PhraseArrayList.Count - 1
            If Provider = "Oracle" Then
                WordText = WordText.Replace("""" & PhraseArrayList(i) & """", "")
            Else
                WordText = WordText.Replace(CStr("""" & PhraseArrayList(i) & """").ToUpper, "")
            End If
        Next
        ' The split is on single spaces, so each extra space yields an empty token.
        arrayTemp = WordText.Split(" ")
        ' WordFound is cleared again after each stop-word hit so that the next token starts
        ' unflagged.
        WordFound = False

        For WordIndex = 0 To arrayTemp.Length - 1

            For i = 0 To WordArray.Length - 1
                ' The blank entry at the end of the list matches the empty tokens that runs of
                ' spaces produce, so those tokens are dropped as well.
                If arrayTemp(WordIndex) = WordArray(i) Then
                    WordFound = True
                    Exit For
                End If
            Next

            ' Repeated words are kept. A word typed twice is matched twice and counts twice in
            ' TotalPoint, so the percentages still balance.
            If WordFound = False Then

                WordArrayList.Add(arrayTemp(WordIndex))

            Else
                WordFound = False

            End If

        Next

    End Sub
    ''' <summary>
    ''' Builds WordTable by calling the matcher for the search Type once per word and giving each
    ''' returned item one point per word that found it. A new item gets its columns copied from the
    ''' matcher result. A known item only has its Desc refreshed and its point raised. Example: if
    ''' the words BLUE and SKY both return document 7, one row for 7 remains with WordPoint 2. The
    ''' loop reads the WordArrayList field, which is the list Page_Load passes in.
    ''' </summary>
    Protected Sub Cal_WordPoint(ByVal SearchString As ArrayList, ByVal Type As String)
        ' Collects the ids of Tables results as they are added. The list is created fresh on each
        ' call.
        Dim TableNoArr As ArrayList = New ArrayList
        Dim MatchString As Boolean
        Dim i As Integer
        Dim a As Integer
        Dim t As Integer
        Dim WordStringTable As DataTable
        Dim WordData As DataRow
        ' The column set is shared with PhraseTable and ResultTable so that Result_table can copy
        ' fields by name. Only the columns filled for the current Type carry values, and the rest
        ' stay DBNull.
        WordTable = New DataTable()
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
        WordTable.Columns.Add("Type", GetType(String))
        WordTable.Columns.Add("WordPoint", GetType(Integer))
        WordTable.Columns.Add("TableNo", GetType(String))
        WordTable.Columns.Add("Submission_Date", GetType(DateTime))
        ' Type is SearchType from Page_Load, so every row added in one call carries the same Type.
        For i = 0 To WordArrayList.Count - 1
            MatchString = False

            ' Each Type picks its matcher. Any other type, such as a child document type resolved
            ' in Page_Load, falls through to the document matcher with ItemList. Results are read
            ' by position, with column 0 as the item id and column 1 as its description.
            If Type = "Nodes" Then
                WordStringTable = objSearch.Match_Node_Result(ItemList, WordArrayList(i))

            ElseIf Type = "Documents" Then
                WordStringTable = objSearch.Match_Doc_SpecResult(ItemList, WordArrayList(i))

            ElseIf Type = "Tables" Then
                WordStringTable = objSearch.Match_Tab_SpecResult(ItemList, WordArrayList(i))
            ElseIf Type = "TablesData" Then
                WordStringTable = objSearch.Match_MMData_Result(TableNoArr, WordArrayList(i))
            ElseIf Type = "Users" Then
                WordStringTable = objSearch.Match_User_SpecResult(WordArrayList(i))
            ElseIf Type = "DocClass" Then
                WordStringTable = objSearch.Match_DocClass_SpecResult(ItemList, WordArrayList(i))
            ElseIf Type = "TableDocClass" Then
                WordStringTable = objSearch.Match_TableDocClass_SpecResult(ItemList, WordArrayList(i))
            ElseIf Type = "DocClassTemp" Then
                WordStringTable = objSearch.Match_DocClass_SpecResult(ItemList, WordArrayList(i))
            ElseIf Type = "NodeType" Then
                WordStringTable = objSearch.Match_NodeType_SpecResult(WordArrayList(i))
            Else
                WordStringTable = objSearch.Match_Doc_SpecResult(ItemList, WordArrayList(i))

            End If

            ' Scans the rows collected so far for one with this id. If one matcher result returns
            ' the same id twice, that item is counted twice.
            For a = 0 To WordStringTable.Rows.Count - 1
                For t = 0 To WordTable.Rows.Count - 1

                    If WordTable.Rows(t).Item("ResultId") = WordStringTable.Rows(a).Item(0) And WordTable.Rows(t).Item("Type") = Type Then
                        MatchString = True

                        WordTable.Rows(t).Item("Desc") = WordStringTable.Rows(a).Item(1)
                        WordTable.Rows(t).Item("WordPoint") = WordTable.Rows(t).Item("WordPoint") + 1
                        WordTable.AcceptChanges()

                    End If
                Next
                ' MatchString is reset on both paths, so the next result row starts unflagged.
                If MatchString = False Then

                    WordData = WordTable.NewRow()
                    WordData.Item("ResultId") = WordStringTable.Rows(a).Item(0)
                    WordData.Item("Desc") = WordStringTable.Rows(a).Item(1)

                    ' Copies only the columns that the current Type's matcher returns.
                    ' DataRow.Item throws for a column name that doesn't exist, so each branch
                    ' names just its own source columns. Synopsis is stored under a column name
                    ' specific to the type.
                    If Type = "Nodes" Then
                        WordData.Item("Node_Type") = WordStringTable.Rows(a).Item("Node_Type")
                        WordData.Item("Node_Synopsis") = WordStringTable.Rows(a).Item("Synopsis")
                    ElseIf Type = "Documents" Then
                        WordData.Item("Doc_Ref") = WordStringTable.Rows(a).Item("Doc_Ref")
                        WordData.Item("Doc_Type") = WordStringTable.Rows(a).Item("Doc_Type")
                        WordData.Item("Doc_Status") = WordStringTable.Rows(a).Item("Doc_Status")
                        WordData.Item("Version") = WordStringTable.Rows(a).Item("Version")
                        WordData.Item("Doc_Synopsis") = WordStringTable.Rows(a).Item("Synopsis")
                        WordData.Item("Submission_Date") = WordStringTable.Rows(a).Item("Submission_Date")
                    ElseIf Type = "Tables" Then
                        WordData.Item("Multi_Rec") = WordStringTable.Rows(a).Item("Multi_Rec")
                        WordData.Item("Sharable") = WordStringTable.Rows(a).Item("Sharable")
                        WordData.Item("Tab_Synopsis") = WordStringTable.Rows(a).Item("Synopsis")
                        TableNoArr.Add(WordStringTable.Rows(a).Item(0))

                    ElseIf Type = "Users" Then
                    ElseIf Type = "DocClass" Then
                    ElseIf Type = "TableDocClass" Then
                        ' The matcher's TABLENO column goes into the TableNo column that the
                        ' TableDocClass link needs.
                        WordData.Item("TableNo") = WordStringTable.Rows(a).Item("TABLENO")
                    ElseIf Type = "NodeType" Then
                    ElseIf Type = "DocClassTemp" Then
                    ElseIf Type = "TablesData" Then

                        WordData.Item("Timeperiod") = WordStringTable.Rows(a).Item("Timeperiod")
                        WordData.Item("Id") = WordStringTable.Rows(a).Item("Id")

                    Else
                        WordData.Item("Doc_Ref") = WordStringTable.Rows(a).Item("Doc_Ref")
                        WordData.Item("Doc_Type") = WordStringTable.Rows(a).Item("Doc_Type")

                        WordData.Item("Doc_Status") = WordStringTable.Rows(a).Item("Doc_Status")
                        WordData.Item("Version") = WordStringTable.Rows(a).Item("Version")
                        WordData.Item("Doc_Synopsis") = WordStringTable.Rows(a).Item("Synopsis")
                        WordData.Item("Submission_Date") = WordStringTable.Rows(a).Item("Submission_Date")

                    End If
                    WordData.Item("Type") = Type

                    ' A new item starts at one point, for the first word that found it.
                    WordData.Item("WordPoint") = 1
                    WordTable.Rows.Add(WordData)
                    WordTable.AcceptChanges()

                Else
                    MatchString = False
                End If
            Next

        Next
    End Sub
    ''' <summary>
    ''' Does the same tally as Cal_WordPoint over PhraseArrayList, but each phrase hit is worth
    ''' three points. Phrases go to the matchers in the case they were typed.
    ''' </summary>
    Protected Sub Cal_PharasePoint(ByVal SearchString As ArrayList, ByVal Type As String)
        Dim TableNoArr As ArrayList = New ArrayList
        Dim MatchString As Boolean
        Dim i As Integer
        Dim a As Integer
        Dim t As Integer
        Dim PhraseStringTable As DataTable
        Dim WordData As DataRow

        ' Uses the same columns as WordTable except that PhrasePoint replaces WordPoint. The
        ' column order differs, which is harmless because Result_table copies by name.
        PhraseTable = New DataTable()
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
        PhraseTable.Columns.Add("TableNo", GetType(String))
        PhraseTable.Columns.Add("Type", GetType(String))
        PhraseTable.Columns.Add("PhrasePoint", GetType(Integer))
        PhraseTable.Columns.Add("Submission_Date", GetType(DateTime))
        ' Type is fixed for the whole call, so the Type test in the scan below only guards the key
        ' shared with Result_table.
        For i = 0 To PhraseArrayList.Count - 1
            MatchString = False
            If Type = "Nodes" Then
                PhraseStringTable = objSearch.Match_Node_Result(ItemList, PhraseArrayList(i))
            ElseIf Type = "Documents" Then
                PhraseStringTable = objSearch.Match_Doc_SpecResult(ItemList, PhraseArrayList(i))
            ElseIf Type = "Tables" Then
                PhraseStringTable = objSearch.Match_Tab_SpecResult(ItemList, PhraseArrayList(i))
            ElseIf Type = "TablesData" Then
                PhraseStringTable = objSearch.Match_MMData_Result(TableNoArr, PhraseArrayList(i))
            ElseIf Type = "Users" Then
                PhraseStringTable = objSearch.Match_User_SpecResult(PhraseArrayList(i))
            ElseIf Type = "DocClass" Then
                PhraseStringTable = objSearch.Match_DocClass_SpecResult(ItemList, PhraseArrayList(i))
            ElseIf Type = "TableDocClass" Then
                PhraseStringTable = objSearch.Match_TableDocClass_SpecResult(ItemList, PhraseArrayList(i))
            ElseIf Type = "DocClassTemp" Then
                PhraseStringTable = objSearch.Match_DocClass_SpecResult(ItemList, PhraseArrayList(i))
            ElseIf Type = "NodeType" Then
                PhraseStringTable = objSearch.Match_NodeType_SpecResult(PhraseArrayList(i))
            Else
                PhraseStringTable = objSearch.Match_Doc_SpecResult(ItemList, PhraseArrayList(i))
            End If
            For a = 0 To PhraseStringTable.Rows.Count - 1
                For t = 0 To PhraseTable.Rows.Count - 1

                    ' The key is ResultId plus Type, the same one Result_table uses to join phrase
                    ' hits with word hits.
                    If PhraseTable.Rows(t).Item("ResultId") = PhraseStringTable.Rows(a).Item(0) And PhraseTable.Rows(t).Item("Type") = Type Then
                        MatchString = True

                        PhraseTable.Rows(t).Item("Desc") = PhraseStringTable.Rows(a).Item(1)
                        ' Example: if two phrases both return node 12, its PhrasePoint ends at 6.
                        PhraseTable.Rows(t).Item("PhrasePoint") = PhraseTable.Rows(t).Item("PhrasePoint") + 3
                        PhraseTable.AcceptChanges()

                    End If
                Next
                If MatchString = False Then

                    WordData = PhraseTable.NewRow()
                    WordData.Item("ResultId") = PhraseStringTable.Rows(a).Item(0)
                    WordData.Item("Desc") = PhraseStringTable.Rows(a).Item(1)
                    If Type = "Nodes" Then
                        WordData.Item("Node_Type") = PhraseStringTable.Rows(a).Item("Node_Type")
                        WordData.Item("Node_Synopsis") = PhraseStringTable.Rows(a).Item("Synopsis")
                    ElseIf Type = "Documents" Then
                        WordData.Item("Doc_Ref") = PhraseStringTable.Rows(a).Item("Doc_Ref")
                        WordData.Item("Doc_Type") = PhraseStringTable.Rows(a).Item("Doc_Type")
                        WordData.Item("Doc_Status") = PhraseStringTable.Rows(a).Item("Doc_Status")
                        WordData.Item("Version") = PhraseStringTable.Rows(a).Item("Version")
                        WordData.Item("Doc_Synopsis") = PhraseStringTable.Rows(a).Item("Synopsis")
                        WordData.Item("Submission_Date") = PhraseStringTable.Rows(a).Item("Submission_Date")
                    ElseIf Type = "Tables" Then
                        WordData.Item("Multi_Rec") = PhraseStringTable.Rows(a).Item("Multi_Rec")
                        WordData.Item("Sharable") = PhraseStringTable.Rows(a).Item("Sharable")
                        WordData.Item("Tab_Synopsis") = PhraseStringTable.Rows(a).Item("Synopsis")
                        TableNoArr.Add(PhraseStringTable.Rows(a).Item(0))
                    ElseIf Type = "Users" Then
                    ElseIf Type = "DocClass" Then
                    ElseIf Type = "NodeType" Then
                    ElseIf Type = "DocClassTemp" Then
                    ElseIf Type = "TableDocClass" Then
                        WordData.Item("TableNo") = PhraseStringTable.Rows(a).Item("TABLENO")
                    ElseIf Type = "TablesData" Then
                        WordData.Item("Timeperiod") = PhraseStringTable.Rows(a).Item("Timeperiod")
                        WordData.Item("Id") = PhraseStringTable.Rows(a).Item("Id")
                    Else
                        WordData.Item("Doc_Ref") = PhraseStringTable.Rows(a).Item("Doc_Ref")
                        WordData.Item("Doc_Type") = PhraseStringTable.Rows(a).Item("Doc_Type")
                        WordData.Item("Doc_Status") = PhraseStringTable.Rows(a).Item("Doc_Status")
                        WordData.Item("Version") = PhraseStringTable.Rows(a).Item("Version")
                        WordData.Item("Doc_Synopsis") = PhraseStringTable.Rows(a).Item("Synopsis")
                        WordData.Item("Submission_Date") = PhraseStringTable.Rows(a).Item("Submission_Date")
                    End If
                    WordData.Item("Type") = Type
                    ' A new item starts with three points, for the first phrase that found it.
                    WordData.Item("PhrasePoint") = 3
                    PhraseTable.Rows.Add(WordData)
                    PhraseTable.AcceptChanges()
                Else
                    MatchString = False
                End If
            Next

        Next

    End Sub
    ''' <summary>
    ''' Merges WordTable and PhraseTable into one ResultTable, turns each item's total into a
    ''' percentage of TotalPoint, sorts by it and writes the HTML. Example with one word and one
    ''' phrase, so TotalPoint is 4: an item hit by both gets 4 points and 100 percent, an item hit
    ''' only by the phrase gets 75, and an item hit only by the word gets 25 and is still shown.
    ''' </summary>
    Protected Sub Result_table()
        Dim ResultTable As DataTable
        Dim ResultRow As DataRow
        Dim Match As Boolean
        Dim sbString As New System.Text.StringBuilder()
        Dim i As Integer
        Dim a As Integer
        Dim k As Integer
        ' An item found by both words and phrases keeps the descriptive columns of its word row.
        ' An item found only by phrases takes them from its phrase row.
        ResultTable = New DataTable()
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
        ResultTable.Columns.Add("Id", GetType(String))
        ResultTable.Columns.Add("Type", GetType(String))
        ResultTable.Columns.Add("TABLENO", GetType(String))
        ResultTable.Columns.Add("Submission_Date", GetType(DateTime))
        ' Word rows are copied first. WordTable already holds one row per id and Type, so none
        ' repeat here.
        For i = 0 To WordTable.Rows.Count - 1
            ResultRow = ResultTable.NewRow()
            ResultRow.Item("ResultId") = WordTable.Rows(i).Item("ResultId")
            ResultRow.Item("Point") = WordTable.Rows(i).Item("WordPoint")
            ResultRow.Item("Desc") = WordTable.Rows(i).Item("Desc")
            ResultRow.Item("Multi_Rec") = WordTable.Rows(i).Item("Multi_Rec")
            ResultRow.Item("Sharable") = WordTable.Rows(i).Item("Sharable")
            ResultRow.Item("Tab_Synopsis") = WordTable.Rows(i).Item("Tab_Synopsis")
            ResultRow.Item("Node_Type") = WordTable.Rows(i).Item("Node_Type")
            ResultRow.Item("Node_Synopsis") = WordTable.Rows(i).Item("Node_Synopsis")
            ResultRow.Item("Doc_Ref") = WordTable.Rows(i).Item("Doc_Ref")
            ResultRow.Item("Doc_Type") = WordTable.Rows(i).Item("Doc_Type")
            ResultRow.Item("Doc_Status") = WordTable.Rows(i).Item("Doc_Status")
            ResultRow.Item("Version") = WordTable.Rows(i).Item("Version")
            ResultRow.Item("Doc_Synopsis") = WordTable.Rows(i).Item("Doc_Synopsis")
            ResultRow.Item("Timeperiod") = WordTable.Rows(i).Item("Timeperiod")
            ResultRow.Item("Id") = WordTable.Rows(i).Item("Id")
            ResultRow.Item("Submission_Date") = WordTable.Rows(i).Item("Submission_Date")
            ' WordTable names the column TableNo. The TABLENO lookup still finds it because
            ' DataTable column lookup falls back to a case-insensitive match.
            ResultRow.Item("TABLENO") = WordTable.Rows(i).Item("TABLENO")
            ResultRow.Item("Type") = WordTable.Rows(i).Item("Type")
            ResultTable.Rows.Add(ResultRow)

            ResultTable.AcceptChanges()
        Next


        ' Each phrase row adds its points to the row with the same id and Type, or else becomes a
        ' new row.
        For i = 0 To PhraseTable.Rows.Count - 1
            ' Match starts False from its declaration and is reset after each hit, so it reflects
            ' only the current phrase row.
            For a = 0 To ResultTable.Rows.Count - 1

                If ResultTable.Rows(a).Item("ResultId") = PhraseTable.Rows(i).Item("ResultId") And ResultTable.Rows(a).Item("Type") = PhraseTable.Rows(i).Item("Type") Then
                    Match = True

                    ResultTable.Rows(a).Item("Point") = ResultTable.Rows(a).Item("Point") + PhraseTable.Rows(i).Item("PhrasePoint")
                    ResultTable.AcceptChanges()

                End If
            Next
            If Match = False Then

                ResultRow = ResultTable.NewRow()
                ResultRow.Item("ResultId") = PhraseTable.Rows(i).Item("ResultId")
                ' A phrase-only item starts from its PhrasePoint, for example 3 for one phrase
                ' hit.
                ResultRow.Item("Point") = PhraseTable.Rows(i).Item("PhrasePoint")
                ResultRow.Item("Desc") = PhraseTable.Rows(i).Item("Desc")
                ResultRow.Item("Multi_Rec") = PhraseTable.Rows(i).Item("Multi_Rec")
                ResultRow.Item("Sharable") = PhraseTable.Rows(i).Item("Sharable")
                ResultRow.Item("Tab_Synopsis") = PhraseTable.Rows(i).Item("Tab_Synopsis")
                ResultRow.Item("Node_Type") = PhraseTable.Rows(i).Item("Node_Type")
                ResultRow.Item("Node_Synopsis") = PhraseTable.Rows(i).Item("Node_Synopsis")
                ResultRow.Item("Doc_Ref") = PhraseTable.Rows(i).Item("Doc_Ref")
                ResultRow.Item("Doc_Type") = PhraseTable.Rows(i).Item("Doc_Type")
                ResultRow.Item("Doc_Status") = PhraseTable.Rows(i).Item("Doc_Status")
                ResultRow.Item("Version") = PhraseTable.Rows(i).Item("Version")
                ResultRow.Item("Doc_Synopsis") = PhraseTable.Rows(i).Item("Doc_Synopsis")
                ResultRow.Item("Timeperiod") = PhraseTable.Rows(i).Item("Timeperiod")
                ResultRow.Item("Id") = PhraseTable.Rows(i).Item("Id")
                ResultRow.Item("Type") = PhraseTable.Rows(i).Item("Type")
                ResultRow.Item("Submission_Date") = PhraseTable.Rows(i).Item("Submission_Date")
                ResultRow.Item("TABLENO") = PhraseTable.Rows(i).Item("TABLENO")
                ResultTable.Rows.Add(ResultRow)

                ResultTable.AcceptChanges()

            Else
                Match = False
            End If
        Next

        ' Point * 100 / TotalPoint, where / gives a Double. With two words and one phrase,
        ' TotalPoint is 5, so an item hit by one word alone scores 20 and is hidden below.
        For i = 0 To ResultTable.Rows.Count - 1
            ResultTable.Rows(i).Item("Percentage") = ResultTable.Rows(i).Item("Point") * 100 / TotalPoint
        Next
        ' Sorting goes through DefaultView. ToTable returns a new table in that order, and the
        ' rendering loop reads that table.
        ResultTable.DefaultView.Sort = "Percentage DESC"
        ResultTable = ResultTable.DefaultView.ToTable
        ResultTable.AcceptChanges()
        ' The markup is built in a StringBuilder and assigned to the div once at the end.
        sbString.Append("<table >")
        Dim dFound As Boolean = False
        If ResultTable.Rows.Count > 0 Then
            For k = 0 To ResultTable.Rows.Count - 1

                ' Items below 25 percent are skipped. dFound records that at least one row passed,
                ' and TablesData rows pass without adding any markup.
                If ResultTable.Rows(k).Item("Percentage") >= 25 Then
                    dFound = True
                    ' Each Type gets its own icon, target page and query parameter, keyed by
                    ' ResultId. All database text goes through HtmlText before it enters the
                    ' markup.
                    If ResultTable.Rows(k).Item("Type") = "Tables" Then
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName("Tables") & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td><a href='../Table/AddNewTableDefinition.aspx?RefNo=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' title='" & HtmlText(Synopsis(ResultTable.Rows(k).Item("Tab_Synopsis"))) & "'>TABLE (" & _
                        HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")- " & HtmlText(ResultTable.Rows(k).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")

                        ' Sharable and Multi_Rec hold Y for yes. Any other value shows as No and
                        ' Single Record.
                        sbString.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'>Sharable=" & _
                               IIf(ResultTable.Rows(k).Item("Sharable") = "Y", "Yes", "No") & ", Record Type=" & IIf(ResultTable.Rows(k).Item("Multi_Rec") = "Y", "Multi Record", "Single Record") & "</td></tr>")

                    ElseIf ResultTable.Rows(k).Item("Type") = "Nodes" Then
                        ' The percentage is shown through CInt, which rounds to the nearest whole
                        ' number with ties going to even, so 62.5 shows as 62.
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName("Nodes") & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td ><a href='../nodes/nodesproperties.aspx?nodeid=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' title='" & HtmlText(Synopsis(ResultTable.Rows(k).Item("Node_Synopsis"))) & "'>NODE (" & _
                         HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")- " & HtmlText(ResultTable.Rows(k).Item("Node_Type")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")

                        ' The second row for a node shows its description under the link.
                        sbString.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'>" & _
                        HtmlText(ResultTable.Rows(k).Item("Desc")) & "</td></tr>")
                    ElseIf ResultTable.Rows(k).Item("Type") = "NodeType" Then
                        ' Node types link by TypeCode and reuse the Nodes icon. Desc serves as
                        ' both the tooltip and the label.
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName("Nodes") & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td ><a href='../Nodes/AddNewNodeType.aspx?TypeCode=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' title='" & HtmlText(ResultTable.Rows(k).Item("Desc")) & "'>NODE TYPE(" & _
                         HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")- " & HtmlText(ResultTable.Rows(k).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")

                    ElseIf ResultTable.Rows(k).Item("Type") = "TablesData" Then
                    ElseIf ResultTable.Rows(k).Item("Type") = "Users" Then
                        ' User results link by uid and carry no tooltip.
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName("Users") & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td ><a href='../User/AddNewUser.aspx?uid=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' >User(" & _
                         HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")" & HtmlText(ResultTable.Rows(k).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")

                    ElseIf ResultTable.Rows(k).Item("Type") = "DocClass" Then
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName("DocClass") & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td ><a href='../Document/AddNewDocumentClass.aspx?DOC_CLASS=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' >Documant Class(" & _
                         HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")" & HtmlText(ResultTable.Rows(k).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")
                    ElseIf ResultTable.Rows(k).Item("Type") = "TableDocClass" Then
                        ' This link needs two keys: TABLENO from the matcher's TABLENO column and
                        ' DOCCLASS from ResultId.
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName("DocClass") & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td ><a href='../Table/AddDataTableDocClass.aspx?TABLENO=" & HtmlText(ResultTable.Rows(k).Item("TABLENO")) & "&DOCCLASS=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' >Documant Class(" & _
                         HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")" & HtmlText(ResultTable.Rows(k).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")
                    ElseIf ResultTable.Rows(k).Item("Type") = "DocClassTemp" Then
                        ' Opens the same page as DocClass with ResultId as DOC_CLASS. Both resolve
                        ' to Document.ico in ImageName, so only the label differs.
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName("DocClassTemp") & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td ><a href='../Document/AddNewDocumentClass.aspx?DOC_CLASS=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' >Documant Class Temp(" & _
                         HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")" & HtmlText(ResultTable.Rows(k).Item("Desc")) & "</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")


                    Else
                        ' Everything else is a document. Its icon comes from the Doc_Type code
                        ' through ImageName. The second row lists the version, the submission date
                        ' when present, and the word for its one-letter Doc_Status.
                        sbString.Append("<tr><td width='2%'><img src='../images/" & ImageName(ResultTable.Rows(k).Item("Doc_Type")) & "' width='16' height='13'  style='border:0;' /></td>" & _
                        "<td ><a href='../Document/DocumentProperties.aspx?RefNo=" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & "' class='searchLink' title='" & HtmlText(Synopsis(ResultTable.Rows(k).Item("Doc_Synopsis"))) & "'>")
                        sbString.Append("(" & HtmlText(ResultTable.Rows(k).Item("ResultId")) & ")- " & HtmlText(ResultTable.Rows(k).Item("Desc")) & " (" & HtmlText(ResultTable.Rows(k).Item("Doc_Ref")) & ") ")
                        sbString.Append("</a></td><td align='right' width='2%' class='gText'>" & CInt(ResultTable.Rows(k).Item("Percentage")) & "%</td></tr>")
                        sbString.Append("<tr><td width='2%'>&nbsp;</td><td class='gText' colspan='2'> Version : " & HtmlText(ResultTable.Rows(k).Item("Version")))
                        If Not (IsDBNull(ResultTable.Rows(k).Item("Submission_Date"))) Then
                            ' The date is appended through its default string conversion, so the
                            ' format follows the current culture.
                            sbString.Append("- Submitted on " & ResultTable.Rows(k).Item("Submission_Date"))
                        End If

                        ' A status letter not listed here adds nothing to the row.
                        If ResultTable.Rows(k).Item("Doc_Status") = "I" Then
                            sbString.Append("- Checked In")
                        ElseIf ResultTable.Rows(k).Item("Doc_Status") = "O" Then
                            sbString.Append("- Checked out")
                        ElseIf ResultTable.Rows(k).Item("Doc_Status") = "H" Then
                            sbString.Append("- Hidden")
                        ElseIf ResultTable.Rows(k).Item("Doc_Status") = "D" Then
                            sbString.Append("- Deleted")
                        ElseIf ResultTable.Rows(k).Item("Doc_Status") = "N" Then
                            sbString.Append("- New document being created")
                        ElseIf ResultTable.Rows(k).Item("Doc_Status") = "R" Then
                            sbString.Append("- Pending Review")
                        ElseIf ResultTable.Rows(k).Item("Doc_Status") = "A" Then
                            sbString.Append("- Pending Approval")
                        ElseIf ResultTable.Rows(k).Item("Doc_Status") = "C" Then
                            sbString.Append("- Complete")
                        End If
                        sbString.Append("</td></tr>")

                    End If
                End If
            Next
        End If

        ' Shown when no row reached 25 percent, including when both tallies were empty.
        If dFound = False Then

            sbString.Append("<tr><td class='gText' >ERROR: No items matching search criteria</td></tr>")

        End If
        sbString.Append("</table>")
        ' Replaces the whole content of the div.
        SearchResultdiv.InnerHtml = sbString.ToString()
    End Sub
    ''' <summary>
    ''' Maps a document type code to a label. The string argument is converted to a number for each
    ''' comparison, and numeric codes not listed return an empty string.
    ''' </summary>
    Private Function DocumentType(ByVal Doc_Type As String) As String
        Dim return_value As String = ""

        If Doc_Type = 1 Then
            return_value = "WORD"
        ElseIf Doc_Type = 2 Then
            return_value = "EXCEL"
        ElseIf Doc_Type = 3 Then
            return_value = "POWERPOINT"
        ElseIf Doc_Type = 4 Then
            return_value = "GRAPHICS"
        ElseIf Doc_Type = 5 Then
            return_value = "PROJECT PLAN"
        ElseIf Doc_Type = 6 Then
            return_value = "ACCESS DATABASE"
        ElseIf Doc_Type = 7 Then
            return_value = "SCRIPTS"
        ElseIf Doc_Type = 8 Then
            return_value = "VISIOS"
        ElseIf Doc_Type = 9 Then
            return_value = "MIND MAPS"
        ElseIf Doc_Type = 10 Then
            return_value = "CSV/TEXT"
        ElseIf Doc_Type = 11 Then
            return_value = "XML"
        ElseIf Doc_Type = 12 Then
            return_value = "HTML"
        ElseIf Doc_Type = 13 Then
            return_value = "ZIP"
        ElseIf Doc_Type = 14 Then
            return_value = "PDF"
        ElseIf Doc_Type = 15 Then
            return_value = "Movie Files"
        ElseIf Doc_Type = 16 Then
            return_value = "Sound Files"
        ElseIf Doc_Type = 17 Then
            return_value = "Database Backups"
        ElseIf Doc_Type = 18 Then
            return_value = "Autocad Images"
        ElseIf Doc_Type = 99 Then
            return_value = "OTHER"
        ElseIf Doc_Type = "" Then
            return_value = "ALL"
        End If
        Return return_value
    End Function
    ''' <summary>
    ''' Convert.ToString turns DBNull and Nothing into an empty string, so empty columns render
    ''' blank. The text is then HTML-encoded before it goes into element text or attributes.
    ''' </summary>
    Private Function HtmlText(ByVal value As Object) As String
        Return Server.HtmlEncode(Convert.ToString(value))
    End Function
    ''' <summary>
    ''' Returns the text Nothing when the value is DBNull or empty, so the link tooltip has fallback
    ''' text. Any other value is returned unchanged.
    ''' </summary>
    Private Function Synopsis(ByVal synopsys As Object) As String
        Dim sValue As String = "Nothing"

        If Not IsDBNull(synopsys) Then
            If synopsys.ToString.Length > 0 Then
                sValue = CStr(synopsys)
            End If
        End If

        Return sValue
    End Function
    ''' <summary>
    ''' Picks an icon file for a result Type name or a document type code. The comparisons are
    ''' late-bound on Object: the type names are tried first, then the numeric codes. Users and
    ''' unlisted numeric codes return an empty name.
    ''' </summary>
    Private Function ImageName(ByVal ResultType As Object) As String
        Dim ReturnValue As String = ""
        If ResultType = "Tables" Then
            ReturnValue = "Table.gif"
        ElseIf ResultType = "TablesData" Then
            ReturnValue = "DatabaseTable.ico"
        ElseIf ResultType = "Nodes" Then
            ReturnValue = "InsertColumn.ico"
        ElseIf ResultType = "DocClassTemp" Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = "DocClass" Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = "Users" Then
        ElseIf ResultType = 1 Then
            ReturnValue = "WordExport.ico"
        ElseIf ResultType = 2 Then
            ReturnValue = "ExcelExport.ico"
        ElseIf ResultType = 3 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 4 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 5 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 6 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 7 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 8 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 9 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 10 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 11 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = 12 Then
            ReturnValue = "HtmlDocument.ico"
        ElseIf ResultType = 13 Then
            ReturnValue = "winzip.ico"
        ElseIf ResultType = 14 Then
            ReturnValue = "reader.ico"
        ElseIf ResultType = 15 Then
            ReturnValue = "movie.ico"
        ElseIf ResultType = 16 Then
            ReturnValue = "sound.ico"
        ElseIf ResultType = 17 Then
            ReturnValue = "databasebackup.ico"
        ElseIf ResultType = 18 Then
            ReturnValue = "autocad.ico"
        ElseIf ResultType = 99 Then
            ReturnValue = "Document.ico"
        ElseIf ResultType = "" Then
            ReturnValue = "Document.ico"
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Any unhandled exception while the page runs, such as a non-numeric user name reaching CInt
    ''' in Page_Load, sends the user to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
    Protected Sub btnCancel_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.ServerClick
        Dim sPageURL As String
        Dim sIndex As Integer

        sPageURL = Request.QueryString("Mainpage")
        ' Mainpage is expected to hold a full URL. The first cut skips past the two slashes after
        ' the scheme, the second drops the server and the third drops the first path segment. For
        ' a URL made of scheme, server, application folder and Folder/Page.aspx, the redirect goes
        ' to ../Folder/Page.aspx. Without a Mainpage value, IndexOf fails and Page_Error takes
        ' over.
        sIndex = sPageURL.IndexOf("/")
        sPageURL = sPageURL.Substring(sIndex + 2)
        sIndex = sPageURL.IndexOf("/")
        sPageURL = sPageURL.Substring(sIndex + 1)
        sIndex = sPageURL.IndexOf("/")
        sPageURL = sPageURL.Substring(sIndex + 1)
        Response.Redirect("../" & sPageURL)

    End Sub
End Class
