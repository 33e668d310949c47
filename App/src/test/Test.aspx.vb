' Backs a data-maintenance page that shows one table's grid and, for a chosen column, fetches the
' matching rows of a linked sub-grid table. Page_Load reads the numeric user ID and the provider
' and connection settings, then builds the PseudoTables and Data_Grid_Data_Entry objects.
' MMDATASUBGRID calls through oDgDe, so Page_Load must run first. MMDATASUBGRID joins child node
' numbers and sub-grid column names into comma lists, converts the period with TP_MMSUBGRID and
' passes everything to the data layer.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Configuration
Imports System.Web.UI.Page
Imports BrateZo
Imports System.Web

Partial Public Class test_Test
    Inherits System.Web.UI.Page


#Region "PageLoad"

    Protected TableNo As Integer
    Private UserID As Integer
    Private Provider As String
    Private connection As String
    Private oPseudoTable As PseudoTables
    Private oDgDe As Data_Grid_Data_Entry
    Private DtCol As System.Data.DataTable


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DT As New System.Data.DataTable
        AjaxPro.Utility.RegisterTypeForAjax(GetType(test_Test))

        ' The identity name must be a numeric user ID; CInt throws on any other text and the page
        ' load stops.
        UserID = CInt(Page.User.Identity.Name)
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        ' Both data objects share one provider and connection string and are rebuilt on every
        ' request, postbacks included.
        oPseudoTable = New PseudoTables(Provider, connection)
        oDgDe = New Data_Grid_Data_Entry(Provider, connection)
        ' Hooks the client-side check so a period change can be refused in the browser before it
        ' posts back.
        txtTimePeriod.Attributes.Add("onChange", "return ValidTimePeriod();")
        lblWindowTitle.Text = oPseudoTable.GetTableDescription(TableNo) + " -- Data Maintenance"

        ' Only a non-empty NodeNo preselects the node dropdown.
        If Request.QueryString("NodeNo") <> "" Then
            drpDataNode.SelectedValue = Request.QueryString("NodeNo")
        End If
    End Sub
#End Region
    Public Function MMDATASUBGRID(ByVal Table_No As Integer, ByVal Col_Name As String, ByVal TimePeriod As String) As DataTable
        Dim childnode As System.Data.DataTable
        Dim DtChild, DtCol As System.Data.DataTable
        Dim node As String = ""
        Dim Col As String = ""
        Dim DownTableNo As Integer
        Dim i As Integer
        Dim TP As String = ""
        Dim PostTP As String = ""
        Dim TPs As String = ""
        Dim DownTP As String = ""
        Dim MainTP As String = ""
        ' Needs oDgDe, which only exists after Page_Load has run on this instance.
        childnode = oDgDe.SelectChildNode(Table_No)

        ' Builds the list with no leading comma, so nodes 4 and 7 give "4,7"; no child rows leaves
        ' it empty.
        For i = 0 To childnode.Rows.Count - 1
            If node = "" Then
                node = childnode.Rows(i).Item("NODE_NUM")
            Else
                node = node & "," & childnode.Rows(i).Item("NODE_NUM")
            End If
        Next
        DtChild = oDgDe.SubGridColumn(Table_No, Col_Name)
        ' Only the first sub-grid row sets the down table number; with no rows it falls back to 0.
        DownTableNo = (IIf(DtChild.Rows.Count > 0, DtChild.Rows(0).Item("TABLENO"), 0))
        For i = 0 To DtChild.Rows.Count - 1
            If Col = "" Then
                Col = DtChild.Rows(i).Item("COLUMN_NAME")
            Else
                Col = Col & "," & DtChild.Rows(i).Item("COLUMN_NAME")
            End If
        Next
        TP = TimePeriod
        ' The period type letters returned here are the ones TP_MMSUBGRID compares: Y, Q, M, W and
        ' I.
        MainTP = oDgDe.TIMEPERIOD_MMTABLEDEF(Table_No)
        DownTP = oDgDe.TIMEPERIOD_MMTABLEDEF(DownTableNo)
        PostTP = TP_MMSUBGRID(TP, MainTP, DownTP)
        Return oDgDe.MMDATASUBGRID(DownTableNo, node, Col, PostTP)
    End Function

    ''' <summary>
    ''' Recasts the main table's period text into the down table's period type; any pairing not
    ''' listed, such as a yearly main table with a quarterly down table, yields an empty string.
    ''' </summary>
    Function TP_MMSUBGRID(ByVal TP_MainTab As String, ByVal TPType_MainTab As String, ByVal TPType_DownTab As String) As String
        Dim PeriodParts As Array
        Dim TimePeriod As String = ""

        If TPType_MainTab = "Y" And TPType_DownTab = "Y" Then
            TimePeriod = TP_MainTab
        ElseIf TPType_MainTab = "Y" And TPType_DownTab = "I" Then
            ' An "I" down table gets "I" for Y, Q, M and W main tables; only an "I" main table
            ' passes its own text through.
            TimePeriod = "I"
        ElseIf TPType_MainTab = "Q" And TPType_DownTab = "Y" Then
            ' Substring(3, 4) skips a three-character prefix and keeps four characters, so
            ' "Q2-2010" gives "2010".
            TimePeriod = TP_MainTab.Substring(3, 4)
        ElseIf TPType_MainTab = "Q" And TPType_DownTab = "Q" Then
            TimePeriod = TP_MainTab
        ElseIf TPType_MainTab = "Q" And TPType_DownTab = "I" Then
            TimePeriod = "I"
        ElseIf TPType_MainTab = "M" And TPType_DownTab = "Y" Then
            TimePeriod = TP_MainTab.Substring(3, 4)

        ElseIf TPType_MainTab = "M" And TPType_DownTab = "Q" Then
            ' Months must be two zero-padded digits: "05-2010" gives "Q2-2010", while "5-2010"
            ' matches no branch.
            PeriodParts = TP_MainTab.Split("-")
            If PeriodParts(0) = "01" Or PeriodParts(0) = "02" Or PeriodParts(0) = "03" Then
                TimePeriod = "Q1-" & PeriodParts(1)
            ElseIf PeriodParts(0) = "04" Or PeriodParts(0) = "05" Or PeriodParts(0) = "06" Then
                TimePeriod = "Q2-" & PeriodParts(1)
            ElseIf PeriodParts(0) = "07" Or PeriodParts(0) = "08" Or PeriodParts(0) = "09" Then
                TimePeriod = "Q3-" & PeriodParts(1)
            ElseIf PeriodParts(0) = "10" Or PeriodParts(0) = "11" Or PeriodParts(0) = "12" Then
                TimePeriod = "Q4-" & PeriodParts(1)
            End If
        ElseIf TPType_MainTab = "M" And TPType_DownTab = "M" Then
            TimePeriod = TP_MainTab
        ElseIf TPType_MainTab = "M" And TPType_DownTab = "I" Then
            TimePeriod = "I"
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "Y" Then
            ' The week part must be two digits for the year to start at index 3, so "07-2010"
            ' gives "2010".
            TimePeriod = TP_MainTab.Substring(3, 4)
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "Q" Then
            ' CInt throws if the week part before the dash is not numeric.
            PeriodParts = TP_MainTab.Split("-")
            ' Quarters are fixed 13-week blocks, e.g. week 27 gives "Q3-YYYY", and week 53 (days 365
            ' and 366) falls in Q4; week 54 or above matches no block and yields an empty string.
            If CInt(PeriodParts(0)) >= 1 And CInt(PeriodParts(0)) <= 13 Then
                TimePeriod = "Q1-" & PeriodParts(1)
            ElseIf CInt(PeriodParts(0)) >= 14 And CInt(PeriodParts(0)) <= 26 Then
                TimePeriod = "Q2-" & PeriodParts(1)
            ElseIf CInt(PeriodParts(0)) >= 27 And CInt(PeriodParts(0)) <= 39 Then
                TimePeriod = "Q3-" & PeriodParts(1)
            ElseIf CInt(PeriodParts(0)) >= 40 And CInt(PeriodParts(0)) <= 53 Then
                TimePeriod = "Q4-" & PeriodParts(1)
            End If
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "M" Then

        ElseIf TPType_MainTab = "W" And TPType_DownTab = "W" Then
            TimePeriod = TP_MainTab
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "I" Then
            TimePeriod = "I"
        ElseIf TPType_MainTab = "I" And TPType_DownTab = "I" Then
            TimePeriod = TP_MainTab
        End If
        ' Branches that assign nothing, such as weekly to monthly, return the initial empty
        ' string.
        Return TimePeriod
    End Function

End Class
