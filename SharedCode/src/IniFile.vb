' Reads and writes one INI file through the Win32 ANSI profile functions, with the path kept in
' fileLoc and passed to every call. Single values go through getIniParameter and setIniParameter.
' Whole sections are read by parsing the null-separated "key=value" block that the API returns
' into a Hashtable, and are written by setting each pair in turn. Changing filePath changes the
' file for all later calls.
Imports System.Text

Public Class IniFile

#Region "PRIVATE Win32 DECLARATIONS"
	'iniParameter retrieval
    Private Declare Ansi Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
	'iniParameter setting
    Private Declare Ansi Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Boolean
	'iniSection retrieval
    Private Declare Ansi Function GetPrivateProfileSection Lib "KERNEL32.DLL" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString() As Byte, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
#End Region

#Region "INI SECTION HANDLING"
    ''' <summary>
    ''' Each pair is written by its own setIniParameter call in the table's enumeration order, and a
    ''' False result does not stop the loop.
    ''' </summary>
    Public Function SetINISection(ByVal section As String, ByVal ht As Hashtable) As Hashtable
        Dim enu As IEnumerator
        Dim entry As DictionaryEntry

        enu = ht.GetEnumerator
        While enu.MoveNext
            entry = enu.Current
            setIniParameter(section, entry.Key, entry.Value)
        End While
    End Function
    Public Function GetINISection(ByVal section As String) As Hashtable
        ' DECLARATION
        Dim sectionData As New Hashtable, returnedString() As Byte
        Dim i As Integer, j As Integer, entry As StringBuilder
        Dim key As String, value As String

        ' returnString is a byte array, ideal for
        ' working with functions that return a series
        ' of null-delimeted strings
        returnedString = New [Byte](32768) {}
        i = 0
        ' KERNEL API GetPrivateProfileSection name syntax,PTR buffer,32768 byte length,ini file path
        i = GetPrivateProfileSection(section, returnedString, returnedString.GetUpperBound(0), fileLoc)

        ' COPY THE BYTE ARRAY TO THE HASH
        If i > 0 Then
            entry = New StringBuilder()
            ' Example: a block of "a=1\0b=2\0\0" gives i = 8, so j runs 0..7; the nulls at 3 and 7
            ' close "a=1" (start 0) and "b=2" (start 4).
            For j = 0 To i - 1
                If returnedString(j) <> 0 Then
                    ' One character for each byte, so the entry's length is its byte count.
                    entry.Append(ChrW(returnedString(j)))
                Else
                    ' Back-to-back nulls give an empty entry, which is skipped.
                    If entry.Length > 0 Then
                        ' Its bytes are then decoded in the ANSI code page, as getIniParameter's are.
                        entry = New StringBuilder(Encoding.Default.GetString(returnedString, j - entry.Length, entry.Length))
                        ' The entry is split at its first '=', so "a=b=c" gives key "a" and value
                        ' "b=c".
                        key = entry.ToString.Substring(0, entry.ToString.IndexOf("="))
                        value = entry.ToString.Substring(entry.ToString.IndexOf("=") + 1)
                        ' Hashtable.Add throws ArgumentException if the same key appears twice in
                        ' the section.
                        sectionData.Add(key, value)
                        entry = New StringBuilder()
                    End If
                End If
            Next

        End If
        ' An empty table comes back when the API copies nothing, which happens when the section is
        ' missing or empty.
        Return sectionData
    End Function
#End Region

#Region "INI PARAMETER HANDLING"

	Public Sub New(ByVal filePath As String)
		fileLoc = filePath
	End Sub
	Public Sub New()
		fileLoc = ""
	End Sub

	Public Property filePath() As String
		Get
			Return fileLoc
		End Get
		Set(ByVal Value As String)
			fileLoc = Value
		End Set
	End Property
	Private fileLoc As String


	Public Function getIniParameter(ByVal section As String, ByVal parameter As String) As String
		' With no default, a missing or empty value makes the call return Nothing.
		Return getIniParameter(section, parameter, Nothing)
	End Function
	''' <summary>
	''' The API copies at most 255 characters plus a null into the 256-character buffer and returns
	''' the count copied, so a longer value comes back cut short.
	''' </summary>
	Public Function getIniParameter(ByVal section As String, ByVal parameter As String, ByVal defaultValue As String) As String
		' DECLARATION
		Dim strHolder As New StringBuilder(256)
		' FUNCTION CALL
		If GetPrivateProfileString(section, parameter, "", strHolder, strHolder.Capacity, fileLoc) <> 0 Then
			' SUCCESS
			Return strHolder.ToString
		Else
			' A return of 0 means the key is missing or its value is empty, since "" is the API
			' default, and both cases fall through to defaultValue.
			If Not defaultValue Is Nothing Then
				Return defaultValue
			End If
		End If
	End Function

    ''' <summary>
    ''' Returns the API's success flag, and under Win32 a Nothing newValue deletes the key.
    ''' </summary>
    Public Function setIniParameter(ByVal section As String, ByVal parameter As String, ByVal newValue As String) As Boolean
        Return WritePrivateProfileString(section, parameter, newValue, fileLoc)
    End Function

#End Region

End Class
