' Builds fixed-layout text for reports: localized column headings, padded or trimmed fields,
' time-zone numbers and day-of-week masks turned into short codes, and "Last, First" names.
' Headings and day names are fetched through gf_Get_GlobalString by numeric string id and cached
' in module-level fields. A field is only filled when it is still empty, so a lookup that returns
' an empty string is retried on every call. ConvertTZ and ConvertDOW reach the day strings through
' the private GetDOWString, and GetFormattedName builds on mTrim.
Option Strict Off
Option Explicit On 
Module ReportPublicFunc
	
	'*************************  User Level Detail  *************************

	Dim UserS1 As String
	Dim UserS2 As String
	Dim UserS3 As String
	Dim UserS4 As String
	Dim UserS5 As String
	Dim UserS6 As String
	Dim UserS7 As String
	Dim UserS8 As String
	Dim UserS9 As String
	Dim UserS10 As String
	Dim UserS11 As String
	Dim UserS12 As String
	Dim UserS13 As String
	Dim UserS14 As String
	Dim UserS15 As String
	Dim UserS16 As String

    ''' <summary>
    ''' Returns the heading for user-detail column 1 to 16. Any other index matches no case, so
    ''' nothing is assigned and the function returns Nothing.
    ''' </summary>
    Function GetUserDetailHeaderString(ByVal iIndex As Integer) As String
        Select Case iIndex
            Case 1
                If UserS1 = "" Then UserS1 = gf_Get_GlobalString("2195")
                GetUserDetailHeaderString = UserS1
            Case 2
                If UserS2 = "" Then UserS2 = gf_Get_GlobalString("2196")
                GetUserDetailHeaderString = UserS2
            Case 3
                If UserS3 = "" Then UserS3 = gf_Get_GlobalString("2197")
                GetUserDetailHeaderString = UserS3
            Case 4
                If UserS4 = "" Then UserS4 = gf_Get_GlobalString("2198")
                GetUserDetailHeaderString = UserS4
            Case 5
                If UserS5 = "" Then UserS5 = gf_Get_GlobalString("2141")
                GetUserDetailHeaderString = UserS5
            Case 6
                If UserS6 = "" Then UserS6 = gf_Get_GlobalString("2186")
                GetUserDetailHeaderString = UserS6
            Case 7
                If UserS7 = "" Then UserS7 = gf_Get_GlobalString("2199")
                GetUserDetailHeaderString = UserS7
            Case 8
                If UserS8 = "" Then UserS8 = gf_Get_GlobalString("2200")
                GetUserDetailHeaderString = UserS8
            Case 9
                If UserS9 = "" Then UserS9 = gf_Get_GlobalString("2202")
                GetUserDetailHeaderString = UserS9
            Case 10
                If UserS10 = "" Then UserS10 = gf_Get_GlobalString("2187")
                GetUserDetailHeaderString = UserS10
            Case 11
                If UserS11 = "" Then UserS11 = gf_Get_GlobalString("2616")
                GetUserDetailHeaderString = UserS11
            Case 12
                If UserS12 = "" Then UserS12 = gf_Get_GlobalString("2201")
                GetUserDetailHeaderString = UserS12
            Case 13
                If UserS13 = "" Then UserS13 = gf_Get_GlobalString("2617")
                GetUserDetailHeaderString = UserS13
            Case 14
                If UserS14 = "" Then UserS14 = gf_Get_GlobalString("2618")
                GetUserDetailHeaderString = UserS14
            Case 15
                If UserS15 = "" Then UserS15 = gf_Get_GlobalString("2215")
                GetUserDetailHeaderString = UserS15
            Case 16
                ' Uses string id 2214, the same id GetDOWString(8) uses, but each function keeps
                ' its own cached copy.
                If UserS16 = "" Then UserS16 = gf_Get_GlobalString("2214")
                GetUserDetailHeaderString = UserS16
        End Select
    End Function

    ''' <summary>
    ''' Day-string cache: entries 1 to 7 back ConvertDOW, and entry 8 backs ConvertTZ.
    ''' </summary>
    Dim DOWS1 As String
    Dim DOWS2 As String
    Dim DOWS3 As String
    Dim DOWS4 As String
    Dim DOWS5 As String
    Dim DOWS6 As String
    Dim DOWS7 As String
    Dim DOWS8 As String

    ''' <summary>
    ''' Same lazy-cache pattern as the heading functions, for indexes 1 to 8. Any other index
    ''' returns Nothing.
    ''' </summary>
    Private Function GetDOWString(ByVal iIndex As Integer) As String
        Select Case iIndex
            Case 1
                If DOWS1 = "" Then DOWS1 = gf_Get_GlobalString("1040")
                GetDOWString = DOWS1
            Case 2
                If DOWS2 = "" Then DOWS2 = gf_Get_GlobalString("1041")
                GetDOWString = DOWS2
            Case 3
                If DOWS3 = "" Then DOWS3 = gf_Get_GlobalString("1042")
                GetDOWString = DOWS3
            Case 4
                If DOWS4 = "" Then DOWS4 = gf_Get_GlobalString("1043")
                GetDOWString = DOWS4
            Case 5
                If DOWS5 = "" Then DOWS5 = gf_Get_GlobalString("1044")
                GetDOWString = DOWS5
            Case 6
                If DOWS6 = "" Then DOWS6 = gf_Get_GlobalString("1045")
                GetDOWString = DOWS6
            Case 7
                If DOWS7 = "" Then DOWS7 = gf_Get_GlobalString("1046")
                GetDOWString = DOWS7
            Case 8
                ' Entry 8 is not a day. ConvertTZ uses it as the text for time zone 0.
                If DOWS8 = "" Then DOWS8 = gf_Get_GlobalString("2214")
                GetDOWString = DOWS8
        End Select
    End Function

    '*************************  Key Level Detail  **************************
    Dim KeyS1 As String
    Dim KeyS2 As String
    Dim KeyS3 As String
    Dim KeyS4 As String
    Dim KeyS5 As String
    Dim KeyS6 As String
    Dim KeyS7 As String
    Dim KeyS8 As String
    Dim KeyS9 As String
    Dim KeyS10 As String
    Dim KeyS11 As String
    Dim KeyS12 As String
    Dim KeyS13 As String
    Dim KeyS14 As String
    Dim KeyS15 As String
    Dim KeyS16 As String
    Dim KeyS17 As String

    ''' <summary>
    ''' Returns the heading for key-detail column 1 to 17. Any other index returns Nothing.
    ''' </summary>
    Function GetKeyDetailHeaderString(ByVal iIndex As Integer) As String
        Select Case iIndex
            Case 1
                ' The cached value is stored already uppercased. Only columns 1 and 17 are changed
                ' by UCase.
                If KeyS1 = "" Then KeyS1 = UCase(gf_Get_GlobalString("1169"))
                GetKeyDetailHeaderString = KeyS1
            Case 2
                If KeyS2 = "" Then KeyS2 = gf_Get_GlobalString("2149")
                GetKeyDetailHeaderString = KeyS2
            Case 3
                If KeyS3 = "" Then KeyS3 = gf_Get_GlobalString("2157")
                GetKeyDetailHeaderString = KeyS3
            Case 4
                If KeyS4 = "" Then KeyS4 = gf_Get_GlobalString("2175")
                GetKeyDetailHeaderString = KeyS4
            Case 5
                If KeyS5 = "" Then KeyS5 = gf_Get_GlobalString("2203")
                GetKeyDetailHeaderString = KeyS5
            Case 6
                If KeyS6 = "" Then KeyS6 = gf_Get_GlobalString("1383")
                GetKeyDetailHeaderString = KeyS6
            Case 7
                If KeyS7 = "" Then KeyS7 = gf_Get_GlobalString("2204")
                GetKeyDetailHeaderString = KeyS7
            Case 8
                If KeyS8 = "" Then KeyS8 = gf_Get_GlobalString("1384")
                GetKeyDetailHeaderString = KeyS8
            Case 9
                If KeyS9 = "" Then KeyS9 = gf_Get_GlobalString("2205")
                GetKeyDetailHeaderString = KeyS9
            Case 10
                If KeyS10 = "" Then KeyS10 = gf_Get_GlobalString("1385")
                GetKeyDetailHeaderString = KeyS10
            Case 11
                If KeyS11 = "" Then KeyS11 = gf_Get_GlobalString("2150")
                GetKeyDetailHeaderString = KeyS11
            Case 12
                If KeyS12 = "" Then KeyS12 = gf_Get_GlobalString("1111")
                GetKeyDetailHeaderString = KeyS12
            Case 13
                If KeyS13 = "" Then KeyS13 = gf_Get_GlobalString("2206")
                GetKeyDetailHeaderString = KeyS13
            Case 14
                If KeyS14 = "" Then KeyS14 = gf_Get_GlobalString("2207")
                GetKeyDetailHeaderString = KeyS14
            Case 15
                If KeyS15 = "" Then KeyS15 = gf_Get_GlobalString("2208")
                GetKeyDetailHeaderString = KeyS15
            Case 16
                If KeyS16 = "" Then KeyS16 = gf_Get_GlobalString("2209")
                GetKeyDetailHeaderString = KeyS16
            Case 17
                If KeyS17 = "" Then KeyS17 = UCase(gf_Get_GlobalString("3315"))
                GetKeyDetailHeaderString = KeyS17
        End Select
    End Function

	
    ''' <summary>
    ''' Alignment choice for GetFormattedString. Any value other than StrCenter or StrLeft is
    ''' handled as right alignment.
    ''' </summary>
    Enum StringPosition
        StrLeft
        StrRight
        StrCenter
    End Enum

    ''' <summary>
    ''' Forces iString to exactly iDefLong characters: longer text is cut, shorter text is padded
    ''' with spaces according to iPosition.
    ''' </summary>
    Function GetFormattedString(ByVal iString As String, ByVal iDefLong As Integer, ByVal iPosition As StringPosition) As String

        Dim vbSpace As String
        Dim iSpaces As Integer
        Dim iLen As Integer

        iLen = Len(iString)

        ' Truncation always keeps the leftmost characters, whatever alignment was asked for.
        If iLen > iDefLong Then
            GetFormattedString = Left(iString, iDefLong)
            Exit Function
        End If

        If iLen = iDefLong Then
            GetFormattedString = iString
            Exit Function
        End If

        If iPosition = StringPosition.StrCenter Then 'StrCenter
            ' CInt rounds halves to even (2.5 gives 2, 3.5 gives 4), so subtracting 0.5 first
            ' makes the half-width an exact integer. For "AB" in width 7, the difference is 5 and
            ' iSpaces = CInt(2.5 - 0.5) = 2.
            If (iDefLong - iLen) Mod 2 = 1 Then 'added to avoid whole number problem
                iSpaces = CInt(((iDefLong - iLen) / 2) - 0.5)
            Else
                iSpaces = CInt(((iDefLong - iLen) / 2))
            End If
            vbSpace = Space(iSpaces)
            ' The odd leftover space goes on the right. "AB" in width 7 gives two spaces, "AB",
            ' then three spaces.
            GetFormattedString = vbSpace & iString & vbSpace & Space((iDefLong - iLen) Mod 2)
        ElseIf iPosition = StringPosition.StrLeft Then ' StrLeft
            vbSpace = Space(iDefLong - iLen)
            GetFormattedString = iString & vbSpace
        Else 'StrRight
            vbSpace = Space(iDefLong - iLen)
            GetFormattedString = vbSpace & iString
        End If

    End Function

	
	''' <summary>
	''' Cuts the string at its first Chr(0), as in a fixed-length buffer, then trims. With no null
	''' character both ends are trimmed.
	''' </summary>
	Function mTrim(ByVal iString As String) As String

		Dim ipos As Integer

		ipos = InStr(iString, Chr(0))
		If ipos = 0 Then
			mTrim = Trim(iString)
		Else
			' Only leading spaces are removed here. "  Bob " followed by Chr(0) yields "Bob " with
			' its trailing space.
			mTrim = LTrim(Left(iString, ipos - 1))
		End If

	End Function
	
	''' <summary>
	''' Like mTrim, except that a null-free input that is empty or all spaces becomes one space
	''' instead of "".
	''' </summary>
	Function mKRTrim(ByVal iString As String) As String

		Dim ipos As Integer

		ipos = InStr(iString, Chr(0))
		If ipos = 0 Then
			If Trim(iString) <> "" Then
				mKRTrim = Trim(iString)
			Else
				mKRTrim = " "
			End If
		Else
			' A Chr(0) in the first position gives Left(iString, 0), so the result here can still
			' be "".
			mKRTrim = LTrim(Left(iString, ipos - 1))
		End If

	End Function
	
	''' <summary>
	''' Time zone 0 shows the localized text behind day-string 8. Any other number, negatives
	''' included, is shown as its digits.
	''' </summary>
	Function ConvertTZ(ByVal iTZNo As Integer) As String

        Dim vbReturn As String

		If iTZNo = 0 Then
            vbReturn = GetDOWString(8) 'this is always case ALL
		Else
			vbReturn = CStr(iTZNo)
		End If
        ConvertTZ = vbReturn

    End Function

    ''' <summary>
    ''' Builds a 7-character code from a day bitmask: bit 64 maps to position 1 down to bit 1 at
    ''' position 7. Positions whose bit is clear keep "-".
    ''' </summary>
    Function ConvertDOW(ByVal mstr As Integer) As String

        Dim vbReturn As String
        Dim vbString As String
        ConvertDOW = "-------"
        vbReturn = "-------"

        ' With Option Strict Off, the Integer result of And becomes a Boolean, so any nonzero
        ' result counts as True. Bits above 64 are ignored.
        If (mstr And 64) Then
            vbString = GetDOWString(1)
            ' The Mid statement replaces just one character with the first character of vbString.
            ' Mask 65 (64 + 1) fills positions 1 and 7 and leaves five dashes between them.
            Mid(vbReturn, 1, 1) = vbString
        End If
        If (mstr And 32) Then
            vbString = GetDOWString(2)
            Mid(vbReturn, 2, 1) = vbString
        End If
        If (mstr And 16) Then
            vbString = GetDOWString(3)
            Mid(vbReturn, 3, 1) = vbString
        End If
        If (mstr And 8) Then
            vbString = GetDOWString(4)
            Mid(vbReturn, 4, 1) = vbString
        End If
        If (mstr And 4) Then
            vbString = GetDOWString(5)
            Mid(vbReturn, 5, 1) = vbString
        End If
        If (mstr And 2) Then
            vbString = GetDOWString(6)
            Mid(vbReturn, 6, 1) = vbString
        End If
        If (mstr And 1) Then
            vbString = GetDOWString(7)
            Mid(vbReturn, 7, 1) = vbString
        End If
        ConvertDOW = vbReturn
    End Function

	
    ''' <summary>
    ''' Returns "Last, First", or only the last name when the first is blank, using mTrim on both
    ''' parts. Two blank parts give "".
    ''' </summary>
    Function GetFormattedName(ByVal iFName As String, ByVal iLName As String) As String
        Dim temp As String
        temp = ""
        If mTrim(iLName) = "" And mTrim(iFName) = "" Then
            GetFormattedName = ""
            Exit Function
        End If

        If mTrim(iFName) <> "" Then
            ' With a blank last name and a first name of "Ann", this branch yields ", Ann".
            temp = mTrim(iLName) & ", " & mTrim(iFName)
        Else
            temp = mTrim(iLName)
        End If
        GetFormattedName = temp
    End Function
	
End Module
