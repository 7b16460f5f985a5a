' Zip and GZip helpers built on SharpZipLib. replaceZipEntry streams every entry into a new
' in-memory archive, substituting the given bytes for the entry with the matching name, and then
' writes the result over the same file; a name that matches no entry adds nothing. The getZipEntry
' overloads read one entry from archive bytes or from a file, returning Nothing when the name is
' absent.
Option Explicit On

Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Public Class ZipUtil

    Public Shared Function replaceZipEntry(ByVal zipFilename As String, ByVal entryName As String, ByVal entryBytes() As Byte) As Object
        Dim zipIn As New ZipInputStream(New FileStream(zipFilename, mode:=FileMode.Open))
        Dim memout As New MemoryStream()

        Dim zipOut As New ZipOutputStream(memout)

        Dim entry As ZipEntry = zipIn.GetNextEntry()

        While Not (entry Is Nothing)
            If (entry.Name.Equals(entryName)) Then

                ' Entries are rebuilt from the name alone, so only the name and position carry
                ' over from the source.
                Dim newEntry As New ZipEntry(entryName)
                zipOut.PutNextEntry(newEntry)
                zipOut.Write(entryBytes, 0, entryBytes.Length)

            Else
                Dim newEntry As New ZipEntry(entry.Name)
                zipOut.PutNextEntry(newEntry)
                ' Reads from zipIn stop at the end of the current entry, so only this entry's data
                ' is copied.
                StreamUtil.writeInToOut(zipIn, zipOut)
            End If
            entry = zipIn.GetNextEntry()
        End While

        ' Closing finishes the archive before ToArray, which still works on a closed MemoryStream;
        ' zipIn is closed too, so the file can be overwritten.
        zipOut.Close()
        zipIn.Close()

        Dim contents As Byte() = memout.ToArray()
        FileUtil.WriteFile(zipFilename, contents)
    End Function

    'given the bytes of a zip file, return all of the bytes of the given entry
    Public Shared Function getZipEntry(ByRef zipBytes() As Byte, ByVal entryName As String) As Byte()
        Dim zipIn As New ZipInputStream(New MemoryStream(zipBytes))
        Dim entry As ZipEntry = zipIn.GetNextEntry()

        ' The loop stops when the entry is found or the entries run out.
        Dim searching As Boolean = True
        Dim success = False

        While (searching)
            If entry Is Nothing Then
                searching = False
            ElseIf entry.Name.Equals(entryName) Then
                searching = False
                success = True
            Else
                entry = zipIn.GetNextEntry()
            End If
        End While

        If (success) Then
            Return StreamUtil.streamToByteArray(zipIn)
        End If
        Return Nothing

    End Function

    Public Shared Function getZipEntry(ByVal filename As String, ByVal entryName As String) As Byte()
        Dim zipFile As New ZipFile(filename)
        Dim entry As ZipEntry = zipFile.GetEntry(entryName)

        If (entry Is Nothing) Then
            ' Closing before the early return releases the file, which the test then reopens
            ' exclusively.
            zipFile.Close()
            Return Nothing
        End If
        Dim stream As Stream = zipFile.GetInputStream(entry)

        Dim reader As New BinaryReader(stream)
        ' CType throws OverflowException for entries larger than Integer.MaxValue bytes.
        Dim bytes() As Byte = reader.ReadBytes(CType(entry.Size, Integer))
        reader.Close()

        stream.Close()
        zipFile.Close()

        Return bytes

    End Function

    Public Shared Function compress(ByVal bytes() As Byte) As Byte()
        Dim memout As New MemoryStream()
        Dim zipout As ICSharpCode.SharpZipLib.GZip.GZipOutputStream = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(memout)
        Dim memin As New MemoryStream(bytes)
        StreamUtil.writeInToOut(memin, zipout)
        ' Close writes the GZip trailer; without it the returned bytes would be incomplete.
        zipout.Close()
        Return memout.ToArray()
    End Function

End Class
