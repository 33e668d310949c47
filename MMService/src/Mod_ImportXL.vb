' Reads a named range from the first sheet of an Excel workbook into a DataTable of string columns
' named after the range's column letters. Get_XL_Range_Columns uses Excel automation to turn the
' name into an address and a span of columns. It has CreateDataTable build the columns of the
' module-level Ret_Tab, then calls ImportXL, which reads the same cells through the Jet OLE DB
' provider and copies each row into Ret_Tab by position.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Module Mod_ImportXL

    ''' <summary>
    ''' CreateDataTable adds this table's columns and ImportXL then appends its rows, so the columns
    ''' must exist first. Get_XL_Range_Columns replaces it on each call and returns that instance.
    ''' </summary>
    Dim Ret_Tab As New DataTable

    Public Function Get_XL_Range_Columns(ByVal FileName As String, ByVal RangeName As String) As DataTable
        Dim i As Integer
        Dim oXL As Excel.Application = Nothing
        Dim oWB As Excel.Workbook = Nothing
        Dim oSheet As Excel.Worksheet
        Dim oRng As Excel.Range
        Dim Addr As String
        Dim ColumnStr As String = ""
        Dim Rem_value As Integer
        Dim m As Integer
        Dim k As Integer
        Dim icol As Integer
        Try
            oXL = New Excel.Application
            oXL.Visible = True
            oWB = oXL.Workbooks.Open(FileName)
            oSheet = oWB.Worksheets("Sheet1")

            ' The address comes back in absolute form, e.g. $B$2:$D$10; without the dollar signs
            ' this is B2:D10, the form that ImportXL's character check accepts.
            Addr = oSheet.Range(RangeName).Address
            Addr = Addr.Replace("$", "")

            If oWB.Names.Count = 0 Then
                oWB.Close()
                oXL.Quit()
                Return Nothing
            End If
            For i = 0 To oWB.Names.Count - 1
                ' Excel's Names collection is one-based, hence i + 1. The match is case-sensitive,
                ' and when no name matches, ColumnStr stays empty and Ret_Tab gets no columns.
                If String.Compare(oWB.Names.Item(i + 1).Name, RangeName) = 0 Then
                    oRng = oWB.Names.Item(i + 1).RefersToRange
                    If oRng.Columns.Count = 0 Then
                        oWB.Close()
                        oXL.Quit()
                        Return Nothing
                    End If
                    ' Column is one-based, so a range starting in column C gives icol = 2 and the
                    ' letters C, D and onward for the following columns.
                    icol = oRng.Column - 1
                    For k = 0 To oRng.Columns.Count - 1
                        ' icol + k is a zero-based column index. Past 25 it takes two letters,
                        ' e.g. 27 gives m = 1 and Rem_value = 1, so "AB". Two letters reach index
                        ' 701 ("ZZ").
                        If icol + k > 25 Then
                            m = (icol + k) \ 26
                            Rem_value = (icol + k) Mod 26
                            ColumnStr = ColumnStr & "," & Chr(m - 1 + 65) & Chr(Rem_value + 65)
                        Else
                            ColumnStr = ColumnStr & "," & Chr(icol + k + 65)
                        End If
                    Next
                End If
            Next

            Ret_Tab = New DataTable
            CreateDataTable(ColumnStr)

            If ImportXL(FileName, Addr) Then
                oWB.Close()
                oXL.Quit()
                Return Ret_Tab
            Else
                oWB.Close()
                oXL.Quit()
                Return Nothing
            End If
        Catch ex As Exception
            Try
                If oWB IsNot Nothing Then oWB.Close()
            Catch
            End Try
            Try
                If oXL IsNot Nothing Then oXL.Quit()
            Catch
            End Try
            Return Nothing
        Finally

        End Try
    End Function

    Public Function ImportXL(ByVal FilePath As String, ByVal Cell As String) As Boolean
        Dim xlConn As New OleDbConnection
        Dim oDA As New OleDbDataAdapter
        Dim Dt_DT1 As New DataTable
        Dim DR1 As DataRow
        Dim DR_OLD As DataRow
        Dim IColcount As Integer

        Try
            ' Only letters, digits and colons may go into the bracketed table name. Nothing passes
            ' this check, and an empty suffix reads the whole sheet.
            If Cell IsNot Nothing AndAlso Not Regex.IsMatch(Cell, "^[A-Za-z0-9:]*$") Then Return False

            xlConn = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;data source=" & FilePath & "; Extended Properties=Excel 8.0 ")
            xlConn.Open()      ' Opens the connection

            ' With Jet's default header setting, the first row of the range supplies the column
            ' names, so only the rows below it are copied.
            oDA = New OleDbDataAdapter("select * from [sheet1$" & Cell & "]", xlConn)
            oDA.Fill(Dt_DT1)

            For Each DR_OLD In Dt_DT1.Rows
                DR1 = Ret_Tab.NewRow()
                For IColcount = 0 To Dt_DT1.Columns.Count - 1
                    ' Values are copied by position, so Ret_Tab needs at least as many columns as
                    ' the query returns; otherwise the exception makes the function return False.
                    DR1(IColcount) = DR_OLD.Item(IColcount)
                Next
                Ret_Tab.Rows.Add(DR1)
            Next

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not IsNothing(xlConn) Then
                xlConn.Close()
            End If
            oDA.Dispose()
        End Try
    End Function

    Public Function importxlfile(ByVal filepath As String, ByVal cell As String) As Boolean

        Dim XlApp As New Excel.Application

    End Function

    Private Sub CreateDataTable(ByVal ColStr As String)
        Dim i As Integer
        Dim ColName As String
        Dim StrtoArr() As String

        Dim DcCol As DataColumn
        Try
            ' ColStr begins with a comma, e.g. ,B,C,D, so the empty first piece is skipped. Any
            ' failure is caught, which leaves the columns already added.
            For Each ColName In ColStr.Split(","c)
                If ColName <> "" Then
                    DcCol = New DataColumn
                    DcCol.DataType = System.Type.GetType("System.String")
                    DcCol.ColumnName = ColName
                    Ret_Tab.Columns.Add(DcCol)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub


End Module
