Public Class CollectionUtil

    ''' <summary>
    ''' Returns a stack in reverse order of the original.
    ''' </summary>
    ''' <param name="stackToReverse">Stack</param>
    ''' <returns>Stack</returns>
    Public Shared Function ReverseStack(ByVal stackToReverse As Stack) As Stack
        ' The input stack is drained; the caller gets its items only in the returned stack.
        Dim returnStack As New Stack

        If (stackToReverse Is Nothing) OrElse (stackToReverse.Count = 0) Then
            Return Nothing
        End If

        Do Until (stackToReverse.Count <= 0)
            returnStack.Push(stackToReverse.Pop)
        Loop

        Return returnStack

    End Function

    ''' <summary>
    ''' Taking the first stack argument (the master stack), returns a Union
    ''' stack by pushing all values from the stackToEmpty onto the masterStack.
    ''' </summary>
    ''' <param name="masterStack">Stack</param>
    ''' <param name="stackToEmpty">Stack</param>
    Public Shared Function StackUnion(ByVal masterStack As Stack, ByVal stackToEmpty As Stack) As Stack

        ' The master stack is cloned and left unchanged, while stackToEmpty ends up empty. Items
        ' are pushed in pop order, so its bottom item ends on top.
        Dim returnStack As Stack = masterStack.Clone

        Do Until (stackToEmpty.Count = 0)
            returnStack.Push(stackToEmpty.Pop)
        Loop

        Return returnStack

    End Function

    ''' <summary>
    ''' Returns a Stack without the targetObject.
    ''' </summary>
    ''' <param name="objToRemove">Object to remove</param>
    ''' <param name="fromStack">Stack to remove it from</param>
    ''' <returns>Stack</returns>
    Public Shared Function RemoveFromStack(ByVal objToRemove As Object,
                                           ByVal fromStack As Stack) As Stack

        Dim returnStack As New Stack
        Dim currObj As Object

        Do While (fromStack.Count > 0)
            ' Drains fromStack. A Nothing element throws at Equals.
            currObj = fromStack.Pop
            If (currObj.Equals(objToRemove)) Then
                'ignore
            Else
                returnStack.Push(currObj)
            End If
        Loop

        ' Popping reversed the order, so reversing again restores the original top-to-bottom order
        ' without any of the removed items.
        Return CollectionUtil.ReverseStack(returnStack)

    End Function

    Public Shared Function StringArrayListToString(ByVal theArray As ArrayList) As String
        Dim itemInArray As String
        Dim arrayCount As Integer = 0
        Dim returnValue As String
        For Each itemInArray In theArray
            arrayCount += 1
            ' {"a","b"} gives "a, b". An empty list returns Nothing, and every item must be a
            ' String.
            returnValue += itemInArray
            If Not (arrayCount = theArray.Count) Then
                returnValue += ", "
            End If
        Next
        Return returnValue
    End Function

End Class
