'====================================================================================================
'File: lookup.aspx.vb

'Program Purpose 
'this is the lookup page that gets called from the DataGrid_Data_Entry control

' PARAMETERS:
'TP = table prefix

Imports System.Data
Imports System.Configuration

Partial Class DataGridDataEntry_lookup
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Builds the options of a lookup drop-down on the page's first load, from query-string
    ''' parameters. It reads the table numbers, table prefix and column names, creates the two
    ''' BrateZo helpers with the configured provider and connection, and fetches the lookup rows.
    ''' Those rows become a VAL/TEXT table, headed by an empty "Please Select" entry, which is bound
    ''' to drpLookup and preselected with the caller's original value when it is present.
    ''' </summary>
    Dim Id As String = ""
    Dim TabNo As Integer
    Dim TP As String
    Dim ValidColumn As String = ""
    Dim VDisplay As String = ""
    Dim VTableNo As Integer

    'ussing this section to set up profiling
    Dim oTable As BrateZo.PseudoTables
    Dim oDgDe As BrateZo.Data_Grid_Data_Entry

    'ussing this section to set up Config info
    Dim Provider As String
    Dim connection As String

    Protected Sub DataGridDataEntry_lookup_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Work runs only on the first request, so on postbacks these fields keep their defaults.
        If Not IsPostBack Then

            ' Keeps the caller's row and cell together as one value, e.g. RowID 5 and CellID 3
            ' give "5#3".
            hdnRowID.Value = Request.QueryString("RowID") & "#" & Request.QueryString("CellID")

            Id = Request.QueryString("ID")
            ' A non-numeric tabNo makes CType throw here.
            TabNo = CType(Request.QueryString("tabNo"), Integer)
            TP = Request.QueryString("TP")
            ValidColumn = Request.QueryString("ValidColumn")
            VDisplay = Request.QueryString("VDisplay")
            VTableNo = CType(Request.QueryString("VTableNo"), Integer)

            Provider = ConfigurationManager.AppSettings("Provider")
            connection = ConfigurationManager.AppSettings("ConnectionString")
            oTable = New BrateZo.PseudoTables(Provider, connection)
            oDgDe = New BrateZo.Data_Grid_Data_Entry(Provider, connection)

            Dim MyDataRow As DataRow
            Dim MyDataTable As DataTable
            Dim LookupTable As DataTable = oTable.LOOKUP_LIST(TP, oDgDe.TP_MMTABLEDEF(TabNo), oDgDe.TP_MMTABLEDEF(VTableNo), VTableNo, ValidColumn & "," & VDisplay, ValidColumn)

            MyDataTable = New DataTable()
            Dim CurrText As String = ""
            'create first row for NULL value
            MyDataTable.Columns.Add("VAL", Type.GetType("System.String"))
            MyDataTable.Columns.Add("TEXT", Type.GetType("System.String"))
            MyDataRow = MyDataTable.NewRow()
            MyDataRow("VAL") = ""
            ' An empty VAL lets the user pick a blank value.
            MyDataRow("TEXT") = "-- Please Select " & oTable.GetTableDescription(TabNo) & " --"
            MyDataTable.Rows.Add(MyDataRow)

            ' When no rows come back, the list holds only the placeholder.
            If LookupTable.Rows.Count > 0 Then
                For rowKey As Integer = 0 To LookupTable.Rows.Count - 1
                    MyDataRow = MyDataTable.NewRow()
                    CurrText = ""
                    MyDataRow("VAL") = LookupTable.Rows(rowKey).Item(ValidColumn)
                    ' Column 0 is skipped, so a row (A, B, C) shows as "B | C".
                    For TextKey As Integer = 1 To LookupTable.Columns.Count - 1
                        If TextKey = 1 Then
                            CurrText = CurrText & LookupTable.Rows(rowKey).Item(TextKey)
                        Else
                            CurrText = CurrText & " | " & LookupTable.Rows(rowKey).Item(TextKey)
                        End If
                    Next
                    MyDataRow("TEXT") = CurrText
                    MyDataTable.Rows.Add(MyDataRow)
                Next
            End If

            drpLookup.DataSource = MyDataTable
            drpLookup.DataValueField = "VAL"
            drpLookup.DataTextField = "TEXT"
            drpLookup.DataBind()

            ' Setting a value that is not in the bound list would throw, so it is checked first.
            If drpLookup.Items.FindByValue(Request.QueryString("OriginalVal")) IsNot Nothing Then drpLookup.SelectedValue = Request.QueryString("OriginalVal")

        End If
    End Sub

End Class
