Imports SharedCode.FileUtil
Imports SharedCode.RegistryUtil
Imports SharedCode.ConnectionSettingsUtil
Imports SharedCode.UpdateAgentUtil

Public Class Util

    ''' <summary>
    ''' Raised by applyPatch only for a patch that is actually applied, in the order
    ''' downloadingPatchBegin, downloadingPatchFinish, applyingPatchBegin, applyingPatchFinish. A
    ''' skipped patch raises none of them.
    ''' </summary>
    Public Shared Event applyingPatchFinish()
    Public Shared Event applyingPatchBegin()
    Public Shared Event downloadingPatchFinish()
    Public Shared Event downloadingPatchBegin()

    ''' <summary>
    ''' Holds every status text passed through updateLabel. It is shared across all calls and keeps
    ''' growing until clearMessages replaces it.
    ''' </summary>
    Private Shared messages As New Collection
    ''' <summary>
    ''' Set to True as soon as any patch turns out to be needed. Nothing in this class sets it back
    ''' to False.
    ''' </summary>
    Public Shared patchesApplied As Boolean

    Private Shared Sub sleep(Optional ByVal milliseconds As Integer = 200)
        Threading.Thread.Sleep(milliseconds)
    End Sub
    Public Shared Sub patchApplication(ByVal appTitle As String)
        ' Passes a label that is never shown, so status text is still logged and collected when
        ' there is no form.
        patchApplication(appTitle, New Label)
    End Sub
    ''' <summary>
    ''' Besides setting the label text, this writes to debug output, the message list and the event
    ''' log. DoEvents lets the form repaint during this blocking run, and the pause (200 ms by
    ''' default) keeps each message visible.
    ''' </summary>
    Private Shared Sub updateLabel(ByRef theLabel As Label, ByVal message As String)
        Debug.WriteLine(message)
        addMessage(message)
        theLabel.Text = message
        SharedCode.Log.logEvent(message)
        Application.DoEvents()
        sleep()
    End Sub
    Public Shared Sub patchApplication(ByVal appTitle As String, ByRef theLabel As Label)
        ' The title must be listed on the server and must have a non-empty installed version.
        ' Otherwise UnknownApp or AppNotInstalled is thrown.
        Dim appList As ArrayList = getAvailableServerApplications()
        If appList.Contains(appTitle) Then
            updateLabel(theLabel, "Checking for " & appTitle & " installation ...")
            Dim appVersion As String = getInstallationVersion(appTitle)
            If Len(appVersion) > 0 Then
                updateLabel(theLabel, "Found version " & appVersion & " of " & appTitle & " ...")
                applyNeededPatches(appTitle, getInstallationDirectory(appTitle), appVersion, theLabel)
            Else
                Throw New ProjectExceptions.AppNotInstalled(appTitle)
            End If
        Else
            Throw New ProjectExceptions.UnknownApp(appTitle)
        End If
    End Sub
    Public Shared Sub patchApplications()
        ' Only titles with a non-empty installed version are patched, so apps that are not
        ' installed are skipped instead of raising AppNotInstalled.
        For Each appTitle As String In getAvailableApplications()
            If Len(getInstallationVersion(appTitle)) > 0 Then patchApplication(appTitle)
        Next
    End Sub
    Private Shared Function getPatch(ByVal filename As String) As Byte()
        Return getFile(filename, JezebelClusterURL)
    End Function
    Private Shared Function getAvailableApplications() As Collection
        ' Reads the same applications.txt as getAvailableServerApplications and returns it as a
        ' Collection rather than an ArrayList.
        Return getCollection(New IO.MemoryStream(getFile("applications.txt", JezebelClusterURL)))
    End Function
    Private Shared Function getAvailableServerApplications() As ArrayList
        Return getArrayList(New IO.MemoryStream(getFile("applications.txt", JezebelClusterURL)))
    End Function

    Private Shared Sub applyPatch(ByRef appTitle As Object, ByRef appPath As String, ByRef appVersion As String, ByRef patchversion As Object, ByRef theLabel As Label)
        If isPatchNeeded(appVersion, patchversion) Then
            patchesApplied = True
            updateLabel(theLabel, "Applying patch " & patchversion & "...")
            Dim scriptName As String = "patch.sc"
            updateLabel(theLabel, "Downloading patch " & patchversion & "...")

            RaiseEvent downloadingPatchBegin()

            ' The archive name is the title and version joined by a hyphen. For example, "Editor"
            ' with patch "1.2" gives "Editor-1.2.zip".
            Dim patchZipFile As Byte() = getPatch(appTitle & "-" & patchversion & ".zip")

            RaiseEvent downloadingPatchFinish()

            Dim scriptBytes As Byte() = SharedCode.ZipUtil.getZipEntry(patchZipFile, scriptName)
            If scriptBytes Is Nothing Then Throw New ProjectExceptions.ZipEntryNotFound(scriptName)

            Dim ms As New IO.MemoryStream(scriptBytes)

            Dim sr As New IO.StreamReader(ms, System.Text.Encoding.ASCII)

            ' Moves the reader to the start of the script before reading it line by line.
            sr.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            RaiseEvent applyingPatchBegin()
            While sr.Peek > -1
                Dim token As String = sr.ReadLine
                Console.WriteLine(token)
                ' Substring(5) drops "COPY " (four letters and a space), so "COPY bin\a.dll" names
                ' "bin\a.dll". Lines that start with neither keyword are ignored.
                If token.StartsWith("COPY") Then
                    Dim content As Byte() = SharedCode.ZipUtil.getZipEntry(patchZipFile, token.Substring(5))
                    If content Is Nothing Then
                        Throw New Exception("File " & token.Substring(5) & " was not found in patch.")
                    ElseIf Not isInsideFolder(appPath, appPath & "\" & token.Substring(5)) Then
                        Throw New Exception("File " & token.Substring(5) & " is outside the installation folder.")
                    Else
                        updateLabel(theLabel, "Copying " & appPath & "\" & token.Substring(5) & " ...")
                        WriteFile(appPath & "\" & token.Substring(5), content)
                    End If
                ElseIf token.StartsWith("REGISTER") Then
                    ' REGISTER paths resolve against getInstallationDirectory rather than appPath.
                    ' Substring(9) drops "REGISTER ".
                    If Not isInsideFolder(getInstallationDirectory(appTitle), getInstallationDirectory(appTitle) & "\" & token.Substring(9)) Then
                        Throw New Exception("File " & token.Substring(9) & " is outside the installation folder.")
                    End If
                    updateLabel(theLabel, "Registering  " & getInstallationDirectory(appTitle) & "\" & token.Substring(9) & " ...")
                    ' /s runs regsvr32 silently, and the quotes keep a path with spaces as one
                    ' argument.
                    Dim comargs As String = "/s """ & getInstallationDirectory(appTitle) & "\" & token.Substring(9) & """"
                    ' The version is recorded only once regsvr32 has ended with success.
                    Using p As Process = Process.Start("regsvr32.exe", comargs)
                        p.WaitForExit()
                        If p.ExitCode <> 0 Then Throw New Exception("File " & token.Substring(9) & " could not be registered.")
                    End Using
                End If
            End While

            sr.Close()

            ' This is reached only when every script line succeeded. Any exception above leaves
            ' the previously recorded version in place.
            registerVersion(appTitle, patchversion)

            RaiseEvent applyingPatchFinish()

        Else
            updateLabel(theLabel, "Skipping patch " & patchversion & "..")
        End If
    End Sub
    Private Shared Function isInsideFolder(ByVal baseFolder As String, ByVal target As String) As Boolean
        ' The trailing backslash stops "C:\App" from matching "C:\AppOld\x". GetFullPath resolves
        ' ".." first, so "C:\App\..\Other\x.dll" becomes "C:\Other\x.dll", which does not start
        ' with "C:\App\" and returns False.
        Dim basePath As String = IO.Path.GetFullPath(baseFolder & "\")
        Dim fullPath As String = IO.Path.GetFullPath(target)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function
    Private Shared Sub applyNeededPatches(ByRef appTitle As Object, ByRef appPath As String, ByRef appVersion As String, ByRef theLabel As Label)
        ' Patches are considered in the order the server's list gives them. Each one is checked
        ' against the same appVersion.
        For Each patchversion As Object In getPatchList(appTitle, JezebelClusterURL)
            ' A blank line in the patch list names no version.
            If patchversion <> "" Then applyPatch(appTitle, appPath, appVersion, patchversion, theLabel)
        Next
    End Sub
    Private Shared Sub addMessage(ByRef newMessage As String)
        messages.Add(newMessage)
    End Sub
    Public Shared Function getMessages() As Collection
        Return messages
    End Function
    Public Shared Sub clearMessages()
        ' Assigns a new Collection instead of emptying the old one, so a collection returned
        ' earlier by getMessages keeps its old messages.
        messages = New Collection
    End Sub
    Public Shared Function FileExists(ByVal FileFullPath As String) As Boolean
        ' An empty path returns False before FileInfo is built, since FileInfo rejects an empty
        ' string.
        If FileFullPath = "" Then Return False
        Dim file As New System.IO.FileInfo(FileFullPath)
        Return file.Exists
    End Function
End Class
