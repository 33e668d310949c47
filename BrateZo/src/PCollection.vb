''' <summary>
''' Holds one lazily created, shared store of named pattern strings: GetInstance builds it on first
''' call, AddPattern wraps each name and string in a PatternsParam keyed by that name, and the
''' indexed properties read that entry's fields by key. Assigning Patterns replaces the collection
''' that every later lookup reads.
''' </summary>
Public NotInheritable Class PCollection
    Private Shared PatternCollection As PCollection
    Private PatternColl As Collection

    Private Sub New()
        PatternColl = New Collection
    End Sub

   ' Return a reference to the singleton instance
   Public Shared Function GetInstance() As PCollection
        If PatternCollection Is Nothing Then
            PatternCollection = New PCollection
        End If
        Return PatternCollection
    End Function

    Public Sub AddPattern(ByVal Name As String, ByVal PatternString As String)
        Dim p As New PatternsParam(Name, PatternString)
        ' The name doubles as the Collection key, so adding a name already present throws, and
        ' keys match case-insensitively.
        Me.PatternColl.Add(p, Name)
    End Sub

    Public Property Patterns() As Collection
        Get
            Return Me.PatternColl
        End Get
        Set(ByVal Value As Collection)
            Me.PatternColl = Value
        End Set
    End Property

    Default Public ReadOnly Property PatternName(ByVal Key As String) As Object
        Get
            ' An unknown key throws; PName is resolved at run time because collection items are
            ' Object.
            Return Me.Patterns(Key).PName
        End Get
    End Property

    Public ReadOnly Property PatternString(ByVal Key As String) As Object
        Get
            Return Me.Patterns(Key).Pattern
        End Get
    End Property

    Public Class PatternsParam
        Private Name As String
        Private PatternStr As String

        Public Sub New(ByVal PatternName As String, ByVal PatternString As String)
            Me.Name = PatternName
            Me.PatternStr = PatternString
        End Sub

        Public ReadOnly Property PName()
            Get
                Return Me.Name
            End Get
        End Property

        Public ReadOnly Property Pattern()
            Get
                Return Me.PatternStr
            End Get
        End Property
    End Class

End Class
