' Runs NUnit tests that pin down the behaviour of the shared FileUtil helpers on real files in a
' scratch folder under the system temp path. Before every test, setUp empties that folder and
' rewrites two fixture files: an 11-byte small file and a 1,024,001-byte big file. teardown
' deletes both afterwards, so each test may change them freely. The fields hold those fixture
' paths and contents. indexToReplace is shared by the byte-replacement tests, and
' assertBytesEquals reads the replacement value from replacedValue.
Imports System.IO
Imports NUnit.Framework

<TestFixture()> Public Class FileUtilTest
    Dim tempDir As String = Path.GetTempPath() & "Tests\FileUtil\"
    ''' <summary>
    ''' The small fixture's content is bytes 0 through 10; the hash, size and read/write tests all
    ''' compare against it.
    ''' </summary>
    Dim testArray As Byte() = New Byte() {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10}
    Dim bigTestArray As Byte()
    Dim testFilename As String = tempDir & "TestFile"
    Dim bigTestFilename As String = tempDir & "TestFile-big"
    Dim replacedValue As Byte = 100
    Dim indexToReplace As Int16

    <Test()> Public Sub GenerateTempFilename()
        ' The test only expects a name for a file that does not exist yet; nothing is created.
        Dim filename As String = FileUtil.GenerateTempFilename(tempDir, "", "rcf")
        Assert.IsFalse(File.Exists(filename))
    End Sub

    <Test()> Public Sub generateTempDirectory()
        Dim dirToCreate As String = Path.Combine(tempDir, "generateTempDirectory")
        ' The returned path, not the requested one, is checked and removed, since the created
        ' folder may differ from the request.
        dirToCreate = FileUtil.GenerateTempDirectory(dirToCreate)
        Assert.IsTrue(Directory.Exists(dirToCreate))
        Directory.Delete(dirToCreate)
    End Sub

    <Test()> Public Sub testMakeTestFile()
        Dim testFilename As String = tempDir & "testMakeTestFile"
        FileUtil.makeTestFile(testFilename, 50)
        Assert.IsTrue(System.IO.File.Exists(testFilename))
        ' The size argument is taken as megabytes: 50 * 1024 * 1024 = 52428800 bytes.
        Assert.AreEqual(52428800, FileUtil.FileSize(testFilename))
    End Sub

    <Test()> Public Sub testEmtpyDirectory()
        FileUtil.EmtpyDirectory(tempDir)
        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)
        FileUtil.WriteFile(testFilename, testArray)
        Assert.AreEqual(1, Directory.GetFiles(tempDir).Length)
        FileUtil.EmtpyDirectory(tempDir)
        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)

        Dim dirName As String = tempDir & "testdir"
        Dim fileName As String = tempDir & "testdir\testfile"
        Directory.CreateDirectory(tempDir & "testdir")
        ' Emptying removes only top-level files: a subfolder survives, and so does a file inside
        ' it (checked below).
        FileUtil.EmtpyDirectory(tempDir)
        Assert.IsTrue(Directory.Exists(tempDir & "testdir"))

        Directory.CreateDirectory(dirName)
        FileUtil.WriteFile(fileName, testArray)
        FileUtil.EmtpyDirectory(tempDir)
        Assert.IsTrue(Directory.Exists(dirName))
        Assert.IsTrue(File.Exists(fileName))
        File.Delete(fileName)
        Directory.Delete(dirName)
    End Sub

    <Test()> Public Sub testGetFileHash()
        ' Both expected digests are of the 11-byte small fixture written in setUp, so changing
        ' testArray changes them.
        Assert.AreEqual(FileUtil.GetFileHashMD5(testFilename), "5B86FA8AD8F4357EA417214182177BE8")
        Assert.AreEqual(FileUtil.GetFileHash(testFilename), "2C7E7C384F7829694282B1E3A6216DEF8082D055")
        ' A file that others may only read can still be hashed.
        Using reader As New FileStream(testFilename, FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.AreEqual("2C7E7C384F7829694282B1E3A6216DEF8082D055", FileUtil.GetFileHash(testFilename))
        End Using
    End Sub

    ''' <summary>
    ''' Checks that numBytesReplaced consecutive bytes, starting at startIndex, all hold
    ''' replacedValue (100).
    ''' </summary>
    Private Sub assertBytesEquals(ByVal replacedBytes() As Byte, ByVal startIndex As Short, ByVal numBytesReplaced As Short)
        For i As Short = 0 To numBytesReplaced - 1
            Assert.AreEqual(Me.replacedValue, replacedBytes(startIndex + i))
        Next
    End Sub

    <Test()> Public Sub testReplaceBytesBeginning()
        indexToReplace = 0
        ' ReplaceByte takes the start index, the new value and a byte count. Here bytes 0 and 1 of
        ' the big file (originally 0 and 1) become 100.
        FileUtil.ReplaceByte(bigTestFilename, indexToReplace, Me.replacedValue, 2)
        Dim replacedBytes() As Byte = FileUtil.ReadFile(bigTestFilename)
        assertBytesEquals(replacedBytes, indexToReplace, 2)
    End Sub

    <Test()> Public Sub testReplaceBytesMiddle()
        ' 11 / 2 is 5.5, and converting it to Int16 rounds half to even, giving 6. Bytes 6 and 7
        ' (originally 6 and 7) are therefore replaced.
        indexToReplace = testArray.Length / 2
        FileUtil.ReplaceByte(bigTestFilename, indexToReplace, Me.replacedValue, 2)
        Dim replacedBytes() As Byte = FileUtil.ReadFile(bigTestFilename)
        assertBytesEquals(replacedBytes, indexToReplace, 2)
    End Sub

    <Test()> Public Sub testReplaceBytesEnd()
        ' Index 10 replaces bytes 10 and 11. These are near the start of the big file, not its
        ' end, because the index comes from the small array's length.
        indexToReplace = testArray.Length - 1
        FileUtil.ReplaceByte(bigTestFilename, indexToReplace, Me.replacedValue, 2)
        Dim replacedBytes() As Byte = FileUtil.ReadFile(bigTestFilename)
        assertBytesEquals(replacedBytes, indexToReplace, 2)
    End Sub

    <Test()> Public Sub testReadFile()
        Dim actualBytes() As Byte = FileUtil.ReadFile(testFilename)
        Assert.IsTrue(areArraysTheSame(actualBytes, testArray))
    End Sub

    <Test(), ExpectedException(GetType(FileNotFoundException))> Public Sub testReadFileForFileNotFound()
        FileUtil.ReadFile(testFilename & "does not exist")
    End Sub

    <Test()> Public Sub testWriteFile()
        File.Delete(testFilename)
        Assert.IsFalse(File.Exists(testFilename))
        FileUtil.WriteFile(testFilename, testArray)
        ' The length (11) is narrowed to Int16, which holds files only up to 32767 bytes.
        Dim fileSize As Int16 = New FileInfo(testFilename).Length
        Dim fileStream As New FileStream(testFilename, FileMode.Open)
        Dim binaryReader As New BinaryReader(fileStream)
        Dim fileContents() As Byte = binaryReader.ReadBytes(fileSize)
        fileStream.Close()
        Assert.IsTrue(areArraysTheSame(fileContents, testArray))
        ' Changing the first byte to 255 proves the next WriteFile overwrites existing content
        ' rather than appending or skipping.
        FileUtil.ReplaceByte(testFilename, 0, 255, 1)
        fileContents = FileUtil.ReadFile(testFilename)
        Assert.IsFalse(areArraysTheSame(fileContents, testArray))
        FileUtil.WriteFile(testFilename, testArray)
        fileContents = FileUtil.ReadFile(testFilename)
        Assert.IsTrue(areArraysTheSame(fileContents, testArray))
        File.Delete(testFilename)
    End Sub

    <Test()> Public Sub testFileSize()
        Assert.AreEqual(FileUtil.FileSize(testFilename), testArray.Length)
    End Sub

    <Test()> Public Sub testGetFileDate()
        ' A missing file gives the current time.
        Assert.Less(Math.Abs((Now - FileUtil.GetFileDate(testFilename & "does not exist")).TotalMinutes), 1)
    End Sub

    <Test(), ExpectedException(GetType(FileNotFoundException))> Public Sub FileSizeFileNotFound()
        FileUtil.FileSize(testFilename & "does not exist ")
    End Sub

    <Test()> Public Sub testIsLocked()
        Dim lockedFile As FileStream
        Try
            Assert.IsFalse(FileUtil.IsLocked(testFilename))
            ' Opening with FileShare.None lets no other handle open the file until it is closed;
            ' IsLocked must report true during that time.
            lockedFile = File.Open(testFilename, FileMode.Append, FileAccess.Write, FileShare.None)
            Assert.IsTrue(FileUtil.IsLocked(testFilename))
        Catch ex As Exception
            Assert.Fail("Cannot determine is file is locked: " & testFilename)
        Finally
            If lockedFile IsNot Nothing Then lockedFile.Close()
            ' After the handle is closed, the file must read as unlocked again. This assertion
            ' runs even when the try block failed.
            Assert.IsFalse(FileUtil.IsLocked(testFilename))
        End Try
    End Sub

    <Test(), ExpectedException(GetType(FileNotFoundException))> Public Sub isLockedFileNotFound()
        FileUtil.IsLocked(testFilename & "does not exist ")
    End Sub

    <Test()> Public Sub testFileExists()
        Assert.IsTrue(FileUtil.FileExists(testFilename))
        ' A folder path, an empty string and Nothing must each give False rather than throw.
        Assert.IsFalse(FileUtil.FileExists(tempDir))
        Assert.IsFalse(FileUtil.FileExists(""))
        Assert.IsFalse(FileUtil.FileExists(Nothing))
    End Sub

    <Test()> Public Sub testFolderExists()
        Assert.IsFalse(FileUtil.FolderExists(testFilename))
        Assert.IsFalse(FileUtil.FolderExists(tempDir & "does not exist"))
        Assert.IsTrue(FileUtil.FolderExists(tempDir))
        Assert.IsFalse(FileUtil.FolderExists(""))
        Assert.IsFalse(FileUtil.FolderExists(Nothing))
    End Sub

    <Test()> Public Sub testRemoveExtension()
        ' Nothing and an empty string are expected to give "" rather than throw; the same holds
        ' for the path helpers below.
        Assert.AreEqual(FileUtil.RemoveExtension(Nothing), "")
        Assert.AreEqual(FileUtil.RemoveExtension(""), "")
        Assert.AreEqual(FileUtil.RemoveExtension("filename.txt"), "filename")
        Assert.AreEqual(FileUtil.RemoveExtension("d:\filename.txt"), "d:\filename")
        Assert.AreEqual(FileUtil.RemoveExtension("d:\program files\filename.txt"), "d:\program files\filename")
    End Sub

    <Test()> Public Sub testGetExtension()
        Assert.AreEqual(FileUtil.GetExtension(Nothing), "")
        Assert.AreEqual(FileUtil.GetExtension(""), "")
        Assert.AreEqual(FileUtil.GetExtension("filename.txt"), ".txt")
        ' A trailing dot alone counts as an extension, so "." is returned.
        Assert.AreEqual(FileUtil.GetExtension("filename."), ".")
        Assert.AreEqual(FileUtil.GetExtension("d:\filename.txt"), ".txt")
        Assert.AreEqual(FileUtil.GetExtension("d:\program files\filename.txt"), ".txt")
    End Sub

    <Test()> Public Sub testGetFileName()
        Assert.AreEqual(FileUtil.GetFileName(Nothing), "")
        Assert.AreEqual(FileUtil.GetFileName(""), "")
        Assert.AreEqual(FileUtil.GetFileName("filename.txt"), "filename.txt")
        Assert.AreEqual(FileUtil.GetFileName("d:\filename.txt"), "filename.txt")
        Assert.AreEqual(FileUtil.GetFileName("d:\program files\filename.txt"), "filename.txt")
    End Sub

    <Test()> Public Sub testGetFilePath()
        Assert.AreEqual(FileUtil.GetFilePath(Nothing), "")
        Assert.AreEqual(FileUtil.GetFilePath(""), "")
        Assert.AreEqual(FileUtil.GetFilePath("filename.txt"), "")
        Assert.AreEqual(FileUtil.GetFilePath("d:\filename.txt"), "d:")
        Assert.AreEqual(FileUtil.GetFilePath("d:\program files\filename.txt"), "d:\program files")
        ' The folder part comes back without its trailing separator. A root-relative name with no
        ' drive gives "".
        Assert.AreEqual(FileUtil.GetFilePath("\filename.txt"), "")
    End Sub

    <Platform("Win")>
    <Test()> Public Sub testGetParentFolder()
        ' The comparisons are upper-cased, so drive-letter casing does not matter. A file at a
        ' drive root yields the root with its separator.
        Assert.AreEqual("d:\".ToUpper, FileUtil.GetParentFolder("d:\filename.txt").ToUpper)
        Assert.AreEqual("program files".ToUpper, FileUtil.GetParentFolder("d:\program files\filename.txt").ToUpper)
        Assert.AreEqual("d:\".ToUpper, FileUtil.GetParentFolder("\filename.txt").ToUpper)
    End Sub


    <Test()> Public Sub testTrimFolderPath()
        Assert.AreEqual("C:\short\", FileUtil.TrimFolderPath("C:\short\", 20))
        ' The trailing separator is dropped and leading folders are replaced by "...".
        ' "alpha\beta" is exactly 10 characters; adding "projects\" would exceed the limit.
        Assert.AreEqual("...alpha\beta", FileUtil.TrimFolderPath("C:\projects\alpha\beta\", 10))
        ' When the last folder alone exceeds the limit, it is still kept whole, prefixed by
        ' "...\".
        Assert.AreEqual("...\averylongfoldername", FileUtil.TrimFolderPath("C:\projects\averylongfoldername", 10))
    End Sub

    <Test()> Public Sub testGetFilesInFolder()
        Directory.CreateDirectory(tempDir & "sub\deeper")
        FileUtil.WriteFile(tempDir & "sub\subfile", testArray)
        FileUtil.WriteFile(tempDir & "sub\deeper\deepfile", testArray)
        Try
            ' One level down only, and the root files when asked for.
            Dim files As ArrayList = FileUtil.GetFilesInFolder(tempDir, Nothing, False)
            Assert.AreEqual(1, files.Count)
            StringAssert.EndsWith("subfile", files(0))
            Dim ignore As New Hashtable
            ' With the flag on, the two root fixtures are added to subfile, giving 3. Each
            ' returned file is also recorded in the ignore table.
            Assert.AreEqual(3, FileUtil.GetFilesInFolder(tempDir, ignore, True).Count)
            Assert.AreEqual(3, ignore.Count)
            ' A second call with the same table returns nothing, so files already in the table are
            ' skipped.
            Assert.AreEqual(0, FileUtil.GetFilesInFolder(tempDir, ignore, True).Count)
        Finally
            Directory.Delete(tempDir & "sub", True)
        End Try
    End Sub

    <Test()> Public Sub testFormatFileSize()
        ' Sizes are shown in KB with a minimum of 1, and fractions round up: 1536 bytes is 1.5 KB,
        ' shown as 2.
        Assert.AreEqual("1 KB", FileUtil.FormatFileSize(0))
        Assert.AreEqual("2 KB", FileUtil.FormatFileSize(1536))
        ' The thousands separator follows the current culture, so the expected text is built with
        ' Format instead of written out.
        Assert.AreEqual(Format(1024, "#,##0") & " KB", FileUtil.FormatFileSize(1048576))
    End Sub

    Private Function areArraysTheSame(ByVal bytes1() As Byte, ByVal bytes2() As Byte) As Boolean
        areArraysTheSame = True
        ' The length check first avoids indexing past the shorter array. The loop then keeps going
        ' after a mismatch, but the result stays False.
        If bytes1.Length <> bytes2.Length Then Return False
        For i As Integer = 0 To bytes1.Length - 1
            If bytes1(i) <> bytes2(i) Then areArraysTheSame = False
        Next
    End Function

    <SetUp()> Public Sub [setUp]()
        Directory.CreateDirectory(tempDir)
        ' Only top-level files are cleared, so leftovers in subfolders from earlier runs can
        ' remain.
        FileUtil.EmtpyDirectory(tempDir)
        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)
        File.Delete(testFilename)
        File.Delete(bigTestFilename)
        ' The upper bound 1024000 gives 1,024,001 bytes. "i Mod 255" repeats the values 0 through
        ' 254, so low indices hold their own index value.
        Dim big(1024000) As Byte
        For i As Integer = 0 To big.Length - 1
            big(i) = i Mod 255
        Next
        Assert.IsFalse(File.Exists(testFilename))
        Assert.IsFalse(File.Exists(bigTestFilename))
        FileUtil.WriteFile(testFilename, testArray)
        Assert.IsTrue(File.Exists(testFilename))
        FileUtil.WriteFile(bigTestFilename, big)
        Assert.IsTrue(System.IO.File.Exists(bigTestFilename))
    End Sub

    <TearDown()> Public Sub teardown()
        File.Delete(testFilename)
        File.Delete(bigTestFilename)
    End Sub

End Class
