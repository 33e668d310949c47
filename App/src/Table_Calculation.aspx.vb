' Lists every column of a chosen table with a description and lets client script check a
' calculation expression against the table's columns. On the first load, Page_Load builds an empty
' two-column table and reads the column schema for the TableNo query value through PseudoTables.
' It then matches each column name against the rows in SharedValues.TempNewTblDef and binds the
' result to the repeater. ParseExpression can be called from the browser because Page_Load
' registers the page type with AjaxPro.
Imports BrateZo

Public Class Table_Calculation
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents CalcArea As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents rpt_DataFeilds As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents btn_Parse As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btn_Cancel As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btn_Save As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim TempCols As DataTable
    Dim AvailColumns As DataTable
    Dim DFieldsTable As DataTable
    Dim oPseudoTable As PseudoTables
    Dim OperatorsTable As DataTable
    Dim Drow As DataRow
    Dim TableNo As Integer

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Any unhandled exception on the page sends the browser to the shared exception page instead
    ''' of showing the error.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_Calculation))

        ' This runs before the IsPostBack check, so DFieldsTable exists on every request, but rows
        ' are added to it only on the first load.
        CreateTableStructure()

        TableNo = Request.QueryString.Get("TableNo")

        oPseudoTable = New PseudoTables(Connection.Provider, Connection.Strings)

        If Not Page.IsPostBack Then

            TempCols = SharedValues.TempNewTblDef

            ' Only the column schema of the returned table is used here, and its rows are never
            ' read.
            AvailColumns = oPseudoTable.GetAllFromColumns(TableNo)

            For x As Integer = 0 To AvailColumns.Columns.Count - 1
                ' For a column named Amount, the description is the third field (index 2) of the
                ' first TempCols row whose Column_Name is Amount. If no row matches, the text
                ' "Undefined" is stored instead.
                If TempCols.Select("Column_Name='" & AvailColumns.Columns.Item(x).ColumnName & "'").Length > 0 Then
                    Drow = DFieldsTable.NewRow
                    Drow.Item("Column") = AvailColumns.Columns.Item(x).ColumnName
                    Drow.Item("Description") = TempCols.Select("Column_Name='" & AvailColumns.Columns.Item(x).ColumnName & "'")(0)(2)
                    DFieldsTable.Rows.Add(Drow)
                Else
                    Drow = DFieldsTable.NewRow
                    Drow.Item("Column") = AvailColumns.Columns.Item(x).ColumnName
                    Drow.Item("Description") = "Undefined"
                    DFieldsTable.Rows.Add(Drow)
                End If
            Next

            rpt_DataFeilds.DataSource = DFieldsTable
            rpt_DataFeilds.DataBind()

        End If
    End Sub

    Private Sub CreateTableStructure()
        DFieldsTable = New DataTable

        Dim ColumnField As New DataColumn("Column")
        ColumnField.DataType = Type.GetType("System.String")
        ColumnField.AllowDBNull = True
        DFieldsTable.Columns.Add(ColumnField)

        Dim DescriptionField As New DataColumn("Description")
        DescriptionField.DataType = Type.GetType("System.String")
        ' Description does not accept nulls, so each row needs a text value, which is why
        ' Page_Load falls back to "Undefined".
        DescriptionField.AllowDBNull = False
        DFieldsTable.Columns.Add(DescriptionField)

    End Sub

    ''' <summary>
    ''' OperatorsTable must be built here before InsertOperators runs, because that method adds its
    ''' row to this table.
    ''' </summary>
    Private Sub CreateOperatorsTabStructure()
        OperatorsTable = New DataTable

        Dim OpField As New DataColumn("Operators")
        OpField.DataType = Type.GetType("System.String")
        OpField.AllowDBNull = True
        OperatorsTable.Columns.Add(OpField)
    End Sub

    ''' <summary>
    ''' Reuses the page-level Drow field to add a single "+" row.
    ''' </summary>
    Private Sub InsertOperators()
        Drow = OperatorsTable.NewRow
        Drow.Item("Operators") = "+"
        OperatorsTable.Rows.Add(Drow)
    End Sub

    ''' <summary>
    ''' This method reads no page controls or fields. It passes the expression and
    ''' SharedValues.SharedAllColsForTableArrList to Calculation.Parse and returns that method's
    ''' string unchanged.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function ParseExpression(ByVal Expression As String) As String
        Dim oCalculation As Calculation = New BrateZo.Calculation

        Return oCalculation.Parse(Expression, SharedValues.SharedAllColsForTableArrList)

    End Function

    Protected Sub btn_Parse_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Parse.ServerClick

    End Sub

End Class
