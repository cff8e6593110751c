' One key transaction record: out or in flag, date, time, event code, stock number, and up to
' three users' IDs and first and last names.
Option Strict Off
Option Explicit On
Public Class TrKeyDetail
	
	
	Public KeyOutFlag As Boolean
	Public KeyTime As Date
	Public KeyDate As Date
	Public KeyValidTime As Boolean
	Public KeyUser1ID As Integer
	Public KeyUser1FName As String
	Public KeyUser1LName As String
	Public KeyUser2ID As Integer
	Public KeyUser2FName As String
	Public KeyUser2LName As String
	Public KeyUser3ID As Integer
	Public KeyUser3FName As String
	Public KeyUser3LName As String
	Public KeyStockNumber As String
	Public KeyEvent As Integer
	
End Class
