' Base NUnit fixture that points Config at a program.ini and sets the test data and temporary
' folders. Subclasses that override SetUp call MyBase.SetUp first so these paths are set.
Imports NUnit.Framework
Imports System.IO
Public Class IxneLiaTest

	Public Sub New()

	End Sub
	Dim _temporaryDirectory As String
	Public Property TemporaryDirectory() As String
		Get
			Return _temporaryDirectory
		End Get
		Set(ByVal Value As String)
			_temporaryDirectory = Value
		End Set
	End Property

	Dim _testDataDirectory As String
	Public Property TestDataDirectory() As String
		Get
			Return _testDataDirectory
		End Get
		Set(ByVal Value As String)
			_testDataDirectory = Value
		End Set
	End Property

	<SetUp()> Public Overridable Sub SetUp()
        ' Prefers a fixed absolute test data folder when its program.ini exists; otherwise it uses
        ' a TestData folder beside the running assembly.
        If File.Exists("D:/Data/Development/DotNet/TestData/program.ini") Then
            Config.setFilename("D:\Data\Development\DotNet\TestData\program.ini")
            TestDataDirectory = "D:\Data\Development\DotNet\TestData"
        Else

            Config.setFilename(AppDomain.CurrentDomain.BaseDirectory & "TestData\program.ini")
            TestDataDirectory = AppDomain.CurrentDomain.BaseDirectory & "TestData"
        End If

		TemporaryDirectory = Path.GetTempPath() & "Tests"
		' CreateDirectory does nothing if the folder already exists, so repeated runs reuse it.
		Directory.CreateDirectory(TemporaryDirectory)
	End Sub
End Class
