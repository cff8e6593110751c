' Plain field container for one restriction report entry: user, group key, RestTZNo and RestDOW
' values, out/in time strings, a flag and two collections.
Option Strict Off
Option Explicit On
Public Class rptRestPack
	
	Public RestUID As Long
	Public RestUserFname As String
	Public RestUserLName As String
	Public RestGrpKeyNo As Integer
	Public RestTZNo As Integer
	Public RestDOW As Integer
	Public RestTZTimeOut As String
	Public REstTZTimeIn As String
	Public RestKeyFlag As Boolean
	Public DBGroupKeys As Collection
	Public DBGroupUsers As Collection
	Public RestGrpKeyName As String
	Public RestTZString As String
End Class
