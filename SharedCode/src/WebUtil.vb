Imports System
Imports System.Net
Imports System.IO
Imports System.Text
Imports NUnit.Framework

Public Class WebUtil
    ''' <summary>
    ''' Gets a webpage and returns it as a string. Times out after timeout milliseconds
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="timeout"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHTTPPage(ByVal url As String, Optional ByVal timeout As Integer = 30000) As String
        Dim request As HttpWebRequest
        Dim responseGet As HttpWebResponse = Nothing
        Dim sr As StreamReader = Nothing

        ' Only WebException is wrapped. Any other exception passes through unchanged.
        Try
            ' Only http and https URLs give an HttpWebRequest. Other schemes fail this
            ' implicit cast instead of raising WebException.
            request = WebRequest.Create(url)
            request.Timeout = timeout
            responseGet = CType(request.GetResponse(), HttpWebResponse)

            ' The body is decoded as ASCII whatever charset the server sends.
            sr = New StreamReader(responseGet.GetResponseStream(), System.Text.Encoding.ASCII)
            ' Finally still runs after Return, so the reader and the response are closed once
            ' the text has been read.
            Return sr.ReadToEnd()

        Catch e As WebException
            'Throw a more specific error to the user wwhile preserving the original error
            Throw New WebException("Unexpected Web Error while getting web page from the server. " + e.Message, e)
        Finally
            'make sure that all open streams of resources get closed
            If sr IsNot Nothing Then
                sr.Close()
            End If
            If responseGet IsNot Nothing Then
                responseGet.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Takes a url such as https://www.example.com/blah/blah and returns https://www.example.com
    ''' </summary>
    ''' <param name="URL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExtractServerFromURL(ByVal URL As String) As String
        Dim firstIndex As Integer = URL.IndexOf("/")
        ' A URL that starts with "/" or has no "/" at all comes back unchanged.
        If firstIndex > 0 Then
            If URL.Substring(firstIndex).StartsWith("//") Then
                firstIndex = URL.IndexOf("/", firstIndex + 2)
            End If
            ' When no path follows the host, the whole URL is the server.
            If firstIndex = -1 Then
                Return URL
            End If
            Return URL.Substring(0, firstIndex)
        Else
            Return URL
        End If
    End Function


    ''' <summary>
    ''' Gets the headers and returns it back as a string. Times out after timeout milliseconds
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="timeout"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHTTPHeader(ByVal url As String, ByVal header As String, Optional ByVal timeout As Integer = 30000) As String
        Dim request As WebRequest
        Dim response As WebResponse = Nothing
        ' The Uri is built outside the Try, so a malformed url throws UriFormatException
        ' without being wrapped.
        Dim requestUri As Uri = New Uri(url)

        Try
            request = WebRequest.Create(requestUri)
            request.Timeout = timeout
            response = request.GetResponse()

            ' Returns Nothing when the header is absent. The body is never read.
            Return response.Headers.Get(header)

        Catch e As WebException
            'Throw a more specific error to the user while preserving the original error
            Throw New WebException("Unexpected Web Error while getting http header from server. " + e.Message, e)
        Finally
            'make sure that all open streams of resources get closed
            If response IsNot Nothing Then
                response.Close()
            End If
        End Try
    End Function

End Class

<TestFixture()> Public Class WebUtilTest
    <Test()> Public Sub testExtractServerFromURL()
        Dim result As String = WebUtil.ExtractServerFromURL("https://webservice1.ixnelia.com/transcription-1.2/hello")
        Assert.AreEqual(result, "https://webservice1.ixnelia.com")
    End Sub

    <Explicit()>
    <Test()> Public Sub testGetHTTPPage()
        Assert.IsTrue(WebUtil.GetHTTPPage("http://www.ixnelia.com").Length > 0)
    End Sub

    <Explicit()>
    <Test()> Public Sub testGetHTTPHeader()
        Dim header As Object = WebUtil.GetHTTPHeader("http://cujo.corp.ixnelia.com/jezebel/cluster.jsp?current.service=transcription-1.2", "service.url")
        Assert.IsTrue(header.Equals("http://cujo.corp.ixnelia.com:8080/transcription-1.2/hello") Or header.Equals("http://cujo.corp.ixnelia.com:8081/transcription-1.2/hello"))
    End Sub

    <ExpectedException(GetType(WebException)), Test()> Public Sub testClusterNotAccessible()
        ' -1 means no timeout, so the expected WebException comes from the host that cannot be
        ' resolved.
        WebUtil.GetHTTPPage("http://thishost_does_not_exist", -1)
    End Sub
End Class
