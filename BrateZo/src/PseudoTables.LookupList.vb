Imports System.Data
Imports System.Math
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports MM_Oracle_DBConnection
Imports ValtaNix
Imports PrivaNor
Imports MM_CommonFunctions
Imports MM_Mail


Partial Public Class PseudoTables
    Implements IDisposable
#Region " Lookup list "
    ''' <summary>
    ''' Builds a SELECT over MMDATA for one table number and adds a TIMEPERIOD condition chosen from
    ''' the pair TimePeriod and VTPeriod. It then appends an optional ORDER BY and returns the
    ''' DataTable that _Helper.ExecuteDataTable produces. ColList, Row_TP and orderby are placed
    ''' into the SQL text as written, so each must already be valid for its place in the statement.
    ''' </summary>
    Public Function LOOKUP_LIST(ByVal Row_TP As String, ByVal TimePeriod As String, ByVal VTPeriod As String, ByVal VTable_No As Integer, ByVal ColList As String, ByVal orderby As String) As DataTable

        ' The request is created fresh on each call from _Provider, so nothing from an earlier
        ' lookup carries over.
        Dim request As DataRequest = New DataRequest(_Provider)

        ' VTable_No is an Integer, so it is written without quotes. ColList must name at least one
        ' column or expression, since an empty list leaves nothing between SELECT and FROM.
        Dim sqlselect As String = "SELECT " & ColList & " FROM MMDATA WHERE TABLENO=" & VTable_No
        ' Only the letters Y, Q, M and W are tested. Any other TimePeriod, or an unmatched
        ' VTPeriod inside a branch, adds no TIMEPERIOD condition, so every row with the table
        ' number is returned.
        If TimePeriod = "Y" Then
            If VTPeriod = "Y" Then
                sqlselect += " AND TIMEPERIOD='" & Row_TP & "'"
            ElseIf VTPeriod = "Q" Then
                ' In LIKE, an underscore matches exactly one character. Row_TP "nnnn" yields
                ' 'Q_-nnnn', which matches 'Q1-nnnn' through 'Q4-nnnn'.
                sqlselect += " AND TIMEPERIOD LIKE 'Q_-" & Row_TP & "'"
            ElseIf VTPeriod = "M" Then
                ' '__-' accepts any two characters before the hyphen, digits or not. This M branch
                ' and the W branch below build the identical condition.
                sqlselect += " AND TIMEPERIOD LIKE '__-" & Row_TP & "'"
            ElseIf VTPeriod = "W" Then
                sqlselect += " AND TIMEPERIOD LIKE '__-" & Row_TP & "'"
            End If
        ElseIf TimePeriod = "Q" Then
            ' Split on "-" expects a hyphen in Row_TP. Without one, pieces has a single element
            ' and any branch that reads pieces(1) throws. The VTPeriod Q branch uses Row_TP whole
            ' and never reads pieces. A third piece, as in "a-b-c", is ignored.
            Dim pieces As Array = Row_TP.Split("-")
            If VTPeriod = "Y" Then
                ' "Q3-nnnn" gives TIMEPERIOD ='nnnn'.
                sqlselect += " AND TIMEPERIOD ='" & pieces(1) & "'"
            ElseIf VTPeriod = "Q" Then
                sqlselect += " AND TIMEPERIOD='" & Row_TP & "'"
            ElseIf VTPeriod = "M" Then
                ' Each quarter expands to three two-digit prefixes, for example "Q2-nnnn" gives
                ' IN('04-nnnn','05-nnnn','06-nnnn'). A first piece other than Q1 to Q4 adds no
                ' condition at all.
                If pieces(0) = "Q1" Then
                    sqlselect += " AND TIMEPERIOD IN('01-" & pieces(1) & "','02-" & pieces(1) & "','03-" & pieces(1) & "')"
                ElseIf pieces(0) = "Q2" Then
                    sqlselect += " AND TIMEPERIOD IN('04-" & pieces(1) & "','05-" & pieces(1) & "','06-" & pieces(1) & "')"
                ElseIf pieces(0) = "Q3" Then
                    sqlselect += " AND TIMEPERIOD IN('07-" & pieces(1) & "','08-" & pieces(1) & "','09-" & pieces(1) & "')"
                ElseIf pieces(0) = "Q4" Then
                    sqlselect += " AND TIMEPERIOD IN('10-" & pieces(1) & "','11-" & pieces(1) & "','12-" & pieces(1) & "')"
                End If
            ElseIf VTPeriod = "W" Then
                ' Each quarter expands to thirteen consecutive prefixes, 01–13, 14–26, 27–39 and
                ' 40–52, covering 52 in total. No quarter ever includes a prefix of 53.
                If pieces(0) = "Q1" Then
                    sqlselect += " AND TIMEPERIOD IN('01-" & pieces(1) & "','02-" & pieces(1) & "','03-" & pieces(1) & "','04-" & pieces(1) & "','05-" & pieces(1) & "','06-" & pieces(1) & "','07-" & pieces(1) & "','08-" & pieces(1) & "','09-" & pieces(1) & "','10-" & pieces(1) & "','11-" & pieces(1) & "','12-" & pieces(1) & "','13-" & pieces(1) & "')"
                ElseIf pieces(0) = "Q2" Then
                    sqlselect += " AND TIMEPERIOD IN('14-" & pieces(1) & "','15-" & pieces(1) & "','16-" & pieces(1) & "','17-" & pieces(1) & "','18-" & pieces(1) & "','19-" & pieces(1) & "','20-" & pieces(1) & "','21-" & pieces(1) & "','22-" & pieces(1) & "','23-" & pieces(1) & "','24-" & pieces(1) & "','25-" & pieces(1) & "','26-" & pieces(1) & "')"
                ElseIf pieces(0) = "Q3" Then
                    sqlselect += " AND TIMEPERIOD IN('27-" & pieces(1) & "','28-" & pieces(1) & "','29-" & pieces(1) & "','30-" & pieces(1) & "','31-" & pieces(1) & "','32-" & pieces(1) & "','33-" & pieces(1) & "','34-" & pieces(1) & "','35-" & pieces(1) & "','36-" & pieces(1) & "','37-" & pieces(1) & "','38-" & pieces(1) & "','39-" & pieces(1) & "')"
                ElseIf pieces(0) = "Q4" Then
                    sqlselect += " AND TIMEPERIOD IN('40-" & pieces(1) & "','41-" & pieces(1) & "','42-" & pieces(1) & "','43-" & pieces(1) & "','44-" & pieces(1) & "','45-" & pieces(1) & "','46-" & pieces(1) & "','47-" & pieces(1) & "','48-" & pieces(1) & "','49-" & pieces(1) & "','50-" & pieces(1) & "','51-" & pieces(1) & "','52-" & pieces(1) & "')"

                End If
            End If
        ElseIf TimePeriod = "M" Then
            Dim pieces As Array = Row_TP.Split("-")
            If VTPeriod = "Y" Then
                sqlselect += " AND TIMEPERIOD='" & pieces(1) & "'"
            ElseIf VTPeriod = "Q" Then
                ' Prefixes map to a quarter in groups of three, for example "08-nnnn" gives
                ' 'Q3-nnnn'. The match is on text, so "8-nnnn" without the leading zero fits no
                ' group and adds no condition.
                If pieces(0) = "01" Or pieces(0) = "02" Or pieces(0) = "03" Then
                    sqlselect += " AND TIMEPERIOD='Q1-" & pieces(1) & "'"
                ElseIf pieces(0) = "04" Or pieces(0) = "05" Or pieces(0) = "06" Then
                    sqlselect += " AND TIMEPERIOD='Q2-" & pieces(1) & "'"
                ElseIf pieces(0) = "07" Or pieces(0) = "08" Or pieces(0) = "09" Then
                    sqlselect += " AND TIMEPERIOD='Q3-" & pieces(1) & "'"
                ElseIf pieces(0) = "10" Or pieces(0) = "11" Or pieces(0) = "12" Then
                    sqlselect += " AND TIMEPERIOD='Q4-" & pieces(1) & "'"
                End If
            ElseIf VTPeriod = "M" Then
                sqlselect += " AND TIMEPERIOD='" & Row_TP & "'"
            ElseIf VTPeriod = "W" Then
                ' Prefixes 01 to 52 map in runs of four onto 01 to 13, following (p - 1) \ 4 + 1
                ' written with two digits. "17-nnnn" gives (16 \ 4) + 1 = 5, so
                ' TIMEPERIOD='05-nnnn', and "52-nnnn" gives '13-nnnn'.
                If pieces(0) = "01" Or pieces(0) = "02" Or pieces(0) = "03" Or pieces(0) = "04" Then
                    sqlselect += " AND TIMEPERIOD='01-" & pieces(1) & "'"
                ElseIf pieces(0) = "05" Or pieces(0) = "06" Or pieces(0) = "07" Or pieces(0) = "08" Then
                    sqlselect += " AND TIMEPERIOD='02-" & pieces(1) & "'"
                ElseIf pieces(0) = "09" Or pieces(0) = "10" Or pieces(0) = "11" Or pieces(0) = "12" Then
                    sqlselect += " AND TIMEPERIOD='03-" & pieces(1) & "'"
                ElseIf pieces(0) = "13" Or pieces(0) = "14" Or pieces(0) = "15" Or pieces(0) = "16" Then
                    sqlselect += " AND TIMEPERIOD='04-" & pieces(1) & "'"
                ElseIf pieces(0) = "17" Or pieces(0) = "18" Or pieces(0) = "19" Or pieces(0) = "20" Then
                    sqlselect += " AND TIMEPERIOD='05-" & pieces(1) & "'"
                ElseIf pieces(0) = "21" Or pieces(0) = "22" Or pieces(0) = "23" Or pieces(0) = "24" Then
                    sqlselect += " AND TIMEPERIOD='06-" & pieces(1) & "'"
                ElseIf pieces(0) = "25" Or pieces(0) = "26" Or pieces(0) = "27" Or pieces(0) = "28" Then
                    sqlselect += " AND TIMEPERIOD='07-" & pieces(1) & "'"
                ElseIf pieces(0) = "29" Or pieces(0) = "30" Or pieces(0) = "31" Or pieces(0) = "32" Then
                    sqlselect += " AND TIMEPERIOD='08-" & pieces(1) & "'"
                ElseIf pieces(0) = "33" Or pieces(0) = "34" Or pieces(0) = "35" Or pieces(0) = "36" Then
                    sqlselect += " AND TIMEPERIOD='09-" & pieces(1) & "'"
                ElseIf pieces(0) = "37" Or pieces(0) = "38" Or pieces(0) = "39" Or pieces(0) = "40" Then
                    sqlselect += " AND TIMEPERIOD='10-" & pieces(1) & "'"
                ElseIf pieces(0) = "41" Or pieces(0) = "42" Or pieces(0) = "43" Or pieces(0) = "44" Then
                    sqlselect += " AND TIMEPERIOD='11-" & pieces(1) & "'"
                ElseIf pieces(0) = "45" Or pieces(0) = "46" Or pieces(0) = "47" Or pieces(0) = "48" Then
                    sqlselect += " AND TIMEPERIOD='12-" & pieces(1) & "'"
                ElseIf pieces(0) = "49" Or pieces(0) = "50" Or pieces(0) = "51" Or pieces(0) = "52" Then
                    sqlselect += " AND TIMEPERIOD='13-" & pieces(1) & "'"
                End If
            End If
        ElseIf TimePeriod = "W" Then
            ' For W, only the Y and W targets add a condition. Q and M leave the query filtered by
            ' table number alone.
            Dim pieces As Array = Row_TP.Split("-")
            If VTPeriod = "Y" Then
                sqlselect += " AND TIMEPERIOD='" & pieces(1) & "'"
            ElseIf VTPeriod = "Q" Then

            ElseIf VTPeriod = "M" Then

            ElseIf VTPeriod = "W" Then
                sqlselect += " AND TIMEPERIOD='" & Row_TP & "'"
            End If
        End If

        ' In Visual Basic, Nothing compares equal to "", so an orderby of Nothing is skipped the
        ' same as an empty one.
        If orderby <> "" Then
            sqlselect += " order by " & orderby
        End If


        request.RequestCommand = sqlselect
        request.RequestCommandType = CommandType.Text

        ' The DataTable is passed back as the helper returns it, with no further filtering or
        ' sorting here.
        Return _Helper.ExecuteDataTable(request)
    End Function
#End Region

End Class
