Imports NUnit.Framework

''' <summary>
''' Each test here drives a real modal dialog: ShowDialog only returns once a click or the countdown
''' closes the box, so every case needs some way to close it.
''' </summary>
<TestFixture()> Public Class AutoCloseMsgBoxTest

	''' <summary>
	''' Each case gets a fresh form because resultOf leaves its Shown handler attached to the box it
	''' was given.
	''' </summary>
	Private Function newBox(ByVal type As AutoCloseMsgBox.DialogType) As AutoCloseMsgBox.Form
		Dim box As New AutoCloseMsgBox.Form
		box.DialogType = type
		Return box
	End Function

	''' <summary>
	''' Shows the box and clicks the button as soon as it is shown.
	''' </summary>
	Private Function resultOf(ByVal box As AutoCloseMsgBox.Form, ByVal button As Button, ByVal dontShowAgain As Boolean) As AutoCloseMsgBox.Result
		' The check box is set before ShowDialog so the click reads it as a user would have left
		' it. When it is checked, each button gives the AndFutureIgnore form of its result.
		box.checkDontShowAgain.Checked = dontShowAgain
		' Shown fires once the modal loop is running, so the click happens inside ShowDialog, and
		' Result is read only after that call returns.
		AddHandler box.Shown, Sub() button.PerformClick()
		box.ShowDialog()
		Return box.Result
	End Function

	''' <summary>
	''' The 20-second Timeout makes the test fail instead of hanging if a click does not close the
	''' modal box.
	''' </summary>
	<Test(), Timeout(20000)> Public Sub buttonsGiveTheirResult()
		Dim box As AutoCloseMsgBox.Form = newBox(AutoCloseMsgBox.DialogType.Question)
		Assert.AreEqual(AutoCloseMsgBox.Result.Yes, resultOf(box, box.cmdYes, False))
		box = newBox(AutoCloseMsgBox.DialogType.Question)
		Assert.AreEqual(AutoCloseMsgBox.Result.YesAndFutureIgnore, resultOf(box, box.cmdYes, True))
		box = newBox(AutoCloseMsgBox.DialogType.Question)
		Assert.AreEqual(AutoCloseMsgBox.Result.No, resultOf(box, box.cmdNo, False))
		box = newBox(AutoCloseMsgBox.DialogType.Question)
		Assert.AreEqual(AutoCloseMsgBox.Result.NoAndFutureIgnore, resultOf(box, box.cmdNo, True))
		' OkOnly boxes are answered through cmdOk. The assertion at the end checks this last box,
		' which was clicked with the check box set.
		box = newBox(AutoCloseMsgBox.DialogType.OkOnly)
		Assert.AreEqual(AutoCloseMsgBox.Result.Ok, resultOf(box, box.cmdOk, False))
		box = newBox(AutoCloseMsgBox.DialogType.OkOnly)
		Assert.AreEqual(AutoCloseMsgBox.Result.OkAndFutureIgnore, resultOf(box, box.cmdOk, True))

		' A click ends the countdown, so it cannot later replace the choice.
		Assert.IsFalse(box.EnableAutoClose)
	End Sub

	<Test(), Timeout(20000)> Public Sub closesItselfAfterTheCountdown()
		Dim box As AutoCloseMsgBox.Form = newBox(AutoCloseMsgBox.DialogType.Question)
		' The question icon, a blank one here, from IconUtil.
		Assert.AreEqual(32, box.pictureMsgType.Icon.Width)
		' With the countdown starting at 1 and no click at all, ShowDialog still returns, and
		' Result is AutoClose.
		box.AutoCloseStartAt = 1
		box.ShowDialog()
		Assert.AreEqual(AutoCloseMsgBox.Result.AutoClose, box.Result)
	End Sub
End Class
