' Builds the data payload for a client-side grid on every page load, using table number 39. It
' reads the provider and connection settings and creates the data helpers. GetColumnList returns
' the column labels and, as a side effect, fills the shared column-name, width and alignment
' lists. LoadGrid calls it first and then reads those fields. It fetches the rows, turns them into
' XML with getTableXml, and stores everything in one hidden field.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web
Imports System.Web.Caching
Imports System.Web.Security
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ZenleVan
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.ComponentModel.Container
Imports BrateZo

Partial Class test_WebForm1
    Inherits System.Web.UI.Page

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected TableNo As Integer

    Private UserID As Integer
    Private Provider As String
    Private connection As String
    Private oPseudoTable As PseudoTables
    Private oDgDe As Data_Grid_Data_Entry
    Private DtCol As DataTable
    Dim XMLDoc As New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

    Private DOCXMLDataSource As XmlDataSource

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dt As New DataTable

        UserID = Page.User.Identity.Name
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oPseudoTable = New PseudoTables(Provider, connection)
        oDgDe = New Data_Grid_Data_Entry(Provider, connection)

        TableNo = 39
        LoadGrid(TableNo)
    End Sub

    ''' <summary>
    ''' Comma-separated lists written by GetColumnList and read by LoadGrid. Their entries follow
    ''' the same column order as the returned labels.
    ''' </summary>
    Dim ColumnList As String
    Dim ColumnWidthList As String
    Dim ColAlignList As String
    ''' <summary>
    ''' Walks the column definitions in order and builds four parallel lists. The labels are
    ''' returned, and the database names, widths and alignments are written to the page fields.
    ''' </summary>
    Public Function GetColumnList(ByVal Table_No As Integer) As String
        Dim colist As String = ""
        Dim dtColumns As DataTable = oDgDe.SelColumnsMMColumndef(Table_No)

        ColumnList = ""
        For i = 0 To dtColumns.Rows.Count - 1
            If colist = "" Then
                colist = dtColumns.Rows.Item(i).Item("COLUMN_LABEL")
                ' Widths are clamped to the range 10–40. For example, COLUMN_MAXLEN 5 becomes 10,
                ' 60 becomes 40, and 25 stays 25.
                If dtColumns.Rows.Item(i).Item("COLUMN_MAXLEN") < 10 Then
                    ColumnWidthList = 10
                ElseIf dtColumns.Rows.Item(i).Item("COLUMN_MAXLEN") > 40 Then
                    ColumnWidthList = 40
                Else
                    ColumnWidthList = dtColumns.Rows.Item(i).Item("COLUMN_MAXLEN")
                End If
            Else
                colist = colist & "," & dtColumns.Rows.Item(i).Item("COLUMN_LABEL")
                If dtColumns.Rows.Item(i).Item("COLUMN_MAXLEN") < 10 Then
                    ColumnWidthList = ColumnWidthList & "," & 10
                ElseIf dtColumns.Rows.Item(i).Item("COLUMN_MAXLEN") > 40 Then
                    ColumnWidthList = ColumnWidthList & "," & 40
                Else
                    ColumnWidthList = ColumnWidthList & "," & dtColumns.Rows.Item(i).Item("COLUMN_MAXLEN")
                End If
            End If

            ' These are database column names, not labels. LoadGrid passes this list to SelMMData
            ' to select the data columns.
            If ColumnList = "" Then
                ColumnList = dtColumns.Rows.Item(i).Item("COLUMN_NAME")
            Else
                ColumnList = ColumnList & "," & dtColumns.Rows.Item(i).Item("COLUMN_NAME")
            End If
            If ColAlignList = "" Then
                ColAlignList = ColAllign(dtColumns.Rows.Item(i).Item("COLUMN_NAME"))
            Else
                ColAlignList = ColAlignList & "," & ColAllign(dtColumns.Rows.Item(i).Item("COLUMN_NAME"))
            End If

        Next

        GetColumnList = colist

    End Function
    Private Sub LoadGrid(ByVal Table_No As Integer)
        Dim dt As New DataTable
        Dim HideGrid As Boolean = False
        ' Must run before the ColumnList check, because that field is only filled as a side effect
        ' of this call.
        Dim ColumnLabels As String = GetColumnList(Table_No)

        ' An empty ColumnList means no column definitions came back, so no data query is made.
        If Not ColumnList = "" Then
            Dim OrderBy As Integer
            OrderBy = 2
            dt = oDgDe.SelMMData(Table_No, ColumnList, "", OrderBy, 0, "")

            Dim dr As DataRow
            ' Adds one blank row after the data. Its DBNull values become empty cells, so three
            ' data rows produce row ids 1 to 4.
            dr = dt.NewRow()
            dt.Rows.Add(dr)

            ' The client splits this payload on "[##]" into four parts: row XML, labels, widths
            ' and alignments.
            hdnXmlString.Value = getTableXml(dt) + "[##]" + ColumnLabels + "[##]" + ColumnWidthList + "[##]" + ColAlignList
        Else
            ' The numeric 0 is stored as the text "0" and signals that no columns were found.
            hdnXmlString.Value = 0
        End If

    End Sub


    ''' <summary>
    ''' Produces a &lt;rows&gt;&lt;row id&gt;&lt;cell&gt; document, with one cell per column in
    ''' column order.
    ''' </summary>
    Public Function getTableXml(ByVal DataTab As DataTable) As String

        Dim strBuilder As New System.Text.StringBuilder
        strBuilder.Append("<rows>")
        Dim GridData As String = ""
        For i = 0 To DataTab.Rows.Count - 1
            ' Row ids are 1-based, taken from the loop index plus one.
            strBuilder.Append(("<row id=""" & i + 1) + """>")
            For j = 0 To DataTab.Columns.Count - 1
                If Not IsDBNull(DataTab.Rows.Item(i).Item(j)) Then
                    ' SecurityElement.Escape replaces the XML special characters, so values such
                    ' as "a<b" cannot break the markup.
                    strBuilder.Append(("<cell>" & System.Security.SecurityElement.Escape(CStr(DataTab.Rows.Item(i).Item(j)))) & "</cell>")
                Else
                    strBuilder.Append("<cell></cell>")
                End If
            Next
            strBuilder.Append("</row>")
        Next
        strBuilder.Append("</rows>")
        getTableXml = strBuilder.ToString()

    End Function
    ''' <summary>
    ''' Only "LINE_NO" and names starting with "VALUE" align right, names starting with "FLAGS"
    ''' center, and all others align left. For example, "VALUE_2" gives "right".
    ''' </summary>
    Public Function ColAllign(ByVal ColName As String) As String
        If ColName = "LINE_NO" Then
            ColAllign = "right"
        Else
            If Left(ColName, 5) = "VALUE" Then
                ColAllign = "right"
            ElseIf Left(ColName, 5) = "FLAGS" Then
                ColAllign = "center"
            Else
                ColAllign = "left"
            End If
        End If

    End Function
End Class
