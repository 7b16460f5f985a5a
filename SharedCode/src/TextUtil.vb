Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports NUnit.Framework

Public Class TextUtil
    ''' <summary>
    ''' Returns true if the string is nothing, "", or is all spaces.
    ''' ie " ", "       "
    ''' </summary>
    ''' <param name="text"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsBlank(ByVal text As String) As Boolean
        If text Is Nothing Then
            Return True
        End If
        Dim i As Integer
        For i = 0 To text.Length - 1
            ' Only the space character counts as blank, so a tab or a line break makes the
            ' result False.
            If text.Chars(i) <> " " Then
                Return False
            End If
        Next i
        Return True
    End Function

    Public Shared Function RemoveCartridgeReturns(ByVal text As String) As String
        ' Removes CR+LF pairs only, so a lone CR or LF stays. Passing Nothing throws.
        Return text.Replace(vbCrLf, "")
    End Function

    Public Shared Function RemoveHTMLComments(ByVal htmlText As String) As String
        While htmlText.IndexOf("<!--") <> -1
            Dim startComment As Integer = htmlText.IndexOf("<!--")
            Dim endComment As Integer = htmlText.IndexOf("-->", startComment)
            ' A comment that is never closed runs to the end of the text.
            If endComment = -1 Then endComment = htmlText.Length - 3
            ' Replace drops every copy of this comment text at once. The +3 includes the
            ' closing "-->" in what is removed.
            htmlText = htmlText.Replace(htmlText.Substring(startComment, endComment - startComment + 3), "")
        End While
        Return htmlText
    End Function

    Public Shared Function RemoveAllHTML(ByVal htmlText As String) As String
        Try
            ' Line breaks are removed first because "." in the quoted branch of the pattern
            ' does not match a newline.
            htmlText = RemoveCartridgeReturns(htmlText)
            htmlText = RemoveHTMLComments(htmlText)

            ' A quoted attribute value is matched whole, so a ">" inside quotes does not end
            ' the tag. Other characters are matched one at a time, so a "<" that no ">" follows
            ' fails without trying every way of splitting the text after it.
            Dim htmlTag As New Regex("<(?:[^>'""]|(['""]).*?\1)*>")
            Dim cleanText As String = htmlTag.Replace(htmlText, "")
            Return RemoveCartridgeReturns(cleanText)
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception, with the original kept as
            ' InnerException.
            Throw New Exception("HTML text is not valid. " + ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Measures in pixels using the label's own font, so the result changes when the font
    ''' changes.
    ''' </summary>
    Public Shared Function GetTextSize(ByVal text As String, ByRef theLabel As Label) As SizeF
        Dim g As Graphics = theLabel.CreateGraphics()
        Dim sizeF As SizeF = g.MeasureString(text, theLabel.Font)
        g.Dispose()
        Return sizeF
    End Function

    'This function figures out where to cut off the text based on the label
    'size of where the text will be placed.
    'It returns the string truncated so its less that the width of the label
    'It figures out the width of the string by measuring the screen size 
    'it takes to print it, which depends on the font, style and size of the
    'font.
    'If the function has to truncate anything, it appends on an elipse so
    'you know something was truncated
    Public Shared Function FitTextToLabel(ByVal text As String, ByRef theLabel As Label, Optional ByVal offset As Integer = 0) As String
        ' Room is kept for "..." and offset. For example, a 100-pixel label with offset 10 and
        ' dots 12 wide leaves 78 pixels for the text.
        Dim dotSize As Integer = CType(GetTextSize("...", theLabel).Width, Integer)
        'figure out how wide the text is
        Dim textSize As SizeF = GetTextSize(text, theLabel)

        'see if the text is wider than the label
        If textSize.Width > theLabel.Width - offset - dotSize Then 'if so, then we need to figure out where to cut it off
            'find out where to chop off the extra letters so it fits
            While text <> "" And textSize.Width > theLabel.Width - offset - dotSize 'this is a linear search (we can speed 
                text = text.Remove(text.Length - 1, 1)                              ' it up later if we need to) 
                textSize = GetTextSize(text, theLabel)
            End While
            ' If every character had to be removed, the result is "..." alone.
            text = text + "..." 'indicate here is an elipse
        End If

        'return the text, possibly truncated
        Return text
    End Function

    ''' <summary>
    ''' Drops exactly one character when the text ends with lastChar, whatever lastChar's
    ''' length. Nothing gives "".
    ''' </summary>
    Public Shared Function RemoveLastChar(ByVal originalText As String, ByVal lastChar As String) As String
        If originalText Is Nothing Then
            Return ""
        End If
        If originalText.EndsWith(lastChar) Then
            originalText = originalText.Substring(0, originalText.Length - 1)
        End If
        Return originalText
    End Function

    Public Shared Function N2B(ByVal myString As String) As String
        Return NothingToBlank(myString)
    End Function

    Public Shared Function NothingToBlank(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value
    End Function
End Class

<TestFixture()> Public Class TextUtilTest

    <Test()> Public Sub testIsBlank()
        Assert.IsTrue(TextUtil.IsBlank(""))
        Assert.IsTrue(TextUtil.IsBlank(" "))
        Assert.IsTrue(TextUtil.IsBlank("  "))
        Assert.IsFalse(TextUtil.IsBlank("a"))
        Assert.IsFalse(TextUtil.IsBlank(" a"))
        Assert.IsFalse(TextUtil.IsBlank("a "))
        Assert.IsFalse(TextUtil.IsBlank(" a "))
    End Sub

    <Test()> Public Sub testRemoveCarriageReturns()
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns(vbCrLf), "")
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns(vbCrLf + "A"), "A")
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns("A" + vbCrLf), "A")
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns(vbCrLf + "A" + vbCrLf), "A")
    End Sub

    <Test(), Timeout(10000)> Public Sub testRemoveAllHTML()
        ' Comments are stripped before tags and both line breaks are dropped, which leaves
        ' only "asdf".
        Assert.AreEqual(TextUtil.RemoveAllHTML(vbCrLf + "<html>asdf</html>" + vbCrLf + "<!--comments-->"), "asdf")
        ' A lone "<" that no ">" closes is kept as text.
        Assert.AreEqual("1 < 2 and 3 is more than 2 and than 1", TextUtil.RemoveAllHTML("1 < 2 and 3 is more than 2 and than 1"))
    End Sub

    <Test()> Public Sub testN2B()
        Assert.AreEqual(TextUtil.N2B(Nothing), "")
        Assert.AreEqual(TextUtil.N2B(""), "")
        Assert.AreEqual(TextUtil.N2B("asdf"), "asdf")
    End Sub

    <Test()> Public Sub testRemoveLastChar()
        Assert.AreEqual(TextUtil.RemoveLastChar("", "\"), "")
        Assert.AreEqual(TextUtil.RemoveLastChar("\", "\"), "")
        Assert.AreEqual(TextUtil.RemoveLastChar("d:\", "\"), "d:")
        Assert.AreEqual(TextUtil.RemoveLastChar("d:\program files\", "\"), "d:\program files")
        Assert.AreEqual(TextUtil.RemoveLastChar(Nothing, "\"), "")
    End Sub

End Class
