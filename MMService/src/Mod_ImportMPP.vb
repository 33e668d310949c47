Imports MSProject

''' <summary>
''' Module-level lists and table are reset at the start of each import.
''' </summary>
Module Mod_ImportMPP
    Private ArrValues As New ArrayList
    Private ArrColList As New ArrayList
    Private MyTable As New DataTable
    ''' <summary>
    ''' Opens filePath in a hidden Microsoft Project instance and builds one String column per field
    ''' of the first task table. It adds one row per task and returns the table, or Nothing on
    ''' error.
    ''' </summary>
    Public Function Get_Mpp_data(ByVal filePath As String) As DataTable
        Dim MSApp As ApplicationClass
        Dim MSproj As MSProject.Project
        Dim count As Integer
        Dim index As Integer
        Dim ArrColObjectList As New ArrayList
        Dim errStr As String = ""
        count = 0
        ArrValues.Clear()
        ArrColList.Clear()
        MyTable = New DataTable
        'Microsoft Project Application Object
        Try
            MSApp = New ApplicationClass
            'Open the file you want the import the Data
            If MSApp.FileOpen(filePath, True) Then

                'get the project file 
                MSproj = MSApp.ActiveProject
                'Hide the MSP application
                MSApp.Visible = False
                'Get All Column List and Saving to ArrColList
                count = MSproj.TaskTables.Item(1).TableFields.Count

                ' With zero fields the alert is shown but processing goes on. The table gets no
                ' columns, and each task still adds an empty row.
                If count = 0 Then
                    MsgBox("Unable to reterive column(s) information!!!", MsgBoxStyle.Critical, "Lanmetec")
                Else
                    'Iterate all the table column including standard and custom field and add those column name in a variable
                    For index = 1 To count
                        ' Fields are matched in AddTaskRow by their field name, and a titled field's
                        ' column is then given its title. An untitled
                        ' field keeps its field name with the first six characters dropped by Mid
                        ' from position 7; a name of the form pjTaskText1 becomes Text1 and then
                        ' matches the Text1 branch.
                        If Len(MSproj.TaskTables.Item(1).TableFields.Item(index).Title) <> 0 Then
                            'Collecting all field(s) title that have been selected in the MSP Table.
                            ArrColList.Add(MSproj.TaskTables.Item(1).TableFields.Item(index).Title)
                            'Collecting all field(s) those reference name are same as title of the MSP Table
                            ArrColObjectList.Add(Mid(MSproj.TaskTables.Item(1).TableFields.Item(index).Field.ToString(), 7))
                        Else
                            'When user want to add a custom field and does not select any field name that time default field name is "Text" with a # number so needs to change the # with blank
                            'Collecting all field(s) title that have been selected in the MSP Table.
                            ArrColList.Add(Mid(MSproj.TaskTables.Item(1).TableFields.Item(index).Field.ToString(), 7))
                            'Collecting all field(s) those reference name are same as title of the MSP Table
                            ArrColObjectList.Add(Mid(MSproj.TaskTables.Item(1).TableFields.Item(index).Field.ToString(), 7))
                        End If
                    Next
                End If
                'Calling the procedure for Creating the DataTable
                CreateDataTable(ArrColObjectList)
                'Iterate all the projects
                For Each aProject As MSProject.Project In MSApp.Projects
                    'Iterate all the tasks within the current project
                    For Each aTask As MSProject.Task In aProject.Tasks
                        'Calling the AddTaskRow procedure for getting value for each column
                        AddTaskRow(aTask, ArrColObjectList)
                    Next aTask
                Next aProject
                'Give each column the title of its field
                For index = 0 To ArrColList.Count - 1
                    If MyTable.Columns.Contains(ArrColObjectList(index).ToString) AndAlso Not MyTable.Columns.Contains(ArrColList(index).ToString) Then
                        MyTable.Columns(ArrColObjectList(index).ToString).ColumnName = ArrColList(index).ToString
                    End If
                Next
            End If
            ' If FileOpen returns False, the table comes back without new columns or rows.
            Return (MyTable)
        Catch ex As Exception
            ' Any exception in the import returns Nothing, so callers must handle a Nothing table.
            Return Nothing
        Finally
            ' MSApp is Nothing if the constructor threw, and this check keeps Quit from failing in
            ' that case. Finally runs on every path, including both Return statements, so the
            ' Project instance is always quit once it was created.
            If MSApp IsNot Nothing Then
                MSApp.Quit()
            End If
            MSApp = Nothing
            MSproj = Nothing

        End Try
    End Function
    Private Sub AddTaskRow(ByVal objMSTask As MSProject.Task, ByRef ArrColList As ArrayList)
        Dim newDataRow As DataRow
        Dim index As Integer
        Try
            ' The row is added only after every column is filled. Any exception, such as from a
            ' Nothing task, is swallowed and drops that whole row without notice.
            newDataRow = MyTable.NewRow()
            For index = 0 To ArrColList.Count - 1
                'Add every single MSP Field and their corresponding Value
                If ArrColList(index) = "ActualCost" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualCost.ToString
                ElseIf ArrColList(index) = "ActualDuration" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualDuration.ToString
                ElseIf ArrColList(index) = "ActualFinish" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualFinish.ToString
                ElseIf ArrColList(index) = "ActualOvertimeCost" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualOvertimeCost.ToString
                ElseIf ArrColList(index) = "ActualOvertimeWork" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualOvertimeWork.ToString
                ElseIf ArrColList(index) = "ActualOvertimeWorkProtected" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualOvertimeWorkProtected.ToString
                ElseIf ArrColList(index) = "ActualStart" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualStart.ToString
                ElseIf ArrColList(index) = "ActualWork" Then
                    ' The ActualWork text goes through ArrValues before reaching the row.
                    ' ArrValues is cleared after each added row, so it only holds values for the
                    ' current task.
                    ArrValues.Add(objMSTask.ActualWork.ToString)
                    newDataRow.Item(ArrColList(index)) = ArrValues(ArrValues.Count - 1)
                ElseIf ArrColList(index) = "ActualWorkProtected" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ActualWorkProtected.ToString
                ElseIf ArrColList(index) = "ACWP" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ACWP.ToString
                ElseIf ArrColList(index) = "WBS" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.WBS.ToString
                ElseIf ArrColList(index) = "Task Name" Or ArrColList(index) = "Name" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Name.ToString
                ElseIf ArrColList(index) = "Duration" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Duration.ToString
                ElseIf ArrColList(index) = "Start" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Start.ToString
                ElseIf ArrColList(index) = "Finish" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Finish.ToString
                ElseIf ArrColList(index) = "Status" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Status.ToString
                ElseIf ArrColList(index) = "Predecessors" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Predecessors.ToString
                ElseIf ArrColList(index) = "ResourceNames" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ResourceNames.ToString
                ElseIf ArrColList(index) = "Priority" Then
                    ' Priority is assigned without ToString; the column is String, so the row
                    ' stores it as text.
                    newDataRow.Item(ArrColList(index)) = objMSTask.Priority
                ElseIf ArrColList(index) = "Notes" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Notes.ToString
                ElseIf ArrColList(index) = "Milestone" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Milestone.ToString
                ElseIf ArrColList(index) = "LateFinish" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.LateFinish.ToString
                ElseIf ArrColList(index) = "LateStart" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.LateStart.ToString
                ElseIf ArrColList(index) = "ID" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ID.ToString
                ElseIf ArrColList(index) = "Flag1" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Flag1.ToString
                ElseIf ArrColList(index) = "Flag10" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Flag10.ToString
                ElseIf ArrColList(index) = "Flag2" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Flag2.ToString
                ElseIf ArrColList(index) = "Flag3" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Flag3.ToString
                ElseIf ArrColList(index) = "Flag4" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Flag4.ToString
                ElseIf ArrColList(index) = "FixedCost" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.FixedCost.ToString
                ElseIf ArrColList(index) = "FinishVariance" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.FinishVariance.ToString
                ElseIf ArrColList(index) = "FixedCostAccrual" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.FixedCostAccrual.ToString
                ElseIf ArrColList(index) = "ExternalTask" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.ExternalTask.ToString
                ElseIf ArrColList(index) = "Estimated" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Estimated.ToString
                ElseIf ArrColList(index) = "EarlyFinish" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.EarlyFinish.ToString
                ElseIf ArrColList(index) = "EarlyStart" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.EarlyStart.ToString
                ElseIf ArrColList(index) = "EAC" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.EAC.ToString
                ElseIf ArrColList(index) = "Resources" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Resources.ToString
                ElseIf ArrColList(index) = "PredecessorTasks" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.PredecessorTasks.ToString
                ElseIf ArrColList(index) = "PercentWorkComplete" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.PercentWorkComplete.ToString
                ElseIf ArrColList(index) = "PercentComplete" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.PercentComplete.ToString
                ElseIf ArrColList(index) = "PhysicalPercentComplete" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.PhysicalPercentComplete.ToString
                ElseIf ArrColList(index) = "Text1" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text1.ToString
                ElseIf ArrColList(index) = "Text2" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text2.ToString
                ElseIf ArrColList(index) = "Text3" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text3.ToString
                ElseIf ArrColList(index) = "Text4" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text4.ToString
                ElseIf ArrColList(index) = "Text5" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text5.ToString
                ElseIf ArrColList(index) = "Text6" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text6.ToString
                ElseIf ArrColList(index) = "Text7" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text7.ToString
                ElseIf ArrColList(index) = "Text8" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text8.ToString
                ElseIf ArrColList(index) = "Text9" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Text9.ToString
                ElseIf ArrColList(index) = "Work" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Work.ToString
                ElseIf ArrColList(index) = "OvertimeCost" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.OvertimeCost.ToString
                ElseIf ArrColList(index) = "Marked" Then
                    newDataRow.Item(ArrColList(index)) = objMSTask.Marked.ToString
                Else
                    ' Any field not listed above gets an empty string rather than leaving the cell
                    ' unset.
                    newDataRow.Item(ArrColList(index)) = ""
                End If
            Next
            MyTable.Rows.Add(newDataRow)
            ArrValues.Clear()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CreateDataTable(ByVal ArrColList As ArrayList)
        'Create columns
        Dim newColumn As DataColumn
        Dim index As Integer
        Try
            For index = 0 To ArrColList.Count - 1
                newColumn = New DataColumn
                ' Every column is String, so all values are stored as text produced by ToString
                ' under the current culture.
                newColumn.DataType = System.Type.GetType("System.String")
                ' A name that is already a column is not added again, so its values go to the
                ' existing column.
                newColumn.ColumnName = ArrColList(index).ToString
                If Not MyTable.Columns.Contains(newColumn.ColumnName) Then
                    MyTable.Columns.Add(newColumn)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Module
