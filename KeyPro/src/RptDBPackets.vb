Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic

Public Class rptDBUserListPackect

    Public DBUserID As Integer   'Unique ID of User Record
    Public DBUserFName As String
    Public DBUserLName As String
    Public DBUserAccLevel As Integer
    Public DBUserRestFlag As Boolean
    Public DBUserOneTimeFlag As Boolean
    Public DBUserBioFlag As Boolean
    Public DBUserMutiFlag As Boolean
    Public DBUserEmerFlag As Boolean
    Public DBUserInstantFlag As Boolean
    Public DBUserCardAccFlag As Boolean
    Public DBUserSingleKeyFlag As Boolean
    Public DBUserDepartID As Integer
    Public DBUserActiveDate As System.DateTime
    Public DBUserDeactiveDate As System.DateTime
    Public DBUserDepartName As String
    Public DBUserPosition As String
    Public DBUserPhone As String

    Public DBUserDisableFlag As Boolean
    Public DBUserKeyPadDisableFlag As Boolean
    Public DbUserMultiKeyCt As Integer
    ''' <summary>
    ''' Packed bits, decoded by UnpackTmpLong into DBUserDisableFlag, DBUserKeyPadDisableFlag and
    ''' DbUserMultiKeyCt.
    ''' </summary>
    Public DBTmpLong As Long            'Temp Long for Database Extraction

    Public DBUserRest As Object    'Collection of rptRestPack
    Private YesString As String
    Private NoString As String

    Public DBUserInfo As rptSecondaryUserInfoPack

    ''' <summary>
    ''' Set by FormatRptDBUserDetailLine to the number of user lines before the restriction lines.
    ''' </summary>
    Public UserLinesCount As Integer

    ''' <summary>
    ''' Returns a two-element String array as Object: the summary line, then an optional
    ''' deactivation-date line.
    ''' </summary>
    Public Function FormatRptDBUserLine() As Object
        Dim UserMString(1) As String
        Dim FormattedString As String
        Dim FirstLineString As String

        LoadGlobString()
        '1st string: 1st line
        FormattedString = String.Format("{0:D4}", DBUserID)
        ' The ID is zero-padded to 4 digits, then right-aligned in 5. For example 7 becomes "
        ' 0007".
        UserMString(0) = ReportPublicFunc.GetFormattedString(FormattedString, 5, ReportPublicFunc.StringPosition.StrRight) & Space(2)    'User Unique ID

        FormattedString = ReportPublicFunc.GetFormattedName(DBUserFName, DBUserLName)
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(FormattedString, 26, ReportPublicFunc.StringPosition.StrLeft) & Space(2)    'Name
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserRestFlag), 7, ReportPublicFunc.StringPosition.StrLeft)     'Group Restriction
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserEmerFlag), 7, ReportPublicFunc.StringPosition.StrLeft)     'Emergency
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserCardAccFlag), 7, ReportPublicFunc.StringPosition.StrLeft)     'Card Access
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(ConvertSingleMultiKey(DBUserSingleKeyFlag), 7, ReportPublicFunc.StringPosition.StrLeft)       'Single or Multi Key
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserOneTimeFlag), 7, ReportPublicFunc.StringPosition.StrLeft)       'One Time
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserBioFlag), 7, ReportPublicFunc.StringPosition.StrLeft)           'Bio
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserInstantFlag), 7, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf     'Instant

        '2nd string: 2nd line
        If DBUserDeactiveDate > #1/1/1900# Then                   'Check if deactive date is valid
            FirstLineString = gf_Get_GlobalString("2187") & ": "     'Date
            UserMString(1) = Space(7) & FirstLineString
            UserMString(1) = UserMString(1) & ReportPublicFunc.GetFormattedString(DBUserDeactiveDate, 30, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf     'User's Information
        End If
        FormatRptDBUserLine = UserMString
    End Function

    Public Function FormatRptDBUserDetailLine() As Object
        Dim iRestCt As Integer
        Dim FormattedString As String
        Dim RestString1 As String
        Dim UserMString() As String
        Dim rptRest As rptRestPack
        Dim i As Integer
        Dim RestLinesCount As Integer       'User Restriction Lines Count
        Dim UserLinesCount As Integer   'User Info String Count
        Dim FinalUserLinesCount As Integer   'User Info String Count
        Dim UserInfoString As Object    'Personal User Info String

        Dim MaxLineCt As Integer = 41
        ReDim UserMString(MaxLineCt)

        LoadGlobString()

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(1)    '1st string: 1st line - User's ID 
        UserMString(0) = ReportPublicFunc.GetFormattedString(FormattedString, 18, ReportPublicFunc.StringPosition.StrLeft) & ": "
        FormattedString = ReportPublicFunc.GetFormattedName(DBUserFName, DBUserLName)   '1st string: 1st line - User's Name
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(FormattedString, 30, ReportPublicFunc.StringPosition.StrLeft)

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(2)    '1st string: 1st line - Emergency Flag
        UserMString(0) = UserMString(0) & ReportPublicFunc.GetFormattedString(FormattedString, 22, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(0) = UserMString(0) & ": " & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserEmerFlag), 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        '2nd string: 2nd line - 1st String
        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(3)    '2nd string: 2nd line - User's Unique ID
        UserMString(1) = ReportPublicFunc.GetFormattedString(FormattedString, 18, ReportPublicFunc.StringPosition.StrLeft) & ": "
        UserMString(1) = UserMString(1) & ReportPublicFunc.GetFormattedString(String.Format("{0:D4}", DBUserID), 30, ReportPublicFunc.StringPosition.StrLeft)

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(4)    '2nd string: 2nd line - Card Access Flag
        UserMString(1) = UserMString(1) & ReportPublicFunc.GetFormattedString(FormattedString, 22, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(1) = UserMString(1) & ": " & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserCardAccFlag), 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        '3rd string: 3rd line - 3rd String
        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(5)    '3rd string: 3nd line - User's Access Level
        UserMString(2) = ReportPublicFunc.GetFormattedString(FormattedString, 18, ReportPublicFunc.StringPosition.StrLeft) & ": "
        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(6)    '3rd string: 3nd line - User's Access Level
        ' The access level number is appended to text 6 inside the 30-wide value column.
        UserMString(2) = UserMString(2) & ReportPublicFunc.GetFormattedString(FormattedString & DBUserAccLevel, 30, ReportPublicFunc.StringPosition.StrLeft)

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(7)    '3rd string: 3rd line - Group Restriction Flag
        UserMString(2) = UserMString(2) & ReportPublicFunc.GetFormattedString(FormattedString, 22, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(2) = UserMString(2) & ": " & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserRestFlag), 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        '4th string: 4th line - 4th String
        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(8)    '4th string: 4th - User's department
        UserMString(3) = ReportPublicFunc.GetFormattedString(FormattedString, 18, ReportPublicFunc.StringPosition.StrLeft) & ": "
        UserMString(3) = UserMString(3) & ReportPublicFunc.GetFormattedString(DBUserDepartID, 30, ReportPublicFunc.StringPosition.StrLeft)

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(9)     '4th string: 4th - One Time flag
        UserMString(3) = UserMString(3) & ReportPublicFunc.GetFormattedString(FormattedString, 22, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(3) = UserMString(3) & ": " & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserOneTimeFlag), 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        '5th string: 5th line - 5th String
        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(10)  '5th string: 5th line - Expire Date
        UserMString(4) = ReportPublicFunc.GetFormattedString(FormattedString, 18, ReportPublicFunc.StringPosition.StrLeft) & ": "
        ' #1/1/1900# means no expiry date. A 30-space blank keeps the Disable column in place.
        If DBUserDeactiveDate = #1/1/1900# Then
            UserMString(4) = UserMString(4) & ReportPublicFunc.GetFormattedString("", 30, ReportPublicFunc.StringPosition.StrLeft)
        Else
            UserMString(4) = UserMString(4) & ReportPublicFunc.GetFormattedString(DBUserDeactiveDate, 30, ReportPublicFunc.StringPosition.StrLeft)
        End If

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(11)   '5th string: 5th line - Disable Flag
        UserMString(4) = UserMString(4) & ReportPublicFunc.GetFormattedString(FormattedString, 22, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(4) = UserMString(4) & ": " & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserDisableFlag), 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        '6th string: 6th line - 6th String

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(12)  '6th string: 6th line - Key/Profile Mode
        UserMString(5) = ReportPublicFunc.GetFormattedString(FormattedString, 18, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(5) = UserMString(5) & ": " & ReportPublicFunc.GetFormattedString(ConvertSingleMultiKey(DBUserSingleKeyFlag), 30, ReportPublicFunc.StringPosition.StrLeft)

        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(13)  '6th string: 6th line - Key Pad Disable Flag
        UserMString(5) = UserMString(5) & ReportPublicFunc.GetFormattedString(FormattedString, 22, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(5) = UserMString(5) & ": " & ReportPublicFunc.GetFormattedString(ConvertBoolean(DBUserKeyPadDisableFlag), 14, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        '7th string: 7th line - 7th String
        FormattedString = ReportPublicFunc.GetUserDetailHeaderString(14)  '7th string: 7th line - # of Key to Release
        UserMString(6) = ReportPublicFunc.GetFormattedString(FormattedString, 18, ReportPublicFunc.StringPosition.StrLeft)
        UserMString(6) = UserMString(6) & ": " & ReportPublicFunc.GetFormattedString(ConvertMutiKeyCt(DbUserMultiKeyCt), 30, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        If DBUserInfo Is Nothing Then
            FinalUserLinesCount = 6
        Else
            '8th string 8 - 15: 
            UserLinesCount = GetUserInfoLineCount()
            FinalUserLinesCount = 6 + UserLinesCount
            UserInfoString = GetUserInfoString()
            For i = 7 To FinalUserLinesCount
                UserMString(i) = UserInfoString(i - 7)
            Next
        End If

        Me.UserLinesCount = FinalUserLinesCount + 1

        If DBUserRest Is Nothing Then
            Return UserMString
        End If

        ' Starting at 1 puts the first restriction line right after the last user line.
        RestLinesCount = 1
        ' DBUserRest is read late-bound as a 1-based collection. The loop stops at the first
        ' Nothing entry, and each entry is used as an rptRestPack.
        For iRestCt = 1 To DBUserRest.Count
            If DBUserRest(iRestCt) Is Nothing Then
                Exit For
            End If
            'Write User Restriction for the User
            rptRest = DBUserRest(iRestCt)

            ' Restrictions without RestKeyFlag are marked with text 15 plus "*", right-aligned in
            ' 3 columns. Others get 3 spaces so later columns line up.
            If rptRest.RestKeyFlag = False Then
                FormattedString = ReportPublicFunc.GetUserDetailHeaderString(15)   '8th - 10th String: GetFormatted String - Group Keys
                FormattedString = FormattedString & "*"
                RestString1 = ReportPublicFunc.GetFormattedString(FormattedString, 3, ReportPublicFunc.StringPosition.StrRight)
            Else
                RestString1 = Space(3)
            End If
            UserMString(FinalUserLinesCount + RestLinesCount) = RestString1

            FormattedString = ReportPublicFunc.GetFormattedString(String.Format("{0:D4}", rptRest.RestGrpKeyNo), 4, ReportPublicFunc.StringPosition.StrLeft) & Space(3)  '8th - 10th String: Group Key No and Name     
            UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & FormattedString

            FormattedString = ReportPublicFunc.GetFormattedString(rptRest.RestGrpKeyName, 18, ReportPublicFunc.StringPosition.StrLeft) & Space(1)  '8th - 10th String: Group Key No and Name     
            UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & FormattedString

            ' An empty RestTZString shows text 16 in the 28-wide time zone column instead.
            If rptRest.RestTZString = "" Then
                FormattedString = ReportPublicFunc.GetUserDetailHeaderString(16)
                FormattedString = ReportPublicFunc.GetFormattedString(FormattedString, 28, ReportPublicFunc.StringPosition.StrLeft)     '8th -10th String: GetFormatted String - No Timezone
            Else
                FormattedString = ReportPublicFunc.GetFormattedString(rptRest.RestTZString, 28, ReportPublicFunc.StringPosition.StrLeft)    '8th - 10th String: User Timezone string
            End If
            UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & FormattedString

            FormattedString = ReportPublicFunc.GetFormattedString(ReportPublicFunc.ConvertDOW(rptRest.RestDOW), 15, ReportPublicFunc.StringPosition.StrLeft) & Space(1)  'Get formatted String - DOW
            UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & FormattedString & vbCrLf

            RestLinesCount = RestLinesCount + 1         'Increment RestLine Count

            'Write User Group Keys if Group Key List is valid
            If rptRest.DBGroupKeys Is Nothing Then
                ' A restriction without a group key list takes only its one line, with no blank
                ' line after it.
                Continue For
            End If

            ' The array grows by half the key count plus one for each key list. The Double is
            ' rounded on assignment. ReDim Preserve keeps the lines already built.
            MaxLineCt = MaxLineCt + (rptRest.DBGroupKeys.Count / 2) + 1
            ReDim Preserve UserMString(MaxLineCt)

            ' Keys are laid out two per line in 28-wide columns, with each line indented 29. For
            ' example 5 keys fill three lines: 1-2, 3-4 and 5.
            For i = 1 To rptRest.DBGroupKeys.Count
                FormattedString = ReportPublicFunc.GetFormattedString(rptRest.DBGroupKeys(i), 28, ReportPublicFunc.StringPosition.StrLeft) '8th - 10th String: Group Key
                If i = 1 Then
                    ' The line is still Nothing here, which "&" treats as an empty string, so it
                    ' starts with the indent.
                    UserMString(FinalUserLinesCount + RestLinesCount) = Space(29) & UserMString(FinalUserLinesCount + RestLinesCount) & FormattedString
                ElseIf i = 2 Then
                    UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & FormattedString
                Else
                    ' Keys 3, 5, 7 and so on end the current line and start a new indented one.
                    If (((i - 1) Mod 2) = 0) Then
                        UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & vbCrLf
                        RestLinesCount = RestLinesCount + 1         'Increment RestLine Count
                        UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & Space(29) & FormattedString
                    Else
                        UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & FormattedString
                    End If
                End If
            Next
            ' The double vbCrLf leaves a blank line after each key block. RestLinesCount then
            ' moves to the next free line.
            UserMString(FinalUserLinesCount + RestLinesCount) = UserMString(FinalUserLinesCount + RestLinesCount) & vbCrLf & vbCrLf
            RestLinesCount = RestLinesCount + 1         'Increment RestLine Count
        Next
        Return UserMString

    End Function
    ''' <summary>
    ''' Returns element 0 as the break header, then lines that hold two filled fields each. Fields
    ''' keep the fixed order of the Userinfo slots and empty ones are skipped.
    ''' </summary>
    Private Function GetUserInfoString() As Object
        'Returns User's personal information in an array 
        Dim i, iTmp As Integer
        Dim bTitle As Boolean
        Dim sTmp, FormattedString, UserMString() As String
        ' Slots 0 to 9 match the fields below. Slot 10 is never filled, so it is always skipped by
        ' the loop.
        Dim Userinfo(10) As String      'Temp User info array
        'Add personal user info line into Userinfo array
        iTmp = 0
        With DBUserInfo
            If .sUserEmpID <> "" Then
                sTmp = gf_Get_GlobalString("3303")
                Userinfo(0) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sUserEmpID
                iTmp = iTmp + 1
            End If
            If .sUserTitle <> "" Then
                sTmp = gf_Get_GlobalString("3304")
                Userinfo(1) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sUserTitle
                iTmp = iTmp + 1
            End If
            If .sUserPhone1 <> "" Then
                sTmp = gf_Get_GlobalString("3305")
                Userinfo(2) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sUserPhone1
                iTmp = iTmp + 1
            End If
            If .sUserPhone2 <> "" Then
                sTmp = gf_Get_GlobalString("3306")
                Userinfo(3) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sUserPhone2
                iTmp = iTmp + 1
            End If
            If .sUserEmail <> "" Then
                sTmp = gf_Get_GlobalString("3307")
                Userinfo(4) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sUserEmail
                iTmp = iTmp + 1
            End If
            If .sAddress <> "" Then
                sTmp = gf_Get_GlobalString("3308")
                Userinfo(5) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sAddress
            End If
            If .sCity <> "" Then
                sTmp = gf_Get_GlobalString("3309")
                Userinfo(6) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sCity
                iTmp = iTmp + 1
            End If
            If .sState <> "" Then
                sTmp = gf_Get_GlobalString("3310")
                Userinfo(7) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sState
                iTmp = iTmp + 1
            End If
            If .sZip <> "" Then
                sTmp = gf_Get_GlobalString("3311")
                Userinfo(8) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sZip
                iTmp = iTmp + 1
            End If
            If .sCountry <> "" Then
                sTmp = gf_Get_GlobalString("3312")
                Userinfo(9) = ReportPublicFunc.GetFormattedString(sTmp, 11, ReportPublicFunc.StringPosition.StrLeft) & ": " & .sCountry
                iTmp = iTmp + 1

            End If
        End With

        'Filter out Userinfo empty string
        ReDim UserMString(iTmp + 1)
        iTmp = -1
        ' bTitle is True while the current line holds its left field and waits for a right one.
        bTitle = False
        For i = 0 To 10 Step 1
            If i = 0 Then       'Essential info 
                UserMString(0) = GetPersonalInfoH()
                iTmp = 0
            End If
            sTmp = Userinfo(i)      'Assign Info
            If sTmp <> "" Then      'Filter out empty string
                If bTitle = False Then
                    iTmp = iTmp + 1
                    'Its title - pack fortmatted string along with New Line Char -vbCrLf -Begin
                    FormattedString = ReportPublicFunc.GetFormattedString(sTmp, 43, ReportPublicFunc.StringPosition.StrLeft)
                    bTitle = True
                Else
                    'Its content - pack fortmatted string along with New Line Char -vbCrLf -End
                    FormattedString = ReportPublicFunc.GetFormattedString(sTmp, 45, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
                    bTitle = False
                End If
                UserMString(iTmp) = UserMString(iTmp) & FormattedString
            End If
        Next
        ' An odd number of fields leaves the last line with only its left field, so it needs its
        ' own line end.
        If bTitle Then
            'Missing New Line Char
            UserMString(iTmp) = UserMString(iTmp) & vbCrLf
        End If

        Return UserMString            'Return UserInfo String

    End Function
    ''' <summary>
    ''' Builds the centred "----*text*----" break line that opens the personal information block,
    ''' sized against an 86-character page.
    ''' </summary>
    Private Function GetPersonalInfoH() As String
        'Get a 'BreakHeader' string for Personal Information
        'Page width is 86
        Dim sTmp, T1, T2 As String
        Dim lenStrCenter, L As Integer

        sTmp = gf_Get_GlobalString("3300")

        'Calculate the left dash pad
        L = Len(sTmp) + 2
        ' "/" yields a Double that is rounded half to even when stored in the Integer. For example
        ' a 21-character text gives L = 23 and 63 / 2 = 31.5, which stores as 32.
        lenStrCenter = (86 - L) / 2
        T1 = StrDup(lenStrCenter, "-")            'dash on left

        'Check for same length of right dash pad 
        L = 2 * lenStrCenter + L
        ' When the rounding went up, the right pad is one dash shorter. In the 21-character case
        ' that gives 32 + 1 + 21 + 1 + 31 = 86 characters.
        If L > 86 Then
            T2 = StrDup((lenStrCenter - 1), "-")       'dash on right
        Else
            T2 = T1
        End If

        GetPersonalInfoH = T1 & "*" & sTmp & "*" & T2
    End Function
    Private Function GetUserInfoLineCount() As Integer
        'Count User's personal information Line count
        Dim iCt As Integer
        iCt = 0

        With DBUserInfo

            If .sUserEmpID <> "" Then
                iCt = iCt + 1
            End If
            If .sUserTitle <> "" Then
                iCt = iCt + 1
            End If
            If .sUserPhone1 <> "" Then
                iCt = iCt + 1
            End If
            If .sUserPhone2 <> "" Then
                iCt = iCt + 1
            End If
            If .sUserEmail <> "" Then
                iCt = iCt + 1
            End If
            If .sAddress <> "" Then
                iCt = iCt + 1
            End If
            If .sCity <> "" Then
                iCt = iCt + 1
            End If
            If .sState <> "" Then
                iCt = iCt + 1
            End If
            If .sZip <> "" Then
                iCt = iCt + 1
            End If
            If .sCountry <> "" Then
                iCt = iCt + 1
            End If

        End With
        ' One header line plus one line per pair of fields, where an odd last field takes its own
        ' line. For example 4 filled fields give 2 + 1 = 3 lines.
        iCt = ((iCt + 1) \ 2) + 1 'Patch up the line count  
        GetUserInfoLineCount = iCt
    End Function
    ''' <summary>
    ''' YesString and NoString are only set by LoadGlobString. Each public format method calls that
    ''' first.
    ''' </summary>
    Private Function ConvertBoolean(ByVal iCode As Boolean) As String
        If iCode = True Then
            ConvertBoolean = YesString
        Else
            ConvertBoolean = NoString
        End If
    End Function
    ''' <summary>
    ''' The meaning is inverted: a single-key user prints No, and a profile user prints Yes.
    ''' </summary>
    Private Function ConvertSingleMultiKey(ByVal iCode As Boolean) As String
        If iCode Then
            ConvertSingleMultiKey = NoString  'Single key 
        Else
            ConvertSingleMultiKey = YesString 'Profile
        End If

    End Function

    ''' <summary>
    ''' 0 keys to release means all keys and prints text 2605. Otherwise it prints the count
    ''' followed by text 2606.
    ''' </summary>
    Private Function ConvertMutiKeyCt(ByVal iCode As Integer) As String
        If iCode = 0 Then
            ConvertMutiKeyCt = gf_Get_GlobalString("2605")   'All Key
        Else
            ConvertMutiKeyCt = iCode & " " & gf_Get_GlobalString("2606")
        End If

    End Function
    Private Sub LoadGlobString()
        'Load Global String
        YesString = gYesString
        NoString = gNoString
    End Sub

    ''' <summary>
    ''' Decodes the packed DBTmpLong: bit 0 is the disable flag, bit 1 the keypad disable flag, and
    ''' bits 2 to 5 hold the number of keys to release (0 to 15). The flags are only ever set to
    ''' True here, never cleared.
    ''' </summary>
    Public Sub UnpackTmpLong()
        'Unpacking the lesser than 16 bits

        'Disable Flag (1st bit)
        If (DBTmpLong And 1) <> 0 Then DBUserDisableFlag = True   'Disable flag


        'Keypad Disable Flag (2nd bit)
        If (DBTmpLong And 2) <> 0 Then DBUserKeyPadDisableFlag = True    'KeyPad Disable Flag

        '# of Keys to Release (3 - 6 bits)
        Dim iKeyToRelease As Long
        ' 60 is binary 111100, which keeps bits 2 to 5. For example 43 (101011) sets both flags,
        ' and (43 And 60) >> 2 gives 10 keys.
        iKeyToRelease = DBTmpLong And 60
        iKeyToRelease = iKeyToRelease >> 2

        DbUserMultiKeyCt = iKeyToRelease        'Get # of Key to Release

    End Sub

End Class

''' <summary>
''' Formats one key group: number, name, then its keys two per line.
''' </summary>
Public Class rptDBGroupPackect

    Public DBGrpNo As String
    Public DBGrpName As String
    Public DbGrpKey(500) As String  'String containing key name

    'This method formats the group report
    Public Function FormatRptDBGrpLine() As Object
        Dim i, j As Integer
        Dim FormattedString As String
        Dim RptGrpStr(250) As String

        'Create report string
        RptGrpStr(0) = ReportPublicFunc.GetFormattedString(DBGrpNo, 4, ReportPublicFunc.StringPosition.StrRight) & Space(3)
        RptGrpStr(0) = RptGrpStr(0) & ReportPublicFunc.GetFormattedString(ReportPublicFunc.mTrim(DBGrpName), 25, ReportPublicFunc.StringPosition.StrLeft)

        j = 0
        ' DbGrpKey is read up to its first Nothing slot.
        For i = 0 To UBound(Me.DbGrpKey)
            If DbGrpKey(i) Is Nothing Then Exit For

            FormattedString = ReportPublicFunc.GetFormattedString(ReportPublicFunc.mTrim(DbGrpKey(i)), 28, ReportPublicFunc.StringPosition.StrLeft)
            ' The first two keys go on the header line after 4 + 3 + 25 = 32 characters. Later
            ' lines are indented 32 so their keys line up beneath.
            If i = 0 Or i = 1 Then
                RptGrpStr(j) = RptGrpStr(j) & FormattedString
            ElseIf ((i Mod 2) = 0) Then
                RptGrpStr(j) = RptGrpStr(j) & vbCrLf
                j = j + 1
                RptGrpStr(j) = RptGrpStr(j) & Space(32) & FormattedString
            Else
                RptGrpStr(j) = RptGrpStr(j) & FormattedString
            End If
        Next
        RptGrpStr(j) = RptGrpStr(j) & vbCrLf
        ' The extra vbCrLf element leaves a blank line after each group.
        RptGrpStr(j + 1) = vbCrLf

        Return RptGrpStr

    End Function


End Class

''' <summary>
''' Formats one time zone line: number, name, out time, in time, time limit and in-use flag.
''' </summary>
Public Class rptDBTimeZonePackect
    Public DBTZNo As String
    Public DBTZName As String
    Public DBTZTimeOut As String        'Time Zone Out
    Public DBTZTimeIn As String         'Time Zone In
    Public DBTZinUse As Boolean         'Time Zone In Use flag
    Public DBTZTimeLimit As String      'Formatted Time Limit    
    Public DBTZTotalMin As Long         'Total Minute Time Limit

    Public Function FormatRptDBTzLine() As Object
        Dim i As Integer
        Dim DBTimeLimit As String
        Dim RptTZStr(1) As String

        'TZ String
        RptTZStr(0) = ReportPublicFunc.GetFormattedString(DBTZNo, 4, ReportPublicFunc.StringPosition.StrRight) & Space(6)
        RptTZStr(0) = RptTZStr(0) & ReportPublicFunc.GetFormattedString(DBTZName, 30, ReportPublicFunc.StringPosition.StrLeft)
        RptTZStr(0) = RptTZStr(0) & ReportPublicFunc.GetFormattedString(DBTZTimeOut, 12, ReportPublicFunc.StringPosition.StrLeft)
        RptTZStr(0) = RptTZStr(0) & ReportPublicFunc.GetFormattedString(DBTZTimeIn, 12, ReportPublicFunc.StringPosition.StrLeft)
        RptTZStr(0) = RptTZStr(0) & ReportPublicFunc.GetFormattedString(DBTZTimeLimit, 12, ReportPublicFunc.StringPosition.StrLeft)
        RptTZStr(0) = RptTZStr(0) & ReportPublicFunc.GetFormattedString(gf_ConvertBoolean(DBTZinUse), 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        Return RptTZStr

    End Function

    ''' <summary>
    ''' Turns DBTZTotalMin into "hh:mm" in DBTZTimeLimit. 0 gives an empty string. The hour and
    ''' minute loops search at most 24 hours.
    ''' </summary>
    Public Sub UnpackTimeLimit()
        'DB provides the total number of minutes 
        'User needs to convert to hh:mm

        Dim i, HourCt, MinuteCt As Integer           'HourCt and MinuteCt are the hour and minutes count of Time We need
        Dim iMin As Integer

        If DBTZTotalMin = 0 Then
            DBTZTimeLimit = ""
        ElseIf DBTZTotalMin < 60 Then
            ' Under an hour, only the minutes are shown. For example 45 becomes "00:45".
            DBTZTimeLimit = "00:" & Format(DBTZTotalMin, "00")
        Else
            For i = 1 To 24 Step 1    'Get the hour count
                iMin = 60 * i
                If iMin = DBTZTotalMin Then
                    HourCt = i
                    Exit For
                ElseIf iMin > DBTZTotalMin Then
                    HourCt = i - 1
                    Exit For
                End If
            Next
            ' The minute part is the total less whole hours, once under 60. For example 135 gives
            ' 2 hours (180 > 135) and 15 minutes, so "02:15". 120 gives "02:00".
            For i = 1 To 24 Step 1    'Get the Minute count
                iMin = DBTZTotalMin - (60 * i)
                If iMin < 60 Then
                    MinuteCt = iMin
                    Exit For
                End If
            Next
            DBTZTimeLimit = (Format(HourCt, "00")) & ":" & Format(MinuteCt, "00")

        End If
    End Sub

End Class
