' Writes and reads named string or integer values under registry keys in the current-user or
' local-machine hive, with local machine as the default for writes. Writes create a missing key
' first. Reads fall back to a default when the key or value is missing or empty.
Imports Microsoft.Win32
Public Class RegistryUtil
	Public Enum AccessType
		CurrentUser
		LocalMachine
	End Enum

	Public Shared Sub SetValue(ByVal key As String, ByVal name As String, _
	 ByVal value As String, Optional ByVal location As AccessType = AccessType.LocalMachine)

		SetObjectValue(key, name, value, location)
	End Sub

	Public Shared Sub SetValue(ByVal key As String, ByVal name As String, _
	 ByVal value As Integer, Optional ByVal location As AccessType = AccessType.LocalMachine)

		SetObjectValue(key, name, value, location)
	End Sub

	Private Shared Sub SetObjectValue(ByVal key As String, ByVal name As String, _
	 ByVal value As Object, ByVal location As AccessType)

		Dim regKey As RegistryKey
		Select Case location
			Case AccessType.LocalMachine
				' The True argument opens the key writable, which SetValue on it needs.
				regKey = Registry.LocalMachine.OpenSubKey(key, True)
			Case AccessType.CurrentUser
				regKey = Registry.CurrentUser.OpenSubKey(key, True)
		End Select

		If regKey Is Nothing Then
			' Key doesn't exist. Create it.
			Select Case location
				Case AccessType.LocalMachine
					' The key that CreateSubKey returns is closed at once, and the key is reopened
					' with write access for the value write below.
					Registry.LocalMachine.CreateSubKey(key).Close()
					' Now open the key as writeable.
					regKey = Registry.LocalMachine.OpenSubKey(key, True)
				Case AccessType.CurrentUser
					Registry.CurrentUser.CreateSubKey(key).Close()
					' Now open the key as writeable.
					regKey = Registry.CurrentUser.OpenSubKey(key, True)
			End Select
		End If

		' Integers are passed as numbers, so the registry stores them as DWORD values; anything
		' else is stored as its string form.
		If value.GetType Is GetType(Integer) Then
			regKey.SetValue(name, value)
		Else
			regKey.SetValue(name, value.ToString)
		End If
		regKey.Close()

	End Sub

	Public Shared Function GetValue(ByVal key As String, ByVal name As String) As String
		Return GetValue(key, name, Nothing, AccessType.LocalMachine)
	End Function

	Public Shared Function GetValue(ByVal key As String, ByVal name As String, _
	 ByVal defaultValue As String, ByVal type As AccessType) As String
		Dim regKey As RegistryKey
		Select Case type
			Case AccessType.LocalMachine
				regKey = Registry.LocalMachine.OpenSubKey(key)
			Case AccessType.CurrentUser
				regKey = Registry.CurrentUser.OpenSubKey(key)
		End Select

		If regKey Is Nothing Then
			Return TextUtil.NothingToBlank(defaultValue)
		End If

		' Read value
		Dim tmpVal As String = CStr(regKey.GetValue(name))
		regKey.Close()
		If tmpVal Is Nothing Then Return TextUtil.NothingToBlank(defaultValue)
		' An empty stored string returns defaultValue as given, without passing it through
		' NothingToBlank, so the one-argument overload returns Nothing here.
		If tmpVal.Length < 1 Then
			tmpVal = defaultValue
		End If

		Return tmpVal
	End Function

End Class
