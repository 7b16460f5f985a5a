''' <summary>
''' SharedCode used as an installed application uses it. Example.exe NAME VERSION registers this
''' folder as the installation of NAME at VERSION, so that UpdateAgent can patch it, then shows the
''' product registration dialog, which keeps Name and Company in this folder's program.ini.
''' </summary>
Module Example
    <STAThread()> Sub Main(ByVal args As String())
        UpdateAgentUtil.registerApplication(args(0), args(1))
        Console.WriteLine(args(0) & " " & UpdateAgentUtil.getInstallationVersion(args(0)) & " is installed in " & UpdateAgentUtil.getInstallationDirectory(args(0)))

        Dim registration As New ProductRegistration.Form
        registration.ApplicationName = args(0)
        registration.ShowDialog()
        Console.WriteLine("Registered to " & ProductRegistration.RegistrationInfo.Name & ", " & ProductRegistration.RegistrationInfo.Company)
    End Sub
End Module
