' Plain container for a user's names, phones, employee ID, title, email, address and comment, plus
' the key and user IDs; it has no methods.
Option Strict Off
Option Explicit On
Public Class rptSecondaryUserInfoPack
	
	Public sUserLName As String
	Public sUserFName As String
	Public sUserPhone1 As String
	Public sUserPhone2 As String
	Public sUserEmpID As String
	Public sUserTitle As String
	Public sUserEmail As String
	Public sAddress As String
	Public sCity As String
	Public sState As String
	Public sZip As String
	Public sCountry As String
	Public sComment As String
	
	Public sKeyID As Long
	Public sUserID As Long
	
End Class
