' Stands in for Microsoft Project's COM server (ProgId MSProject.Application) and the interop names that the code
' uses early-bound (MSProject.ApplicationClass, Project, Task, PjField, PjPoolOpen, PjSaveType). It opens plans
' saved in MS Project's XML format (read with System.Xml; no .mpp reader can be had here). A task's property is the
' task's element of that name (dates as Date, durations in minutes), Text/Flag fields come from its extended
' attributes, Predecessors and ResourceNames from its links and assignments. The XML format holds no table
' layouts, so TaskTables(1) is MS Project's default Entry table.
Imports System.Reflection
Imports System.Xml.Linq

Namespace MSProject

    Public Enum PjField
        pjTaskID
        pjTaskIndicators
        pjTaskName
        pjTaskDuration
        pjTaskStart
        pjTaskFinish
        pjTaskPredecessors
        pjTaskResourceNames
    End Enum

    Public Enum PjPoolOpen
        pjPoolReadOnly
    End Enum

    Public Enum PjSaveType
        pjPromptSave
    End Enum

    <Global.System.Runtime.InteropServices.ProgId("MSProject.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Projects As New Items(Of Project)
        Public ReadOnly Property ActiveProject As Project
            Get
                Return If(Projects.Count = 0, Nothing, Projects(Projects.Count))
            End Get
        End Property
        ' Opens the plan (the other arguments change nothing for a plan read from a file).
        Public Function FileOpen(ByVal Name As String, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Merge As Object = Nothing,
                Optional ByVal TaskInformation As Object = Nothing, Optional ByVal Table As Object = Nothing, Optional ByVal Sheet As Object = Nothing,
                Optional ByVal NoAuto As Object = Nothing, Optional ByVal UserID As Object = Nothing, Optional ByVal DatabasePassWord As Object = Nothing,
                Optional ByVal FormatID As Object = Nothing, Optional ByVal Map As Object = Nothing,
                Optional ByVal openPool As PjPoolOpen = PjPoolOpen.pjPoolReadOnly) As Boolean
            Projects.Add(New Project(XDocument.Load(Name).Root))
            Return True
        End Function
        Public Sub FileCloseAll(Optional ByVal Save As PjSaveType = PjSaveType.pjPromptSave)
            Projects.Clear()
        End Sub
        Public Sub Quit(Optional ByVal SaveChanges As PjSaveType = PjSaveType.pjPromptSave)
            Projects.Clear()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    ' The one-based collections (Projects, Tasks, TaskTables, TableFields).
    Public Class Items(Of T)
        Inherits List(Of T)
        Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return MyBase.Item(Index - 1)
            End Get
        End Property
    End Class

    Public Class Project
        Public ReadOnly Property Name As String
        Public ReadOnly Property Tasks As New Items(Of Task)
        Public ReadOnly Property TaskTables As New Items(Of Table)

        Friend Sub New(ByVal Root As XElement)
            Dim ns As XNamespace = Root.Name.Namespace
            Name = CStr(Root.Element(ns + "Name"))
            Dim Entry As New Table
            For Each F As PjField In [Enum].GetValues(GetType(PjField))
                Entry.TableFields.Add(New TableField With {.Field = F, .Title = ""})
            Next
            TaskTables.Add(Entry)
            Dim FieldNames = Root.Descendants(ns + "ExtendedAttributes").Elements().ToDictionary(Function(e) CStr(e.Element(ns + "FieldID")), Function(e) CStr(e.Element(ns + "FieldName")))
            Dim TaskElements = Root.Element(ns + "Tasks").Elements(ns + "Task")
            Dim IdOfUid = TaskElements.ToDictionary(Function(e) CStr(e.Element(ns + "UID")), Function(e) CStr(e.Element(ns + "ID")))
            Dim ResourceName = Root.Descendants(ns + "Resource").ToDictionary(Function(e) CStr(e.Element(ns + "UID")), Function(e) CStr(e.Element(ns + "Name")))
            For Each E As XElement In TaskElements
                If CStr(E.Element(ns + "ID")) = "0" Then Continue For ' the plan's summary task is no task of Tasks
                Dim Uid As String = CStr(E.Element(ns + "UID"))
                Dim Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For Each Child As XElement In E.Elements()
                    If Not Child.HasElements Then Values(Child.Name.LocalName) = Typed(Child.Value)
                Next
                For Each X As XElement In E.Elements(ns + "ExtendedAttribute")
                    Dim FieldName As String = Nothing
                    If FieldNames.TryGetValue(CStr(X.Element(ns + "FieldID")), FieldName) Then Values(FieldName) = CStr(X.Element(ns + "Value"))
                Next
                Values("Predecessors") = String.Join(",", E.Elements(ns + "PredecessorLink").Select(Function(l) IdOfUid(CStr(l.Element(ns + "PredecessorUID")))))
                Values("ResourceNames") = String.Join(",", Root.Descendants(ns + "Assignment").
                    Where(Function(a) CStr(a.Element(ns + "TaskUID")) = Uid AndAlso ResourceName.ContainsKey(CStr(a.Element(ns + "ResourceUID")))).
                    Select(Function(a) ResourceName(CStr(a.Element(ns + "ResourceUID")))))
                Tasks.Add(New Task(Values))
            Next
        End Sub

        ' Dates and durations (PT8H0M0S) as MS Project gives them: Date, and minutes.
        Private Shared Function Typed(ByVal Text As String) As Object
            Dim D As Date
            If Text.Length >= 19 AndAlso Text(10) = "T"c AndAlso Date.TryParse(Text, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, D) Then Return D
            Dim IsDuration As Boolean = Text.Length > 2 AndAlso Text.StartsWith("PT") AndAlso Text.EndsWith("S")
            If IsDuration Then
                Dim Parts As String() = Text.Substring(2, Text.Length - 3).Split("H"c, "M"c)
                Return CDbl(Parts(0)) * 60 + CDbl(Parts(1)) + Double.Parse(Parts(2), Globalization.CultureInfo.InvariantCulture) / 60
            End If
            Return Text
        End Function
    End Class

    Public Class Table
        Public ReadOnly Property TableFields As New Items(Of TableField)
    End Class

    Public Class TableField
        Public Property Title As String
        Public Property Field As PjField
    End Class

    Public Class Task
        Public ACWP, ActualCost, ActualDuration, ActualFinish, ActualOvertimeCost, ActualOvertimeWork, ActualOvertimeWorkProtected,
            ActualStart, ActualWork, ActualWorkProtected, Duration, EAC, EarlyFinish, EarlyStart, Estimated, ExternalTask, Finish,
            FinishVariance, FixedCost, FixedCostAccrual, Flag1, Flag10, Flag2, Flag3, Flag4, ID, LateFinish, LateStart, Marked,
            Milestone, Name, Notes, OvertimeCost, PercentComplete, PercentWorkComplete, PhysicalPercentComplete, PredecessorTasks,
            Predecessors, Priority, ResourceNames, Resources, Start, Status, Text1, Text2, Text3, Text4, Text5, Text6, Text7, Text8,
            Text9, WBS, Work As Object

        ' Each field takes the task's value of that name; one the plan doesn't hold is empty.
        Friend Sub New(ByVal Values As Dictionary(Of String, Object))
            For Each F As FieldInfo In GetType(Task).GetFields()
                Dim V As Object = ""
                Values.TryGetValue(F.Name, V)
                F.SetValue(Me, If(V, ""))
            Next
        End Sub
    End Class

End Namespace
