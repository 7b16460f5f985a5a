Imports NUnit.Framework

<TestFixture()> Public Class CollectionUtilTest

	''' <summary>
	''' Pushes the items in order, so the last one is on top.
	''' </summary>
	Private Function stackOf(ByVal ParamArray items() As Object) As Stack
		Return New Stack(items)
	End Function

	<Test()> Public Sub stacks()
		' ToArray lists a stack from the top down.
		Assert.AreEqual(New Object() {"a", "b", "c"}, CollectionUtil.ReverseStack(stackOf("a", "b", "c")).ToArray)
		Assert.IsNull(CollectionUtil.ReverseStack(Nothing))

		Dim master As Stack = stackOf("a")
		Dim other As Stack = stackOf("b", "c")
		Assert.AreEqual(New Object() {"b", "c", "a"}, CollectionUtil.StackUnion(master, other).ToArray)
		Assert.AreEqual(1, master.Count)
		Assert.AreEqual(0, other.Count)

		Assert.AreEqual(New Object() {"c", "a"}, CollectionUtil.RemoveFromStack("b", stackOf("a", "b", "c", "b")).ToArray)
	End Sub

	<Test()> Public Sub stringArrayListToString()
		Assert.AreEqual("a, b, c", CollectionUtil.StringArrayListToString(New ArrayList(New String() {"a", "b", "c"})))
		Assert.IsNull(CollectionUtil.StringArrayListToString(New ArrayList))
	End Sub
End Class
