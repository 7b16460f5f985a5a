Imports System.Net

''' <summary>
''' Stand-in for the maker's update server, which is not to be had here: it serves the files of one
''' folder over HTTP on 127.0.0.1. "...cluster.jsp?appComponent=updateAgent&amp;file=NAME" answers
''' the bytes of NAME with the "valid" header that FileUtil.GetFileFromWeb requires, or 404
''' without it; any other path answers the file of that name as a plain web page.
''' Usage: UpdateServer.exe FOLDER [PORT], the port 8642 by default.
''' </summary>
Public Class Server
    Private ReadOnly folder As String
    Private ReadOnly listener As New HttpListener

    Public Shared Sub Main(ByVal args As String())
        Dim prefix As String = "http://127.0.0.1:" & If(args.Length > 1, args(1), "8642") & "/"
        Call New Server(args(0), prefix).Start()
        Console.WriteLine("Serving " & args(0) & " at " & prefix)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(ByVal folder As String, ByVal prefix As String)
        Me.folder = folder
        listener.Prefixes.Add(prefix)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim listening As New Threading.Thread(AddressOf Listen)
        listening.IsBackground = True
        listening.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Listen()
        Try
            While True
                Answer(listener.GetContext())
            End While
        Catch ex As Exception When Not listener.IsListening
            ' Stop closed the listener.
        End Try
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim response As HttpListenerResponse = context.Response
        Dim updateAgentFile As Boolean = request.Url.AbsolutePath.EndsWith("/cluster.jsp") AndAlso request.QueryString("appComponent") = "updateAgent"
        Dim name As String = If(updateAgentFile, request.QueryString("file"), IO.Path.GetFileName(Uri.UnescapeDataString(request.Url.AbsolutePath)))
        Dim path As String = IO.Path.Combine(folder, If(name, ""))
        If name <> "" AndAlso IO.File.Exists(path) Then
            Dim bytes As Byte() = IO.File.ReadAllBytes(path)
            If updateAgentFile Then response.AddHeader("valid", "true")
            response.ContentLength64 = bytes.Length
            response.OutputStream.Write(bytes, 0, bytes.Length)
        Else
            response.StatusCode = 404
        End If
        Console.WriteLine(response.StatusCode & " " & request.RawUrl)
        response.Close()
    End Sub
End Class
