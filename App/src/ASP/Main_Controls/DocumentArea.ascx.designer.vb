Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class main_controls_documentarea_ascx
        Inherits Global.DocumentArea

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Main Controls/DocumentArea.ascx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                __initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlAlerts1() As Global.ASP.controls_alerts_ascx
            Dim __ctrl As Global.ASP.controls_alerts_ascx = New Global.ASP.controls_alerts_ascx()
            Me.Alerts1 = __ctrl
            __ctrl.InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Alerts1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlNodes1() As Global.ASP.controls_nodes_ascx
            Dim __ctrl As Global.ASP.controls_nodes_ascx = New Global.ASP.controls_nodes_ascx()
            Me.Nodes1 = __ctrl
            __ctrl.InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Nodes1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlDocuments1() As Global.ASP.controls_documents_ascx
            Dim __ctrl As Global.ASP.controls_documents_ascx = New Global.ASP.controls_documents_ascx()
            Me.Documents1 = __ctrl
            __ctrl.InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Documents1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlMyData1() As Global.ASP.controls_mydata_ascx
            Dim __ctrl As Global.ASP.controls_mydata_ascx = New Global.ASP.controls_mydata_ascx()
            Me.MyData1 = __ctrl
            __ctrl.InitializeAsUserControl(Me.Page)
            __ctrl.ID = "MyData1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlMetrics1() As Global.ASP.controls_metrics_ascx
            Dim __ctrl As Global.ASP.controls_metrics_ascx = New Global.ASP.controls_metrics_ascx()
            Me.Metrics1 = __ctrl
            __ctrl.InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Metrics1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As main_controls_documentarea_ascx)
            Dim alertsControl As Global.ASP.controls_alerts_ascx
            Dim nodesControl As Global.ASP.controls_nodes_ascx
            Dim documentsControl As Global.ASP.controls_documents_ascx
            Dim myDataControl As Global.ASP.controls_mydata_ascx
            Dim metricsControl As Global.ASP.controls_metrics_ascx
            Dim __parser As System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 4595, True))
            alertsControl = Me.__BuildControlAlerts1()
            __parser.AddParsedSubObject(alertsControl)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    " & vbCrLf & "<!-- *************************************************** -->" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""Nodes"" style=""vertical-align:top; "">" & vbCrLf & "<!-- ******************** SECTION B ******************** -->" & vbCrLf & "    "))
            nodesControl = Me.__BuildControlNodes1()
            __parser.AddParsedSubObject(nodesControl)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!-- *************************************************** -->" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""Data"" style=""vertical-align:top;"">" & vbCrLf & "<!-- ******************** SECTION C ******************** -->" & vbCrLf & "   "))
            documentsControl = Me.__BuildControlDocuments1()
            __parser.AddParsedSubObject(documentsControl)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<!-- *************************************************** --></td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""Table"" style=""vertical-align:top;"">" & vbCrLf & "<!-- ******************** SECTION D ******************** -->" & vbCrLf & "   "))
            myDataControl = Me.__BuildControlMyData1()
            __parser.AddParsedSubObject(myDataControl)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<!-- *************************************************** --></td>" & vbCrLf & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "<td id=""Metrics"" style=""width: 30%;  vertical-align:top;""  >" & vbCrLf & "<!-- ******************** SECTION E ******************** -->" & vbCrLf & "   "))
            metricsControl = Me.__BuildControlMetrics1()
            __parser.AddParsedSubObject(metricsControl)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!-- *************************************************** -->" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "</table>"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
        End Sub
    End Class
End Namespace
