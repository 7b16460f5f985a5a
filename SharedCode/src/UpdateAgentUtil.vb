' Checks an update server for newer versions of an application and records installed versions in
' the registry. A patch list is fetched as a text file through FileUtil and wrapped in a
' MemoryStream. getCollection splits it into lines, and calculateLong turns each line and the
' installed version into one number so they can be compared. Values are kept under a
' per-application Installation key in LocalMachine, which registerApplication writes and the two
' getters read back.
Imports System.Text
Imports System.IO

Public Class UpdateAgentUtil
    Enum UpdateType
        Undefined = 0
        Manual = 1
        Automatic = 2
    End Enum

    ''' <summary>
    ''' Shared by every caller in the process, so a change applies to all later getFile calls.
    ''' </summary>
    Private Shared _webConnTimeOut As Integer = 30000
    Public Shared Property WebConnTimeOut() As Integer
        Get
            Return _webConnTimeOut
        End Get
        Set(ByVal Value As Integer)
            _webConnTimeOut = Value
        End Set
    End Property

    'gets the patchList from the specified update server
    'then computes if installedVersion is less than any patchVersion
    'returns true if a patch is available
    Public Shared Function isPatchAvailable(ByVal appTitle As String, ByVal installedVersion As String, ByVal serverURI As String) As Boolean
        Dim patchList As Collection = getPatchList(appTitle, serverURI)

        ' An empty list gives False. A single newer line is enough for True; blank lines are passed
        ' over.
        For Each patchVersion As Object In patchList
            ' Lines are compared numerically, so "1.2.20" beats "1.2.3"; a non-blank line without
            ' two dots makes calculateLong raise an error.
            If patchVersion <> "" AndAlso calculateLong(installedVersion) < calculateLong(patchVersion) Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Shared Function getPatchList(ByRef appTitle As String, ByVal serverURI As String) As Collection
        Return getCollection(New MemoryStream((getFile(appTitle + ".txt", serverURI))))
    End Function

    Public Shared Function getFile(ByVal filename As String, ByVal serverURI As String) As Byte()
        ' serverURI is joined by plain concatenation, so it must already end with a slash for the
        ' query page to resolve.
        Return FileUtil.GetFileFromWeb(serverURI + "cluster.jsp?appComponent=updateAgent&file=" + filename, _webConnTimeOut)
    End Function

    Public Shared Function getCollection(ByVal stream As Stream) As Collection
        Dim myCollection As New Collection
        Dim sr As New StreamReader(stream, System.Text.Encoding.ASCII)
        Dim line As String
        ' Rewinding means the whole stream is read even if its position was moved; a stream that
        ' cannot seek throws here.
        sr.BaseStream.Seek(0, SeekOrigin.Begin)
        While sr.Peek > -1
            line = sr.ReadLine
            ' Empty lines are kept as empty strings, which is why isPatchAvailable skips them.
            myCollection.Add(line)
        End While
        sr.Close()

        Return myCollection
    End Function

    Public Shared Function getArrayList(ByVal stream As Stream) As ArrayList
        Dim myArrayList As New ArrayList()
        Dim sr As New StreamReader(stream, System.Text.Encoding.ASCII)
        Dim line As String
        sr.BaseStream.Seek(0, SeekOrigin.Begin)
        While sr.Peek > -1
            line = sr.ReadLine
            myArrayList.Add(line)
        End While
        sr.Close()

        Return myArrayList
    End Function

    Public Shared Sub registerVersion(ByVal applicationName As String, ByVal applicationVersion As String)
        RegistryUtil.SetValue("SOFTWARE\IxneLia\" + applicationName + "\Installation", "Version", applicationVersion, RegistryUtil.AccessType.LocalMachine)
    End Sub

    Public Shared Sub registerApplication(ByVal applicationName As String, ByVal applicationVersion As String)
        registerVersion(applicationName, applicationVersion)

        ' Location is the file of the assembly that contains this class, not necessarily the
        ' running executable.
        Dim directory As String = Reflection.Assembly.GetExecutingAssembly.Location
        directory = FileUtil.GetFilePath(directory) 'get the directory of the currently running executable
        RegistryUtil.SetValue("SOFTWARE\IxneLia\" + applicationName + "\Installation", "Directory", directory, RegistryUtil.AccessType.LocalMachine)
    End Sub

    Public Shared Function getInstallationVersion(ByVal appTitle As String) As String
        Return RegistryUtil.GetValue("SOFTWARE\IxneLia\" + appTitle + "\Installation", "Version")
    End Function

    Public Shared Function getInstallationDirectory(ByVal appTitle As String) As String
        Return RegistryUtil.GetValue("SOFTWARE\IxneLia\" + appTitle + "\Installation", "Directory")
    End Function

    ' Returns true if the update agent should update the software automatically.
    Public Shared Function isPatchNeeded(ByRef installedVersion As String, ByRef patchversion As String) As Boolean
        'if the major versions are different
        Dim installedMajorVersion As String = installedVersion.Substring(0, installedVersion.IndexOf("."))      'get the major version
        ' Text before the first dot is compared as strings, so "1" and "01" count as different
        ' majors; a version with no dot makes Substring throw.
        Dim patchMajorVersion As String = patchversion.Substring(0, patchversion.IndexOf("."))      'get the major version
        If Not installedMajorVersion.Equals(patchMajorVersion) Then
            Return False
        End If

        'if the patch version is newer, then you need it
        Return calculateLong(installedVersion) < calculateLong(patchversion)
    End Function

    Public Shared Function calculateLong(ByRef versionString As Object) As Long
        Dim position As Short
        Dim tempString As Object
        tempString = versionString
        ' With no dot, position is 0 and Left gets a length of -1, which raises an error.
        position = InStr(tempString, ".")
        ' Major is weighted by 1,000,000,000 and minor by 1,000,000, then the build is added:
        ' "1.2.20" gives 1,002,000,020. Ordering holds only while minor stays below 1000 and build
        ' below 1,000,000.
        calculateLong = 1000000000 * CDbl(Left(tempString, position - 1))
        tempString = Mid(tempString, position + 1)
        position = InStr(tempString, ".")
        calculateLong = calculateLong + 1000000 * CDbl(Left(tempString, position - 1))
        tempString = Mid(tempString, position + 1)
        ' Left with the full length returns the rest unchanged, so this adds whatever follows the
        ' second dot; CDbl fails if that text is not numeric.
        calculateLong = calculateLong + CDbl(Left(tempString, Len(tempString)))
    End Function
End Class
