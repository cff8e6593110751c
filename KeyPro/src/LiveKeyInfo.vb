' Holds one key's location, owner and timestamp fields and turns them into fixed-width text rows
' for two reports. The in-use row rebuilds a Date from the separate year, month, day and time
' parts. The inventory row uses only the key number, name or stock number, box and slot. Both
' methods return a String array typed as Object, and callers fill the fields first.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem
Public Class LiveKeyInfo
	Public mKeyNo As Integer
	Public mKeyName As String
	Public mStockNo As String
	Public mBoxNo As Integer
	Public mSlotNo As Integer
	Public mEventID As Integer
	Public mMonth As Integer
	Public mDay As Integer
	Public mYr As Integer
	Public mHr As Integer
	Public mMin As Integer
	Public mSec As Integer
	Public mUserID_1 As Integer
	Public mUserID_2 As Integer
	Public mUserID_3 As Integer
	Public mOverDueFlag As Boolean
	Public mUserName1 As String
	Public mUserName2 As String
	Public mUserName3 As String
	
	Dim mLiveKeyDateObj As Date
	
	
	''' <summary>
	''' Returns four slots. Slot 0 is the main row ending in a newline. Slots 1 and 2 carry the
	''' second and third user names only when those names are non-empty. Slot 3 is never set.
	''' </summary>
	Public Function FormatRptLiveKeyinUseLine(ByVal iAutoFlag As Boolean) As Object
		Dim iLine(3) As String
		Dim iUA As Short
		Dim LineDateTime As String
		
		iLine(0) = Space(2) & GetFormattedString(CStr(mBoxNo), 5, StringPosition.StrLeft)
		iLine(0) = iLine(0) & GetFormattedString(String.Format("{0:D4}", mKeyNo), 5, StringPosition.StrLeft)
		If iAutoFlag = False Then
			iLine(0) = iLine(0) & GetFormattedString(mKeyName, 20, StringPosition.StrLeft)
		Else
			iLine(0) = iLine(0) & GetFormattedString(mStockNo, 20, StringPosition.StrLeft)
		End If
		' A stored year of 7 becomes 2007. Out-of-range month, day or time parts make the Date
		' constructor throw.
		mLiveKeyDateObj = New Date(2000 + mYr, mMonth, mDay, mHr, mMin, mSec)
		LineDateTime = mLiveKeyDateObj.ToLongTimeString
		iLine(0) = iLine(0) & GetFormattedString(LineDateTime, 12, StringPosition.StrLeft)
		LineDateTime = mLiveKeyDateObj.ToShortDateString
		iLine(0) = iLine(0) & GetFormattedString(LineDateTime, 12, StringPosition.StrLeft)
		iLine(0) = iLine(0) & GetFormattedString(mUserName1, 22, StringPosition.StrLeft)
		iLine(0) = iLine(0) & GetFormattedString(modPublic.gf_ConvertBoolean(mOverDueFlag), 10, StringPosition.StrLeft) & vbNewLine
		If mUserName2 <> "" Then
			' The indent is the sum of the widths before the user column, 2+5+5+20+12+12 = 56, so
			' the extra name lines up under the first.
			iLine(1) = Space(56)
			iLine(1) = iLine(1) & GetFormattedString(mUserName2, 22, StringPosition.StrLeft)
			iLine(1) = iLine(1) & vbNewLine
		End If
		If mUserName3 <> "" Then
			iLine(2) = Space(56)
			iLine(2) = iLine(2) & GetFormattedString(mUserName3, 22, StringPosition.StrLeft)
			iLine(2) = iLine(2) & vbNewLine
		End If
		FormatRptLiveKeyinUseLine = iLine
		
	End Function
	
	''' <summary>
	''' Only slot 0 is filled. Key 7 prints as 0007, and auto mode joins the trimmed name and stock
	''' number with a slash.
	''' </summary>
	Public Function FormatRptLiveKeyInvenLine(ByVal iAutoFlag As Boolean) As Object
		Dim iLine(1) As String
		Dim iUA As Short
		
		iLine(0) = Space(5) & GetFormattedString(String.Format("{0:D4}", mKeyNo), 14, StringPosition.StrLeft)
		If iAutoFlag = False Then
			iLine(0) = iLine(0) & GetFormattedString(mKeyName, 40, StringPosition.StrLeft)
		Else
			iLine(0) = iLine(0) & GetFormattedString(mTrim(mKeyName) & "/" & mTrim(mStockNo), 40, StringPosition.StrLeft)
		End If
		iLine(0) = iLine(0) & GetFormattedString(CStr(mBoxNo), 15, StringPosition.StrLeft)
		iLine(0) = iLine(0) & GetFormattedString(CStr(mSlotNo), 15, StringPosition.StrLeft) & vbNewLine
		
		FormatRptLiveKeyInvenLine = iLine
	End Function
End Class
