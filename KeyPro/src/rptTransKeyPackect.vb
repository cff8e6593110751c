' Turns one key's TrKeyDetail records into arrays of report text, with a header in slot 0 and rows
' after it. FormatRptTransKeyLine lists every record: it starts a row with each take-out and
' appends the following return to the right, and extra users go on continuation rows.
' FormatRptTransInconsKeyLine outputs only out/in pairs whose first-user IDs differ. Both read
' TrKeyDetails at indexes 1 to Count, stop at the first Nothing item, and use the same date 11,
' time 6, event and name 21 column widths.
Option Strict Off
Option Explicit On
Public Class rptTransKeyPackect
	
	Public TrKeyNo As String
	Public TrKeyName As String
	Public TrKeyStock As String
	''' <summary>
	''' Late-bound list; each non-Nothing item must be a TrKeyDetail.
	''' </summary>
	Public TrKeyDetails As Object
	
	Public Function FormatRptTransKeyLine(ByVal iAutoFlag As Boolean) As Object
		Dim k As Integer
		Dim i As Integer
		Dim iTmpHeaderFlag As Boolean
		Dim iTmpLine As String
		Dim iTmpDetail As TrKeyDetail
		Dim iTmpP As TrKeyDetail
		Dim iTmpCnt As Integer
		Dim iCurrentOutLine As Integer
		Dim aLine() As String
		Dim iTmpCluster1 As String
		Dim iTmpCluster2 As String
		
		Dim iLastOutLine As Integer
		Dim iFirstTitleLine As Boolean
		Dim iHeaderDone As Boolean
		
		
		' With no detail list the function returns Nothing.
		If TrKeyDetails Is Nothing Then Exit Function
		iTmpCnt = TrKeyDetails.Count
		' Each record can use at most three rows, so Count*3+1 slots hold everything; unused slots
		' stay Nothing.
		ReDim aLine(iTmpCnt * 3)
		
		If iAutoFlag = False Then
			iTmpLine = gf_Get_GlobalString("0621")
			aLine(0) = iTmpLine & ": " & TrKeyNo & Space(3) & "(" & TrKeyName & ")" & vbNewLine
		Else
			iTmpLine = gf_Get_GlobalString("0621") & "/" & gf_Get_GlobalString("1104")
			aLine(0) = iTmpLine & ": " & TrKeyNo & "/" & TrKeyStock & Space(3) & "(" & TrKeyName & ")" & vbNewLine
		End If
		If TrKeyDetails Is Nothing Then
			FormatRptTransKeyLine = aLine
			Exit Function
		End If
		
		
		iCurrentOutLine = 1
		iLastOutLine = 1
		For i = 1 To TrKeyDetails.Count
			If TrKeyDetails(i) Is Nothing Then Exit For
			iTmpDetail = TrKeyDetails(i)
			If iTmpDetail.KeyOutFlag Then
				' Before any return has been handled, a take-out at i = 1 reuses slot 1. Every
				' later take-out moves to a fresh slot.
				If iFirstTitleLine = False Then
					If iCurrentOutLine > 1 Or i > 1 Then
						iCurrentOutLine = iCurrentOutLine + 1
					End If
				Else
					iCurrentOutLine = iCurrentOutLine + 1
				End If
				iTmpLine = LoadKeyLine(iTmpDetail, True)
				' No newline yet, so a following return can be appended to this same row.
				aLine(iCurrentOutLine) = iTmpLine
				iLastOutLine = iCurrentOutLine
				iTmpP = iTmpDetail
				iTmpCluster1 = iTmpP.KeyUser2FName
				iTmpCluster2 = iTmpP.KeyUser2LName
				iTmpLine = GetFormattedName(iTmpCluster1, iTmpCluster2)
				' The 21-space indent equals date 11 + time 6 + event with its spaces 4, putting
				' the name under the first-user column.
				If iTmpCluster1 <> "" Or iTmpCluster2 <> "" Then
					iCurrentOutLine = iCurrentOutLine + 1
					aLine(iCurrentOutLine) = Space(21)
					aLine(iCurrentOutLine) = aLine(iCurrentOutLine) & GetFormattedString(iTmpLine, 21, StringPosition.StrLeft)
				End If
				iTmpCluster1 = iTmpP.KeyUser3FName
				iTmpCluster2 = iTmpP.KeyUser3LName
				iTmpLine = GetFormattedName(iTmpCluster1, iTmpCluster2)
				If iTmpCluster1 <> "" Or iTmpCluster2 <> "" Then
					iCurrentOutLine = iCurrentOutLine + 1
					aLine(iCurrentOutLine) = Space(21)
					aLine(iCurrentOutLine) = aLine(iCurrentOutLine) & GetFormattedString(iTmpLine, 21, StringPosition.StrLeft)
				End If
				' Signals that a take-out row is open, waiting for its return.
				iHeaderDone = True
				
			Else
				' A return with no open take-out gets its own row, with the out columns left
				' blank.
				If iHeaderDone = True Then
				Else
					If iCurrentOutLine > 1 Or iLastOutLine > 1 Then
						iCurrentOutLine = iCurrentOutLine + 1
						iLastOutLine = iCurrentOutLine
					End If
				End If
				' 42 blanks stand in for the take-out columns, 11+6+1+2+1+21, when the event text
				' is two characters. An unset slot compares equal to "".
				If aLine(iLastOutLine) = "" Then aLine(iLastOutLine) = Space(42)
				iTmpLine = LoadKeyLine(iTmpDetail, False, aLine(iLastOutLine)) & vbNewLine
				aLine(iLastOutLine) = iTmpLine
				iTmpP = iTmpDetail
				iTmpCluster1 = iTmpP.KeyUser2FName
				iTmpCluster2 = iTmpP.KeyUser2LName
				iTmpLine = GetFormattedName(iTmpCluster1, iTmpCluster2)
				If iTmpCluster1 <> "" Or iTmpCluster2 <> "" Then
					' With no take-out continuation row, start one padded 63 spaces: 42 out
					' columns plus the return's 21-character prefix. Otherwise append to the
					' take-out's second-user row, which is already 42 wide, after 21 more spaces.
					If iLastOutLine = iCurrentOutLine Then
						iCurrentOutLine = iCurrentOutLine + 1
						aLine(iCurrentOutLine) = Space(63)
						aLine(iCurrentOutLine) = aLine(iCurrentOutLine) & GetFormattedString(iTmpLine, 21, StringPosition.StrLeft)
					Else
						aLine(iLastOutLine + 1) = aLine(iLastOutLine + 1) & Space(21)
						aLine(iLastOutLine + 1) = aLine(iLastOutLine + 1) & GetFormattedString(iTmpCluster2 & ", " & iTmpCluster1, 21, StringPosition.StrLeft)
					End If
				Else
					' With no second return user, the take-out's open continuation row still needs
					' its newline.
					If iLastOutLine <> iCurrentOutLine Then
						If iLastOutLine + 1 = iCurrentOutLine Then
							aLine(iLastOutLine + 1) = aLine(iLastOutLine + 1) & vbNewLine
						Else
							aLine(iLastOutLine + 1) = aLine(iLastOutLine + 1) & vbNewLine
						End If
					End If
				End If
				iTmpCluster1 = iTmpP.KeyUser3FName
				iTmpCluster2 = iTmpP.KeyUser3LName
				iTmpLine = GetFormattedName(iTmpCluster1, iTmpCluster2)
				If iTmpCluster1 <> "" Or iTmpCluster2 <> "" Then
					' A new row is needed unless the take-out already filled rows last+1 and
					' last+2. In that case the name joins its third-user row.
					If iLastOutLine = iCurrentOutLine Or iLastOutLine + 1 = iCurrentOutLine Then
						iCurrentOutLine = iCurrentOutLine + 1
						aLine(iCurrentOutLine) = Space(63)
						aLine(iCurrentOutLine) = aLine(iCurrentOutLine) & GetFormattedString(iTmpLine, 21, StringPosition.StrLeft) & vbNewLine
					Else
						aLine(iLastOutLine + 2) = aLine(iLastOutLine + 2) & Space(21)
						aLine(iLastOutLine + 2) = aLine(iLastOutLine + 2) & GetFormattedString(iTmpCluster2 & ", " & iTmpCluster1, 21, StringPosition.StrLeft) & vbNewLine
					End If
				ElseIf iLastOutLine + 2 = iCurrentOutLine Then
					aLine(iLastOutLine + 2) = aLine(iLastOutLine + 2) & vbNewLine
				End If
				' Moving past the last used row means the next record starts below this pair.
				' Clearing iHeaderDone makes a following return stand alone.
				iLastOutLine = iCurrentOutLine + 1
				
				iFirstTitleLine = True
				iHeaderDone = False
			End If
		Next 
		FormatRptTransKeyLine = aLine
		
	End Function
	
	
	''' <summary>
	''' Columns: date right-aligned in 11, short time in 6, event text between single spaces, first
	''' user's formatted name in 21. With OutFlag False the same columns are appended to iLine.
	''' </summary>
	Private Function LoadKeyLine(ByVal iTmpP As TrKeyDetail, ByVal OutFlag As Boolean, Optional ByVal iLine As String = "") As String
		Dim LineDateTime As String
		Dim LineUserName As String
		Dim LineLName As String
		Dim LineFName As String
		
		
		If OutFlag = True Then
			LineDateTime = GetFormattedString(CStr(iTmpP.KeyDate), 11, StringPosition.StrRight)
			LineDateTime = LineDateTime & GetFormattedString(FormatDateTime(iTmpP.KeyTime, DateFormat.ShortTime), 6, StringPosition.StrRight)
			LineDateTime = LineDateTime & Space(1) & Convert2LetterEvent(iTmpP.KeyEvent) & Space(1)
			LineFName = mTrim(iTmpP.KeyUser1FName)
			LineLName = mTrim(iTmpP.KeyUser1LName)
			LineUserName = GetFormattedName(LineFName, LineLName)
			LineDateTime = LineDateTime & GetFormattedString(LineUserName, 21, StringPosition.StrLeft)
		Else
			LineDateTime = iLine & GetFormattedString(CStr(iTmpP.KeyDate), 11, StringPosition.StrRight)
			LineDateTime = LineDateTime & GetFormattedString(FormatDateTime(iTmpP.KeyTime, DateFormat.ShortTime), 6, StringPosition.StrRight)
			LineDateTime = LineDateTime & Space(1) & Convert2LetterEvent(iTmpP.KeyEvent) & Space(1)
			LineFName = mTrim(iTmpP.KeyUser1FName)
			LineLName = mTrim(iTmpP.KeyUser1LName)
			LineUserName = GetFormattedName(LineFName, LineLName)
			LineDateTime = LineDateTime & GetFormattedString(LineUserName, 21, StringPosition.StrLeft)
		End If
		LoadKeyLine = LineDateTime
	End Function
	
	''' <summary>
	''' Codes 19, 20 and 22 map to looked-up text. Any other code yields two spaces, keeping the
	''' columns aligned.
	''' </summary>
	Private Function Convert2LetterEvent(ByVal iEventCode As Integer) As String
		Dim iLine As String
		If iEventCode = 19 Then
			iLine = gf_Get_GlobalString("2626")
			Convert2LetterEvent = iLine
		ElseIf iEventCode = 20 Then 
			iLine = gf_Get_GlobalString("2627")
			Convert2LetterEvent = iLine
		ElseIf iEventCode = 22 Then 
			iLine = gf_Get_GlobalString("2628")
			Convert2LetterEvent = iLine
		Else
			Convert2LetterEvent = Space(2)
		End If
	End Function
	
	''' <summary>
	''' Each return is paired with the latest take-out seen since the last pairing, and the pair is
	''' reported only when the first-user IDs differ. Returns with no pending take-out are ignored.
	''' A second take-out before a return replaces the first.
	''' </summary>
	Public Function FormatRptTransInconsKeyLine(ByVal iAutoFlag As Boolean) As Object
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim iCurrentOutLine As Integer
		Dim iLastOutLine As Integer
		Dim aLine() As String
		Dim iTmpLine As String
		Dim iOutFlag As Boolean
		Dim iTmpUser1Name As String
		Dim iTmpUser2Name As String
		Dim iTmpUser3Name As String
		Dim iTmpDetail As TrKeyDetail
		Dim iTmpOutDetail As TrKeyDetail
		Dim iTmpInDetail As TrKeyDetail
		Dim iInUser3Matched As Boolean
		Dim iInUser2Matched As Boolean
		Dim iInUserMatched As Boolean
		Dim iTmpCnt As Integer
		Dim iTmpCluster1 As String
		Dim iTmpCluster2 As String
		Dim iTmpLine2 As String
		Dim iOutKeyFound As Boolean
		
		iTmpCnt = TrKeyDetails.Count * 3
		ReDim aLine(iTmpCnt + 1)
		j = 1
		
		For i = 1 To TrKeyDetails.Count
			If TrKeyDetails(i) Is Nothing Then Exit For
			iTmpDetail = TrKeyDetails(i)
			iOutFlag = iTmpDetail.KeyOutFlag
			
			If iOutFlag = True Then '  outkey found
				iTmpOutDetail = iTmpDetail
				iOutKeyFound = True
			End If
			If iOutFlag = False And iOutKeyFound = True Then  ' It is probable an inkey if it is Notmatched ,otherwise just ignore
				' The check returns True when the IDs differ, so iInUserMatched True means a
				' mismatch.
				iInUserMatched = CheckKeyOutInUserNotMatch(iTmpOutDetail, iTmpDetail)
				iOutKeyFound = False
				If iInUserMatched = True Then ' look for If this is not a false inconsistency Any user matched for out/in
					'for this subset of rptMisplaceKey
					If aLine(0) = "" Then
						' The header is written only on the first mismatching pair, so a key with
						' none returns an array whose slot 0 is unset.
						If iAutoFlag = False Then
							iTmpLine = gf_Get_GlobalString("0621")
							aLine(0) = iTmpLine & ": " & TrKeyNo & Space(3) & "(" & TrKeyName & ")" & vbNewLine
						Else
							iTmpLine = gf_Get_GlobalString("0621") & "/" & gf_Get_GlobalString("1104")
							aLine(0) = iTmpLine & ": " & TrKeyNo & "/" & TrKeyStock & Space(3) & "(" & TrKeyName & ")" & vbNewLine
						End If
					End If
					' Take-out user is printed as "Last, First" directly, while the return's user
					' goes through GetFormattedName.
					aLine(j) = GetFormattedString(CStr(iTmpOutDetail.KeyDate), 11, StringPosition.StrRight)
					aLine(j) = aLine(j) & GetFormattedString(FormatDateTime(iTmpOutDetail.KeyTime, DateFormat.ShortTime), 6, StringPosition.StrRight)
					aLine(j) = aLine(j) & Space(1) & Convert2LetterEvent(iTmpOutDetail.KeyEvent) & Space(1)
					aLine(j) = aLine(j) & GetFormattedString(mTrim(iTmpOutDetail.KeyUser1LName) & ", " & mTrim(iTmpOutDetail.KeyUser1FName), 21, StringPosition.StrLeft)
					
					aLine(j) = aLine(j) & GetFormattedString(CStr(iTmpDetail.KeyDate), 11, StringPosition.StrRight)
					aLine(j) = aLine(j) & GetFormattedString(FormatDateTime(iTmpDetail.KeyTime, DateFormat.ShortTime), 6, StringPosition.StrRight)
					aLine(j) = aLine(j) & Space(1) & Convert2LetterEvent(iTmpDetail.KeyEvent) & Space(1)
					iTmpLine = GetFormattedName(iTmpDetail.KeyUser1FName, iTmpDetail.KeyUser1LName)
					aLine(j) = aLine(j) & GetFormattedString(iTmpLine, 21, StringPosition.StrLeft) & vbNewLine
					j = j + 1
					' With Option Strict Off, the return's KeyUser2ID converts to Boolean, so any
					' non-zero ID adds the row even when the take-out has no second user.
					If iTmpOutDetail.KeyUser2FName <> "" Or iTmpDetail.KeyUser2ID Then
						aLine(j) = Space(21)
						iTmpLine = GetFormattedName(iTmpOutDetail.KeyUser2FName, iTmpOutDetail.KeyUser2LName)
						aLine(j) = aLine(j) & GetFormattedString(iTmpLine, 41, StringPosition.StrLeft)
						iTmpLine = GetFormattedName(iTmpDetail.KeyUser2FName, iTmpDetail.KeyUser2LName)
						aLine(j) = aLine(j) & GetFormattedString(iTmpLine, 22, StringPosition.StrLeft) & vbNewLine
						j = j + 1
					End If
					If iTmpOutDetail.KeyUser3FName <> "" Or iTmpDetail.KeyUser3ID Then
						aLine(j) = Space(21)
						iTmpLine = GetFormattedName(iTmpOutDetail.KeyUser3FName, iTmpOutDetail.KeyUser3LName)
						aLine(j) = aLine(j) & GetFormattedString(iTmpLine, 41, StringPosition.StrLeft)
						iTmpLine = GetFormattedName(iTmpDetail.KeyUser3FName, iTmpDetail.KeyUser3LName)
						aLine(j) = aLine(j) & GetFormattedString(iTmpLine, 22, StringPosition.StrLeft) & vbNewLine
						j = j + 1
					End If
					
				End If
				
			End If
		Next 
		FormatRptTransInconsKeyLine = aLine
		
	End Function
	
	
	''' <summary>
	''' Only first-user IDs are compared. The result is True when they differ.
	''' </summary>
	Private Function CheckKeyOutInUserNotMatch(ByVal iOutP As TrKeyDetail, ByVal iInP As TrKeyDetail) As Boolean
		If iOutP.KeyUser1ID = iInP.KeyUser1ID Then
			CheckKeyOutInUserNotMatch = False
		Else
			CheckKeyOutInUserNotMatch = True
		End If
	End Function
	
	Public Enum KeyEventType
		KeyOut = 0
		KeyIn = 1
	End Enum
End Class
