''' <summary>
''' UpdateAgent [AppTitle]: patches that application, or with no title every application on the
''' update server that is installed here, in a small progress window that ends by itself.
''' </summary>
Module Program
    <STAThread()> Sub Main(ByVal args As String())
        Dim progress As New SharedCode.FormSimpleMsg
        progress.Title = "UpdateAgent"
        ' Mono keeps the outer size from before the caption was set and takes the title bar out
        ' of the client area, so the label would be cut off: keep the designed client size.
        progress.ClientSize = progress.ClientSize
        progress.Show()
        Try
            If args.Length > 0 Then
                Util.patchApplication(args(0), CType(progress.Controls("lblMessage"), Label))
            Else
                progress.Message = "Patching the installed applications ..."
                Application.DoEvents()
                Util.patchApplications()
            End If
            If Util.patchesApplied Then
                progress.Message = "Patches were applied."
            Else
                progress.Message = "No patch was needed."
            End If
            Application.DoEvents()
            Threading.Thread.Sleep(2000)
        Catch ex As Exception
            SharedCode.ErrorHandling.DisplayError.ShowError("UpdateAgent", My.Application.Info.Version.ToString, "Patching failed.", ex.Message, ex, progress)
        End Try
        progress.Close()
    End Sub
End Module
