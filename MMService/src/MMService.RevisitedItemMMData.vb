' Raises review alerts for revisited data rows. For each row it looks up the table definition and
' picks the user to alert, then deletes any matching alert of type "O" and inserts a new one keyed
' by table number, time period and ID. Per row, one list is passed to the delete call, the insert
' call and then the execute call. Shared fields such as MMDataDT, TableDT, UserDT and the ALERT_
' fields hold the working values.
Imports MM_CommonFunctions
Imports MM_Mail
Imports System.Diagnostics
Imports Microsoft.Office.Interop
Imports BrajeshFtp
Imports System.Data.OleDb
Imports System.Configuration.Install
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Collections

Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase


    'To update alert

#Region "Service Loop Functions"


    'Review data in MM_Data revisited table
    Public Sub RevisitedItemMMData()
        Dim I As Integer = 0
        Dim UserId, RetVal As Integer
        Try

            Dim objPseudoTables As Object = New BrateZo.PseudoTables(Service_DBProvider, Service_DBConnection)
            'Gets the table data
            MMDataDT = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMDATA_REVISITED()
            ' A Nothing result ends the method quietly, with no log entry.
            If MMDataDT Is Nothing Then Exit Sub

            For Each dr As DataRow In MMDataDT.Rows

                ' A new list for each row keeps one row's delete and insert calls out of the next
                ' row's execute call.
                TransForItem = New ArrayList
                TableDT = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMTABLEDEF(CInt(dr("TABLENO")))

                UserId = Val(dr("ASSIGNED_USER_ID").ToString)
                If dr("ASSIGNED_USER_ID").ToString = "" Then
                    UserId = objPseudoTables.SelectOwnedBy(dr("NODE_NO")).Rows(0)("OWNED_BY")
                End If
                UserDT = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMUSER(UserId)
                ' When the assigned user is inactive, the alert goes to the table owner, but only
                ' if that owner is active; otherwise this row gets no alert.
                If UserDT.Rows(0).Item("USER_ACTIVE") = "N" Then
                    UserDt1 = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMUSER(CInt(TableDT.Rows(0).Item("TABLE_OWNER")))
                    If UserDt1.Rows(0).Item("USER_ACTIVE") = "Y" Then
                        ALERT_TYPE = "O"
                        objPseudoTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, dr("TABLENO") & "^" & dr("TIMEPERIOD") & "^" & dr("ID"), CInt(TableDT.Rows(0).Item("TABLE_OWNER")), ALERT_TYPE, False)
                        ' For TABLENO 7, TIMEPERIOD 3 and ID 15 the reference is "7^3^15", the
                        ' same key that the delete call above uses.
                        ALERT_REF = CStr(CInt(dr("TABLENO"))) & "^" & dr("TIMEPERIOD") & "^" & dr("ID")
                        ALERT_DESC = "Data needs reviewing for " & TableDT.Rows(0).Item("TABLE_NAME") & ". ID is " & dr("ID") & " and name of " & dr("NAME") & "."

                        'Insert alert 
                        objPseudoTables.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, CInt(TableDT.Rows(0).Item("TABLE_OWNER")), ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)

                        'Execute Transactions
                        RetVal = objPseudoTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                    End If
                Else
                    ' An active user gets the same delete-then-insert pair, addressed to that
                    ' user.
                    ALERT_TYPE = "O"
                    objPseudoTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, dr("TABLENO") & "^" & dr("TIMEPERIOD") & "^" & dr("ID"), UserId, ALERT_TYPE, False)
                    ALERT_REF = CStr(CInt(dr.Item("TABLENO"))) & "^" & dr("TIMEPERIOD") & "^" & dr("ID")
                    ALERT_DESC = "Data needs reviewing for " & TableDT.Rows(0).Item("TABLE_NAME") & ". ID is " & dr("ID") & " and name of " & dr("NAME") & "."

                    'Insert alert 
                    objPseudoTables.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, UserId, ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)

                    'Execute Transactions
                    RetVal = objPseudoTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                End If
            Next
        Catch ex As Exception
            ' The catch sits outside the loop, so one failing row stops all the rows after it.
            EventLog.WriteEntry("Excelption raise for RevisitedItemMMData : Exception details " & ex.Message & " in Lanmetec Service")
        End Try
    End Sub

#End Region

End Class
