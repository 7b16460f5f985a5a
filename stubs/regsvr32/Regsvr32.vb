''' <summary>
''' Stand-in for Windows' regsvr32.exe, which UpdateAgent starts for each REGISTER line of a patch:
''' there is no COM registration here, so it reports the file it was asked to register, and fails
''' when that file does not exist. Usage: regsvr32.exe [/s] FILE
''' </summary>
Module Regsvr32
    Function Main(ByVal args As String()) As Integer
        Dim file As String = args(args.Length - 1).Replace("\"c, "/"c)
        If Not IO.File.Exists(file) Then
            Console.Error.WriteLine("regsvr32: " & file & " was not found.")
            Return 1
        End If
        Console.WriteLine("regsvr32: registered " & file)
        Return 0
    End Function
End Module
