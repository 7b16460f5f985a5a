Imports System.Runtime.InteropServices

''' <summary>
''' Stand-in for Word's COM class "Word.Application.11", which is not to be had here. CreateObject
''' finds it by its ProgId among the assemblies beside the caller; like Word, each instance starts
''' its own WINWORD process (the idle program beside this assembly).
''' </summary>
<ProgId("Word.Application.11")>
Public Class WordApplication
    Public Sub New()
        Process.Start(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(WordApplication).Assembly.Location), "WINWORD"))
    End Sub
End Class
