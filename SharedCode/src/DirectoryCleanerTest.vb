' NUnit tests for DirectoryCleaner cover the property setters' checks, whether start runs with
' valid settings, and whether purgeFolder removes files by age from a scratch folder under the
' temporary directory. SetUp recreates and empties that folder before each test. TearDown stops
' the cleaner, since one dClean instance serves all of the fixture's tests.
Imports System.IO
Imports NUnit.Framework

<TestFixture()>
Public Class DirectoryCleanerTest
    Inherits IxneLiaTest

    Dim myTempDirectory As String
    ''' <summary>
    ''' Shared by every test in the fixture, so its settings and running flag carry over from one
    ''' test to the next.
    ''' </summary>
    Dim dClean As New DirectoryCleaner
    Dim testDataPath As String

    ''' <summary>
    ''' Passes when the setters and start raise no exception; nothing about the files is checked.
    ''' </summary>
    <Test()>
    Public Sub DirectoryCleaner_NormalRun()
        dClean.Directory = myTempDirectory
        dClean.MaxAgeDays = 1
        dClean.start()
    End Sub

    <Test()>
    Public Sub DirectoryCleaner_MaxAgeDaysZero()
        dClean.Directory = myTempDirectory
        dClean.MaxAgeDays = 0
        dClean.start()
    End Sub

    ''' <summary>
    ''' The setter throws for -1, so start is never reached.
    ''' </summary>
    <Test(), ExpectedException(GetType(ArgumentException))>
    Public Sub DirectoryCleaner_MaxAgeDaysLessThanZero()
        dClean.Directory = myTempDirectory
        dClean.MaxAgeDays = -1
    End Sub

    ''' <summary>
    ''' Assumes this path does not exist, so the setter throws.
    ''' </summary>
    <Test(), ExpectedException(GetType(IO.DirectoryNotFoundException))>
    Public Sub DirectoryCleaner_DirectoryNotExists()
        dClean.Directory = "c:\temp\blahhhh"
    End Sub

    ''' <summary>
    ''' Explicit, so it runs only when picked by name; it needs the sample file in the test data
    ''' folder, and that file's last write must be at least a day old.
    ''' </summary>
    <Test(), [Explicit]()>
    Public Sub purgeFolder_FileOlderThanMaxAgeDays()
        Dim folderPath As String = Me.myTempDirectory
        Dim days As Integer = 1
        Dim fileName As String = "WordControllerTest-1.doc"

        'confirm folderPath exists
        Assert.IsTrue(Directory.Exists(myTempDirectory))

        'confirm test datafile exists
        Dim testFile As String = Path.Combine(testDataPath, fileName)
        Assert.IsTrue(File.Exists(testFile))

        'confirm days param is greater than -1
        Assert.IsTrue(days > -1)

        'copy the file to the folder (if it already exists, that's ok)
        If Not (File.Exists(Path.Combine(myTempDirectory, fileName))) Then
            File.Copy(testFile, Path.Combine(myTempDirectory, fileName), True)
        End If
        'call purgeFolder(String, Integer)
        Me.dClean.purgeFolder(folderPath, days)

        'confirm datafile has been deleted from folderPath
        Assert.IsFalse(File.Exists(myTempDirectory & "\" & fileName))

    End Sub

    ''' <summary>
    ''' Expects the last write time of today.txt to be under a day old, so its age is 0 and it is
    ''' kept.
    ''' </summary>
    <Test(), [Explicit]()>
    Public Sub purgeFolder_FileLessThanMaxAgeDays()
        Dim folderPath As String = Me.myTempDirectory
        Dim days As Integer = 1
        Dim fileName As String = "today.txt"

        'confirm folderPath exists
        Assert.IsTrue(Directory.Exists(myTempDirectory))

        'confirm test datafile exists
        Assert.IsTrue(File.Exists(Path.Combine(testDataPath, fileName)))

        'confirm days param is greater than -1
        Assert.IsTrue(days > -1)

        'copy the file to the folder (if it already exists, ok)
        If Not (File.Exists(Path.Combine(myTempDirectory, fileName))) Then
            File.Copy(Path.Combine(testDataPath, fileName), Path.Combine(myTempDirectory, fileName), True)
        End If

        'call purgeFolder(String, Integer)
        dClean.purgeFolder(folderPath, days)

        'confirm datafile has not been deleted from folderPath
        Assert.IsTrue(File.Exists(Path.Combine(myTempDirectory, fileName)))

    End Sub

    <Test()>
    Public Sub purgeFolder_DeletesOnlyFilesOlderThanMaxAgeDays()
        Dim oldFile As String = Path.Combine(myTempDirectory, "old.txt")
        Dim newFile As String = Path.Combine(myTempDirectory, "new.txt")
        File.WriteAllText(oldFile, "old")
        File.WriteAllText(newFile, "new")
        ' Backdating gives old.txt an age of 2 days, which meets the limit of 1, while new.txt has
        ' age 0 and must survive.
        File.SetLastWriteTime(oldFile, Now.AddDays(-2))

        dClean.purgeFolder(myTempDirectory, 1)

        Assert.IsFalse(File.Exists(oldFile))
        Assert.IsTrue(File.Exists(newFile))
    End Sub

    <SetUp()>
    Public Overrides Sub SetUp()
        MyBase.SetUp()
        myTempDirectory = Path.Combine(Me.TemporaryDirectory, "DirectoryCleanerTest")
        testDataPath = Me.TestDataDirectory & "\SharedCode\DirectoryCleaner\"
        IO.Directory.CreateDirectory(myTempDirectory)
        ' Removes files left by earlier runs; CreateDirectory does nothing when the folder already
        ' exists.
        FileUtil.EmptyDirectory(myTempDirectory)
    End Sub

    <TearDown()>
    Public Sub TearDown()
        ' Errors from stop are ignored so that teardown cannot fail a test.
        Try
            dClean.stop()
        Catch ex As Exception

        End Try

    End Sub

End Class
