Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports BrateZo.PseudoTables
Imports System.Drawing
Imports MM_AUDIT.Audit
Imports System.Web.HttpContext
Imports System.IO
Imports System.Web.UI
Imports ZenleVan.MMDataTable

Partial Class Table_DataTableContentDefinition
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Table number taken from the RefNo request parameter on every load; Protected so the page
    ''' markup can read it. SaveData and LoadAllColumnsDefinitionForTable read this field rather
    ''' than a parameter.
    ''' </summary>
    Protected TableNo As Integer
    ''' <summary>
    ''' Connection settings and the numeric user number, filled in page_load; the AJAX methods below
    ''' read configuration directly instead of using these fields.
    ''' </summary>
    Dim con As String, UserID As Integer, Provider As String
    ''' <summary>
    ''' Helper that performs the reads and writes of table definitions; several methods replace it
    ''' with a fresh instance before use.
    ''' </summary>
    Dim oPseudoTable As BrateZo.PseudoTables
    ''' <summary>
    ''' Scratch table overwritten by each fill method in turn, so its contents only hold until the
    ''' next fill call.
    ''' </summary>
    Dim Dtable, oldDtable As DataTable
    Dim oAudit As MM_AUDIT.Audit
    Dim ds As DataSet
    ''' <summary>
    ''' Copy of the saved column definitions with RowId and Status columns added; SaveData uses it
    ''' as the before-image when it writes the change list into the audit text.
    ''' </summary>
    Dim TempTable As DataTable
    ''' <summary>
    ''' Copy of the last meta link list filled, with every row marked "U"; FillMetaDownLink
    ''' overwrites what FillMetaUpLink put here.
    ''' </summary>
    Dim TempMetaTable As DataTable
    Dim Tablename As String
    Dim Columnname As String
    Dim DView As DataView

    ''' <summary>
    ''' Runs on every request to read settings and the table number; builds the lists and the
    ''' pending column list on the first load only.
    ''' </summary>
    Protected Sub page_load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Registers this page class with AjaxPro so the browser gets proxies for each member
        ' marked AjaxMethod; those AJAX calls reach a page instance without running this load
        ' handler.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_DataTableContentDefinition))

        ' The identity name is assigned to an Integer, so it has to be a numeric user number.
        UserID = Page.User.Identity.Name
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        con = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oPseudoTable = New BrateZo.PseudoTables(Provider, con)
        oAudit = New MM_AUDIT.Audit(Provider, con)
        ' With RefNo=12 in the request, TableNo becomes 12; the value is expected on every
        ' request, postbacks included.
        TableNo = IIf(Not Request.Params("RefNo") Is Nothing, CInt(Request.Params("RefNo").ToString), "")

        ' The hidden copy lets client script and btnDisplayLayout_Click read the table number.
        hdnTableNo.Value = TableNo

        ' Lists are bound once; on postbacks the controls keep their items through view state, and
        ' the pending column list lives in SharedValues.TempNewTblDef between AJAX calls.
        If Not Page.IsPostBack Then
            'Header - Performing Add/Update Modifications
            lblTableDescription.Text = "Data Table Definition - Data Content: &nbsp;" & TableNo & "&nbsp;( " & GetTableDescription(TableNo) & " )"

            ' Must run before FillDataStore, which compares against SharedValues.TempNewTblDef
            ' that this call fills; in the other order it would compare against a stale or missing
            ' list.
            LoadAllColumnsDefinitionForTable(TableNo)
            FillValidTable()
            FillDataStore(TableNo)

            ' The up and down lists come from the same query and differ only in the time period
            ' filter each applies.
            FillMetaUpLink(TableNo, UserID)
            FillMetaDownLink(TableNo, UserID)

            ' The three ID lists (drpID1, drpID3, drpID2) are built the same way from one table's
            ' column names.
            FillMetaUpLinkID(TableNo)
            FillMetaXAxis(TableNo)
            FillMetaDownLinkID(TableNo)
            ExternalDataCon(TableNo)
            ' Ins_Temp disposes these two tables on each call, so they must exist before the first
            ' AJAX edit; starting empty also drops any grouping or layout held from before.
            SharedValues.SharedGroupNamedt = New DataTable
            SharedValues.SharedTableLayoutdt = New DataTable
        End If
    End Sub

#Region "Fill Datastore ,FillMetaDownLink, FillMetaDownLinkID, FillValidTable, "

    ''' <summary>
    ''' Creates a fresh helper on every call and returns its description text, shown in the header
    ''' on first load.
    ''' </summary>
    Private Function GetTableDescription(ByVal Table_No As Integer) As String

        oPseudoTable = New BrateZo.PseudoTables(Provider, con)
        Return oPseudoTable.GetTableDescription(Table_No)

    End Function

    ' To fill the all the available columns which has not been added in the table definition
    Private Sub FillDataStore(ByVal Table_No As Integer)

        ' True while the current column has been found in the pending list; reset after each
        ' column so the next one starts unmatched.
        Dim match As Boolean = False
        Dim OldTable As New DataTable

        ' Only the schema of the returned table is used: each of its column names is a candidate
        ' data store column. Example: columns A, B, C with B already in the pending list bind A
        ' and C to drpDataStore.
        Dtable = oPseudoTable.GetAllFromColumns(Table_No)
        OldTable.Columns.Add("ColName", GetType(String))

        ' Rebuilt here with every column name, matched or not; ParseExpression checks calculation
        ' expressions against this list, so it reflects the last FillDataStore call.
        SharedValues.SharedAllColsForTableArrList = New ArrayList

        For count2 As Integer = 0 To Dtable.Columns.Count - 1
            ' The scan covers every pending row, including rows marked "D", so a column marked for
            ' removal but not yet saved stays out of the list.
            For count As Integer = 0 To SharedValues.TempNewTblDef.Rows.Count - 1
                ' "COLUMN_Name" still finds the COLUMN_NAME column because DataTable column lookup
                ' falls back to a case-insensitive match.
                If SharedValues.TempNewTblDef.Rows(count)("COLUMN_Name") = Dtable.Columns(count2).ColumnName Then
                    match = True
                End If
            Next
            If Not match Then
                Dim dr As DataRow
                dr = OldTable.NewRow()
                dr(0) = Dtable.Columns(count2).ColumnName
                ' InsertAt with a position past the current row count appends, so unmatched
                ' columns keep their original order even though count2 counts the skipped ones.
                OldTable.Rows.InsertAt(dr, count2)
            Else
                match = False
            End If
            SharedValues.SharedAllColsForTableArrList.Add(Dtable.Columns(count2).ColumnName)
        Next
        drpDataStore.DataSource = OldTable
        drpDataStore.DataTextField = ("ColName")
        drpDataStore.DataValueField = ("ColName")
        drpDataStore.DataBind()

    End Sub

    'To fill Valid Table dropdown.
    Private Sub FillValidTable()
        ' Lists the tables available to this user, passing the current table number; the code
        ' reads TABLE_NAME and TABLENO from the result.
        Dtable = oPseudoTable.GetTblNAme(CStr(UserID), TableNo)

        Dim dr As DataRow
        dr = Dtable.NewRow
        ' The placeholder fills only the second column; TABLENO stays null, which binds as an
        ' empty value, so FindByValue("") below finds it.
        dr(1) = "--Select--"
        Dtable.Rows.InsertAt(dr, 0)
        drpValidTable.DataSource = Dtable
        drpValidTable.DataTextField = ("TABLE_NAME")
        drpValidTable.DataValueField = ("TABLENO")
        drpValidTable.DataBind()
        ' FindByValue returns Nothing when no item matches, so the placeholder row with its empty
        ' value must stay for this line to work.
        drpValidTable.Items.FindByValue("").Selected = True
    End Sub

    'AJAX
    <AjaxPro.AjaxMethod()> _
   Public Function FillValidColumn(ByVal Table_No As Integer) As AjaxPro.JavaScriptArray
        ' AJAX call returning the COLUMN_NAME values of the given table as a JavaScript array, in
        ' the helper's row order; an empty table gives an empty array.
        Dim TempAry As AjaxPro.JavaScriptArray
        Dim t As DataTable
        Dim count As Integer

        t = New DataTable
        TempAry = New AjaxPro.JavaScriptArray

        ' Built from configuration because the Provider and con fields set in page_load are not
        ' filled for AJAX calls.
        oPseudoTable = New BrateZo.PseudoTables(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))

        t = oPseudoTable.GetColNAme(Table_No)
        For count = 0 To t.Rows.Count - 1
            TempAry.Insert(TempAry.Count, t.Rows(count)("COLUMN_NAME").ToString)
        Next
        Return TempAry
    End Function

    Private Sub FillMetaUpLink(ByVal Table_No As Integer, ByVal UserID As Integer)
        'To fill Meta for up and down link.
        Dim Dr As DataRow
        Dim vFilter As String = ""
        Dtable = oPseudoTable.FillDDMetaUpLink(Table_No, UserID)

        ' Up links allow the table's own period and each coarser code in the order W, M, Q, Y,
        ' plus I. Example: an "M" table shows rows whose TIME_PERIOD is M, Q, Y or I; an "I" table
        ' shows all five. Any other code leaves the filter empty, so every row shows.
        Dim Timeperiod As String = oPseudoTable.TimePeriodOfTable(Table_No)

        If Timeperiod = "Y" Then
            vFilter = "TIME_PERIOD IN('Y','I')"
        ElseIf Timeperiod = "Q" Then
            vFilter = "TIME_PERIOD IN('Q','Y','I')"
        ElseIf Timeperiod = "M" Then
            vFilter = "TIME_PERIOD IN('M','Q','Y','I')"
        ElseIf Timeperiod = "W" Then
            vFilter = "TIME_PERIOD IN('W','M','Q','Y','I')"
        ElseIf Timeperiod = "I" Then
            vFilter = "TIME_PERIOD IN('W','M','Q','Y','I')"
        End If


        Dr = Dtable.NewRow
        Dr(0) = ""
        Dr(1) = "--Select--"
        ' The placeholder carries TIME_PERIOD "I", which every filter above includes, so it always
        ' survives the view filter.
        Dr(2) = "I"
        Dtable.Rows.InsertAt(Dr, 0)
        ' Binding a DataTable uses its DefaultView, so this filter decides which rows reach
        ' drpUpLink.
        Dtable.DefaultView.RowFilter = vFilter

        ' Copy takes every row and ignores the view filter, so TempMetaTable holds the unfiltered
        ' list.
        TempMetaTable = Dtable.Copy()

        TempMetaTable.Columns.Add("Status", GetType(System.String))
        For i As Integer = 0 To TempMetaTable.Rows.Count - 1
            ' Each copied row gets "U", the same status used for rows loaded from the database.
            TempMetaTable.Rows(i)("Status") = "U"
        Next

        drpUpLink.DataSource = Dtable
        drpUpLink.DataTextField = ("META_DESC")
        drpUpLink.DataValueField = ("META_NAME")
        drpUpLink.DataBind()
        ' The placeholder META_NAME is "", which this selects; the "I" period on the placeholder
        ' keeps it in the view so this lookup finds it.
        drpUpLink.Items.FindByValue("").Selected = True
    End Sub

    Private Sub FillMetaDownLink(ByVal Table_No As Integer, ByVal UserID As Integer)
        'To fill Meta for up and down link.
        Dim Dr As DataRow
        Dim vFilter As String = ""
        Dtable = oPseudoTable.FillDDMetaUpLink(Table_No, UserID)

        Dim Timeperiod As String = oPseudoTable.TimePeriodOfTable(Table_No)

        If Timeperiod = "Y" Then
            vFilter = "TIME_PERIOD IN('Y','I')"
        ElseIf Timeperiod = "Q" Then
            vFilter = "TIME_PERIOD IN('Q','Y','I')"
        ElseIf Timeperiod = "M" Then
            vFilter = "TIME_PERIOD IN('M','Q','Y','I')"
        ElseIf Timeperiod = "W" Then
            vFilter = "TIME_PERIOD IN('W','M','Q','Y','I')"
        ElseIf Timeperiod = "I" Then
            vFilter = "TIME_PERIOD IN('I')"
        End If


        Dr = Dtable.NewRow
        Dr(0) = ""
        Dr(1) = "--Select--"
        Dr(2) = "I"
        Dtable.Rows.InsertAt(Dr, 0)
        Dtable.DefaultView.RowFilter = vFilter

        TempMetaTable = Dtable.Copy()

        TempMetaTable.Columns.Add("Status", GetType(System.String))
        For i As Integer = 0 To TempMetaTable.Rows.Count - 1
            TempMetaTable.Rows(i)("Status") = "U"
        Next

        drpDownLink.DataSource = Dtable
        drpDownLink.DataTextField = ("META_DESC")
        drpDownLink.DataValueField = ("META_NAME")
        drpDownLink.DataBind()
        drpDownLink.Items.FindByValue("").Selected = True
    End Sub

    Private Sub FillMetaUpLinkID(ByVal Table_No As Integer)
        'To fill drpID1.
        Dim Trans_Dtable As New DataTable
        Dim Dr As DataRow
        ' Only the column names of the returned table are used; each becomes one list item.
        ' Example: columns REGION and PRODUCT give the items --Select--, REGION, PRODUCT.
        Dtable = oPseudoTable.FillDDMetaUpLinkID(Table_No)
        Trans_Dtable.Columns.Add("ColName", GetType(String))
        For i As Integer = 0 To Dtable.Columns.Count - 1
            Dr = Trans_Dtable.NewRow
            Dr(0) = Dtable.Columns(i).ColumnName
            Trans_Dtable.Rows.InsertAt(Dr, i)
        Next

        Dr = Trans_Dtable.NewRow
        Dr(0) = "--Select--"
        ' The placeholder goes first with its own text as the value, so the list is reset by
        ' finding "--Select--" rather than an empty value; setDefault relies on this for drpID3.
        Trans_Dtable.Rows.InsertAt(Dr, 0)

        drpID1.DataSource = Trans_Dtable
        drpID1.DataTextField = ("ColName")
        drpID1.DataValueField = ("ColName")
        drpID1.DataBind()

        drpID1.Items.FindByValue("--Select--").Selected = True
    End Sub

    Private Sub FillMetaXAxis(ByVal Table_No As Integer)
        'To fill drpID3.
        Dim Trans_Dtable As New DataTable
        Dim Dr As DataRow
        ' Same source and shape as FillMetaUpLinkID, bound to drpID3.
        Dtable = oPseudoTable.FillDDMetaUpLinkID(Table_No)

        Trans_Dtable.Columns.Add("ColName", GetType(String))
        For i As Integer = 0 To Dtable.Columns.Count - 1
            Dr = Trans_Dtable.NewRow
            Dr(0) = Dtable.Columns(i).ColumnName
            Trans_Dtable.Rows.InsertAt(Dr, i)
        Next
        Dr = Trans_Dtable.NewRow
        Dr(0) = "--Select--"
        Trans_Dtable.Rows.InsertAt(Dr, 0)

        drpID3.DataSource = Trans_Dtable
        drpID3.DataTextField = ("ColName")
        drpID3.DataValueField = ("ColName")
        drpID3.DataBind()

        drpID3.Items.FindByValue("--Select--").Selected = True
    End Sub

    Private Sub FillMetaDownLinkID(ByVal Table_No As Integer)
        'To fill drpID2.
        Dim Trans_Dtable As New DataTable
        Dim DR As DataRow
        ' Same source and shape again, bound to drpID2.
        Dtable = oPseudoTable.FillDDMetaUpLinkID(Table_No)
        Trans_Dtable.Columns.Add("ColName", GetType(String))
        For i As Integer = 0 To Dtable.Columns.Count - 1
            DR = Trans_Dtable.NewRow
            DR(0) = Dtable.Columns(i).ColumnName
            Trans_Dtable.Rows.InsertAt(DR, i)
        Next
        DR = Trans_Dtable.NewRow
        DR(0) = "--Select--"
        Trans_Dtable.Rows.InsertAt(DR, 0)

        drpID2.DataSource = Trans_Dtable
        drpID2.DataTextField = ("ColName")
        drpID2.DataValueField = ("ColName")
        drpID2.DataBind()
        drpID2.Items.FindByValue("--Select--").Selected = True

    End Sub

    Private Sub ExternalDataCon(ByVal Table_No As Integer)
        ' Reads only the first row: column 0 goes to hdnParam, column 1 to hdnSelect and column 2
        ' to hdnConnectType.
        Dim Dt As DataTable = oPseudoTable.GetExternalConType(Table_No)
        If Dt.Rows.Count > 0 Then
            If Not IsDBNull(Dt.Rows(0)(0)) Then hdnParam.Value = Dt.Rows(0)(0)
            If Not IsDBNull(Dt.Rows(0)(1)) Then hdnSelect.Value = Dt.Rows(0)(1)
            ' A null connect type becomes "N"; when no row comes back, all three hidden fields
            ' keep the values they already had.
            If Not IsDBNull(Dt.Rows(0)(2)) Then hdnConnectType.Value = Dt.Rows(0)(2) Else hdnConnectType.Value = "N"
        End If
    End Sub

#End Region

#Region "To Set Default Values, Save datatable "

    ''' <summary>
    ''' Resets the entry controls after a save; the Mandatory and filter boxes default to checked
    ''' and the meta spread list to "N".
    ''' </summary>
    Private Sub setDefault()
        txtColumnName.Text = ""
        txtEntryLabel.Text = ""
        txtMaxLength.Text = ""
        txtMetaName.Text = ""
        txtMetaDesc.Text = ""
        drpMetaSpread.SelectedValue = "N"
        txtEntryList.Text = ""
        drpID3.Items.FindByValue("--Select--").Selected = True
        chkMandatory.Checked = True
        chkDataFilter.Checked = True
    End Sub

    ''' <summary>
    ''' AJAX check of whether a meta name is free. Returns [Exist as "True" or "False", column name,
    ''' table description], where "True" means no other column uses the name. Unsaved pending rows
    ''' are checked first; the saved definitions are only queried when no pending clash was found.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
      Public Function checkMetaname(ByVal metaname As String, ByVal COL_NAME As String, ByVal Table_No As String) As AjaxPro.JavaScriptArray
        Dim TempAry As AjaxPro.JavaScriptArray
        Dim Exist As Boolean = True
        Dim TempColName As String = ""
        Dim DtMetaExist As DataTable
        Dim intTable_No As Integer
        Dim tempTableName As String = ""
        ' Implicit string-to-Integer conversion, so Table_No has to be numeric text.
        intTable_No = Table_No

        TempAry = New AjaxPro.JavaScriptArray
        oPseudoTable = New BrateZo.PseudoTables(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))

        For count As Integer = 0 To SharedValues.TempNewTblDef.Rows.Count - 1
            ' The column being edited is excluded so keeping its own meta name is not a clash.
            ' Example: "SALES" on pending column B while editing C returns ["False", "B",
            ' description of this table]. With several clashes, the last row found wins.
            If (SharedValues.TempNewTblDef.Rows(count)("META_NAME").ToString() = metaname) And (SharedValues.TempNewTblDef.Rows(count)("COLUMN_NAME").ToString() <> COL_NAME) Then
                Exist = False
                TempColName = SharedValues.TempNewTblDef.Rows(count)("COLUMN_NAME")
                tempTableName = oPseudoTable.GetTableDescription(Table_No)
            End If
        Next

        If Exist = True Then
            ' Saved definitions are searched by name alone; a hit reports column 0 as the owning
            ' column and looks up the description of the table number held in column 1.
            DtMetaExist = oPseudoTable.MetaNameExist(metaname)
            If DtMetaExist.Rows.Count > 0 Then
                Exist = False
                TempColName = DtMetaExist.Rows(0)(0).ToString
                tempTableName = oPseudoTable.GetTableDescription(DtMetaExist.Rows(0)(1))
            End If
        End If

        TempAry.Insert(0, Exist.ToString)
        TempAry.Insert(1, TempColName)
        TempAry.Insert(2, tempTableName)
        Return TempAry
    End Function

    ''' <summary>
    ''' Writes the pending list in SharedValues.TempNewTblDef to the database, then rebuilds that
    ''' list and the page from the saved state. Each row is handled by its Status: "D" deletes, "M"
    ''' updates with an audit of changed fields, "A" inserts, and "U" is skipped.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim ColName, ColDesc, ColLabel, ColLink, MetaName, MetaDesc, ValTable, ValColumn, MetaUpId, MetaDownId, ValDisplay As String
        Dim MetaGroup, ShowType As Integer
        Dim MaxLen As Integer = 1
        Dim MetaSpread, Format, Mandatory, EntryList, ShowX, MetaUpLink, MetaDownLink As String
        Dim RowId, MetaAudit As String
        Dim LogNo As Integer
        Dim Dt As DataTable
        Dim Calc As String = ""
        Dim DataFilter As String

        ' Saved definitions are reloaded first to serve as the before-image for the "M" audit
        ' text.
        ds = oPseudoTable.All_Record_MMCOLUMNDEF(TableNo)

        Dt = New DataTable

        TempTable = ds.Tables(0).Copy()
        TempTable.Columns.Add("RowId", GetType(System.String))
        TempTable.Columns.Add("Status", GetType(System.String))

        ' Before-image rows get RowId from COLUMN_NAME, so a pending row whose name was changed
        ' can still be matched by the name it had when loaded.
        For i As Integer = 0 To TempTable.Rows.Count - 1
            TempTable.Rows(i)("RowId") = TempTable.Rows(i)("COLUMN_NAME").ToString()
            TempTable.Rows(i)("Status") = "U"
        Next


        '************************CODE TO SEE IF THERE ARE ANY DELETED COLUMNS***************
        If SharedValues.TempNewTblDef.Rows.Count > 0 Then
            For i As Integer = 0 To SharedValues.TempNewTblDef.Rows.Count - 1
                ' IIf evaluates both branches; each null column becomes Nothing, which the Integer
                ' locals MaxLen, MetaGroup and ShowType take as 0.
                RowId = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("RowId")), SharedValues.TempNewTblDef.Rows(i)("RowId"), Nothing)
                ColName = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("COLUMN_NAME")), SharedValues.TempNewTblDef.Rows(i)("COLUMN_NAME"), Nothing) 'txtColumnName.Text
                ColDesc = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("COLUMN_DESC")), SharedValues.TempNewTblDef.Rows(i)("COLUMN_DESC"), Nothing) 'txtDataDescription.Text
                ColLabel = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("COLUMN_LABEL")), SharedValues.TempNewTblDef.Rows(i)("COLUMN_LABEL"), Nothing) 'txtEntryLabel.Text
                ColLink = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("LINK_COLUMN")), SharedValues.TempNewTblDef.Rows(i)("LINK_COLUMN"), Nothing) 'drpLinkColumn.SelectedValue

                MaxLen = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("COLUMN_MAXLEN")), SharedValues.TempNewTblDef.Rows(i)("COLUMN_MAXLEN"), Nothing)
                ' Calculation text is upper-cased before it is compared and saved.
                Calc = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("COLUMN_CALC")), SharedValues.TempNewTblDef.Rows(i)("COLUMN_CALC").ToString().ToUpper(), Nothing)
                MetaName = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_NAME")), SharedValues.TempNewTblDef.Rows(i)("META_NAME"), Nothing)
                MetaDesc = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_DESC")), SharedValues.TempNewTblDef.Rows(i)("META_DESC"), Nothing)
                MetaGroup = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_GROUP")), SharedValues.TempNewTblDef.Rows(i)("META_GROUP"), Nothing)
                MetaSpread = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_SPREADABLE")), SharedValues.TempNewTblDef.Rows(i)("META_SPREADABLE"), Nothing)
                MetaUpLink = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP")), SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP"), Nothing)
                MetaUpId = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP_ID")), SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP_ID"), Nothing)
                MetaDownLink = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN")), SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN"), Nothing)
                MetaDownId = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN_ID")), SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN_ID"), Nothing)
                Format = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("VALID_FORMAT")), SharedValues.TempNewTblDef.Rows(i)("VALID_FORMAT"), Nothing)
                EntryList = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("VALIDATION_LIST")), SharedValues.TempNewTblDef.Rows(i)("VALIDATION_LIST"), Nothing)
                ValTable = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("VALID_TABLE")), SharedValues.TempNewTblDef.Rows(i)("VALID_TABLE"), Nothing)
                ValColumn = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("VALID_COLUMN")), SharedValues.TempNewTblDef.Rows(i)("VALID_COLUMN"), Nothing)
                ValDisplay = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("VALID_DISPLAY")), SharedValues.TempNewTblDef.Rows(i)("VALID_DISPLAY"), Nothing)
                ShowType = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("SHOW_TYPE")), SharedValues.TempNewTblDef.Rows(i)("SHOW_TYPE"), Nothing)
                ShowX = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("SHOW_X")), SharedValues.TempNewTblDef.Rows(i)("SHOW_X"), Nothing)
                Mandatory = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("COLUMN_MANDATORY")), SharedValues.TempNewTblDef.Rows(i)("COLUMN_MANDATORY"), Nothing)
                DataFilter = IIf(Not IsDBNull(SharedValues.TempNewTblDef.Rows(i)("COLUMN_FILTER")), SharedValues.TempNewTblDef.Rows(i)("COLUMN_FILTER"), Nothing)

                ' Removal uses the pending ColName, and the audit entry is written with type "D".
                If SharedValues.TempNewTblDef.Rows(i)("Status") = "D" Then
                    oPseudoTable.DELETE_MMCOLUMNDEF(TableNo, ColName)
                    LogNo = oAudit.INSERT_AUDIT(UserID, Now, "T", TableNo, "Column " & ColName & " removed from table definition", "", "", "", "D")
                End If

                ' Status "M" rows are matched to the before-image by RowId, the name the column
                ' had when loaded.
                If SharedValues.TempNewTblDef.Rows(i)("Status") = "M" Then
                    MetaAudit = ""
                    For j As Integer = 0 To TempTable.Rows.Count - 1
                        ' Each differing field adds a fragment "<field> from '<old>' to '<new>', "
                        ' to MetaAudit. Example: a label changed from "Qty" to "Quantity" adds
                        ' "Label from 'Qty' to 'Quantity', ". If nothing differs, MetaAudit stays
                        ' empty, but the update and the audit entry still run.
                        If TempTable.Rows(j)("RowId") = RowId Then
                            If ColName <> TempTable.Rows(j)("RowId").ToString Then
                                MetaAudit = MetaAudit & "Name from '" & TempTable.Rows(j)("RowId").ToString & "' to '" & ColName & "', "
                            End If
                            If ColDesc <> TempTable.Rows(j)("COLUMN_DESC").ToString Then
                                MetaAudit = MetaAudit & "Description from '" & TempTable.Rows(j)("COLUMN_DESC").ToString & "' to '" & ColDesc & "', "
                            End If
                            If ColLabel <> TempTable.Rows(j)("COLUMN_LABEL").ToString Then
                                MetaAudit = MetaAudit & "Label from '" & TempTable.Rows(j)("COLUMN_LABEL").ToString & "' to '" & ColLabel & "', "
                            End If
                            ' Max length, meta group and show type are compared as numbers after
                            ' CDbl converts the stored text, so a stored "5" equals 5.
                            If MaxLen <> CDbl(TempTable.Rows(j)("COLUMN_MAXLEN").ToString) Then
                                MetaAudit = MetaAudit & "Max length from '" & TempTable.Rows(j)("COLUMN_MAXLEN").ToString & "' to '" & MaxLen & "', "
                            End If
                            If Calc <> TempTable.Rows(j)("COLUMN_CALC").ToString Then
                                MetaAudit = MetaAudit & "Calculation from '" & TempTable.Rows(j)("COLUMN_CALC").ToString & "' to '" & Calc & "', "
                            End If
                            If MetaName <> TempTable.Rows(j)("META_NAME").ToString Then
                                MetaAudit = MetaAudit & "META name from '" & TempTable.Rows(j)("META_NAME").ToString & "' to '" & MetaName & "', "
                            End If
                            If MetaDesc <> TempTable.Rows(j)("META_DESC").ToString Then
                                MetaAudit = MetaAudit & "Meta description from '" & TempTable.Rows(j)("META_DESC").ToString & "' to '" & MetaDesc & "', "
                            End If
                            If MetaGroup <> CDbl(TempTable.Rows(j)("META_GROUP").ToString) Then
                                MetaAudit = MetaAudit & "META Group from '" & TempTable.Rows(j)("META_GROUP").ToString & "' to '" & MetaGroup & "', "
                            End If
                            If MetaSpread <> TempTable.Rows(j)("META_SPREADABLE").ToString Then
                                MetaAudit = MetaAudit & "META spread from '" & TempTable.Rows(j)("META_SPREADABLE").ToString & "' to '" & MetaSpread & "', "
                            End If
                            If MetaUpLink <> TempTable.Rows(j)("META_LINK_UP").ToString Then
                                MetaAudit = MetaAudit & "META link up from '" & TempTable.Rows(j)("META_LINK_UP").ToString & "' to '" & MetaUpLink & "', "
                            End If
                            If MetaUpId <> TempTable.Rows(j)("META_LINK_UP_ID").ToString Then
                                MetaAudit = MetaAudit & "META link up ID from '" & TempTable.Rows(j)("META_LINK_UP_ID").ToString & "' to '" & MetaUpId & "', "
                            End If
                            If MetaDownLink <> TempTable.Rows(j)("META_LINK_DOWN").ToString Then
                                MetaAudit = MetaAudit & "META link down from '" & TempTable.Rows(j)("META_LINK_DOWN").ToString & "' to '" & MetaDownLink & "', "
                            End If
                            If MetaDownId <> TempTable.Rows(j)("META_LINK_DOWN_ID").ToString Then
                                MetaAudit = MetaAudit & "META link down ID from '" & TempTable.Rows(j)("META_LINK_DOWN_ID").ToString & "' to '" & MetaDownId & "', "
                            End If
                            If Format <> TempTable.Rows(j)("VALID_FORMAT").ToString Then
                                MetaAudit = MetaAudit & "Valid format from '" & TempTable.Rows(j)("VALID_FORMAT").ToString & "' to '" & Format & "', "
                            End If
                            If EntryList <> TempTable.Rows(j)("VALIDATION_LIST").ToString Then
                                MetaAudit = MetaAudit & "Valid list from '" & TempTable.Rows(j)("VALIDATION_LIST").ToString & "' to '" & EntryList & "', "
                            End If
                            If ValTable <> TempTable.Rows(j)("VALID_TABLE").ToString Then
                                MetaAudit = MetaAudit & "Validation Table from '" & TempTable.Rows(j)("VALID_TABLE").ToString & "' to '" & ValTable & "', "
                            End If
                            If ValDisplay <> TempTable.Rows(j)("VALID_DISPLAY").ToString Then
                                MetaAudit = MetaAudit & "Validation columns from '" & TempTable.Rows(j)("VALID_DISPLAY").ToString & "' to '" & ValDisplay & "', "
                            End If
                            If ShowType <> CDbl(TempTable.Rows(j)("SHOW_TYPE").ToString) Then
                                MetaAudit = MetaAudit & "Graph show type from '" & TempTable.Rows(j)("SHOW_TYPE").ToString & "' to '" & ShowType & "', "
                            End If
                            If ShowX <> TempTable.Rows(j)("SHOW_X").ToString Then
                                MetaAudit = MetaAudit & "Graph x-axis from '" & TempTable.Rows(j)("SHOW_X").ToString & "' to '" & ShowX & "', "
                            End If
                            If Mandatory <> TempTable.Rows(j)("COLUMN_MANDATORY").ToString Then
                                MetaAudit = MetaAudit & "Mandatory from '" & TempTable.Rows(j)("COLUMN_MANDATORY").ToString & "' to '" & Mandatory & "', "
                            End If
                            If DataFilter <> TempTable.Rows(j)("COLUMN_FILTER").ToString Then
                                MetaAudit = MetaAudit & "Filter from '" & TempTable.Rows(j)("COLUMN_FILTER").ToString & "' to '" & DataFilter & "', "
                            End If
                        End If
                    Next
                    ' RowId is passed as the existing key and ColName as the new name, so a rename
                    ' is applied in the same update.
                    LogNo = oPseudoTable.UPDATE_MMCOLUMNDEF(TableNo, RowId, ColName, ColDesc, ColLabel, MaxLen, Calc, MetaName, MetaDesc, MetaGroup, MetaSpread, MetaUpLink,
                                                            MetaUpId, MetaDownLink, MetaDownId, Format, EntryList, ColLink, ValTable, ValColumn, ValDisplay,
                                                            ShowType, ShowX, Mandatory, DataFilter, vbNullString)

                    ' Audit type "C", naming the column by RowId and appending the change list.
                    LogNo = oAudit.INSERT_AUDIT(UserID, Now, "T", TableNo, "Column " & RowId & " amended in table definition - " & MetaAudit, "", "", "", "C")

                End If

                ' New rows are inserted under their RowId, which Ins_Temp sets when the row is
                ' created.
                If SharedValues.TempNewTblDef.Rows(i)("Status") = "A" Then
                    oPseudoTable.INSERT_MMCOLUMNDEF(TableNo, RowId, ColDesc, ColLabel, MaxLen, Calc, MetaName, MetaDesc, MetaGroup, MetaSpread, MetaUpLink, MetaUpId,
                                                    MetaDownLink, MetaDownId, Format, EntryList, ColLink, ValTable, ValColumn, ValDisplay, ShowType, ShowX,
                                                    Mandatory, DataFilter, vbNullString)

                    LogNo = oAudit.INSERT_AUDIT(UserID, Now, "T", TableNo, "Column " & RowId & " added to table definition", "", "", "", "C")
                End If
            Next
        End If
        ' The pending list is emptied and then rebuilt from the database below, so after every
        ' save each row starts again at "U".
        SharedValues.TempNewTblDef.Dispose()
        SharedValues.TempNewTblDef = New DataTable

        '************************CODE TO SEE IF THERE ARE ANY DELETED COLUMNS***************

        ds = oPseudoTable.All_Record_MMCOLUMNDEF(TableNo)
        ' Same rebuild as LoadAllColumnsDefinitionForTable, done inline against the freshly saved
        ' rows.
        TempTable = ds.Tables(0).Copy()
        TempTable.Columns.Add("RowId", GetType(System.String))
        TempTable.Columns.Add("Status", GetType(System.String))
        For i As Integer = 0 To TempTable.Rows.Count - 1
            TempTable.Rows(i)("Status") = "U"
            TempTable.Rows(i)("RowId") = TempTable.Rows(i)("COLUMN_NAME").ToString()
        Next

        ' Copy plus AcceptChanges leaves the pending list with no row-state changes, so only the
        ' Status column marks later edits.
        SharedValues.TempNewTblDef = TempTable.Copy()
        SharedValues.TempNewTblDef.AcceptChanges()

        ' The grid shows the saved rows; when the table has none, the message row replaces the
        ' grid.
        MMDataTable1.DataSource = ds.Tables(0)
        MMDataTable1.DataBind()

        If TempTable.Rows.Count > 0 Then
            MMDataTable1.Visible = True
            BadMsgForGridRow.Style("display") = "None"
            BadMsgForGridRow.Visible = False

        Else
            MMDataTable1.Visible = False
            lblMssgForGrid.Visible = True
            BadMsgForGridRow.Style("display") = "block"
            lblMssgForGrid.Text = "No column definition available for the table."
        End If
        'set all data to default
        setDefault()

        ' Refilling after the rebuild lets newly saved columns drop out of drpDataStore; only the
        ' up link list is refilled, not the down link or ID lists.
        FillDataStore(TableNo)
        FillMetaUpLink(TableNo, UserID)

    End Function

    ''' <summary>
    ''' AJAX call that adds or amends one column in the pending list and returns the grid as HTML;
    ''' nothing reaches the database until SaveData. The parameters are untyped, so they arrive as
    ''' Object and are compared as strings.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ins_Temp(ByVal RowUniqId, ByVal tblno, ByVal ColName, ByVal ColDesc, ByVal ColLink, ByVal MetaName, ByVal MetaDesc, _
                             ByVal MetaGroup, ByVal MetaSpread, ByVal UpLink, ByVal UpId, ByVal DownLink, ByVal DId, ByVal ShowType, _
                             ByVal ShowX, ByVal EntryLabel, ByVal MaxLen, ByVal Format, ByVal EntryList, ByVal ValidTable, _
                             ByVal ValidCol, ByVal VDisplay, ByVal Mandatory, ByVal Cal, ByVal DataFilter, ByVal ShowSummary) As String

        Dim StrID As String
        Dim Allrows() As DataRow
        Dim NewDataRow As DataRow

        ' An empty RowUniqId means a new column keyed by its name; otherwise the client passes the
        ' RowId of the row being edited. Both inner branches give the same key.
        If RowUniqId = "" Then
            If SharedValues.TempNewTblDef.Rows.Count > 0 Then
                StrID = ColName
            Else
                StrID = ColName
            End If
        Else
            StrID = RowUniqId
        End If

        ' A blank show type is stored as 0.
        If ShowType = "" Or ShowType = Nothing Then ShowType = 0

        ' Finds the row by key; when none is found, a new row is built in the Else branch.
        Allrows = SharedValues.TempNewTblDef.Select("RowId='" & StrID & "'")

        If Allrows.Length > 0 Then
            For i As Integer = 0 To SharedValues.TempNewTblDef.Rows.Count - 1
                If SharedValues.TempNewTblDef.Rows(i)("RowId").ToString = StrID Then
                    ' The column name can change here while RowId keeps the name from load, which
                    ' SaveData uses for matching and for the audit.
                    SharedValues.TempNewTblDef.Rows(i)("COLUMN_Name") = ColName
                    SharedValues.TempNewTblDef.Rows(i)("COLUMN_DESC") = ColDesc
                    SharedValues.TempNewTblDef.Rows(i)("COLUMN_LABEL") = EntryLabel
                    SharedValues.TempNewTblDef.Rows(i)("COLUMN_MAXLEN") = IIf(MaxLen <> "", MaxLen, 1)
                    SharedValues.TempNewTblDef.Rows(i)("COLUMN_CALC") = Cal

                    ' With a meta name, the spread code decides which links are kept: "N" keeps
                    ' none, "U" up only, "D" down only and "B" both, and the unused side is
                    ' cleared. Any other code leaves the spread and link columns as they were.
                    If MetaName <> "" Then
                        '=================META PART===================
                        SharedValues.TempNewTblDef.Rows(i)("META_GROUP") = IIf(MetaGroup <> "", MetaGroup, 0)
                        SharedValues.TempNewTblDef.Rows(i)("META_DESC") = MetaDesc
                        SharedValues.TempNewTblDef.Rows(i)("META_NAME") = MetaName

                        SharedValues.TempNewTblDef.Rows(i)("SHOW_TYPE") = ShowType
                        SharedValues.TempNewTblDef.Rows(i)("SHOW_X") = ShowX

                        If MetaSpread = "N" Then
                            SharedValues.TempNewTblDef.Rows(i)("META_SPREADABLE") = MetaSpread
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN") = Nothing
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN_ID") = Nothing
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP") = Nothing
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP_ID") = Nothing
                        ElseIf MetaSpread = "U" Then
                            SharedValues.TempNewTblDef.Rows(i)("META_SPREADABLE") = MetaSpread
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN") = Nothing
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN_ID") = Nothing
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP") = UpLink
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP_ID") = UpId
                        ElseIf MetaSpread = "D" Then
                            SharedValues.TempNewTblDef.Rows(i)("META_SPREADABLE") = MetaSpread
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN") = DownLink
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN_ID") = DId
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP") = Nothing
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP_ID") = Nothing
                        ElseIf MetaSpread = "B" Then
                            SharedValues.TempNewTblDef.Rows(i)("META_SPREADABLE") = MetaSpread
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN") = DownLink
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN_ID") = DId
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP") = UpLink
                            SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP_ID") = UpId
                        End If

                    Else

                        ' Without a meta name, every meta and graph field is cleared, and group
                        ' and show type go to 0.
                        SharedValues.TempNewTblDef.Rows(i)("META_GROUP") = 0
                        SharedValues.TempNewTblDef.Rows(i)("META_DESC") = Nothing
                        SharedValues.TempNewTblDef.Rows(i)("META_NAME") = Nothing

                        SharedValues.TempNewTblDef.Rows(i)("META_SPREADABLE") = Nothing
                        SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN") = Nothing
                        SharedValues.TempNewTblDef.Rows(i)("META_LINK_DOWN_ID") = Nothing
                        SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP") = Nothing
                        SharedValues.TempNewTblDef.Rows(i)("META_LINK_UP_ID") = Nothing

                        SharedValues.TempNewTblDef.Rows(i)("SHOW_TYPE") = 0
                        SharedValues.TempNewTblDef.Rows(i)("SHOW_X") = Nothing
                    End If

                    ' A validation list and a validation table are exclusive. A non-empty list
                    ' sets the table to 0 and clears column and display. An empty list keeps the
                    ' table and column, storing 0 for a blank table.
                    If EntryList = "" Then
                        SharedValues.TempNewTblDef.Rows(i)("VALID_TABLE") = IIf((ValidTable.ToString.Length > 0), ValidTable, 0)
                        SharedValues.TempNewTblDef.Rows(i)("VALID_COLUMN") = IIf((ValidCol.ToString.Length > 0), ValidCol, Nothing)
                        SharedValues.TempNewTblDef.Rows(i)("VALIDATION_LIST") = Nothing
                        SharedValues.TempNewTblDef.Rows(i)("VALID_DISPLAY") = VDisplay
                    Else
                        SharedValues.TempNewTblDef.Rows(i)("VALIDATION_LIST") = EntryList
                        SharedValues.TempNewTblDef.Rows(i)("VALID_TABLE") = 0
                        SharedValues.TempNewTblDef.Rows(i)("VALID_COLUMN") = Nothing
                        SharedValues.TempNewTblDef.Rows(i)("VALID_DISPLAY") = ""
                    End If

                    ' The format placeholder text counts as no format and is stored as null.
                    If Format = "--Select--" Then Format = ""
                    SharedValues.TempNewTblDef.Rows(i)("VALID_FORMAT") = IIf(Format.Length > 0, Format, Nothing)
                    SharedValues.TempNewTblDef.Rows(i)("LINK_COLUMN") = ColLink
                    SharedValues.TempNewTblDef.Rows(i)("COLUMN_MANDATORY") = Mandatory
                    SharedValues.TempNewTblDef.Rows(i)("COLUMN_FILTER") = DataFilter

                    ' A row added in this session stays "A" so SaveData inserts it; any other row
                    ' becomes "M", including one marked "D", so editing it undoes the removal.
                    If SharedValues.TempNewTblDef.Rows(i)("Status") = "A" Then
                        SharedValues.TempNewTblDef.Rows(i)("Status") = "A"
                    Else
                        SharedValues.TempNewTblDef.Rows(i)("Status") = "M"
                    End If

                    ' AcceptChanges runs after each matching row; the Status column, not the row
                    ' state, carries the edit.
                    SharedValues.TempNewTblDef.AcceptChanges()
                End If
            Next

        Else
            ' A new row gets only the link fields that match the spread code and are non-empty;
            ' nothing needs clearing because the row starts empty.
            NewDataRow = SharedValues.TempNewTblDef.NewRow
            NewDataRow("TableNo") = tblno
            NewDataRow("COLUMN_NAME") = ColName
            NewDataRow("COLUMN_DESC") = ColDesc
            NewDataRow("COLUMN_LABEL") = EntryLabel
            NewDataRow("COLUMN_CALC") = Cal

            If MetaName <> "" Then
                NewDataRow("META_NAME") = MetaName
                NewDataRow("META_DESC") = MetaDesc
                NewDataRow("META_GROUP") = IIf(MetaGroup <> "", MetaGroup, 0)
                NewDataRow("SHOW_TYPE") = ShowType
                NewDataRow("SHOW_X") = ShowX
                If MetaSpread = "N" Then
                    NewDataRow("META_SPREADABLE") = MetaSpread
                ElseIf MetaSpread = "U" Then
                    NewDataRow("META_SPREADABLE") = MetaSpread
                    If UpLink <> "" Then
                        NewDataRow("META_LINK_UP") = UpLink
                        NewDataRow("META_LINK_UP_ID") = UpId
                    End If

                ElseIf MetaSpread = "D" Then
                    NewDataRow("META_SPREADABLE") = MetaSpread
                    If DownLink <> "" Then
                        NewDataRow("META_LINK_DOWN") = DownLink
                        NewDataRow("META_LINK_DOWN_ID") = DId
                    End If
                ElseIf MetaSpread = "B" Then
                    NewDataRow("META_SPREADABLE") = MetaSpread
                    If UpLink <> "" Then
                        NewDataRow("META_LINK_UP") = UpLink
                        NewDataRow("META_LINK_UP_ID") = UpId
                    End If
                    If DownLink <> "" Then
                        NewDataRow("META_LINK_DOWN") = DownLink
                        NewDataRow("META_LINK_DOWN_ID") = DId
                    End If
                End If
            End If
            ' A blank max length defaults to 1, as in the edit branch.
            NewDataRow("COLUMN_MAXLEN") = IIf(MaxLen <> "", MaxLen, 1)

            If Format = "--Select--" Then Format = ""
            ' Unlike the edit branch, an empty format is stored here as "" rather than null.
            NewDataRow("VALID_FORMAT") = Format

            NewDataRow("LINK_COLUMN") = ColLink
            If EntryList = "" Then
                NewDataRow("VALIDATION_LIST") = Nothing
                NewDataRow("VALID_TABLE") = IIf((ValidTable.ToString.Length > 0), ValidTable, 0)
                NewDataRow("VALID_COLUMN") = IIf((ValidCol.ToString.Length > 0), ValidCol, Nothing)
                NewDataRow("VALID_DISPLAY") = IIf((VDisplay.ToString.Length > 0), VDisplay.ToString, Nothing)
            Else
                ' With an entry list, the table, column and display fields stay unset.
                NewDataRow("VALIDATION_LIST") = EntryList
            End If
            NewDataRow("COLUMN_MANDATORY") = Mandatory
            NewDataRow("COLUMN_FILTER") = DataFilter

            ' For a new row the key is the column name unless the client passed a key.
            NewDataRow("RowId") = StrID
            NewDataRow("Status") = "A"

            SharedValues.TempNewTblDef.Rows.Add(NewDataRow)
            SharedValues.TempNewTblDef.AcceptChanges()
        End If

        ' Dispose and recreate empties the shared group and layout tables on every edit; this
        ' relies on page_load having created them.
        SharedValues.SharedGroupNamedt.Dispose()
        SharedValues.SharedGroupNamedt = New DataTable

        SharedValues.SharedTableLayoutdt.Dispose()
        SharedValues.SharedTableLayoutdt = New DataTable


        ' A new grid instance is configured and rendered to a string, because an AJAX call has no
        ' page render to draw the declared control.
        MMDataTable1 = New ZenleVan.MMDataTable

        ' Rows marked "D" are left out of the view, so columns pending removal vanish from the
        ' grid but stay in the list for SaveData.
        MMDataTable1.DataSource = New DataView(SharedValues.TempNewTblDef, "Status <> 'D'", "", DataViewRowState.CurrentRows).ToTable()
        MMDataTable1.TableAlign = "Center"
        MMDataTable1.HeaderAlign = "left"
        MMDataTable1.ItemAlign = "left"
        MMDataTable1.TDHeight = "7"
        MMDataTable1.TableWidth = "400"
        ' Clicking a row calls the client function GetRowId with the row element.
        MMDataTable1.ClientScript = "javascript:GetRowId(this);"
        MMDataTable1.TableBorder = "1"
        MMDataTable1.StyleClassForHeader = "gGridColorHeader"
        MMDataTable1.StyleClassForRows = "gText"
        MMDataTable1.DataBind()

        Dim SW As New System.IO.StringWriter
        Dim HTW As New HtmlTextWriter(SW)


        ' The HTML is returned for client script to place into the page.
        MMDataTable1.RenderControl(HTW)
        Return SW.ToString()

    End Function

    ' A column of the list marked for removal: Save removes it from the table definition; one not saved yet goes at once.
    <AjaxPro.AjaxMethod()> _
    Public Sub Del_Temp(ByVal ColName As String)
        ' Every row with that column name is affected. Delete only marks the row, and
        ' AcceptChanges below takes it out of the collection; rows set to "D" stay and are hidden
        ' from the grid by the view in Ins_Temp.
        For Each Dr As DataRow In SharedValues.TempNewTblDef.Select("COLUMN_NAME='" & ColName & "'")
            If Dr("Status") = "A" Then Dr.Delete() Else Dr("Status") = "D"
        Next
        SharedValues.TempNewTblDef.AcceptChanges()
    End Sub

#End Region

    ''' <summary>
    ''' Loads the saved definitions into SharedValues.TempNewTblDef with RowId set to each column
    ''' name and Status "U", then binds the grid; the query uses the TableNo field.
    ''' </summary>
    Private Sub LoadAllColumnsDefinitionForTable(ByVal Table_No As Integer)

        ds = oPseudoTable.All_Record_MMCOLUMNDEF(TableNo)

        SharedValues.TempNewTblDef = New DataTable

        TempTable = ds.Tables(0).Copy()
        TempTable.Columns.Add("RowId", GetType(System.String))
        TempTable.Columns.Add("Status", GetType(System.String))

        For i As Integer = 0 To TempTable.Rows.Count - 1
            TempTable.Rows(i)("RowId") = TempTable.Rows(i)("COLUMN_NAME").ToString()
            TempTable.Rows(i)("Status") = "U"

        Next

        SharedValues.TempNewTblDef = TempTable.Copy()
        SharedValues.TempNewTblDef.AcceptChanges()

        MMDataTable1.DataSource = TempTable
        MMDataTable1.DataBind()
        If TempTable.Rows.Count > 0 Then
            MMDataTable1.Visible = True
            ' The empty-table message row is hidden both by CSS and by server visibility.
            BadMsgForGridRow.Style("display") = "None"
            BadMsgForGridRow.Visible = False

        Else
            MMDataTable1.Visible = False
            lblMssgForGrid.Visible = True
            BadMsgForGridRow.Style("display") = "block"
            lblMssgForGrid.Text = "No column definition available for the table."
        End If

    End Sub

    'Save data Method for screen.
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' Saves the pending list, then leaves the page: with a NodalID in session it goes back to
        ' that nodal page, otherwise home. An FEV query value sends it to the document views with
        ' FEV=ACT instead.
        SaveData()

        If Not Session("NodalID") Is Nothing Then
            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../MaxNodalDoc.aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
            End If
        Else
            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("../home.aspx")
            Else
                Response.Redirect("../MyDoc.aspx?FEV=ACT")
            End If
        End If

    End Sub

#Region " AJAX Fill Column Information and external data"

    ''' <summary>
    ''' AJAX call returning one pending column as a positional array that client script reads by
    ''' index: 24 definition fields, then COLUMN_LIST and LINK_COLUMN again (26 entries, indices 0
    ''' to 25), then the column names of its validation table, if it has one. The first matching row
    ''' is used, so the row must exist.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
      Public Function FillColumnInfomation(ByVal TableNo As String, ByVal Column_Name As String) As AjaxPro.JavaScriptArray
        Dim TempStr As New AjaxPro.JavaScriptArray
        Dim Dt As DataTable = SharedValues.TempNewTblDef
        Dim Dr As DataRow
        ' TableNo is placed unquoted in the filter, so it must be numeric text.
        Dr = Dt.Select("TableNo=" & TableNo & "And Column_Name='" & Column_Name & "'")(0)

        TempStr.Insert(TempStr.Count, Dr("TABLENO").ToString)
        TempStr.Insert(TempStr.Count, Dr("COLUMN_NAME").ToString)
        TempStr.Insert(TempStr.Count, Dr("COLUMN_DESC").ToString)
        TempStr.Insert(TempStr.Count, Dr("COLUMN_LABEL").ToString)
        TempStr.Insert(TempStr.Count, Dr("COLUMN_MAXLEN").ToString)
        TempStr.Insert(TempStr.Count, Dr("COLUMN_CALC").ToString)

        TempStr.Insert(TempStr.Count, Dr("META_NAME").ToString)
        TempStr.Insert(TempStr.Count, Dr("META_DESC").ToString)
        TempStr.Insert(TempStr.Count, Dr("META_GROUP").ToString)
        TempStr.Insert(TempStr.Count, Dr("META_SPREADABLE").ToString)
        TempStr.Insert(TempStr.Count, Dr("META_LINK_UP").ToString)
        TempStr.Insert(TempStr.Count, Dr("META_LINK_UP_ID").ToString)
        TempStr.Insert(TempStr.Count, Dr("META_LINK_DOWN").ToString)
        TempStr.Insert(TempStr.Count, Dr("META_LINK_DOWN_ID").ToString)
        TempStr.Insert(TempStr.Count, Dr("VALID_FORMAT").ToString)
        TempStr.Insert(TempStr.Count, Dr("VALIDATION_LIST").ToString)
        TempStr.Insert(TempStr.Count, Dr("LINK_COLUMN").ToString)
        TempStr.Insert(TempStr.Count, Dr("VALID_TABLE").ToString)
        TempStr.Insert(TempStr.Count, Dr("VALID_COLUMN").ToString)
        TempStr.Insert(TempStr.Count, Dr("VALID_DISPLAY").ToString)
        TempStr.Insert(TempStr.Count, Dr("SHOW_TYPE").ToString)
        TempStr.Insert(TempStr.Count, Dr("SHOW_X").ToString)
        TempStr.Insert(TempStr.Count, Dr("COLUMN_MANDATORY").ToString)
        TempStr.Insert(TempStr.Count, Dr("COLUMN_FILTER").ToString)

        ' COLUMN_LIST must be a column of the pending list for this read to work.
        TempStr.Insert(TempStr.Count, Dr("COLUMN_LIST").ToString)
        TempStr.Insert(TempStr.Count, Dr("LINK_COLUMN").ToString)

        oPseudoTable = New BrateZo.PseudoTables(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))

        Dim TempTableNo As Integer
        ' Scans the pending list again by name; each match with a positive VALID_TABLE appends
        ' that table's column names, and a null table counts as 0.
        For iCount As Integer = 0 To SharedValues.TempNewTblDef.Rows.Count - 1
            If SharedValues.TempNewTblDef.Rows(iCount)("COLUMN_NAME") = Dr("COLUMN_NAME").ToString Then
                If Not IsDBNull(SharedValues.TempNewTblDef.Rows(iCount)("VALID_TABLE")) Then
                    TempTableNo = SharedValues.TempNewTblDef.Rows(iCount)("VALID_TABLE")
                Else
                    TempTableNo = 0
                End If

                If TempTableNo > 0 Then
                    Dtable = oPseudoTable.GetColNAme(TempTableNo)
                    For i As Integer = 0 To Dtable.Rows.Count - 1
                        TempStr.Insert(TempStr.Count, Dtable.Rows(i)("COLUMN_NAME").ToString)
                    Next
                End If
            End If
        Next

        Return TempStr

    End Function

    ''' <summary>
    ''' AJAX call returning column information for a range of a spreadsheet. A numeric DocNo names a
    ''' stored document: its bytes are copied to a temp file, read and then deleted. Any other DocNo
    ''' is passed straight to the helper.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
      Public Function Ajax_CreateExcelDoc(ByVal DocNo As String, ByVal range As String) As String
        Dim excel As New MMComLib11Vx.CommanClass_MMData
        Dim bytStr() As Byte = Nothing
        Dim FileName As String = ""
        Dim ExistSheetNames As String = ""
        Dim DtBlob As DataTable
        If IsNumeric(DocNo) Then
            Dim objDoc As New MM_Document.Document(Connection.Provider, Connection.Strings)
            DtBlob = objDoc.GET_DOC_BLOB(CInt(DocNo))
            FileName = objDoc.GetSubmittedFileName(CInt(DocNo))
            If Not DtBlob Is Nothing Then

                ' The Rnd() prefix makes a name clash less likely, which matters because CreateNew
                ' below throws if the file exists. Mid is 1-based, so +2 starts just after the
                ' last slash. Example: "C:\in\a.xls" has its last "\" at index 5, and Mid from 7
                ' gives "a.xls"; with no slash, -1 + 2 = 1 keeps the whole name.
                FileName = Rnd() & Mid(FileName, FileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)
                FileName = AppDomain.CurrentDomain.BaseDirectory & "temp\" & FileName
                Dim fs As System.IO.FileStream = New System.IO.FileStream(FileName, IO.FileMode.CreateNew)
                Dim bw As System.IO.BinaryWriter = New System.IO.BinaryWriter(fs)
                ' The document bytes are read from row 0, column 1 of the returned table.
                bytStr = DtBlob.Rows(0)(1)
                Dim bstr_int As Integer
                For bstr_int = 0 To bytStr.Length - 1
                    bw.Write(bytStr(bstr_int))
                Next
                bw.Close()
                fs.Close()
                fs.Dispose()
                ' Writer and stream are closed first, so the bytes are flushed and the file is
                ' free for the helper to read and for the delete.
                ExistSheetNames = excel.MM_GetExcelColumnsForInternal(FileName, range)
                If System.IO.File.Exists(FileName) Then
                    System.IO.File.Delete(FileName)
                End If
            End If
        Else
            ExistSheetNames = excel.MM_GetExcelColumns(DocNo, range)
            Return ExistSheetNames
        End If
        Return ExistSheetNames

    End Function

    ''' <summary>
    ''' This function is not called by any method. Just declared and intialized here
    ''' </summary>
    Function MM_GetFileName(ByVal filename As String) As String
        ' Example: "C:\a\b.txt" gives "b.txt"; a name with no backslash gives -1 + 1 = 0, the
        ' whole string.
        Return filename.Substring(filename.LastIndexOf("\") + 1)
    End Function

    ''' <summary>
    ''' AJAX call returning column information for a project file, with the same temp-copy steps as
    ''' Ajax_CreateExcelDoc; any file already at the temp path is deleted first so CreateNew can
    ''' succeed.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
       Public Function Ajax_CreateProjectDoc(ByVal DocNo As String) As String
        Dim bytStr() As Byte = Nothing
        Dim FileName As String = ""
        Dim FilePath As String = ""
        If IsNumeric(DocNo) Then
            Dim objDoc As New MM_Document.Document(Connection.Provider, Connection.Strings)
            Dim DtBlob As DataTable = objDoc.GET_DOC_BLOB(CInt(DocNo))
            FileName = objDoc.GetSubmittedFileName(CInt(DocNo))
            ' If no blob table comes back, FilePath stays empty and that empty string is what the
            ' helper receives.
            If Not DtBlob Is Nothing Then
                FileName = Rnd() & Mid(FileName, FileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)
                FilePath = AppDomain.CurrentDomain.BaseDirectory & "temp\" & FileName
                If IO.File.Exists(FilePath) Then
                    IO.File.Delete(FilePath)
                End If
                Dim fs As System.IO.FileStream = New System.IO.FileStream(FilePath, IO.FileMode.CreateNew)
                Dim bw As System.IO.BinaryWriter = New System.IO.BinaryWriter(fs)
                bytStr = DtBlob.Rows(0)(1)
                Dim bstr_int As Integer
                For bstr_int = 0 To bytStr.Length - 1
                    bw.Write(bytStr(bstr_int))
                Next
                bw.Close()
                fs.Close()
                fs.Dispose()
            End If
            Dim projBL As New MMComLib11Vx.CommanClass_MMData
            Return projBL.MM_GetProjectColumns(FilePath)
        Else
            Dim projBL As New MMComLib11Vx.CommanClass_MMData
            Return projBL.MM_GetProjectColumns(DocNo)
        End If

    End Function

    ''' <summary>
    ''' AJAX call listing the COLUMN_DESC values of the validation table set on the named pending
    ''' column; a VALID_TABLE of 0 adds nothing.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
      Public Function Ajax_fillExistValidColumn(ByVal colname As String) As AjaxPro.JavaScriptArray
        Dim TempAry As AjaxPro.JavaScriptArray
        Dim t As DataTable
        Dim cnt As Integer
        Dim TblNo As Integer
        t = New DataTable
        TempAry = New AjaxPro.JavaScriptArray

        oPseudoTable = New BrateZo.PseudoTables(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        For i As Integer = 0 To SharedValues.TempNewTblDef.Rows.Count - 1
            If SharedValues.TempNewTblDef.Rows(i)("COLUMN_NAME") = colname Then
                TblNo = SharedValues.TempNewTblDef.Rows(i)("VALID_TABLE")
                If TblNo > 0 Then
                    t = oPseudoTable.GetColNAme(TblNo)
                    For cnt = 0 To t.Rows.Count - 1
                        TempAry.Insert(TempAry.Count, t.Rows(cnt)("COLUMN_DESC").ToString)
                    Next
                End If
            End If
        Next
        Return TempAry
    End Function

    ''' <summary>
    ''' Checks a calculation expression against the column names collected by the last FillDataStore
    ''' call and returns the helper's result text.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
     Public Function ParseExpression(ByVal Expression As String) As String

        Dim calc As New BrateZo.Calculation
        Return calc.Parse(Expression, SharedValues.SharedAllColsForTableArrList)

    End Function

#End Region

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled page error sends the user to the shared exception page.
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Saves first so the layout window sees the saved columns; the key check stops the window-open
    ''' script being registered twice in one request.
    ''' </summary>
    Protected Sub btnDisplayLayout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisplayLayout.Click
        SaveData()
        Dim CsTableLayout As ClientScriptManager = Page.ClientScript()
        If Not (CsTableLayout.IsStartupScriptRegistered(Me.GetType(), "OpenLayout")) Then
            ' The popup gets the table number from the hidden field set in page_load.
            CsTableLayout.RegisterStartupScript(Me.GetType(), "OpenLayout", "javascript:window.open('TableLayoutDefinition.aspx?Layout=1&TabNo=" & hdnTableNo.Value & "','TableLayoutDefinition','height=500,width=750,status=0,location=0,resizable=no');", True)
        End If
    End Sub

    <AjaxPro.AjaxMethod()> _
    Public Function MM_GetProjectColumns(ByVal FilePath As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' AJAX call that passes a connection text and a query to the helper and returns the column
    ''' list it gives as a string.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
   Public Function Ajax_MM_GetColumn(ByVal Conn As String, ByVal sql As String) As String
        Dim objdb As New MMComLib11Vx.CommanClass_MMData
        Dim col As String = objdb.MM_GetColumns(Conn, sql)
        Return col.ToString
    End Function

    Protected Sub drpUpLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpUpLink.SelectedIndexChanged


    End Sub

    Protected Sub txtMetaName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMetaName.TextChanged

    End Sub
End Class
