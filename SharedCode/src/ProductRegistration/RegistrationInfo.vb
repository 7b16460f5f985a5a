' Holds the registration name, company and ignore flag; each is read from the Config
' "Registration" section on first use and written back on every set.
Namespace ProductRegistration
Public Class RegistrationInfo
    Public Shared INI_SECTION As Object = "Registration"
    Public Shared INI_PARAMETER_NAME As Object = "Name"
    Public Shared INI_PARAMETER_COMPANY As Object = "Company"
    Public Shared INI_PARAMETER_IGNORE As Object = "Ignore"

    Private Shared _name As String
    Private Shared _company As String
	Private _ignore As Config.YesNoOption

	Public Shared Property Name() As String
		Get
			' An empty cache counts as not loaded, so an empty stored name is read again on every
			' get.
			If _name = "" Then
				_name = Config.getSetting(INI_SECTION, INI_PARAMETER_NAME, "")
			End If
			Return _name
		End Get
		Set(ByVal Value As String)
			Config.SetSetting(INI_SECTION, INI_PARAMETER_NAME, Value)
			_name = Value
		End Set
	End Property

	Public Shared Property Company() As String
		Get
			If _company = "" Then
				_company = Config.getSetting(INI_SECTION, INI_PARAMETER_COMPANY, "")
			End If
			Return _company
		End Get
		Set(ByVal Value As String)
			Config.SetSetting(INI_SECTION, INI_PARAMETER_COMPANY, Value)
			_company = Value
		End Set
	End Property

	Public Property Ignore() As Boolean
		Get
			' This cache belongs to each instance rather than being shared; Undefined triggers a
			' read that falls back to No.
			If _ignore = Config.YesNoOption.Undefined Then
				_ignore = Config.getEnumSetting(INI_SECTION, INI_PARAMETER_IGNORE, GetType(Config.YesNoOption), Config.YesNoOption.No)
			End If
			Return Config.YesNoOptionToBoolean(_ignore)
		End Get
		Set(ByVal Value As Boolean)
			_ignore = Config.BooleanToYesNoOption(Value)
			' The flag is stored as the enum member's name text.
			Config.SetSetting(INI_SECTION, INI_PARAMETER_IGNORE, _ignore.ToString)
		End Set
	End Property
End Class
End Namespace
