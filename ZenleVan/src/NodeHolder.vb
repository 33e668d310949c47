''' <summary>
''' NodeHolder carries one node's number, the node it points to, an X/Y position, a base group, an
''' index and optional extra data, and NodeHolderItems keeps these in a list that positioning code
''' can query and shift. The collection is itself the List(Of NodeHolder): its constructor points
''' m_ListNode at Me, so AddItem, the searches and the shift helpers all act on the same items that
''' callers enumerate. Lookups scan linearly and return the first match, or a fixed value such as -1
''' or 1 when nothing matches. The shift helpers move every matching node in one pass, so nodes at
''' or beyond the start keep their order.
''' </summary>
Public Class NodeHolder

    Private NodeNum As Integer
    ''' <summary>
    ''' AddItem sets neither Relation nor AdditionalInfo, so items added that way keep 0 and
    ''' Nothing.
    ''' </summary>
    Private Relation As Integer
    Private PointNode As Integer
    Private XPos As Integer
    Private YPos As Integer
    Private Base As Integer
    ''' <summary>
    ''' Filled from AddItem's ParentIndex argument.
    ''' </summary>
    Private Index As Integer
    Private AdditionalInfo As Object

    Public Property PNodeNum() As Integer
        Get
            Return NodeNum
        End Get
        Set(ByVal value As Integer)
            NodeNum = value
        End Set

    End Property

    Public Property PIndex() As Integer
        Get
            Return Index
        End Get
        Set(ByVal value As Integer)
            Index = value
        End Set
    End Property

    Public Property PRelation() As Integer
        Get
            Return Relation
        End Get
        Set(ByVal value As Integer)
            Relation = value
        End Set

    End Property

    Public Property PPointNode() As Integer
        Get
            Return PointNode
        End Get
        Set(ByVal value As Integer)
            PointNode = value
        End Set
    End Property

    Public Property PXPos() As Integer
        Get
            Return XPos
        End Get
        Set(ByVal value As Integer)
            XPos = value
        End Set
    End Property

    Public Property PYPos() As Integer
        Get
            Return YPos
        End Get
        Set(ByVal value As Integer)
            YPos = value
        End Set
    End Property


    Public Property PBase() As Integer
        Get
            Return Base
        End Get
        Set(ByVal value As Integer)
            Base = value
        End Set
    End Property


    Public Property PAdditionalInfo() As Object
        Get
            Return AdditionalInfo
        End Get
        Set(ByVal value As Object)
            AdditionalInfo = value
        End Set
    End Property


End Class

Public Class NodeHolderItems
    Inherits List(Of NodeHolder)

    ''' <summary>
    ''' The list created here is discarded in the constructor, after which m_ListNode and Me are one
    ''' and the same list.
    ''' </summary>
    Dim m_ListNode As New List(Of NodeHolder)

    Public Sub New()
        ' Routing every helper through m_ListNode therefore reads and changes this collection's
        ' own items.
        m_ListNode = Me
    End Sub


    ''' <summary>
    ''' Appends without any duplicate check; ItemIndexOf can be used first to see whether the same
    ''' node already exists.
    ''' </summary>
    Protected Friend Sub AddItem(ByVal NodeNum As Integer, ByVal PointNode As Integer, ByVal XPos As Integer, ByVal YPos As Integer, ByVal Base As Integer, ByVal ParentIndex As Integer)
        Dim node As New NodeHolder
        node.PNodeNum = NodeNum
        node.PPointNode = PointNode
        node.PXPos = XPos
        node.PYPos = YPos
        node.PBase = Base
        node.PIndex = ParentIndex
        m_ListNode.Add(node)
    End Sub

    Protected Friend Function ItemIndexOf(ByVal NodeNum As Integer, ByVal PointNode As Integer, ByVal XPos As Integer, ByVal YPos As Integer, ByVal Base As Integer) As Integer
        Dim NodeToSearch As New NodeHolder
        NodeToSearch.PNodeNum = NodeNum
        NodeToSearch.PPointNode = PointNode
        NodeToSearch.PXPos = XPos
        NodeToSearch.PYPos = YPos
        NodeToSearch.PBase = Base
        ' Matches on number, pointed-to node, X, Y and base only, ignoring PIndex, PRelation and
        ' PAdditionalInfo; FindIndex gives the first matching position or -1.
        Return m_ListNode.FindIndex(Function(n) n.PNodeNum = NodeToSearch.PNodeNum AndAlso _
            n.PPointNode = NodeToSearch.PPointNode AndAlso n.PXPos = NodeToSearch.PXPos AndAlso _
            n.PYPos = NodeToSearch.PYPos AndAlso n.PBase = NodeToSearch.PBase)
    End Function


    ''' <summary>
    ''' Hides the inherited Clear, but the call goes through the List(Of NodeHolder)-typed field, so
    ''' it reaches the base List.Clear and does not recurse.
    ''' </summary>
    Public Sub Clear()
        m_ListNode.Clear()
    End Sub

    ''' <summary>
    ''' Returns this same collection, not a copy, so changes made through the result change these
    ''' items.
    ''' </summary>
    Protected Friend Function Get_Graph_Item() As List(Of NodeHolder)
        Return m_ListNode
    End Function


    ''' <summary>
    ''' Opens a gap at StartXPos within one base: nodes in base 2 at X 1, 3 and 4 with StartXPos 3
    ''' end up at 1, 4 and 5, and nodes in other bases do not move.
    ''' </summary>
    Protected Friend Sub SwapXByOneValue(ByVal StartXPos As Integer, ByVal Base As Integer)
        Dim JCount As Integer
        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PXPos >= StartXPos And m_ListNode.Item(JCount).PBase = Base Then
                m_ListNode.Item(JCount).PXPos = m_ListNode.Item(JCount).PXPos + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same shift as SwapXByOneValue but on PYPos, so Y values 2, 5 with StartYPos 2 become 3, 6.
    ''' </summary>
    Protected Friend Sub SwapYByOneValue(ByVal StartYPos As Integer, ByVal Base As Integer)
        Dim JCount As Integer
        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PYPos >= StartYPos And m_ListNode.Item(JCount).PBase = Base Then
                m_ListNode.Item(JCount).PYPos = m_ListNode.Item(JCount).PYPos + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives the list position of the first node with this number, or -1 when there is none.
    ''' </summary>
    Protected Friend Function CheckExistanceInArray(ByVal NodeNum As Integer) As Integer
        Dim JCount As Integer

        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PNodeNum = NodeNum Then
                Return JCount
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Returns the X of the first node with this number, or -1 when none exists; a stored X of -1
    ''' reads the same.
    ''' </summary>
    Protected Friend Function GetXPosOnNode(ByVal NodeNum As Integer) As Integer
        Dim JCount As Integer

        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PNodeNum = NodeNum Then
                Return m_ListNode.Item(JCount).PXPos
            End If
        Next

        Return -1
    End Function


    ''' <summary>
    ''' The returned collection holds the same NodeHolder objects, so editing an item in it edits
    ''' the item here too.
    ''' </summary>
    Protected Friend Function SearchItemByPointTo(ByVal PointNode As Integer) As NodeHolderItems
        Dim JCount As Integer
        Dim NodeToSearch As New NodeHolderItems

        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PPointNode = PointNode Then
                NodeToSearch.Add(m_ListNode.Item(JCount))
            End If
        Next

        Return NodeToSearch
    End Function


    ''' <summary>
    ''' Changes PBase rather than PXPos: every node in base 3 moves to base 4, alongside any nodes
    ''' already in base 4.
    ''' </summary>
    Protected Friend Sub IncXOnBase(ByVal Base As Integer)
        Dim JCount As Integer
        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PBase = Base Then
                m_ListNode.Item(JCount).PBase = m_ListNode.Item(JCount).PBase + 1
            End If
        Next
    End Sub

    Protected Friend Function GetMaxOfBase() As Integer
        ' Starting at 0 means an empty list, or one whose bases are all negative, returns 0.
        Dim MaxBaseTemp As Integer = 0
        Dim MaxBase As Integer = 0
        Dim JCount As Integer

        For JCount = 0 To m_ListNode.Count - 1
            MaxBaseTemp = m_ListNode.Item(JCount).PBase
            If MaxBaseTemp > MaxBase Then
                MaxBase = MaxBaseTemp
            End If
        Next

        Return MaxBase

    End Function

    Protected Friend Function GetMaxYPosOnBase(ByVal Base As Integer) As Integer
        Dim JCount As Integer
        Dim arrArray As New ArrayList

        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PBase = Base Then
                ' Inserting at Count appends, so arrArray collects this base's Y values in list
                ' order.
                arrArray.Insert(arrArray.Count, m_ListNode.Item(JCount).PYPos)
            End If
        Next

        If arrArray.Count = 0 Then Return -1


        arrArray.Sort()

        ' After the ascending sort the last entry is the largest Y, converted back from Object to
        ' Integer; -1 was already returned for a base with no nodes.
        Return arrArray.Item(arrArray.Count - 1)
    End Function

    ''' <summary>
    ''' Gives the largest Y among nodes at this X and base, but never less than 1: Y values 0 and 3
    ''' give 3, while a lone Y of 0 or no match at all gives 1.
    ''' </summary>
    Protected Friend Function GetMaxYonX(ByVal XVal As Integer, ByVal Base As Integer) As Integer
        Dim JCount As Integer
        Dim TempYPos As Integer = -1
        Dim MAxYPos As Integer = 1

        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PXPos = XVal And m_ListNode.Item(JCount).PBase = Base Then
                ' TempYPos keeps the last matching Y across passes, so the comparison below on a
                ' non-matching pass only repeats a value already counted.
                TempYPos = m_ListNode.Item(JCount).PYPos
            End If
            If TempYPos > MAxYPos Then MAxYPos = TempYPos
        Next

        Return MAxYPos
    End Function

    Protected Friend Function GetMaxXPosOnBase(ByVal Base As Integer) As Integer
        Dim JCount As Integer
        Dim arrArray As New ArrayList

        For JCount = 0 To m_ListNode.Count - 1
            If m_ListNode.Item(JCount).PBase = Base Then
                arrArray.Insert(arrArray.Count, m_ListNode.Item(JCount).PXPos)
            End If
        Next

        'when no node exist on this base
        If arrArray.Count = 0 Then Return 1

        ' As in GetMaxYPosOnBase the largest X ends up last, but an empty base gives 1 here
        ' instead of -1.
        arrArray.Sort()

        Return arrArray.Item(arrArray.Count - 1)
    End Function

End Class
