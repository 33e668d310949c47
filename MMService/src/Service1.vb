' Runs as a Windows service whose two timers drive scheduled maintenance jobs and workflow
' processing. OnStart clears the shared hour state and enables both timers, and OnStop disables
' them. Each elapsed handler records when its tick started and works out the hour once per service
' run. It then calls its own ServiceSchedule object and logs the outcome through LogServiceStatus.
' The handlers share the start flag, the hour and the status timestamp, so whichever timer fires
' first fixes the hour that later ticks of both timers see.
Imports MM_Service.MM_ExceptionHandling
Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Each timer has its own schedule object, so the maintenance jobs and the workflow calls go to
    ''' separate instances.
    ''' </summary>
    Private objMMServiceSchedule As New ServiceSchedule()
    Private objWorkFlowSchedule As New ServiceSchedule()
    ''' <summary>
    ''' Start time of the current tick. Each status log entry is given this value as its start and
    ''' Date.Now as its end.
    ''' </summary>
    Dim dtServiceStatus As Date
    ''' <summary>
    ''' Hour of day from 0 to 23, passed to the maintenance schedule checks. It stays 0 until the
    ''' first tick sets it.
    ''' </summary>
    Dim Time As Integer
    ''' <summary>
    ''' 0 means the hour has not yet been worked out in this run. The first tick of either timer
    ''' sets it to 1.
    ''' </summary>
    Dim intStartTime As Integer
    Dim intErrVal As Integer
    Dim strErrDescription As String
    Dim strSource As String
    Dim blnErrStatus As Boolean
    
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' Clearing the flag makes the first tick after a start work out the hour again, instead of
        ' keeping the value from an earlier run.
        intStartTime = 0
        Time = 0
        mmTimer.Enabled = True
        mmWorkFlowTimer.Enabled = True
    End Sub

    Protected Overrides Sub OnStop()
        mmTimer.Enabled = False
        mmWorkFlowTimer.Enabled = False
    End Sub

    Private Sub MMTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mmTimer.Elapsed
        Dim strPeriod As String
        Try
            ' The time is formatted as text and converted back to Date, which drops any fraction
            ' of a second.
            dtServiceStatus = Date.Now.ToString("dd/MMM/yyyy HH:mm:ss")
            ' Only the first tick after OnStart computes the hour, and later ticks reuse the
            ' stored value.
            If intStartTime = 0 Then
                intStartTime = 1
                ' The hour is taken as 0-11 and AM/PM is read with the invariant culture, so
                ' the result does not depend on how the current culture prints the time.
                Time = Date.Now.Hour Mod 12
                strPeriod = Date.Now.ToString("tt", System.Globalization.CultureInfo.InvariantCulture)
                strPeriod = strPeriod.ToLower()
                ' For example, 2 PM gives 14. Noon gives 12, and midnight gives 0.
                If strPeriod = "pm" Then
                    Time = 12 + Time
                End If
            End If

            ' Each job has its own check on the hour, so several jobs can run in one tick, always
            ' in this order.
            If objMMServiceSchedule.OnMMDocPrune(Time) Then
                objMMServiceSchedule.ExecuteMMDocPrune()
            End If
            If objMMServiceSchedule.OnRedMarkPrune(Time) Then
                objMMServiceSchedule.ExecuteRedMarkPrune()
            End If
            If objMMServiceSchedule.OnMMWatchNode(Time) Then
                objMMServiceSchedule.ExecuteMMWatchNode()
            End If
            If objMMServiceSchedule.OnMMWatchTable(Time) Then
                objMMServiceSchedule.ExecuteWatchedTable()
            End If
            If objMMServiceSchedule.OnEarlyWarning(Time) Then
                ' Of the jobs in this handler, only the early warning job is given the hour
                ' itself.
                objMMServiceSchedule.ExecuteEarlyWarningData(Time)
            End If

            If objMMServiceSchedule.OnPartsCost(Time) Then
                objMMServiceSchedule.ExecutePartsCost()
            End If

            If objMMServiceSchedule.OnProjectSchedule(Time) Then
                objMMServiceSchedule.ExecuteProjectSchedule()
            End If

            If objMMServiceSchedule.OnTypeLeveKpi(Time) Then
                objMMServiceSchedule.ExecuteTypeLevelKPI()
            End If

            If objMMServiceSchedule.OnOrgLevelKpi(Time) Then
                objMMServiceSchedule.ExecuteOrgLevelKPI()
            End If

            ' Reached only when every due job has returned without throwing. The log is reset
            ' before the success entry is written.
            objMMServiceSchedule.ResetLogFile()
            objMMServiceSchedule.LogServiceStatus(ErrorEntry.eFunErrType.eFunWindows, ErrorEntry.eErrOriginator.eWindows, ErrorEntry.eErrType.eService, 0, "", dtServiceStatus, Date.Now)
        Catch ex As Exception
            ' An exception skips the remaining jobs for this tick. The exception object's hash
            ' code is logged as the error number, and the message wraps the source in single
            ' quotes.
            objMMServiceSchedule.LogServiceStatus(ErrorEntry.eFunErrType.eFunException, ErrorEntry.eErrOriginator.eWindows, ErrorEntry.eErrType.eFatalError, ex.GetHashCode, "'" & ex.Source & "'-" & ex.Message & " failed.", dtServiceStatus, Date.Now)
        End Try
    End Sub

    Private Sub mmWorkFlowTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mmWorkFlowTimer.Elapsed
        Dim strPeriod As String
        Try
            dtServiceStatus = Date.Now.ToString("dd/MMM/yyyy HH:mm:ss")
            ' This is the same one-time hour calculation as in the maintenance handler and uses
            ' the same flag, so only the first timer to fire performs it.
            If intStartTime = 0 Then
                intStartTime = 1
                Time = Date.Now.Hour Mod 12
                strPeriod = Date.Now.ToString("tt", System.Globalization.CultureInfo.InvariantCulture)
                strPeriod = strPeriod.ToLower()
                If strPeriod = "pm" Then
                    Time = 12 + Time

                End If
            End If

            ' The workflow log is reset first and new items are started next. The success entry is
            ' written only if neither call throws.
            objWorkFlowSchedule.ResetWorkflowLogFile()
            objWorkFlowSchedule.StartNewItems()
            objWorkFlowSchedule.LogServiceStatus(ErrorEntry.eFunErrType.eFunWindows, ErrorEntry.eErrOriginator.eServices, ErrorEntry.eErrType.eService, 0, "Workflow start on item and completion on item running", dtServiceStatus, Date.Now)
        Catch ex As Exception
            ' Failures are logged through the workflow schedule object in the same format as the
            ' maintenance handler uses.
            objWorkFlowSchedule.LogServiceStatus(ErrorEntry.eFunErrType.eFunException, ErrorEntry.eErrOriginator.eWindows, ErrorEntry.eErrType.eFatalError, ex.GetHashCode, "'" & ex.Source & "'-" & ex.Message & " failed.", dtServiceStatus, Date.Now)
        End Try
    End Sub
End Class
