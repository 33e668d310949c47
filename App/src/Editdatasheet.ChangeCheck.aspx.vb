' Tells an Ajax caller whether values edited in a datasheet differ from the stored row. The stored
' row's columns go into a hashtable keyed by column name, then each client [name, value] pair is
' compared in upper case and trimmed, stopping at the first difference.
Imports System.Web

Partial Public Class Table_Editdatasheet
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    <AjaxPro.AjaxMethod()> _
    Public Function CheckDataChangeinDataSheet( _
    ByVal TABLENO As Integer, ByVal TIMEPERIOD As String, ByVal ID As String, ByVal Arr As AjaxPro.JavaScriptArray) As String

        ' Connection, Provider and oTable are reassigned from application settings on every call
        ' before the query runs.
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        oTable = New BrateZo.PseudoTables(Provider, Connection)

        Dim ColName, ColValue As String
        Dim dt As DataTable
        Dim table As New Hashtable
        Dim idx As Integer
        Dim varChange As String
        Dim i As Integer

        dt = oTable.SEL_DATA_FROM_MMDATA(TABLENO, TIMEPERIOD, ID)

        ' A null or empty result leaves the hashtable empty, so no pair matches and the answer is
        ' "Not Changed".
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                For idx = 0 To dt.Columns.Count - 1
                    ' Only the first row is read, and nulls become "", so a blank client value
                    ' counts as unchanged.
                    If Not IsDBNull(dt.Rows(0)(idx)) Then
                        table.Add(dt.Columns(idx).ColumnName, dt.Rows(0)(idx))
                    Else
                        table.Add(dt.Columns(idx).ColumnName, "")
                    End If
                Next
            End If
        End If

        varChange = "Not Changed"

        For i = 0 To Arr.Count - 1
            ColName = Arr(i)(0).ToString().ToUpper().Trim()
            ColValue = Arr(i)(1).ToString().ToUpper().Trim()

            ' Keys are matched case-sensitively against the upper-cased client name, so only
            ' columns whose stored names are already upper case are compared; other pairs are
            ' skipped.
            If table.ContainsKey(ColName) Then
                If ColName.IndexOf("VALUE") <> "-1" AndAlso ColValue <> "" Then
                    ' Columns named with VALUE compare as numbers, so "5.50" becomes "5.5" on both
                    ' sides. Non-numeric input makes CDbl throw.
                    ColValue = CDbl(ColValue)
                    If TypeOf table(ColName) Is Decimal Then table(ColName) = CDbl(table(ColName))
                End If
                ' For example, stored "abc " and sent "ABC" both become "ABC", so no change is
                ' reported.
                If String.Compare(CStr(table(ColName)).ToUpper().Trim(), ColValue, False) <> 0 Then
                    varChange = "Changed"
                    Exit For
                End If
            End If
        Next
        Return varChange
    End Function
End Class
