' Declares Win32 entry points for INI file reading, device capabilities, window properties and the
' multimedia timer. ReadSettingData wraps the INI string read, looking up a section and key in
' ccOutgoing.ini in the application's own directory.
Option Strict Off
Option Explicit On
Module ModFileSettings
	Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
	Public Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
	Public Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
	Public Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer
	
	Public Declare Function GetProp Lib "user32" Alias "GetPropA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
	
	Public Declare Function timeKillEvent Lib "winmm.dll" (ByVal uID As Integer) As Integer
	Public Declare Function timeBeginPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer
	Public Declare Function timeEndPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer
	Public Declare Function timeGetTime Lib "winmm.dll" () As Integer
	Public Declare Function timeSetEvent Lib "winmm.dll" (ByVal uDelay As Integer, ByVal uResolution As Integer, ByVal lpFunction As Integer, ByVal dwUser As Integer, ByVal uFlags As Integer) As Integer
	
	''' <summary>
	''' strValue is ByRef and is left untouched when the key is missing or empty, so the caller's
	''' prior value acts as the default.
	''' </summary>
	Public Sub ReadSettingData(ByVal strSection As String, ByVal strKey As String, ByRef strValue As String)
		Dim strData As String
		Dim lngResult As Integer
		Dim strDefault As String
		Dim lngSize As Integer
		Dim FileName As String
		
		' A 255-character buffer of null characters for the API to fill; longer values are cut to
		' 254 characters plus the terminator.
		strData = New String(Chr(0), 255)
		strDefault = ""
		lngSize = 255
		FileName = My.Application.Info.DirectoryPath & "\ccOutgoing.ini"
		lngResult = GetPrivateProfileString(strSection, strKey, strDefault, strData, lngSize, FileName)
		' The API returns the number of characters copied without the terminator, so Left drops
		' the trailing nulls; a value of COM3 returns 4 and yields "COM3".
		If lngResult Then strValue = Left(strData, lngResult)
	End Sub
	
End Module
