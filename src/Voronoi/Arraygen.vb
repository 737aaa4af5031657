' Holds two helpers: ArrayGen, a List with array-style push, pop, splice, unshift and slice, and
' RBTree, a red-black tree whose nodes are also linked in order through rbPrevious and rbNext.
' RBTree plays two roles: one instance acts as the tree and keeps the top node in its root field,
' while other instances are the nodes passed to its methods. Rotations and removals replace
' Me.root when the top node changes. rbInsertSuccessor places a node by its position next to an
' existing node instead of by comparing keys, so the linked order and the in-order order of the
' tree stay the same.
Namespace Voronoi
Public Class ArrayGen(Of t As Class)
    Inherits List(Of t)

    ''' <summary>
    ''' Returns Nothing on an empty list instead of throwing. Otherwise it removes and returns the
    ''' last item, so push and pop treat the end of the list as the stack top.
    ''' </summary>
    Function pop() As t
        If Me.Count = 0 Then Return Nothing

        pop = Me.Last()
        Me.RemoveAt(Me.Count - 1)

    End Function


    Sub push(s As t)
        Me.Add(s)

    End Sub

    Function splice(positionToAdd As Integer, Optional itemsToBeremoved As Integer = 0) As ArrayGen(Of t)
        Return splice(positionToAdd, itemsToBeremoved, Nothing)

    End Function

    Function splice(positionToAdd As Integer, itemsToBeremoved As Integer, ParamArray itemsToAdd() As t) As ArrayGen(Of t)
        'substitui itensToBeremoved por itemsToAdd. On add pode ser mais que on remove
        Dim listRemov As New ArrayGen(Of t)
        ' Removes at the same index on each pass, since later items slide down. It stops early
        ' when the list runs out, so the returned list may hold fewer items than asked for.
        For i As Integer = 1 To itemsToBeremoved
            If positionToAdd >= Me.Count Then Exit For
            listRemov.Add(Me(positionToAdd))
            Me.RemoveAt(positionToAdd)
        Next

        ' Items are inserted one after another from positionToAdd and keep their order. Example:
        ' on [a,b,c,d], splice(1,2,x,y) returns [b,c] and leaves [a,x,y,d]. List.Insert requires
        ' positionToAdd not to exceed Count.
        If Not itemsToAdd Is Nothing Then
            For Each n In itemsToAdd
                Me.Insert(positionToAdd, n)
                positionToAdd += 1
            Next
        End If

        Return listRemov

    End Function

    Function length() As Integer
        Return Me.Count()

    End Function

    Sub unshift(ParamArray o() As t)
        'adiciona ao topo da lista
        Dim idx As Integer = 0
        ' Inserts at rising indexes so the items keep their order at the front: unshift(x,y) on
        ' [a] gives [x,y,a].
        For Each n In o
            Me.Insert(idx, n)
            idx += 1
        Next

    End Sub


    Function slice(Optional ini As Integer = 0, Optional fim As Integer = Integer.MaxValue) As ArrayGen(Of t)
        ' Negative bounds count from the end, and an end past Count is clamped. With five items,
        ' slice(-2) copies indexes 3 and 4, slice(1,-1) copies 1 to 3, and a start at or past the
        ' end gives an empty list.
        Dim myIni As Integer = If(ini >= 0, ini, Me.Count + ini)
        Dim myFim As Integer = If(fim >= 0, Math.Min(Me.Count, fim), Me.Count + fim)

        Dim lst As New ArrayGen(Of t)

        For i As Integer = myIni To myFim - 1
            lst.Add(Me(i))
        Next

        Return lst

    End Function


End Class

Public Class RBTree
    Public root As RBTree
    ''' <summary>
    ''' rbPrevious and rbNext give the in-order sequence directly, apart from the tree links below.
    ''' </summary>
    Public rbPrevious As RBTree
    Public rbNext As RBTree
    Public rbRight As RBTree
    Public rbLeft As RBTree
    Public rbParent As RBTree
    Public rbRed As Boolean

    Public Sub New()
        root = Nothing
        rbPrevious = Nothing
        rbNext = Nothing
        rbRight = Nothing
        rbLeft = Nothing
        rbParent = Nothing
        rbRed = False

    End Sub

    ''' <summary>
    ''' Puts successor right after node in order, or first when node is Nothing, then restores the
    ''' red-black rules. All of successor's links are overwritten, so it must not already be in the
    ''' tree.
    ''' </summary>
    Sub rbInsertSuccessor(node As RBTree, successor As RBTree)
        Dim parent As RBTree = Nothing


        If Not node Is Nothing Then

            ' in-place expansion
            successor.rbPrevious = node
            successor.rbNext = node.rbNext
            If node.rbNext IsNot Nothing Then node.rbNext.rbPrevious = successor
            node.rbNext = successor

            ' The next in-order slot is either the free left slot of the leftmost node in node's
            ' right subtree, or node's own empty right slot.
            If node.rbRight IsNot Nothing Then
                node = node.rbRight
                While Not node.rbLeft Is Nothing
                    node = node.rbLeft
                End While

                node.rbLeft = successor
            Else
                node.rbRight = successor
            End If

            parent = node

            'is first node in list?
        Else
            ' With node Nothing, successor becomes the left child of the current first node; in an
            ' empty tree it becomes the root.
            If Not root Is Nothing Then
                node = getFirst(root)
                successor.rbPrevious = Nothing
                successor.rbNext = node
                node.rbPrevious = successor
                node.rbLeft = successor
                parent = node
            Else
                successor.rbPrevious = Nothing
                successor.rbNext = Nothing
                root = successor
                parent = Nothing
            End If
        End If

        successor.rbRight = Nothing
        successor.rbLeft = Nothing
        successor.rbParent = parent
        successor.rbRed = True

        node = successor
        ' A red node under a red parent is repaired here. A red uncle is handled by recolouring
        ' and moving the check up two levels. A black or missing uncle takes at most two
        ' rotations, after which parent is black and the loop ends. grandpa exists because the
        ' root is kept black, so a red parent is never the root.
        While parent IsNot Nothing AndAlso parent.rbRed
            Dim grandpa As RBTree = parent.rbParent
            Dim uncl As RBTree

            If parent Is grandpa.rbLeft Then
                uncl = grandpa.rbRight
                If uncl IsNot Nothing AndAlso uncl.rbRed Then
                    uncl.rbRed = False
                    parent.rbRed = False
                    grandpa.rbRed = True
                    node = grandpa

                Else
                    ' An inner grandchild is first rotated to the outer side so that the single
                    ' rotation at grandpa completes the fix.
                    If (node Is parent.rbRight) Then
                        rbRotateLeft(parent)
                        node = parent
                        parent = node.rbParent

                    End If
                    parent.rbRed = False
                    grandpa.rbRed = True
                    rbRotateRight(grandpa)
                End If

            Else
                uncl = grandpa.rbLeft
                If Not uncl Is Nothing AndAlso uncl.rbRed Then
                    uncl.rbRed = False
                    parent.rbRed = False
                    grandpa.rbRed = True
                    node = grandpa

                Else
                    If node Is parent.rbLeft Then
                        rbRotateRight(parent)
                        node = parent
                        parent = node.rbParent
                    End If
                    parent.rbRed = False
                    grandpa.rbRed = True
                    rbRotateLeft(grandpa)
                End If
            End If
            parent = node.rbParent
        End While


        ' Recolouring can leave the root red, and this puts it back to black.
        root.rbRed = False

    End Sub

    ''' <summary>
    ''' Removes node from both the linked list and the tree, so node must currently be in this tree.
    ''' </summary>
    Sub rbRemoveNode(node As RBTree)
        If (node.rbNext IsNot Nothing) Then node.rbNext.rbPrevious = node.rbPrevious
        If (node.rbPrevious IsNot Nothing) Then node.rbPrevious.rbNext = node.rbNext
        node.rbNext = Nothing
        node.rbPrevious = Nothing

        Dim parent As RBTree = node.rbParent
        Dim left As RBTree = node.rbLeft

        Dim right As RBTree = node.rbRight
        Dim containing As RBTree = Nothing
        Dim isRed As Boolean
        If (left Is Nothing) Then
            containing = right
        ElseIf (right Is Nothing) Then
            containing = left
        Else
            ' With two children, the in-order successor (leftmost in the right subtree, so it has
            ' no left child) takes node's place.
            containing = getFirst(right)
        End If

        If (parent IsNot Nothing) Then
            If (parent.rbLeft Is node) Then
                parent.rbLeft = containing
            Else
                parent.rbRight = containing
            End If
        Else
            root = containing
        End If

        If left IsNot Nothing And right IsNot Nothing Then
            ' isRed tells whether the node that leaves its position was red. If it was, black
            ' heights are unchanged and the method returns early.
            isRed = containing.rbRed
            containing.rbRed = node.rbRed
            containing.rbLeft = left
            left.rbParent = containing

            ' When the successor sits below node's right child, its own right child moves up into
            ' its old slot and it adopts node's right subtree. parent and node then mark where the
            ' fix-up starts.
            If (containing IsNot right) Then
                parent = containing.rbParent
                containing.rbParent = node.rbParent
                node = containing.rbRight
                parent.rbLeft = node
                containing.rbRight = right
                right.rbParent = containing
            Else
                containing.rbParent = parent
                parent = containing
                node = containing.rbRight
            End If
        Else : isRed = node.rbRed
            node = containing
        End If

        If node IsNot Nothing Then node.rbParent = parent
        If isRed Then Return
        '    // the child must be red
        '    // fix all the invariants: black count and no red-red parentage
        If node IsNot Nothing AndAlso node.rbRed Then
            node.rbRed = False
            Return
        End If

        ' node's side is one black short, and node may be Nothing, so the side is read from
        ' parent. Each pass either fixes the shortage by rotation and exits, or recolours the
        ' sibling red and moves the shortage up to the parent.
        Do While node IsNot root ' if node root nothing have to be done
            Dim rbSib As RBTree
            If node Is parent.rbLeft Then
                rbSib = parent.rbRight
                If (rbSib.rbRed) Then
                    '            // given red is invalid and black parent must move down,
                    '            // we will rotate to balance black count and retry
                    rbSib.rbRed = False
                    parent.rbRed = True
                    rbRotateLeft(parent)
                    rbSib = parent.rbRight
                End If

                If (rbSib.rbLeft IsNot Nothing AndAlso rbSib.rbLeft.rbRed) Or (rbSib.rbRight IsNot Nothing AndAlso rbSib.rbRight.rbRed) Then
                    If rbSib.rbRight Is Nothing OrElse Not rbSib.rbRight.rbRed Then
                        '                // given left is invalid and black sibling should move down,
                        '                // rotate so that black sibling should be on the right
                        rbSib.rbLeft.rbRed = False
                        rbSib.rbRed = True
                        rbRotateRight(rbSib)
                        rbSib = parent.rbRight
                    End If

                    rbSib.rbRed = parent.rbRed
                    '            // now given sibling's right child must be red
                    parent.rbRed = False
                    rbSib.rbRight.rbRed = False
                    rbRotateLeft(parent)

                    '            // fixed everything
                    node = root
                    Exit Do
                End If

            Else
                rbSib = parent.rbLeft
                If (rbSib.rbRed) Then
                    '            // given red is invalid and black parent must move down,
                    '            // we will rotate to balance black count and retry
                    rbSib.rbRed = False
                    parent.rbRed = True
                    rbRotateRight(parent)
                    rbSib = parent.rbLeft
                End If

                If (rbSib.rbLeft IsNot Nothing AndAlso rbSib.rbLeft.rbRed) Or (rbSib.rbRight IsNot Nothing AndAlso rbSib.rbRight.rbRed) Then
                    If rbSib.rbLeft Is Nothing OrElse Not rbSib.rbLeft.rbRed Then
                        '                // given right is invalid and black sibling should move down,
                        '                // rotate so that black sibling should be on the left
                        rbSib.rbRight.rbRed = False
                        rbSib.rbRed = True
                        rbRotateLeft(rbSib)
                        rbSib = parent.rbLeft
                    End If

                    rbSib.rbRed = parent.rbRed
                    '            // now given sibling's left child must be red
                    parent.rbRed = False
                    rbSib.rbLeft.rbRed = False
                    rbRotateRight(parent)

                    '            // fixed everything
                    node = root
                    Exit Do
                End If

            End If

            ' The sibling has only black children, so turning it red balances both sides. A red
            ' parent reached this way is blackened after the loop.
            rbSib.rbRed = True
            node = parent
            parent = parent.rbParent
            If (node.rbRed) Then Exit Do

        Loop

        If node IsNot Nothing Then node.rbRed = False
    End Sub


    ''' <summary>
    ''' q, the right child, must exist. It takes p's place, p becomes its left child, and q's old
    ''' left subtree becomes p's right, so in-order order is unchanged.
    ''' </summary>
    Sub rbRotateLeft(node As RBTree)
        Dim p As RBTree = node
        Dim q As RBTree = node.rbRight
        Dim parent As RBTree = p.rbParent

        If Not parent Is Nothing Then
            If parent.rbLeft Is p Then
                parent.rbLeft = q
            Else : parent.rbRight = q
            End If
        Else : root = q
        End If

        q.rbParent = parent
        p.rbParent = q
        p.rbRight = q.rbLeft
        If p.rbRight IsNot Nothing Then p.rbRight.rbParent = p
        q.rbLeft = p
    End Sub


    ''' <summary>
    ''' Mirror of rbRotateLeft: the left child must exist and becomes p's parent.
    ''' </summary>
    Sub rbRotateRight(node As RBTree)
        Dim p As RBTree = node
        Dim q As RBTree = node.rbLeft
        Dim parent As RBTree = p.rbParent

        If Not parent Is Nothing Then
            If parent.rbLeft Is p Then
                parent.rbLeft = q
            Else : parent.rbRight = q
            End If
        Else : root = q
        End If

        q.rbParent = parent
        p.rbParent = q
        p.rbLeft = q.rbRight
        If p.rbLeft IsNot Nothing Then p.rbLeft.rbParent = p
        q.rbRight = p
    End Sub

    ''' <summary>
    ''' Leftmost node of the subtree, which is the first in order; node must not be Nothing.
    ''' </summary>
    Function getFirst(node As RBTree) As RBTree
        While node.rbLeft IsNot Nothing
            node = node.rbLeft
        End While

        Return node

    End Function


    ''' <summary>
    ''' Rightmost node of the subtree, which is the last in order; node must not be Nothing.
    ''' </summary>
    Function getLast(node As RBTree) As RBTree
        While node.rbRight IsNot Nothing
            node = node.rbRight
        End While

        Return node
    End Function

End Class

End Namespace
