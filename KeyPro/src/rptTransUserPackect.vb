' Builds report lines for one user. Slot 0 holds the user number and formatted name. Each
' rptTransDetailPackect in TrUserDetail, read at indexes 1 to count, supplies lines from its own
' FormatRptTransLine, copied in order into the following slots.
Option Strict Off
Option Explicit On
Public Class rptTransUserPackect
	
	Public TrUserNo As Integer
	Public TrUserFName As String
	Public TrUserLName As String
	Public TrUserDept As String
	Public TrUserPosition As String
	Public TrUserCustomerField As String
	Public TrUserDetail As Object
	
	Public Function FormatRptTransUserLine(ByVal iAutoFlag As Boolean) As Object
		Dim iTmpCnt As Integer = TrUserDetail.count
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim aLine(iTmpCnt * 3) As String
		Dim iTmpLine As String
		Dim aTmpLine As Object
		Dim iCurrentOutLine As Integer
		Dim aDetail As rptTransDetailPackect
		Dim iTmpUserName As String
		
		iTmpLine = gf_Get_GlobalString("2197") ' user ID
		aLine(0) = iTmpLine & ": " & GetFormattedString(CStr(TrUserNo), 20, StringPosition.StrLeft)
		iTmpLine = gf_Get_GlobalString("2138") ' user Name
		iTmpUserName = GetFormattedName(TrUserFName, TrUserLName)
		aLine(0) = aLine(0) & iTmpLine & ": " & GetFormattedString(iTmpUserName, 50, StringPosition.StrLeft) & vbNewLine
		iCurrentOutLine = 1
		For i = 1 To TrUserDetail.count
			aDetail = TrUserDetail(i)
			' note that we need an array for 1 detail because of multiple in/out
			aTmpLine = aDetail.FormatRptTransLine(iAutoFlag)
			' The detail's result must have at least four slots. Only non-Nothing entries are
			' copied, so iCurrentOutLine advances only for lines actually produced.
			For j = 0 To 3
				If Not aTmpLine(j) Is Nothing Then
					aLine(iCurrentOutLine) = CStr(aTmpLine(j))
					iCurrentOutLine = iCurrentOutLine + 1
				End If
			Next 
		Next 
		FormatRptTransUserLine = aLine
	End Function
End Class
