Option Explicit On

''' <summary>
''' Each shared icon is extracted on first get and cached. A setter replaces the cached icon, and
''' setting Nothing makes the next get extract again.
''' </summary>
Public Class IconUtil
	' SPECIFY AN ICON BY:
	'	index	->	index of icon within its resource file
	'	file	->	name of the executable file (may have icons)
	'	large	->	specifies whether the icon is large(T) or small(F)
	'				if omitted, then large is FALSE
	'	i.e.: ExtractIcon("shell32.dll", 3, False)
	' shell32.dll contains many icons for standard windows operations
	' phiconLarge or phiconSmall returned by reference
#Region "Extracting icons"

	''' <summary>
	''' ShellIcon defaults to the small size, so this and MessageWaiting are small icons while the
	''' Msgbox icons are large.
	''' </summary>
	Public Shared Property OpenFolder() As Icon
		Get
			If _openFolder Is Nothing Then
				_openFolder = ShellIcon(4)
			End If

			Return _openFolder
		End Get
		Set(ByVal Value As Icon)
			_openFolder = Value
		End Set
	End Property
	Private Shared _openFolder As Icon

	Public Shared Property MessageWaiting() As Icon
		Get
			If _messageWaiting Is Nothing Then
				_messageWaiting = ShellIcon(172)
			End If

			Return _messageWaiting
		End Get
		Set(ByVal Value As Icon)
			_messageWaiting = Value
		End Set
	End Property
	Private Shared _messageWaiting As Icon

	Public Shared Property MsgboxInfo() As Icon
		Get
			If _msgboxInfo Is Nothing Then
				_msgboxInfo = ExtractIcon("explorer.exe", 7, True)
			End If

			Return _msgboxInfo
		End Get
		Set(ByVal Value As Icon)
			_msgboxInfo = Value
		End Set
	End Property
	Private Shared _msgboxInfo As Icon

	Public Shared Property MsgboxCritical() As Icon
		Get
			If _msgboxCritical Is Nothing Then
				_msgboxCritical = ExtractIcon("explorer.exe", 9, True)
			End If

			Return _msgboxCritical
		End Get
		Set(ByVal Value As Icon)
			_msgboxCritical = Value
		End Set
	End Property
	Private Shared _msgboxCritical As Icon

	Public Shared Property MsgboxExclamation() As Icon
		Get
			If _msgboxExclamation Is Nothing Then
				_msgboxExclamation = ExtractIcon("explorer.exe", 8, True)
			End If

			Return _msgboxExclamation
		End Get
		Set(ByVal Value As Icon)
			_msgboxExclamation = Value
		End Set
	End Property
	Private Shared _msgboxExclamation As Icon

	Public Shared Property MsgboxQuestion() As Icon
		Get
			If _msgboxQuestion Is Nothing Then
				_msgboxQuestion = ExtractIcon("user32.dll", 2, True)
			End If

			Return _msgboxQuestion
		End Get
		Set(ByVal Value As Icon)
			_msgboxQuestion = Value
		End Set
	End Property
	Private Shared _msgboxQuestion As Icon

	Public Shared Property MsgboxAutoUpdate() As Icon
		Get
			If _msgboxAutoUpdate Is Nothing Then
				_msgboxAutoUpdate = ExtractIcon("shell32.dll", 13, True)
			End If

			Return _msgboxAutoUpdate
		End Get
		Set(ByVal Value As Icon)
			_msgboxAutoUpdate = Value
		End Set
	End Property
	Private Shared _msgboxAutoUpdate As Icon

	Public Shared Function ShellIcon(ByVal index As Integer, Optional ByVal Large As Boolean = False) As Icon
		Return ExtractIcon("shell32.dll", index, Large)
	End Function

	''' <summary>
	''' Both sizes are extracted in one call and a copy of the requested one is returned, after which
	''' both handles are destroyed. When the file has no icon at index, the slot stays IntPtr.Zero and
	''' Icon.FromHandle throws ArgumentException.
	''' </summary>
	Public Shared Function ExtractIcon(ByVal executable As String, ByVal index As Integer, Optional ByVal Large As Boolean = False) As Icon
		'
		' Returns the icon at the specified position, in the specified file
		'
		Dim phiconLarge() As IntPtr = {IntPtr.Zero}
		Dim phiconSmall() As IntPtr = {IntPtr.Zero}
		' nIcons = 1 extracts only the icon at index, and each one-element array receives one
		' handle.
		ExtractIconEx(executable, index, phiconLarge, phiconSmall, 1)

		Dim theIcon As Icon
		If Large Then
			theIcon = System.Drawing.Icon.FromHandle(phiconLarge(0)).Clone
		Else
			theIcon = System.Drawing.Icon.FromHandle(phiconSmall(0)).Clone
		End If
		' FromHandle does not own the handle, so the copy is the icon's own and both handles go.
		DestroyIcon(phiconLarge(0))
		DestroyIcon(phiconSmall(0))
		phiconLarge(0) = System.IntPtr.Zero
		phiconSmall(0) = System.IntPtr.Zero
		Return theIcon
	End Function
    ''' <summary>
    ''' Auto picks the Unicode or ANSI entry point for the platform.
    ''' </summary>
    Private Declare Auto Function ExtractIconEx Lib "shell32.dll" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByVal phiconLarge() As IntPtr, ByVal phiconSmall() As IntPtr, ByVal nIcons As Integer) As Integer
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
#End Region

End Class
