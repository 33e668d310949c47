' Turns one MS Project task into a row of the service's shared MyTable. For each column name in
' the caller's list, in list order, the matching task property is read, turned into text and
' stored under that column, and the finished row is then appended to MyTable. The caller chooses
' which columns are filled, but MyTable must already contain a column for every name in the list.
' ArrValues, another shared list, holds the ActualWork value while the row is built and is emptied
' once the row is stored. Errors go to the service's event log and are not rethrown to the caller.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Math
Imports MeetingsBL
Imports MMBL_Utilities
Imports System.ServiceProcess
Imports System.Security.Principal


Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase

#Region "BP Documents Upload"

    ''' <summary>
    ''' ArrColList is passed ByRef but is only read here. Each entry is compared with string
    ''' literals and also used as the column key, so entries must be column names exactly as MyTable
    ''' defines them.
    ''' </summary>
    Private Sub AddTaskRow(ByVal objMSTask As MSProject.Task, ByRef ArrColList As ArrayList)

        Dim dr As DataRow
        Dim i As Integer
        Dim ex As Exception

        Try

            ' NewRow gives a detached row with MyTable's schema. It becomes part of the table only
            ' at Rows.Add, so a failure partway through the loop leaves MyTable unchanged.
            dr = MyTable.NewRow()
            ' Each list entry is handled on its own. If a name appears twice, the same column is
            ' simply written twice with the same value.
            For i = 0 To ArrColList.Count - 1

                ' With Option Strict Off, the Object entry is compared late-bound against each
                ' literal. The first matching branch decides which property is read.
                If ArrColList(i) = "ActualCost" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualCost.ToString
                ElseIf ArrColList(i) = "ActualDuration" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualDuration.ToString
                ElseIf ArrColList(i) = "ActualFinish" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualFinish.ToString
                ElseIf ArrColList(i) = "ActualOvertimeCost" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualOvertimeCost.ToString
                ElseIf ArrColList(i) = "ActualOvertimeWork" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualOvertimeWork.ToString
                ElseIf ArrColList(i) = "ActualOvertimeWorkProtected" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualOvertimeWorkProtected.ToString
                ElseIf ArrColList(i) = "ActualStart" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualStart.ToString
                ElseIf ArrColList(i) = "ActualWork" Then
                    ' ActualWork is appended to ArrValues and then read back from the last slot.
                    ' For example, with ArrValues already holding two entries, the new value sits
                    ' at index 2, which is Count - 1, and that string is what lands in the column.
                    ArrValues.Add(objMSTask.ActualWork.ToString)
                    dr.Item(ArrColList(i)) = ArrValues(ArrValues.Count - 1)
                ElseIf ArrColList(i) = "ActualWorkProtected" Then
                    dr.Item(ArrColList(i)) = objMSTask.ActualWorkProtected.ToString
                ElseIf ArrColList(i) = "ACWP" Then
                    dr.Item(ArrColList(i)) = objMSTask.ACWP.ToString
                ElseIf ArrColList(i) = "WBS" Then
                    dr.Item(ArrColList(i)) = objMSTask.WBS.ToString

                ElseIf ArrColList(i) = "Task Name" Or ArrColList(i) = "Name" Then
                    dr.Item(ArrColList(i)) = objMSTask.Name.ToString
                ElseIf ArrColList(i) = "Duration" Then
                    dr.Item(ArrColList(i)) = objMSTask.Duration.ToString
                ElseIf ArrColList(i) = "Start" Then
                    dr.Item(ArrColList(i)) = objMSTask.Start.ToString
                ElseIf ArrColList(i) = "Finish" Then
                    dr.Item(ArrColList(i)) = objMSTask.Finish.ToString
                ElseIf ArrColList(i) = "Status" Then
                    dr.Item(ArrColList(i)) = objMSTask.Status.ToString
                ElseIf ArrColList(i) = "Predecessors" Then
                    dr.Item(ArrColList(i)) = objMSTask.Predecessors.ToString

                ElseIf ArrColList(i) = "ResourceNames" Then
                    dr.Item(ArrColList(i)) = objMSTask.ResourceNames.ToString
                ElseIf ArrColList(i) = "Priority" Then
                    ' Priority is the one value stored without ToString. The DataRow converts it
                    ' to whatever type the Priority column was declared with.
                    dr.Item(ArrColList(i)) = objMSTask.Priority
                ElseIf ArrColList(i) = "Notes" Then
                    dr.Item(ArrColList(i)) = objMSTask.Notes.ToString
                ElseIf ArrColList(i) = "Milestone" Then
                    dr.Item(ArrColList(i)) = objMSTask.Milestone.ToString
                ElseIf ArrColList(i) = "LateFinish" Then
                    dr.Item(ArrColList(i)) = objMSTask.LateFinish.ToString
                ElseIf ArrColList(i) = "LateStart" Then
                    dr.Item(ArrColList(i)) = objMSTask.LateStart.ToString
                ElseIf ArrColList(i) = "ID" Then
                    dr.Item(ArrColList(i)) = objMSTask.ID.ToString
                ElseIf ArrColList(i) = "Flag1" Then
                    dr.Item(ArrColList(i)) = objMSTask.Flag1.ToString
                ElseIf ArrColList(i) = "Flag10" Then
                    dr.Item(ArrColList(i)) = objMSTask.Flag10.ToString
                ElseIf ArrColList(i) = "Flag2" Then
                    dr.Item(ArrColList(i)) = objMSTask.Flag2.ToString
                ElseIf ArrColList(i) = "Flag3" Then
                    dr.Item(ArrColList(i)) = objMSTask.Flag3.ToString
                ElseIf ArrColList(i) = "Flag4" Then
                    dr.Item(ArrColList(i)) = objMSTask.Flag4.ToString
                ElseIf ArrColList(i) = "FixedCost" Then
                    dr.Item(ArrColList(i)) = objMSTask.FixedCost.ToString
                ElseIf ArrColList(i) = "FinishVariance" Then
                    dr.Item(ArrColList(i)) = objMSTask.FinishVariance.ToString
                ElseIf ArrColList(i) = "FixedCostAccrual" Then
                    dr.Item(ArrColList(i)) = objMSTask.FixedCostAccrual.ToString
                ElseIf ArrColList(i) = "ExternalTask" Then
                    dr.Item(ArrColList(i)) = objMSTask.ExternalTask.ToString
                ElseIf ArrColList(i) = "Estimated" Then
                    dr.Item(ArrColList(i)) = objMSTask.Estimated.ToString
                ElseIf ArrColList(i) = "EarlyFinish" Then
                    dr.Item(ArrColList(i)) = objMSTask.EarlyFinish.ToString
                ElseIf ArrColList(i) = "EarlyStart" Then
                    dr.Item(ArrColList(i)) = objMSTask.EarlyStart.ToString
                ElseIf ArrColList(i) = "EAC" Then
                    dr.Item(ArrColList(i)) = objMSTask.EAC.ToString
                ElseIf ArrColList(i) = "ResourceNames" Then
                    dr.Item(ArrColList(i)) = objMSTask.ResourceNames.ToString
                ElseIf ArrColList(i) = "Resources" Then
                    ' Collection-valued properties such as Resources and PredecessorTasks are
                    ' stored as whatever their ToString returns, not as the list of items they
                    ' hold.
                    dr.Item(ArrColList(i)) = objMSTask.Resources.ToString
                ElseIf ArrColList(i) = "Predecessors" Then
                    dr.Item(ArrColList(i)) = objMSTask.Predecessors.ToString
                ElseIf ArrColList(i) = "PredecessorTasks" Then
                    dr.Item(ArrColList(i)) = objMSTask.PredecessorTasks.ToString
                ElseIf ArrColList(i) = "PercentWorkComplete" Then
                    dr.Item(ArrColList(i)) = objMSTask.PercentWorkComplete.ToString
                ElseIf ArrColList(i) = "PercentComplete" Then
                    dr.Item(ArrColList(i)) = objMSTask.PercentComplete.ToString
                ElseIf ArrColList(i) = "PhysicalPercentComplete" Then
                    dr.Item(ArrColList(i)) = objMSTask.PhysicalPercentComplete.ToString

                ElseIf ArrColList(i) = "Text1" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text1.ToString
                ElseIf ArrColList(i) = "Text2" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text2.ToString
                ElseIf ArrColList(i) = "Text3" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text3.ToString
                ElseIf ArrColList(i) = "Text4" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text4.ToString
                ElseIf ArrColList(i) = "Text5" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text5.ToString
                ElseIf ArrColList(i) = "Text6" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text6.ToString
                ElseIf ArrColList(i) = "Text7" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text7.ToString
                ElseIf ArrColList(i) = "Text8" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text8.ToString
                ElseIf ArrColList(i) = "Text9" Then
                    dr.Item(ArrColList(i)) = objMSTask.Text9.ToString
                ElseIf ArrColList(i) = "Work" Then
                    dr.Item(ArrColList(i)) = objMSTask.Work.ToString
                ElseIf ArrColList(i) = "OvertimeCost" Then
                    dr.Item(ArrColList(i)) = objMSTask.OvertimeCost.ToString
                ElseIf ArrColList(i) = "Marked" Then
                    dr.Item(ArrColList(i)) = objMSTask.Marked.ToString
                Else
                    ' Any name with no matching branch gets an empty string. For example, a list
                    ' of "ID" and "Cost" fills ID with the task's ID as text and sets Cost to "".
                    dr.Item(ArrColList(i)) = ""
                End If
            Next i

            ' This line is reached only when every column assignment succeeded. If the list names
            ' a column that MyTable lacks, the DataRow indexer throws first and this task
            ' contributes no row.
            MyTable.Rows.Add(dr)

            ' Emptying ArrValues here means the next call starts with no leftover ActualWork entry
            ' from this task.
            ArrValues.Clear()
        Catch ex
            ' Only the exception message is logged, through the service's EventLog. The task's row
            ' is dropped and control returns normally to the caller.
            EventLog.WriteEntry("Execption on task procedture on mpp :" & ex.Message & " in Lanmetec Service")
        End Try

    End Sub

#End Region

End Class
