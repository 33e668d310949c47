' Raises overdue-task alerts for data rows fetched in two passes, first with "S" and then with
' "F". For each row it picks a recipient: the row's assigned user, else the node owner, and if
' that user is inactive, the owner of the row's table, provided that owner is active. The alert
' work for a row is a delete followed by an insert, both collected in one list that is then passed
' to the execute call. The two passes differ only in whether the message quotes SCHEDULED_START or
' SCHEDULED_FINISH. Class fields such as MMDataDT, TableDT, UserDT and the ALERT_ values are
' overwritten on every row rather than kept per row.
Imports System.ServiceProcess
Imports MM_Document.Document
Imports MM_ReadServiceSetting
Imports System.IO.File
Imports System.Configuration.Install
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data
Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase
    Public Sub AssignItemMMData()
        Try
            Dim service_obj As Object
            Dim assignedto As Integer
            Dim assignedto1 As Integer
            service_obj = New BrateZo.PseudoTables(Service_DBProvider, Service_DBConnection)
            ' A Nothing result skips this pass, but the "F" pass below still runs.
            MMDataDT = service_obj.SERVICE_DATA_ITEM_SEL_MMDATA("S")

            If Not MMDataDT Is Nothing Then
                ' One list is created per row.
                For Each rw As DataRow In MMDataDT.Rows
                    ' A fresh list per row keeps one row's queued work out of the next row's
                    ' execute call.
                    TransForItem = New ArrayList
                    ' Only row 0 of the table definition is read below, so a TABLENO with no
                    ' definition row throws and ends both passes through the Catch.
                    TableDT = service_obj.SERVICE_DATA_ITEM_SEL_MMTABLEDEF(CInt(rw("TABLENO")))

                    ' The two tests are complementary, so assignedto is set on every row and no
                    ' value carries over from an earlier row.
                    If rw("ASSIGNED_USER_ID").ToString() <> "" Then
                        assignedto = rw("ASSIGNED_USER_ID")
                    End If

                    If rw("ASSIGNED_USER_ID").ToString() = "" Then
                        ' The row's NODE_NO is used to look up an OWNED_BY value, which becomes
                        ' the fallback recipient.
                        assignedto = service_obj.SelectOwnedBy(rw("NODE_NO")).Rows(0)("OWNED_BY")
                    End If
                    UserDT = service_obj.SERVICE_DATA_ITEM_SEL_MMUSER(assignedto)
                    ' Inactive users fall back to the table owner; if that owner is not "Y"
                    ' either, the row gets no alert at all.
                    If UserDT.Rows.Item(0).Item("USER_ACTIVE") = "N" Then
                        UserDt1 = service_obj.SERVICE_DATA_ITEM_SEL_MMUSER(CInt(TableDT.Rows(0).Item("TABLE_OWNER")))
                        If UserDt1.Rows.Item(0).Item("USER_ACTIVE") = "Y" Then
                            ALERT_TYPE = "Q"
                            ' The removal is queued on the same list before the insert, so both go
                            ' to the execute call together.
                            service_obj.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, rw("TABLENO") & "^" & rw("TIMEPERIOD") & "^" & rw("ID"), CInt(TableDT.Rows(0).Item("TABLE_OWNER")), ALERT_TYPE, False)
                            ' The reference joins three columns with "^"; for example TABLENO 12,
                            ' TIMEPERIOD 3 and ID 45 give "12^3^45".
                            ALERT_REF = CInt(rw("TABLENO")) & "^" & rw("TIMEPERIOD") & "^" & rw("ID")
                            ALERT_DESC = "Allocated data task should have been completed on " & rw("SCHEDULED_START") & " according to event table " & TableDT.Rows(0).Item("TABLE_NAME") & ". ID is " & rw("ID") & " and name of " & rw("NAME") & "."
                            service_obj.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, CInt(TableDT.Rows(0).Item("TABLE_OWNER")), ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                            ' The list now holds the queued removal and insert, and it is handed
                            ' to the execute call here.
                            retCode = service_obj.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                        End If
                    Else
                        ALERT_TYPE = "Q"
                        service_obj.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, rw("TABLENO") & "^" & rw("TIMEPERIOD") & "^" & rw("ID"), assignedto, ALERT_TYPE, False)
                        ALERT_REF = CInt(rw("TABLENO")) & "^" & rw("TIMEPERIOD") & "^" & rw("ID")
                        ALERT_DESC = "Allocated data task should have been completed on " & rw("SCHEDULED_START") & " according to event table " & TableDT.Rows(0).Item("TABLE_NAME") & ". ID is " & rw("ID") & " and name of " & rw("NAME") & "."
                        service_obj.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, assignedto, ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                        retCode = service_obj.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                    End If
                Next
            End If
            ' The tables are reset before the second pass so values from the "S" pass are not read
            ' again.
            MMDataDT = New DataTable
            UserDT = New DataTable
            UserDt1 = New DataTable
            ' This pass repeats the logic above, with assignedto1 and SCHEDULED_FINISH in place of
            ' assignedto and SCHEDULED_START.
            MMDataDT = service_obj.SERVICE_DATA_ITEM_SEL_MMDATA("F")
            If Not MMDataDT Is Nothing Then
                For Each rw As DataRow In MMDataDT.Rows
                    TransForItem = New ArrayList
                    TableDT = service_obj.SERVICE_DATA_ITEM_SEL_MMTABLEDEF(CInt(rw("TABLENO")))
                    If rw("ASSIGNED_USER_ID").ToString() <> "" Then
                        assignedto1 = rw("ASSIGNED_USER_ID")
                    End If
                    If rw("ASSIGNED_USER_ID").ToString() = "" Then
                        assignedto1 = service_obj.SelectOwnedBy(rw("NODE_NO")).Rows(0)("OWNED_BY")
                    End If
                    UserDT = service_obj.SERVICE_DATA_ITEM_SEL_MMUSER(assignedto1)
                    If UserDT.Rows.Item(0).Item("USER_ACTIVE") = "N" Then
                        UserDt1 = service_obj.SERVICE_DATA_ITEM_SEL_MMUSER(CInt(TableDT.Rows(0).Item("TABLE_OWNER")))
                        If UserDt1.Rows.Item(0).Item("USER_ACTIVE") = "Y" Then
                            ALERT_TYPE = "Q"
                            service_obj.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, rw("TABLENO") & "^" & rw("TIMEPERIOD") & "^" & rw("ID"), CInt(TableDT.Rows(0).Item("TABLE_OWNER")), ALERT_TYPE, False)
                            ALERT_REF = CInt(rw("TABLENO")) & "^" & rw("TIMEPERIOD") & "^" & rw("ID")
                            ALERT_DESC = "Allocated data task should have been completed on " & rw("SCHEDULED_FINISH") & " according to event table " & TableDT.Rows(0).Item("TABLE_NAME") & ". ID is " & rw("ID") & " and name of " & rw("NAME") & "."
                            service_obj.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, CInt(TableDT.Rows(0).Item("TABLE_OWNER")), ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                            retCode = service_obj.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                        End If
                    Else
                        ALERT_TYPE = "Q"
                        service_obj.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, rw("TABLENO") & "^" & rw("TIMEPERIOD") & "^" & rw("ID"), assignedto1, ALERT_TYPE, False)
                        ALERT_REF = CInt(rw("TABLENO")) & "^" & rw("TIMEPERIOD") & "^" & rw("ID")
                        ALERT_DESC = "Allocated data task should have been completed on " & rw("SCHEDULED_FINISH") & " according to event table " & TableDT.Rows(0).Item("TABLE_NAME") & ". ID is " & rw("ID") & " and name of " & rw("NAME") & "."
                        service_obj.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, assignedto1, ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                        retCode = service_obj.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception from either pass is caught here, so rows after the failing one are not
            ' processed and only the message is written to the service's event log.
            EventLog.WriteEntry("Excelption raise for AssignItemMMData : Exception details " & ex.Message & " in Lanmetec Service")

        End Try
    End Sub

End Class
