''' <summary>
''' Reads and writes program settings through one shared IniFile, which starts on program.ini in the
''' application's base directory and can be swapped by setFilename. Each typed getter goes through
''' the three-argument getSetting and passes its default as text, so a missing value converts back
''' to the default. Each one also returns the default when the stored text cannot be converted.
''' YesNoOption and its Boolean conversions give three-state switches, where Undefined reads as
''' False.
''' </summary>
Public Class Config
    Private Shared filename As String = System.AppDomain.CurrentDomain.BaseDirectory & "\program.ini"
    Private Shared configIniFile As IniFile = New IniFile(filename)
    Enum YesNoOption
        Undefined = 0
        Yes = 1
        No = 2
    End Enum

    ''' <summary>
    ''' Every later getSetting and SetSetting call reads or writes the new file instead.
    ''' </summary>
    Public Shared Sub setFilename(newFilename As String)
        configIniFile = New IniFile(newFilename)
    End Sub
    Public Shared Function YesNoOptionToBoolean(ByVal enumValue As Config.YesNoOption) As Boolean
        Select Case enumValue
            Case YesNoOption.No : Return False
            Case YesNoOption.Undefined : Return False
            Case YesNoOption.Yes : Return True
        End Select
    End Function
    Public Shared Function BooleanToYesNoOption(ByVal booleanValue As Boolean) As YesNoOption
        If (booleanValue) Then Return YesNoOption.Yes
        Return YesNoOption.No
    End Function

    Public Shared Function getSetting(ByVal section As String, ByVal parameter As String) As String
        Return configIniFile.getIniParameter(section, parameter)
    End Function

    ''' <summary>
    ''' Falls back only when the lookup yields Nothing; any other text, an empty string included, is
    ''' returned as it is.
    ''' </summary>
    Public Shared Function getSetting(ByVal section As String, ByVal parameter As String, ByVal defaultValue As String) As String
        Dim returnValue As String = configIniFile.getIniParameter(section, parameter)
        If returnValue IsNot Nothing Then
            Return returnValue
        End If
        Return defaultValue
    End Function

    ''' <summary>
    ''' Convert.ToBoolean accepts only "True" or "False" in any case, so a stored "yes" or "1"
    ''' throws and the default is returned.
    ''' </summary>
    Public Shared Function getBooleanSetting(ByVal section As String, ByVal parameter As String, ByVal defaultValue As Boolean) As Boolean
        Dim returnStringValue As String = getSetting(section, parameter, defaultValue.ToString)
        Try
            Dim returnBooleanValue As Boolean = Convert.ToBoolean(returnStringValue)
            Return returnBooleanValue
        Catch e As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Stored "42" gives 42, while "abc" or "3000000000", which overflows Int32, throws and the
    ''' default is returned.
    ''' </summary>
    Public Shared Function getIntegerSetting(ByVal section As String, ByVal parameter As String, ByVal defaultValue As Integer) As Integer
        Dim returnStringValue As String = getSetting(section, parameter, defaultValue.ToString)
        Try
            Dim returnIntegerValue As Integer = Convert.ToInt32(returnStringValue)
            Return returnIntegerValue
        Catch e As Exception
            Return defaultValue
        End Try
    End Function

    Public Shared Function getYesNoSetting(ByVal section As String, ByVal parameter As String, ByVal defaultValue As [Enum]) As [Enum]
        Return getEnumSetting(section, parameter, GetType(Config.YesNoOption), defaultValue)
    End Function

    ''' <summary>
    ''' Matches the stored text to the enum's member names ignoring case, so "YES" gives
    ''' YesNoOption.Yes, while a number such as "1" matches no name and gives the default.
    ''' </summary>
    Public Shared Function getEnumSetting(ByVal section As String, ByVal parameter As String, ByVal enumType As Type, ByVal defaultValue As [Enum]) As [Enum]
        Dim settingValue As String = getSetting(section, parameter, defaultValue.ToString)
        Dim enumSetting As String
        For Each enumSetting In [Enum].GetNames(enumType)
            If settingValue.ToLower = enumSetting.ToLower Then
                Return [Enum].Parse(enumType, enumSetting)
            End If
        Next
        Return defaultValue
    End Function

    Public Shared Sub SetSetting(ByVal section As String, ByVal parameter As String, ByVal value As String)
        configIniFile.setIniParameter(section, parameter, value)
    End Sub
End Class
