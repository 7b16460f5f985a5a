' Exercises ZipUtil against the zipTest.zip fixture in the test data folder and writes only to
' copies in a temporary folder, which SetUp creates and empties before each test. Replacements are
' read back with the byte overload of getZipEntry, and compression is checked by decompressing
' with GZipInputStream.
Imports NUnit.Framework
Imports System.IO

<TestFixture()> Public Class ZipUtilTest
    Inherits IxneLiaTest

    ''' <summary>
    ''' Untyped, so Object; it stays Nothing until SetUp fills it.
    ''' </summary>
    Dim myTestDirectory = Nothing
    Dim myTempDirectory = Nothing

    <Test()> Public Sub ReplaceZipEntry()
        Dim zipFilename = Path.Combine(myTestDirectory, "zipTest.zip")
        Dim newZipLocation = Path.Combine(myTempDirectory, "zipTest.zip")
        Dim entry As String = "2.txt"

        ' File.Copy fails if the target exists; SetUp emptying the folder keeps this passing.
        File.Copy(zipFilename, newZipLocation)
        Dim zipBytes() As Byte
        zipBytes = FileUtil.ReadFile(newZipLocation)

        Dim entryBytes() As Byte
        ' ReDim with upper bound 1 gives two bytes, both set to &H33.
        ReDim entryBytes(1)
        entryBytes(0) = &H33
        entryBytes(1) = &H33

        ZipUtil.replaceZipEntry(newZipLocation, entry, entryBytes)

        'Read the entry back out
        zipBytes = FileUtil.ReadFile(newZipLocation)
        Dim entryBytesOut() As Byte = ZipUtil.getZipEntry(zipBytes, entry)

        NUnit.Framework.Assert.AreEqual(entryBytes, entryBytesOut)

    End Sub

    <Test()> Public Sub GetZipEntryFromFile()
        Dim zipFilename = Path.Combine(myTestDirectory, "zipTest.zip")
        ' The fixture's 2.txt holds "two" and a line feed: four ASCII bytes.
        Assert.AreEqual(System.Text.Encoding.ASCII.GetBytes("two" & vbLf), ZipUtil.getZipEntry(zipFilename, "2.txt"))
        Dim copy As String = Path.Combine(myTempDirectory, "zipTest.zip")
        File.Copy(zipFilename, copy)
        Assert.IsNull(ZipUtil.getZipEntry(copy, "missing.txt"))
        ' The archive is closed again, so the file can be written.
        File.Open(copy, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
    End Sub

    <Test()> Public Sub CompressGivesGZipData()
        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes("some text, some text, some text")
        Dim unzipped As New MemoryStream
        StreamUtil.writeInToOut(New ICSharpCode.SharpZipLib.GZip.GZipInputStream(New MemoryStream(ZipUtil.compress(bytes))), unzipped)
        Assert.AreEqual(bytes, unzipped.ToArray)
    End Sub

    <SetUp()> Public Overrides Sub SetUp()
        MyBase.SetUp()

        myTestDirectory = Path.Combine(TestDataDirectory, "SharedCode\ZipUtil")
        myTempDirectory = Path.Combine(TemporaryDirectory, "SharedCode\ZipUtil")
        Directory.CreateDirectory(myTempDirectory)

        FileUtil.EmptyDirectory(myTempDirectory)
    End Sub

End Class
