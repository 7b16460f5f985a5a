Option Strict On

Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Net

''' <summary>
''' Shared helpers for temp names, hashing, file and path handling, and downloads. Methods keep no
''' state apart from the lock used by GetFilesInFolder.
''' </summary>
Public Class FileUtil

    ''' <summary>
    ''' Generates a directory in the specified path with the long value
    ''' of DateTime.Now.Ticks as its name.
    ''' </summary>
    ''' <param name="path">Path for temp directory without backslash</param>
    Public Shared Function GenerateTempDirectory(ByVal path As String) As String
        ' The name is the tick count at call time. CreateDirectory does not fail on an existing
        ' folder, so two calls within the same tick return the same folder.
        path = IO.Path.Combine(path, "" & DateTime.Now.Ticks)
        Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>
    ''' Held by GetFilesInFolder so that concurrent callers sharing one ignore Hashtable do not add
    ''' to it at the same time.
    ''' </summary>
    Public Shared _getFilesInFolderLock As New Object

    ''' <summary>
    ''' Generates a temp filename based on the current ticks value for DateTime.Now 
    ''' This call inspects the directory for duplicate values and sleeps for 100 msec
    ''' if a match is found.  Returns when a match can't be found.  Will throw an
    ''' exception when a unique name cannot be calculated via ten iterations.
    ''' </summary>
    ''' <param name="path">Path for new file without backslash</param>
    ''' <param name="prefix">String to attach to the beginning of the filename</param>
    ''' <param name="extension">File extension w/o the period</param>
    Public Shared Function GenerateTempFilename(ByVal path As String, ByVal prefix As String, ByVal extension As String) As String
        Dim returnFilename As String
        Dim iteration As Short

        ' Stops at the first name not on disk, or after 10 collisions. The name is only returned;
        ' no file is created here.
        Do Until ((returnFilename IsNot Nothing) Or (iteration >= 10))
            Dim tempFilename As String = IO.Path.Combine(path, prefix & DateTime.Now.Ticks & "." & extension)
            If (File.Exists(tempFilename) = False) Then
                returnFilename = tempFilename
            Else
                iteration += 1S
                ' A tick is 100 ns, so the 100 ms wait moves Ticks on by about 1,000,000 and gives
                ' a new candidate name.
                Threading.Thread.Sleep(100)
            End If
        Loop

        If (returnFilename Is Nothing) Then
            Throw New Exception("Could not calculate a unique filename for " & path)
        End If

        Return returnFilename
    End Function

    Public Shared Sub makeTestFile(ByVal filename As String, ByVal megabytes As Short)
        Dim index As Integer
        ' The size is computed as Integer: 1 MB gives 1,048,576 bytes. Values from 2048 up
        ' overflow.
        Dim bytes(megabytes * 1024 * 1024 - 1) As Byte
        For index = 0 To bytes.Length - 1
            ' Byte values cycle 0 to 254, so 255 never appears.
            bytes(index) = CByte(index Mod 255)
        Next
        WriteFile(filename, bytes)
    End Sub


    Public Shared Sub EmtpyDirectory(ByVal directoryName As String)
        EmptyDirectory(directoryName)
    End Sub

    ''' <summary>
    ''' Deletes all files in the specified directory.
    ''' </summary>
    ''' <param name="directoryName">String</param>
    Public Shared Sub EmptyDirectory(ByVal directoryName As String)

        'confirm that directory exists first
        If (Directory.Exists(directoryName) = False) Then
            Throw New Exception("Directory does not exist: " & directoryName)
        End If

        Dim itemName As String
        ' Only files directly in the folder are deleted; subfolders and their contents stay.
        Dim itemNames As String() = Directory.GetFiles(directoryName)

        For Each itemName In itemNames
            ' If one delete throws, for example on a read-only file, the files after it are left
            ' in place.
            File.Delete(itemName)
        Next

    End Sub

    Private Shared Function ByteArrayToString(ByVal arrInput() As Byte) As String
        Dim index As Integer
        Dim sb As New StringBuilder(arrInput.Length)
        For index = 0 To arrInput.Length - 1
            ' Each byte becomes two uppercase hex digits, so SHA1 (20 bytes) gives 40 characters
            ' and MD5 (16 bytes) gives 32.
            sb.Append(arrInput(index).ToString("X2"))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns a string representing the hash calculated for the specified file.
    ''' The file hash is calculated with the SHA1 algorithm.
    ''' </summary>
    ''' <param name="filename">Filename</param>
    ''' <returns>String</returns>
    Public Shared Function GetFileHash(ByVal filename As String) As String
        Return GetFileHash(filename, New SHA1CryptoServiceProvider)
    End Function

    ''' <summary>
    ''' Returns a string representing the hash calculated for the specified file.
    ''' The file hash is calculated with the MD5 algorithm.
    ''' </summary>
    ''' <param name="filename">Filename</param>
    ''' <returns>String</returns>
    Public Shared Function GetFileHashMD5(ByVal filename As String) As String
        Return GetFileHash(filename, New MD5CryptoServiceProvider)
    End Function

    Private Shared Function GetFileHash(ByVal filename As String, ByVal algorithm As HashAlgorithm) As String
        Dim hashStream As FileStream
        Dim bytes() As Byte
        Try
            ' FileMode.Open throws if the file does not exist.
            hashStream = New FileStream(filename, FileMode.Open, FileAccess.Read)
            bytes = algorithm.ComputeHash(hashStream)
        Finally
            ' The stream is closed even when hashing throws.
            If hashStream IsNot Nothing Then hashStream.Close()
        End Try
        Return ByteArrayToString(bytes)
    End Function

    ''' <summary>
    ''' Replaces 1 or more bytes in a file with the specified value.
    ''' </summary>
    ''' <param name="filename">Filename</param>
    ''' <param name="index">Integer</param>
    ''' <param name="newValue">Integer</param>
    ''' <param name="numBytesToReplace">Integer</param>
    Public Shared Sub ReplaceByte(ByVal filename As String, ByVal index As Short, ByVal newValue As Short, ByVal numBytesToReplace As Short)
        Dim bytes() As Byte = ReadFile(filename)
        ' If the range would run past the end of the file, nothing is written and no error is
        ' raised.
        If (index + numBytesToReplace > bytes.Length) Then
        Else
            Dim currIndex As Short
            For currIndex = 0 To numBytesToReplace - 1S
                ' CByte throws OverflowException when newValue is outside 0 to 255.
                bytes(index + currIndex) = CByte(newValue)
            Next
            WriteFile(filename, bytes)
        End If
    End Sub

    ''' <summary>
    ''' Returns the contents of a file as an array of bytes.
    ''' </summary>
    ''' <param name="filename">Filename</param>
    ''' <returns>Array of bytes</returns>
    Public Shared Function ReadFile(ByVal filename As String) As Byte()
        Dim inputStream As FileStream = File.OpenRead(filename)
        Dim binReader As BinaryReader
        binReader = New BinaryReader(inputStream)
        ' CInt fails for files larger than Integer.MaxValue bytes, so this reads files under 2 GB
        ' only.
        Dim data As Byte() = binReader.ReadBytes(CInt(inputStream.Length))
        binReader.Close()
        inputStream.Close()
        Return data
    End Function

    ''' <summary>
    ''' Overwrites the specified file with the array of bytes,
    ''' If no file already exists with this filename it will be created.
    ''' </summary>
    ''' <param name="filename">Filename</param>
    ''' <param name="bytes">Array of bytes</param>
    Public Shared Sub WriteFile(ByRef filename As String, ByRef bytes() As Byte)
        If File.Exists(filename) Then
            ' Setting only Archive clears ReadOnly and Hidden. File.Create refuses to overwrite a
            ' file that has either of these.
            File.SetAttributes(filename, FileAttributes.Archive)
        End If
        Dim outputStream As FileStream = File.Create(filename)
        Dim binWriter As New BinaryWriter(outputStream)
        Try
            binWriter.Write(bytes)
        Finally
            ' Also closes the file when the write fails.
            binWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the size of the file specified by the name parameter as an integer.
    ''' </summary>
    ''' <param name="name">Filename</param>
    ''' <returns>Integer</returns>
    Public Shared Function FileSize(ByVal Name As String) As Integer
        Dim fInfo As New FileInfo(Name)
        ' Throws FileNotFoundException for a missing file, and CInt overflows above 2 GB.
        Return CInt(fInfo.Length)
    End Function

    ''' <summary>
    ''' Helper function that attempts to open the specified filepath with
    ''' FileAccess.Write permission.  If the file cannot be opened this
    ''' function assumes that either the file is locked by another process or
    ''' exclusive access is not granted to this NT user/group.
    ''' </summary>
    Public Shared Function IsLocked(ByVal filepath As String) As Boolean
        If Not FileExists(filepath) Then
            Throw New FileNotFoundException("Cannot call isLocked when a file does not exist: " & filepath)
        End If
        Try
            ' Append opens the file without truncating it, and FileShare.None needs exclusive
            ' access. Success therefore proves no other handle is open, and the contents are left
            ' unchanged.
            Dim theStream As FileStream = File.Open(filepath, FileMode.Append, FileAccess.Write, FileShare.None)
            'File exists and is not locked / no exclusive access
            theStream.Close()
            Return False
        Catch ex As FileNotFoundException
            ' The file vanished between the check above and the open. This is reported as missing,
            ' not as locked.
            Throw New FileNotFoundException("Unable to check whether file " & filepath & " is locked because it does not exist.", ex)
        Catch ex As Exception
            Return True  'File is locked or exclusive access not granted
        End Try
    End Function

    ''' <summary>
    ''' Makes the "File.Exists" function more null-friendly.
    ''' </summary>
    ''' <param name="FileFullPath">File path</param>
    ''' <returns>Boolean</returns>
    Public Shared Function FileExists(ByVal FileFullPath As String) As Boolean
        ' In Visual Basic, comparing with "" is also true for Nothing, so null and empty both
        ' return False.
        If FileFullPath = "" Then
            Return False
        Else
            Return File.Exists(FileFullPath)
        End If
    End Function

    ''' <summary>
    ''' Makes the "Directory.Exists" function more null-friendly.
    ''' </summary>
    ''' <param name="FolderPath">String</param>
    ''' <returns>Boolean</returns>
    Public Shared Function FolderExists(ByVal FolderPath As String) As Boolean
        If FolderPath = "" Then
            Return False
        Else
            Return Directory.Exists(FolderPath)
        End If
    End Function

    ''' <summary>
    ''' Removes the extension from a filename
    ''' </summary>
    ''' <param name="fileName">String</param>
    Public Shared Function RemoveExtension(ByVal fileName As String) As String
        If fileName = "" Then
            Return ""
        Else
            ' Throws when the name has no period, since LastIndexOf returns -1.
            Return fileName.Substring(0, fileName.LastIndexOf("."))
        End If
    End Function

    ''' <summary>
    ''' Get the extension from a filename
    ''' </summary>
    ''' <param name="filepath">String</param>
    ''' <return>String</return>
    Public Shared Function GetExtension(ByVal filepath As String) As String
        If filepath = Nothing Then
            Return ""
        Else
            ' The result keeps the period: "a.txt" gives ".txt". A name without a period throws.
            Return filepath.Substring(filepath.LastIndexOf("."))
        End If
    End Function

    ''' <summary>
    ''' Replaces slashes of any renegade kind and shade with normal
    ''' backslashes.
    ''' </summary>
    ''' <param name="documentFileName">String</param>
    ''' <returns>String</returns>
    Public Shared Function ScrubFileName(ByVal documentFileName As String) As String
        Dim returnFilename As String = documentFileName
        ' The order matters. Double slashes collapse first, so "a//b" becomes "a\b" and not
        ' "a\\b".
        returnFilename = returnFilename.Replace("//", "\")
        returnFilename = returnFilename.Replace("\\", "\")
        returnFilename = returnFilename.Replace("/", "\")
        Return returnFilename
    End Function

    ''' <summary>
    ''' Returns the filename without the path.
    ''' </summary>
    ''' <param name="PathFileName">String</param>
    ''' <returns>String</returns>
    Public Shared Function GetFileName(ByVal PathFileName As String) As String
        If PathFileName = "" Then
            Return ""
        Else
            Dim LastSlash As Integer = PathFileName.LastIndexOf("\")
            ' Only backslashes are looked for, and the input is not scrubbed. A lone backslash at
            ' index 0 returns the input unchanged, for example "\a.txt".
            If LastSlash > 0 Then
                Return PathFileName.Substring(LastSlash + 1)
            Else
                Return PathFileName
            End If
        End If
    End Function

    ''' <summary>
    ''' Given a full filepath, this function will return the file path
    ''' without the file name.
    ''' </summary>
    ''' <param name="PathFileName">String</param>
    ''' <returns>String</returns>
    Public Shared Function GetFilePath(ByVal PathFileName As String) As String
        If PathFileName = "" Then
            Return ""
        Else
            PathFileName = ScrubFileName(PathFileName)
            Dim LastSlash As Integer = PathFileName.LastIndexOf("\")
            ' "C:\dir\a.txt" gives "C:\dir" and "C:\a.txt" gives "C:". No backslash after index 0
            ' gives "".
            If LastSlash > 0 Then
                Return PathFileName.Substring(0, LastSlash)
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the parent folder name (only the immediate parent) of the given file.
    ''' </summary>
    ''' <param name="filepath">file to get parent folder name for</param>
    ''' <returns>String</returns>
    Public Shared Function GetParentFolder(ByVal filepath As String) As String
        Try
            Dim tempFileInfo As New FileInfo(filepath)
            ' FileInfo does not need the file to exist. "C:\dir\a.txt" gives "dir".
            Return tempFileInfo.Directory.Name
        Catch ex As FileNotFoundException
            Return ""
        End Try
    End Function

    Public Shared Function TrimFolderPath(ByVal folderpath As String, ByVal maxlength As Integer) As String
        If folderpath.Length <= maxlength Then Return folderpath
        ' The trailing backslash is stripped only once the path is known to be too long.
        If folderpath.EndsWith("\") Then folderpath = folderpath.Substring(0, folderpath.Length - 1)
        Dim lastFolderInPath As String = folderpath.Substring(folderpath.LastIndexOf("\") + 1)
        Debug.WriteLine("lastFolderInPath = " & lastFolderInPath)
        ' If the last folder alone is longer than maxlength, it is shown whole and the result
        ' exceeds maxlength.
        If lastFolderInPath.Length > maxlength Then Return "...\" & lastFolderInPath
        ' The result is maxlength + 3 characters. For example, "C:\projects\alpha\beta" with
        ' maxlength 10 gives "...alpha\beta".
        Return "..." & folderpath.Substring(folderpath.Length - maxlength)
    End Function

    ''' <summary>
    ''' Returns the size of the file if the file exists, or 0 if the
    ''' file doesn't exist (or is invalid).  
    ''' </summary>
    ''' <param name="Name">Filename</param>
    ''' <returns>Integer</returns>
    Public Shared Function GetFileSize(ByVal Name As String) As Integer
        If Name = "" Then
            Return 0
        Else
            Try
                Dim fInfo As New FileInfo(Name)
                Return CInt(fInfo.Length)
            Catch ex As FileNotFoundException
                ' Only a missing file maps to 0. Other exceptions, such as a malformed path,
                ' propagate.
                Return 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the creation date of the file if it exists, or DateTime.Now if the
    ''' file doesn't exist (or is invalid).   
    ''' </summary>
    ''' <param name="Name">Filename</param>
    ''' <returns>DateTime</returns>
    Public Shared Function GetFileDate(ByVal Name As String) As DateTime
        Try
            Dim fInfo As New FileInfo(Name)
            ' CreationTime gives a placeholder date for a missing file instead of throwing.
            If Not fInfo.Exists Then Return Now
            Return fInfo.CreationTime
        Catch ex As FileNotFoundException
            Return Now
        End Try
    End Function

    ''' <summary>
    ''' Gets the array of filenames from a folder and its subfolders.  Any path that includes
    ''' any of the strings in the ignoreFilePaths is ignored during the search.
    ''' </summary>
    ''' <param name="folder">Folder to search</param>
    ''' <param name="ignoreFilePaths">File paths to skip</param>
    ''' <param name="includeRootFiles">Whether to include the files of the folder itself</param>
    ''' <returns>ArrayList</returns>
    Public Shared Function GetFilesInFolder(ByVal folder As String, ByVal ignoreFilePaths As Hashtable, ByVal includeRootFiles As Boolean) As ArrayList
        SyncLock _getFilesInFolderLock
            Dim theFilepath As String
            Dim childFolders As String()
            Dim subfiles As String()
            Dim result As New ArrayList
            Dim rootfiles As String()

            If Directory.Exists(folder) = False Then
                Return result
            End If

            'search child directories
            childFolders = Directory.GetDirectories(folder)
            ' Goes one level deep only: files in grandchild folders are not collected.
            For Each subfolder As String In childFolders

                'get subfolder files
                subfiles = Directory.GetFiles(subfolder)

                'add each file to the result collection if it is not to be ignored
                For Each subfile As String In subfiles
                    If (ignoreFilePaths Is Nothing) Then
                        result.Add(subfile)
                    Else
                        ' Matching is on the exact full path as a key. Each path added is also
                        ' recorded, so later calls with the same Hashtable skip files already
                        ' returned.
                        If (Not ignoreFilePaths.Contains(subfile)) Then
                            result.Add(subfile)
                            ignoreFilePaths.Add(subfile, Nothing)
                        End If
                    End If
                Next

            Next

            'get files in the root folder
            If (includeRootFiles) Then
                ' Root files come after the files of the child folders in the result.
                rootfiles = Directory.GetFiles(folder)
                For Each theFilepath In rootfiles
                    If (ignoreFilePaths Is Nothing) Then
                        result.Add(theFilepath)
                    Else
                        If (Not ignoreFilePaths.Contains(theFilepath)) Then
                            result.Add(theFilepath)
                            ignoreFilePaths.Add(theFilepath, Nothing)
                        End If
                    End If
                Next
            End If

            Return result
        End SyncLock
    End Function

    ''' <summary>
    ''' Formats the file size into a nice string.
    ''' </summary>
    ''' <param name="size">length of a file</param>
    ''' <returns>String</returns>
    Public Shared Function FormatFileSize(ByVal size As Integer) As String

        If size < 1024 Then
            ' Every size below 1024, including 0 and negative values, is shown as "1 KB".
            Return "1 KB"
        End If

        ' CType rounds half to even: 1536 bytes gives 2, and 2560 bytes also gives 2.
        size = CType(size / 1024, Integer)
        ' Group separators follow the current culture: 1,048,576 bytes gives "1,024 KB".
        Dim strSize As String = Format(size, "#,##0")
        Return strSize & " KB"

    End Function


    Public Shared Function GetFileFromWeb(ByVal filename As String,
                                          Optional ByVal timeout As Integer = 30000) As Byte()
        Dim location As New Uri(filename)

        Dim dataRequest As WebRequest
        Dim dataResponse As WebResponse
        Dim dataStream As Stream
        dataRequest = WebRequest.Create(location)
        ' The timeout is in milliseconds; the default is 30 seconds.
        dataRequest.Timeout = timeout

        dataResponse = dataRequest.GetResponse()

        dataStream = dataResponse.GetResponseStream()

        ' A response without a "valid" header is treated as a failure even when the request itself
        ' succeeded. Closing the response frees its connection; streamToByteArray closes the
        ' stream otherwise.
        If (dataResponse.Headers.Get("valid") Is Nothing) Then
            dataResponse.Close()
            Throw New Exception("Unable to retrieve file: " & filename)
        End If

        Return StreamUtil.streamToByteArray(dataStream)
    End Function
End Class
