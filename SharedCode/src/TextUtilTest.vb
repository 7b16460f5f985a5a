Imports NUnit.Framework

Partial Public Class TextUtilTest

    <Test()> Public Sub testFitTextToLabel()
        Dim theLabel As New Label
        theLabel.Width = 80
        ' Text that already fits the 80-pixel label comes back unchanged.
        Assert.AreEqual("short", TextUtil.FitTextToLabel("short", theLabel))

        ' Longer text is cut to a prefix of itself followed by "...". The checks below rebuild
        ' that prefix and measure it.
        Dim fitted As String = TextUtil.FitTextToLabel("a text that is far wider than the label", theLabel)
        StringAssert.EndsWith("...", fitted)
        Dim kept As String = fitted.Substring(0, fitted.Length - 3)
        StringAssert.StartsWith(kept, "a text that is far wider than the label")
        ' The kept text leaves room for the dots.
        Assert.LessOrEqual(TextUtil.GetTextSize(kept, theLabel).Width, theLabel.Width - TextUtil.GetTextSize("...", theLabel).Width)
    End Sub
End Class
