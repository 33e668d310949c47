' Streams a CSV download built from tables held in SharedValues. Page_Load reads the TabNo and
' PageIndex request parameters and picks one of two exporters: DownloadData_DSDS for
' SharedDataSummary when both are present, otherwise DataDownload_DGDE for SharedDgDe. Both
' exporters write a title line, a quoted header line from SharedDDColumnNameList and one quoted
' line per data row, then pass the text to DownloadProcedure, which sends it as an attachment and
' ends the response. The shared tables and column list are only read here, so they must already be
' filled before the request arrives.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.IO
Imports System.Web

Public Class DataGridDataEntry_DownLoadData
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Rows per page, used in the start and end index arithmetic in Page_Load.
    ''' </summary>
    Const ROW_FOR_PAGE As Integer = 2
    Dim TableNo As String
    Dim iStartRowIndex As Integer
    Dim iEndRowIndex As Integer
    Dim iTotRowsinSharedDataSummary As Integer
    Dim ObjPseudoTable As BrateZo.PseudoTables

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Built on every load from the connection settings; both exporters use it to turn TableNo
        ' into the title and file name.
        ObjPseudoTable = New BrateZo.PseudoTables(Connection.Provider, Connection.Strings)
        ' A request with no query string and no form values gets no output from this handler.
        If Request.QueryString.Count > 0 Or Request.Form.Count > 0 Then
            If Request.Params("TabNo") IsNot Nothing Then
                TableNo = Request.Params("TabNo")
            End If
            If Request.Params("PageIndex") IsNot Nothing Then
                iTotRowsinSharedDataSummary = SharedValues.SharedDataSummary.Rows.Count
                If CInt(Request.Params("PageIndex")) = 1 Then
                    iStartRowIndex = 0
                    iEndRowIndex = ROW_FOR_PAGE
                Else
                    ' Page N starts at N*2-2 and ends two rows later, so PageIndex 3 gives start 4
                    ' and end 6. CInt throws on a non-numeric PageIndex.
                    iStartRowIndex = ((CInt(Request.Params("PageIndex")) * ROW_FOR_PAGE) - ROW_FOR_PAGE)
                    iEndRowIndex = iStartRowIndex + ROW_FOR_PAGE
                End If
            End If
            ' Only the pair of parameters selects the summary export; TabNo alone, or PageIndex
            ' alone, falls through to the SharedDgDe export.
            If Request.Params("TabNo") IsNot Nothing And
               Request.Params("PageIndex") IsNot Nothing Then
                DownloadData_DSDS()
            Else
                DataDownload_DGDE()
            End If
        End If
    End Sub

    Private Sub DataDownload_DGDE()
        Dim SplitData() As String
        Dim Row As DataRow
        Dim File As String
        Dim RowToWrite As String
        Dim RecordDescription As String
        Dim Headers As String
        Dim c As Integer
        Dim i As Integer
        Dim TableDescription As String
        Dim FileName As String

        ' CInt throws InvalidCastException if TabNo is present but not numeric.
        TableDescription = ObjPseudoTable.GetTableDescription(CInt(TableNo))
        RecordDescription = ""

        ' Slashes are removed from the server-culture short date so they cannot end up in the
        ' download file name.
        FileName = TableDescription & " - " & Now.ToShortDateString.Replace("/", "") & ".csv"


        File = ""
        Headers = ""
        RecordDescription = TableDescription & " As " & Format(Now, "dd/MM/yyyy")

        ' The title line ends with a bare carriage return, while the header and data lines end
        ' with vbNewLine.
        File = RecordDescription + ControlChars.Cr
        ' Blank entries are skipped and the rest are quoted as they stand, untrimmed and without
        ' quote escaping, so "A,,B" becomes "A","B". Checking Headers before adding a comma stops
        ' a blank first entry from leaving a leading comma.
        SplitData = SharedValues.SharedDDColumnNameList.Split(",")
        For c = 0 To SplitData.Length - 1
            If c = 0 Then
                If SplitData(c).Trim.Length > 0 Then
                    Headers = """" & SplitData(c) & """"
                End If
            Else
                If SplitData(c).Trim.Length > 0 Then
                    If Headers.Trim.Length > 0 Then
                        Headers = Headers & "," & """" & SplitData(c) & """"
                    Else
                        Headers = """" & SplitData(c) & """"
                    End If
                End If
            End If
        Next

        Headers = Headers & vbNewLine
        File = File & Headers
        For Each Row In SharedValues.SharedDgDe.Rows
            RowToWrite = ""
            ' The loop stops at Columns.Count - 4, so the last three columns are left out; a
            ' 10-column table exports columns 0 to 6.
            For i = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                If i = 0 Then
                    ' Any value IsDate accepts, including date-like strings, is rewritten as
                    ' dd/MM/yyyy; every other value is quoted with embedded quotes doubled.
                    If IsDate(Row.Item(i)) Then
                        RowToWrite = """" & Format(CDate(Row.Item(i)), "dd/MM/yyyy") & """"
                    Else
                        RowToWrite = """" & Row.Item(i).ToString.Replace("""", """""") & """"
                    End If
                Else
                    If IsDate(Row.Item(i)) Then
                        RowToWrite = RowToWrite & "," & """" & Format(CDate(Row.Item(i)), "dd/MM/yyyy") & """"
                    Else
                        RowToWrite = RowToWrite & "," & """" & Row.Item(i).ToString.Replace("""", """""") & """"
                    End If
                End If
            Next
            File = File & RowToWrite & vbNewLine
        Next
        DownloadProcedure(FileName, File)
    End Sub
    ''' <summary>
    ''' Builds the same title, header and row layout as DataDownload_DGDE, but takes every row from
    ''' SharedDataSummary instead of SharedDgDe.
    ''' </summary>
    Private Sub DownloadData_DSDS()
        ' Print Header Information
        Dim SplitData() As String
        Dim Row As DataRow
        Dim File As String
        Dim RowToWrite As String
        Dim RecordDescription As String
        Dim Headers As String
        Dim c As Integer
        Dim i As Integer
        Dim TableDescription As String
        Dim FileName As String

        TableDescription = ObjPseudoTable.GetTableDescription(CInt(TableNo))
        RecordDescription = ""

        FileName = TableDescription & " - " & Now.ToShortDateString.Replace("/", "") & ".csv"
        File = ""
        Headers = ""
        RecordDescription = TableDescription & " As " & Format(Now, "dd/MM/yyyy")

        File = RecordDescription + ControlChars.Cr
        SplitData = SharedValues.SharedDDColumnNameList.Split(",")
        For c = 0 To SplitData.Length - 1
            If c = 0 Then
                If SplitData(c).Trim.Length > 0 Then
                    Headers = """" & SplitData(c) & """"
                End If
            Else
                If SplitData(c).Trim.Length > 0 Then
                    If Headers.Trim.Length > 0 Then
                        Headers = Headers & "," & """" & SplitData(c) & """"
                    Else
                        Headers = """" & SplitData(c) & """"
                    End If
                End If
            End If
        Next

        Headers = Headers & vbNewLine
        File = File & Headers
        For Each Row In SharedValues.SharedDataSummary.Rows
            RowToWrite = ""
            ' As in the other exporter, the final three columns of each row are dropped.
            For i = 0 To SharedValues.SharedDataSummary.Columns.Count - 4
                If i = 0 Then
                    If IsDate(Row.Item(i)) Then
                        RowToWrite = """" & Format(CDate(Row.Item(i)), "dd/MM/yyyy") & """"
                    Else
                        RowToWrite = """" & Row.Item(i).ToString.Replace("""", """""") & """"
                    End If
                Else
                    If IsDate(Row.Item(i)) Then
                        RowToWrite = RowToWrite & "," & """" & Format(CDate(Row.Item(i)), "dd/MM/yyyy") & """"
                    Else
                        RowToWrite = RowToWrite & "," & """" & Row.Item(i).ToString.Replace("""", """""") & """"
                    End If
                End If
            Next
            File = File & RowToWrite & vbNewLine
        Next
        DownloadProcedure(FileName, File)

    End Sub

    Private Sub DownloadProcedure(ByVal sFileName As String, _
      ByVal sFileContentList As String)
        ' Clearing first discards anything already buffered, so the CSV is the only body content.
        Response.Clear()
        Response.Buffer = False
        ' ScriptTimeout is in seconds, giving large exports a long time to stream.
        Server.ScriptTimeout = 300000
        ' The attachment disposition makes browsers save the text as a file named from the table
        ' description.
        Response.AddHeader("Content-Disposition", "attachment;filename=" & sFileName)
        Response.ContentType = "text/csv"
        Response.Write(sFileContentList)
        ' Response.End stops page processing here, so no page markup is appended after the CSV
        ' text.
        Response.End()
    End Sub

End Class
