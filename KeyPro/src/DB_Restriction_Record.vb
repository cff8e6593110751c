' Plain holder for one restriction entry. DB_RestNode_Record decodes and encodes its key/group
' number, key flag, enable flag, TZ, holiday TZ and DOW, and its mClone also copies
' mRest_Position; the other fields are set by neither.
Option Strict Off
Option Explicit On
Public Class DB_Restriction_Record
    '*******************************************************************************
    ' Module:           DB_Restriction_Record
    ' File Name:        DB_Restriction_Record.cls
    ' Creation Date:    06/25/00
    '******************************************************************************
    '--------------------------------------------------------------------


    Public mKey_Grp_No As Integer
    Public mKeyFlag As Boolean
    Public mb1 As Boolean
    Public mb2 As Boolean
    Public mEnabledFlag As Boolean
    Public mTZ As Integer
    Public mHoliday_TZ As Integer
    Public mDOW As Integer


    Public mRest_Position As Integer
    Public mRestUID As Integer
    '--------------------------------------------------------------------
    '   PC specific records
    Public mModType As Integer
    Public mUFName As String
    Public mULName As String
    '--------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

    End Sub
End Class
