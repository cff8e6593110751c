''' <summary>
''' Reads and writes the application's INI-style settings through IniMgr: Key-Pro.ini beside the
''' program holds PC-wide options, and each kw has its own .kpi file in the main config folder named
''' inside Key-Pro.ini. Init loads Key-Pro.ini into KeyPro_Info, then scans that folder into
''' mKW_List, and its status tells which step failed. LoadKW_Config_Params fills KW_Info for one kw
''' and SaveKW_Config_Params writes one back, while the small Get/Set methods open a fresh IniMgr
''' and touch single keys. SQL credentials pass through SimpleCrypt on the way in and out, only
''' while SQLServerFlag is set. KeyPro_Info.mMainConfigPath must be loaded before any .kpi method
''' runs, because each one builds its file path from it.
''' </summary>
Public Class KeyPro_ConfigMgr

    ''' <summary>
    ''' Reassigned by the Key-Pro.ini accessors, and also by SetLastKWTransactionID for a .kpi file,
    ''' so it only refers to whichever file the latest call opened and carries no settings between
    ''' calls.
    ''' </summary>
    Private oKP_INI_Mgr As IniMgr
    ''' <summary>
    ''' Reassigned by every per-kw accessor; nothing is cached in it, so each call reads or writes
    ''' the .kpi file directly.
    ''' </summary>
    Private oKW_INI_Mgr As IniMgr

    ''' <summary>
    ''' Holds one kw at a time; each LoadKW_Config_Params call overwrites it with the settings of
    ''' the kw it was given.
    ''' </summary>
    Public KW_Info As KWParams
    ''' <summary>
    ''' Filled by LoadKeyPro_Prarams from Key-Pro.ini; its mMainConfigPath is the folder every .kpi
    ''' path is built from.
    ''' </summary>
    Public KeyPro_Info As KeyProParams
    ''' <summary>
    ''' Always ends in a backslash (see SetAppPath), so "Key-Pro.ini" can be appended to it
    ''' directly.
    ''' </summary>
    Public mKeyProAppPath As String
    ' max of 100 kw on a single PC
    Public mKW_List(100) As String
    ''' <summary>
    ''' Filled by Build_Total_KW_List with every .kpi name, excluded kws included; VB array bounds
    ''' are inclusive, so both lists have slots 0 to 100.
    ''' </summary>
    Public mKW_All_List(100) As String
    ''' <summary>
    ''' Shared by Build_KW_List and Build_Total_KW_List, so it holds the count from whichever of the
    ''' two ran last.
    ''' </summary>
    Public mTotalKWCount As Integer

    ''' <summary>
    ''' Init checks in order: Key-Pro.ini first (NoKeyProIni), then the kw list (NoKWIni), so only
    ''' the first failure is reported.
    ''' </summary>
    Public Enum InitStatus
        NoErrors
        NoKeyProIni
        NoKWIni
    End Enum

    ''' <summary>
    ''' Last result of Init, kept on the instance as well as returned.
    ''' </summary>
    Private mInitStats As InitStatus

    ''' <summary>
    ''' Loads Key-Pro.ini before building the kw list, because Build_KW_List scans the folder that
    ''' LoadKeyPro_Prarams reads into mMainConfigPath.
    ''' </summary>
    Public Function Init() As InitStatus
        SetAppPath()
        Dim bStatus As Boolean

        bStatus = LoadKeyPro_Prarams()

        ' all kw.ini for Key-Pro are stored in the same location
        ' as defined in the key-pro.ini main parameter.

        If bStatus = True Then
            ' if key-pro.ini file exist
            bStatus = Build_KW_List()
            ' False here means the folder is missing or every .kpi in it is excluded.
            If bStatus Then
                mInitStats = InitStatus.NoErrors
            Else
                mInitStats = InitStatus.NoKWIni
            End If
        Else
            mInitStats = InitStatus.NoKeyProIni
        End If

        Return mInitStats
    End Function

    ''' <summary>
    ''' Appends a trailing backslash when missing, e.g. "C:\App" becomes "C:\App\", so later string
    ''' concatenation yields "C:\App\Key-Pro.ini".
    ''' </summary>
    Private Sub SetAppPath()
        Dim sPath As String
        sPath = Application.StartupPath

        If Not sPath.EndsWith("\") Then
            sPath = sPath & "\"
        End If
        mKeyProAppPath = sPath
    End Sub

    ''' <summary>
    ''' Fills KW_Info from "&lt;MainConfigPath&gt;\&lt;KWName&gt;.kpi" and returns True; if that
    ''' file doesn't exist it returns False and KW_Info keeps whatever the previous load put there.
    ''' </summary>
    Public Function LoadKW_Config_Params(ByVal KWName As String) As Boolean


        Dim sPath2Config As String

        ' For example, MainConfigPath "D:\Cfg" and KWName "Lobby" give "D:\Cfg\Lobby.kpi"; the
        ' path must not already end in a backslash or a doubled separator results.
        sPath2Config = KeyPro_Info.mMainConfigPath & "\" & KWName & ".kpi"

        If System.IO.File.Exists(sPath2Config) Then
            oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KWName & ".kpi")

            KW_Info.mKWName = oKW_INI_Mgr.GetKeyValue("KW_Info", _
            "KW_Name", "")

            Dim tmpStr As String

            KW_Info.mSerial = oKW_INI_Mgr.GetKeyValue("KW_Info", _
            "KW_SN", "000000")

            ' Val turns a missing or non-numeric value into 0.
            KW_Info.mConnectionType = Val(oKW_INI_Mgr.GetKeyValue("KW_Info", _
            "ConnectType", ""))

            ' The com port isn't stored in the .kpi file but in Key-Pro.ini, keyed by serial, so
            ' it is specific to this PC; CLng raises an exception if KW_SN holds non-numeric text.
            KW_Info.mCommPort = GetPCDirectConectCommport(CLng(KW_Info.mSerial))

            ' Val("000000") gives 0 when the key is absent.
            KW_Info.mPollingPC_ID = Val(oKW_INI_Mgr.GetKeyValue("KW_Info", _
            "PollingPCID", "000000"))

            tmpStr = oKW_INI_Mgr.GetKeyValue("KW_Info", _
            "PollingLock", "")

            ' Only "true" in any letter case counts; SaveKW_Config_Params writes CStr(True), which
            ' is "True", so the value round-trips.
            If UCase(tmpStr) = "TRUE" Then
                KW_Info.mPollingLock = True
            Else
                KW_Info.mPollingLock = False
            End If

            tmpStr = oKW_INI_Mgr.GetKeyValue("KW_Info", _
            "Enroll_Station", "")


            If UCase(tmpStr) = "TRUE" Then
                KW_Info.mEnrollmentStation = True
            Else
                KW_Info.mEnrollmentStation = False
            End If

            ' Credentials are read only when SQL is in use; otherwise the SQL fields of KW_Info
            ' are left untouched.
            If Not SQLServerFlag Then
                ' only load if SQL is enabled.
            Else
                KW_Info.mSQLKW_ID = oKW_INI_Mgr.GetKeyValue("KW_Info", "SQL_ID", "")
                ' Stored encoded; SimpleCrypt with False turns the hex text back into plain
                ' characters.
                KW_Info.mSQLKW_ID = SimpleCrypt(KW_Info.mSQLKW_ID, False)

                KW_Info.mSQLKW_PW = oKW_INI_Mgr.GetKeyValue("KW_Info", "SQL_PW", "")
                KW_Info.mSQLKW_PW = SimpleCrypt(KW_Info.mSQLKW_PW, False)

                ' Builds an OLE DB connection string from the server in Key-Pro.ini, this kw's
                ' decoded ID and password, and a database named after the kw.
                tmpStr = "Provider=SQLOLEDB.1;"
                tmpStr = tmpStr & " Server=" & KeyPro_Info.mSQLServerName
                tmpStr = tmpStr & "; uid=" & KW_Info.mSQLKW_ID
                tmpStr = tmpStr & "; pwd=" & KW_Info.mSQLKW_PW
                tmpStr = tmpStr & "; database=" & KW_Info.mKWName
                KW_Info.mSQLConnection = tmpStr

            End If

            KW_Info.mModemDial = oKW_INI_Mgr.GetKeyValue("MODEM", "PhoneNumber", "ATDT")
            KW_Info.mIpAddress = oKW_INI_Mgr.GetKeyValue("LAN", "IPAdr", "000.000.000")
            ' CLng throws if RemotePort holds non-numeric text; a missing key falls back to 3001.
            KW_Info.mIPRemotePort = CLng(oKW_INI_Mgr.GetKeyValue("LAN", "RemotePort", "3001"))


            tmpStr = oKW_INI_Mgr.GetKeyValue("SCHEDULER", "Enabled", "")

            If UCase(tmpStr) = "TRUE" Then
                KW_Info.mTransDownload = True
            Else
                KW_Info.mTransDownload = False
            End If

            ' The default is seven comma-separated zeros, handed to SetTransactionParams to be
            ' split into the scheduler settings.
            KW_Info.mTransInterval = oKW_INI_Mgr.GetKeyValue("SCHEDULER", _
            "Interval", "0,0,0,0,0,0,0")

            KW_Info.SetTransactionParams(KW_Info.mTransInterval)

            tmpStr = oKW_INI_Mgr.GetKeyValue("AutomatedAlert", "EmailAlert", "")
            If UCase(tmpStr) = "TRUE" Then
                KW_Info.mEmailAlarmConfigFlag = True
            Else
                KW_Info.mEmailAlarmConfigFlag = False
            End If

            KW_Info.mSMTPServer = oKW_INI_Mgr.GetKeyValue("AutomatedAlert", "SMTPServer", "")

            tmpStr = oKW_INI_Mgr.GetKeyValue("AutomatedAlert", "AllAlarmMode", "")
            If UCase(tmpStr) = "TRUE" Then
                KW_Info.mEmailAlarmAll = True
            Else
                KW_Info.mEmailAlarmAll = False
            End If

            tmpStr = oKW_INI_Mgr.GetKeyValue("AutomatedAlert", "AudibleEMailAlarm", "")
            If UCase(tmpStr) = "TRUE" Then
                KW_Info.mAudibleEmailAlertFlag = True
            Else
                KW_Info.mAudibleEmailAlertFlag = False
            End If

            KW_Info.mNotifyUser_1 = oKW_INI_Mgr.GetKeyValue("AutomatedAlert", "Notify_1", "")
            KW_Info.mNotifyUser_2 = oKW_INI_Mgr.GetKeyValue("AutomatedAlert", "Notify_2", "")
            KW_Info.mNotifyUser_3 = oKW_INI_Mgr.GetKeyValue("AutomatedAlert", "Notify_3", "")

            Return True
        Else
            Return False
        End If


    End Function


    ''' <summary>
    ''' Writes KW_Params to the .kpi file named after its mKWName, creating or overwriting keys;
    ''' AllAlarmMode, AudibleEMailAlarm and the Notify keys are not written here but by
    ''' SetAllAlarmReg, SaveEmailAudibleAlertSetting and SaveEmailRecipient.
    ''' </summary>
    Public Sub SaveKW_Config_Params(ByVal KW_Params As KWParams)

        Dim sKWName As String

        sKWName = KW_Params.mKWName
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & sKWName & ".kpi")

        oKW_INI_Mgr.SetKeyValue("KW_Info", "KW_Name", KW_Params.mKWName)
        oKW_INI_Mgr.SetKeyValue("KW_Info", "KW_SN", KW_Params.mSerial)
        oKW_INI_Mgr.SetKeyValue("KW_Info", "ConnectType", CStr(KW_Params.mConnectionType))
        oKW_INI_Mgr.SetKeyValue("KW_Info", "Enroll_Station", CStr(KW_Params.mEnrollmentStation))
        oKW_INI_Mgr.SetKeyValue("KW_Info", "PollingLock", CStr(KW_Params.mPollingLock))

        ' The value 10 is written only when the in-memory limit is 0; a nonzero mMaxComLostErrCt
        ' leaves any existing MaxCommErrCt key unchanged, and GetMaxCommLostErrCt_Flag reads it
        ' back.
        If KW_Params.mMaxComLostErrCt = 0 Then
            ' x256 on a TCPIP connection to server or kw.
            ' TCPIP connectionn need 10 times the timeout value of 
            ' local connection because of its WAN overheads
            oKW_INI_Mgr.SetKeyValue("KW_Info", "MaxCommErrCt", 10)
        End If


        ' Encoded with SimpleCrypt(True) so LoadKW_Config_Params can decode it with
        ' SimpleCrypt(False); the encoded text also replaces the ID and password fields on
        ' KW_Params.
        If SQLServerFlag Then
            ' only save if SQL commands are enabled.
            KW_Params.mSQLKW_ID = SimpleCrypt(KW_Params.mSQLKW_ID, True)
            oKW_INI_Mgr.SetKeyValue("KW_Info", "SQL_ID", KW_Params.mSQLKW_ID)
            KW_Params.mSQLKW_PW = SimpleCrypt(KW_Params.mSQLKW_PW, True)
            oKW_INI_Mgr.SetKeyValue("KW_Info", "SQL_PW", KW_Params.mSQLKW_PW)
        End If


        ' The port goes to Key-Pro.ini under DirectConnectKW keyed by serial, which is where
        ' LoadKW_Config_Params looks for it; CLng fails on a non-numeric serial.
        If KW_Params.mConnectionType = KWConnectionModeType.Direct Then
            ' for kw that connect to the pc directly via serial connection, save com port as for this kw serial..
            SavePCDirectConectCommport(CLng(KW_Params.mSerial), KW_Params.mCommPort)
        End If

        oKW_INI_Mgr.SetKeyValue("MODEM", "PhoneNumber", KW_Params.mModemDial)
        oKW_INI_Mgr.SetKeyValue("LAN", "IPAdr", KW_Params.mIpAddress)
        oKW_INI_Mgr.SetKeyValue("LAN", "RemotePort", CStr(KW_Params.mIPRemotePort))

        oKW_INI_Mgr.SetKeyValue("SCHEDULER", "Enabled", KW_Params.mTransDownload.ToString)
        oKW_INI_Mgr.SetKeyValue("AutomatedAlert", "EmailAlert", CStr(KW_Params.mEmailAlarmConfigFlag))

        oKW_INI_Mgr.SetKeyValue("AutomatedAlert", "SMTPServer", KW_Params.mSMTPServer)

        ' The interval string is rebuilt from the parameter object before saving, so SCHEDULER
        ' Interval reflects its current settings rather than the string last loaded.
        KW_Params.mTransInterval = KW_Params.BuildTransactionParams()
        oKW_INI_Mgr.SetKeyValue("SCHEDULER", "Interval", KW_Params.mTransInterval)

    End Sub

    ''' <summary>
    ''' Writes the kw's .kpi file, not Key-Pro.ini, even though it uses the Key-Pro IniMgr field;
    ''' GetLastKWTransactionID reads the same key.
    ''' </summary>
    Public Sub SetLastKWTransactionID(ByVal KW As String, ByVal IndexID As Long)
        oKP_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        oKP_INI_Mgr.SetKeyValue("Transaction", "LastIndex", CStr(IndexID))
    End Sub

    Public Sub SetPollingPCID(ByVal KW As String, ByVal n As Long)
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        oKW_INI_Mgr.SetKeyValue("KW_Info", "PollingPCID", CStr(n))

    End Sub

    Public Sub SetAllAlarmReg(ByVal KW As String, ByVal Flag As Boolean)

        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        oKW_INI_Mgr.SetKeyValue("AutomatedAlert", "AllAlarmMode", CStr(Flag))

    End Sub

    Public Sub SaveEmailRecipient(ByVal KW As String, ByVal U1 As String, ByVal U2 As String, ByVal U3 As String)
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        oKW_INI_Mgr.SetKeyValue("AutomatedAlert", "Notify_1", U1)
        oKW_INI_Mgr.SetKeyValue("AutomatedAlert", "Notify_2", U2)
        oKW_INI_Mgr.SetKeyValue("AutomatedAlert", "Notify_3", U3)
    End Sub

    Public Sub SaveEmailAudibleAlertSetting(ByVal KW As String, ByVal Flag As Boolean)
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        oKW_INI_Mgr.SetKeyValue("AutomatedAlert", "AudibleEMailAlarm", CStr(Flag))
    End Sub

    ''' <summary>
    ''' A missing CommErrCt reads as 0.
    ''' </summary>
    Public Function GetCommLostErrCt(ByVal KW As String) As Long
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        Dim ErrCt As Long
        ErrCt = Val(oKW_INI_Mgr.GetKeyValue("KW_Info", "CommErrCt", "0"))
        Return ErrCt
    End Function

    ''' <summary>
    ''' Returns True once the stored error count reaches the stored limit, e.g. limit 10 with count
    ''' 10 gives True and count 9 gives False; with both keys missing, 0 &gt;= 0 also gives True.
    ''' </summary>
    Public Function GetMaxCommLostErrCt_Flag(ByVal KW As String) As Boolean
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        Dim lMaxCommErrCt As Long
        Dim lErrCt As Long
        lMaxCommErrCt = Val(oKW_INI_Mgr.GetKeyValue("KW_Info", "MaxCommErrCt", "0"))

        lErrCt = GetCommLostErrCt(KW)

        If lErrCt >= lMaxCommErrCt Then
            Return True
        End If

        Return False
    End Function

    Public Sub IncrementCommLostErrCt(ByVal KW As String)
        ' how many communication recovery attemps with the timeout
        ' value before going to the next partded address.

        Dim ErrCt As Long
        ' Read-modify-write on the file: a stored 3 becomes 4; GetCommLostErrCt replaces
        ' oKW_INI_Mgr before the new IniMgr is made below.
        ErrCt = GetCommLostErrCt(KW)
        ErrCt = ErrCt + 1
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        oKW_INI_Mgr.SetKeyValue("KW_Info", "CommErrCt", CStr(ErrCt))
    End Sub

    ''' <summary>
    ''' Sets CommErrCt back to 0, so GetMaxCommLostErrCt_Flag stays False until the count climbs
    ''' again to MaxCommErrCt.
    ''' </summary>
    Public Sub ResetCommLostErrCt(ByVal KW As String)
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        oKW_INI_Mgr.SetKeyValue("KW_Info", "CommErrCt", 0)
    End Sub


    ''' <summary>
    ''' Returns 0 when no LastIndex has been saved by SetLastKWTransactionID.
    ''' </summary>
    Public Function GetLastKWTransactionID(ByVal KW As String) As Long
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        Dim ID As Long
        ID = Val(oKW_INI_Mgr.GetKeyValue("Transaction", "LastIndex", "0"))
        Return ID
    End Function

    ''' <summary>
    ''' Returns the raw comma-separated interval text without parsing it, defaulting to seven zeros.
    ''' </summary>
    Public Function GetKWSchedulerSettings(ByVal KW As String) As String
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        Dim n As String
        n = oKW_INI_Mgr.GetKeyValue("SCHEDULER", "Interval", "0,0,0,0,0,0,0")
        Return n
    End Function

    ''' <summary>
    ''' Reads just the Enroll_Station key, letting Build_KW_List check each kw without calling
    ''' LoadKW_Config_Params and overwriting KW_Info.
    ''' </summary>
    Public Function GetEnrollmentStationStatus(ByVal KW As String) As Boolean
        oKW_INI_Mgr = New IniMgr(KeyPro_Info.mMainConfigPath & "\" & KW & ".kpi")
        Dim Flag As Boolean
        Dim sFlag As String
        sFlag = oKW_INI_Mgr.GetKeyValue("KW_Info", "Enroll_Station", "")
        If UCase(sFlag) = "TRUE" Then
            Flag = True
        Else
            Flag = False
        End If
        Return Flag
    End Function

    ''' <summary>
    ''' Fills KeyPro_Info from Key-Pro.ini in the program folder and returns True only when
    ''' MainConfigPath is non-empty, which is what Init uses to tell whether a configuration exists.
    ''' </summary>
    Public Function LoadKeyPro_Prarams() As Boolean
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")

        KeyPro_Info.mMainConfigPath = oKP_INI_Mgr.GetKeyValue("Key-Pro", "MainConfigPath", "")

        ' With no configuration yet the rest is still read, so the first save writes the defaults.
        KeyPro_Info.mMainDBBackupPath = oKP_INI_Mgr.GetKeyValue("Key-Pro", "DBBackupPath", "")
        KeyPro_Info.mMainDBArchivePath = oKP_INI_Mgr.GetKeyValue("Key-Pro", "DBArchivePath", "")
        ' Val turns a missing KP_Mode into 0.
        KeyPro_Info.mKWType = Val(oKP_INI_Mgr.GetKeyValue("Key-Pro", "KP_Mode", 0))

        KeyPro_Info.mPCID = Val(oKP_INI_Mgr.GetKeyValue("Key-Pro", "PCID", ""))

        If SQLServerFlag Then
            KeyPro_Info.mSQLServerName = oKP_INI_Mgr.GetKeyValue("Key-Pro", "SQLServer", "")

            KeyPro_Info.mSQLRoot_ID = oKP_INI_Mgr.GetKeyValue("Key-Pro", "SQL_ID", "")
            KeyPro_Info.mSQLRoot_ID = SimpleCrypt(KeyPro_Info.mSQLRoot_ID, False)

            KeyPro_Info.mSQLRoot_PW = oKP_INI_Mgr.GetKeyValue("Key-Pro", "SQL_PW", "")
            KeyPro_Info.mSQLRoot_PW = SimpleCrypt(KeyPro_Info.mSQLRoot_PW, False)
        End If

        ' A PCID is generated only once a config path exists; with no path, mPCID stays 0 until a
        ' later load.
        If KeyPro_Info.mPCID = 0 And KeyPro_Info.mMainConfigPath <> "" Then
            ' if this is the first time run, need to generate PCID that
            ' will be used when enrolling a KW.
            ' check against membership validation PCID
            ' determine which kw or config files to validate if
            ' polling PC ID equal to this computer ID.
            ' while same PC ID in another kw can be present on a network
            ' not all kws on this PC is to be validated.
            Randomize()
            ' Rnd returns a value from 0 up to but not including 1, so the ID falls between 1 and
            ' 9999999.
            KeyPro_Info.mPCID = CInt(Int((9999999 * Rnd()) + 1))
            ' Saved right away so later runs load the same PCID instead of generating a new one.
            SavePCID(KeyPro_Info.mPCID)

        End If


        Dim sEnabled As String
        sEnabled = oKP_INI_Mgr.GetKeyValue("Key-Pro", "BiometricEnabled", "")
        If UCase(sEnabled) = "TRUE" Then
            KeyPro_Info.mPCBioMetricEnabled = True
        Else
            KeyPro_Info.mPCBioMetricEnabled = False
        End If


        ' Val gives 0 when no biometric port is set.
        KeyPro_Info.mPCBiometricPort = Val(oKP_INI_Mgr.GetKeyValue("Key-Pro", "BiometricPort", ""))


        KeyPro_Info.mModemPort = oKP_INI_Mgr.GetKeyValue("Modem", "PCModemPort", "")
        KeyPro_Info.mModemDialCmd = oKP_INI_Mgr.GetKeyValue("Modem", "PCModemDialCmd", "ATDT")
        KeyPro_Info.mModemInit = oKP_INI_Mgr.GetKeyValue("Modem", "PCModemInit", "ATE0Q0V1")
        ' Falls back to 30 when the key is missing.
        KeyPro_Info.mModemInitTimeOut = Val(oKP_INI_Mgr.GetKeyValue("Modem", "ModemInitTimeOut", "30"))

        KeyPro_Info.mLastKWSelected = oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "LastKW", "")


        ' A missing key gives 1; anything below 1, such as 0 or a negative value, is replaced with
        ' KeyNo_KeyName.
        KeyPro_Info.mLastSortType = Val(oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "KeySort", "1"))
        If KeyPro_Info.mLastSortType < 1 Then
            KeyPro_Info.mLastSortType = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
        End If

        KeyPro_Info.mCardImportType = oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "CardType", "0")
        ' Page break defaults to 40 lines when unset, the same default GetReportPageBreak uses.
        KeyPro_Info.mPageBreak = Val(oKP_INI_Mgr.GetKeyValue("KeyPro_Config", "RPT_PageBreak", 40))

        KeyPro_Info.mEmailUserName = oKP_INI_Mgr.GetKeyValue("AutomatedAlert", "SenderID", "")

        Dim iKeyPro_Mode As Integer
        iKeyPro_Mode = Val(oKP_INI_Mgr.GetKeyValue("KeyPro_Config", "DataSynMode", ""))
        ' SaveKeyPro_Params stores a random number instead of a flag, so only the range matters:
        ' 742 gives True, 321 gives False, and a missing key reads as 0 and gives False.
        If iKeyPro_Mode > 500 Then
            KeyPro_Info.mPWSystem = True
        Else
            KeyPro_Info.mPWSystem = False
        End If

        Dim s As String
        s = oKP_INI_Mgr.GetKeyValue("Features", "Reservations", "")
        If UCase(s) = "TRUE" Then
            KeyPro_Info.mReservation_Feature = True
        Else
            KeyPro_Info.mReservation_Feature = False
        End If

        s = oKP_INI_Mgr.GetKeyValue("Features", "Notes", "")
        If UCase(s) = "TRUE" Then
            KeyPro_Info.mNote_Feature = True
        Else
            KeyPro_Info.mNote_Feature = False
        End If

        s = oKP_INI_Mgr.GetKeyValue("Features", "UserInfo", "")
        If UCase(s) = "TRUE" Then
            KeyPro_Info.mHideUserInfoTab = True
        Else
            KeyPro_Info.mHideUserInfoTab = False
        End If

        iKeyPro_Mode = Val(oKP_INI_Mgr.GetKeyValue("Features", "Reserved", ""))

        ' Kept as read from the Reserved key, 0 when missing, and written back unchanged by
        ' SaveKeyPro_Params.
        KeyPro_Info.mReserved_Op = iKeyPro_Mode
        KeyPro_Info.mDebug = oKP_INI_Mgr.GetKeyValue("OptionConfig", "Engr_Config", "0")
        KeyPro_Info.mPollingCt = Val(oKP_INI_Mgr.GetKeyValue("OptionConfig", "PollingRate", "60"))
        ' Limits the polling count to 50 through 300: 20 becomes 50, 500 becomes 300, and the
        ' default 60 is kept.
        If KeyPro_Info.mPollingCt > 300 Then
            KeyPro_Info.mPollingCt = 300
        ElseIf KeyPro_Info.mPollingCt < 50 Then
            KeyPro_Info.mPollingCt = 50
        End If

        KeyPro_Info.mBaudRate = Val(oKP_INI_Mgr.GetKeyValue("OptionConfig", "BaudRate", "38400"))
        ' Only 2400, 9600, 19200 and 38400 are accepted; any other value, such as 57600 or a
        ' missing key read as 0, becomes 38400.
        Select Case KeyPro_Info.mBaudRate
            Case 9600
            Case 2400
            Case 19200
            Case 38400
            Case Else
                KeyPro_Info.mBaudRate = 38400
        End Select

        ' transaction filter 
        ' Access UI interface - can't test until users can call in
        ' SQL UI interface - works
        ' UI used to filter transactions from going to the SQL/Access
        ' db. IE if user raising door alarm is not important, then
        ' set the filter to remove door raised alarm. Filter is
        ' not visible as it is UI only. Not affecting real-time
        ' alarm response etc UI sections.
        ' Used to reduce transaction impact on SQL server.

        KeyPro_Info.oTransFilter.F1.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F1", "65535"))
        ' Each of the ten frames defaults to 65535 when its key is missing; SaveTransFrameSettings
        ' writes these keys.
        KeyPro_Info.oTransFilter.F2.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F2", "65535"))
        KeyPro_Info.oTransFilter.F3.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F3", "65535"))
        KeyPro_Info.oTransFilter.F4.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F4", "65535"))
        KeyPro_Info.oTransFilter.F5.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F5", "65535"))
        KeyPro_Info.oTransFilter.F6.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F6", "65535"))
        KeyPro_Info.oTransFilter.F7.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F7", "65535"))
        KeyPro_Info.oTransFilter.F8.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F8", "65535"))
        KeyPro_Info.oTransFilter.F9.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F9", "65535"))
        KeyPro_Info.oTransFilter.F10.mFrameData = Val(oKP_INI_Mgr.GetKeyValue("TransFilterConfig", "F10", "65535"))
        ' Must run after all ten frames are loaded, because it builds the filter list from their
        ' frame data.
        KeyPro_Info.oTransFilter.BuildFilterList()

        ' The main config path decides success; everything above is still loaded either way.
        Return KeyPro_Info.mMainConfigPath <> ""
    End Function

    ''' <summary>
    ''' Writes KeyProInfo to Key-Pro.ini; LastKW, CardType and SenderID are left alone here and are
    ''' saved by SetLastKW, SetCardSelectionType and SetPCUserEmail.
    ''' </summary>
    Public Sub SaveKeyPro_Params(ByVal KeyProInfo As KeyProParams)

        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")

        oKP_INI_Mgr.SetKeyValue("Key-Pro", "MainConfigPath", KeyProInfo.mMainConfigPath)
        oKP_INI_Mgr.SetKeyValue("Key-Pro", "PCID", CStr(KeyProInfo.mPCID))
        oKP_INI_Mgr.SetKeyValue("Key-Pro", "DBBackupPath", KeyProInfo.mMainDBBackupPath)
        oKP_INI_Mgr.SetKeyValue("Key-Pro", "DBArchivePath", KeyProInfo.mMainDBArchivePath)

        If SQLServerFlag Then

            oKP_INI_Mgr.SetKeyValue("Key-Pro", "SQLServer", KeyProInfo.mSQLServerName)

            ' Encoded so LoadKeyPro_Prarams can decode it on the next load; the encoded text also
            ' replaces the fields on KeyProInfo.
            KeyProInfo.mSQLRoot_ID = SimpleCrypt(KeyProInfo.mSQLRoot_ID, True)
            oKP_INI_Mgr.SetKeyValue("Key-Pro", "SQL_ID", KeyProInfo.mSQLRoot_ID)

            KeyProInfo.mSQLRoot_PW = SimpleCrypt(KeyProInfo.mSQLRoot_PW, True)
            oKP_INI_Mgr.SetKeyValue("Key-Pro", "SQL_PW", KeyProInfo.mSQLRoot_PW)
        End If

        oKP_INI_Mgr.SetKeyValue("Key-Pro", "KP_Mode", CStr(KeyProInfo.mKWType))

        oKP_INI_Mgr.SetKeyValue("Key-Pro", "BiometricEnabled", CStr(KeyProInfo.mPCBioMetricEnabled))

        oKP_INI_Mgr.SetKeyValue("Key-Pro", "BiometricPort", CStr(KeyProInfo.mPCBiometricPort))

        oKP_INI_Mgr.SetKeyValue("Modem", "PCModemPort", KeyProInfo.mModemPort)
        oKP_INI_Mgr.SetKeyValue("Modem", "PCModemDialCmd", KeyProInfo.mModemDialCmd)
        oKP_INI_Mgr.SetKeyValue("Modem", "PCModemInit", KeyProInfo.mModemInit)
        oKP_INI_Mgr.SetKeyValue("Modem", "ModemInitTimeOut", KeyProInfo.mModemInitTimeOut)

        oKP_INI_Mgr.SetKeyValue("KeyPro_Config", "RPT_PageBreak", CStr(KeyProInfo.mPageBreak))

        Dim iKeyPro_Mode As Integer

        ' mPWSystem is stored as a random number in a range: True keeps drawing until above 500,
        ' giving 501 to 1000, and False keeps drawing until 500 or less, giving 1 to 500;
        ' LoadKeyPro_Prarams only checks which side of 500 it lands on.
        Randomize()
        If KeyProInfo.mPWSystem Then
            iKeyPro_Mode = 0
            Do Until iKeyPro_Mode > 500
                iKeyPro_Mode = Int((1000 * Rnd()) + 1)
            Loop
        Else
            iKeyPro_Mode = 1000
            Do While iKeyPro_Mode > 500
                iKeyPro_Mode = Int((1000 * Rnd()) + 1)
            Loop
        End If


        oKP_INI_Mgr.SetKeyValue("KeyPro_Config", "DataSynMode", CStr(iKeyPro_Mode))

        ' These three values, and KeySort below, come from the class's KeyPro_Info rather than the
        ' KeyProInfo argument, so changes to them must be made on KeyPro_Info before saving.
        oKP_INI_Mgr.SetKeyValue("OptionConfig", "Engr_Config", KeyPro_Info.mDebug)
        oKP_INI_Mgr.SetKeyValue("OptionConfig", "PollingRate", CStr(KeyPro_Info.mPollingCt))
        oKP_INI_Mgr.SetKeyValue("OptionConfig", "BaudRate", CStr(KeyPro_Info.mBaudRate))

        oKP_INI_Mgr.SetKeyValue("Features", "Reservations", CStr(KeyProInfo.mReservation_Feature))
        oKP_INI_Mgr.SetKeyValue("Features", "Notes", CStr(KeyProInfo.mNote_Feature))
        oKP_INI_Mgr.SetKeyValue("Features", "UserInfo", CStr(KeyProInfo.mHideUserInfoTab))
        oKP_INI_Mgr.SetKeyValue("Features", "Reserved", CStr(KeyProInfo.mReserved_Op))

        ' done with Key-Pro.ini settings


        ' save laster config Info

        If KeyPro_Info.mLastSortType = 0 Then
            ' A sort type of 0 is saved as KeyNo_KeyName, the same fallback LoadKeyPro_Prarams
            ' applies.
            KeyPro_Info.mLastSortType = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
        End If

        oKP_INI_Mgr.SetKeyValue("LastConfig_Info", "KeySort", CStr(KeyPro_Info.mLastSortType))

    End Sub

    ''' <summary>
    ''' Looks up the com port stored for a directly connected kw by serial number; returns 0 when
    ''' none is saved.
    ''' </summary>
    Public Function GetPCDirectConectCommport(ByVal KWSN As Long) As Long

        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")

        Return Val(oKP_INI_Mgr.GetKeyValue("DirectConnectKW", CStr(KWSN), CStr(0)))

    End Function

    Public Sub SavePCDirectConectCommport(ByVal KWSN As Long, ByVal Comport As Integer)

        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")

        ' The key is the serial as decimal text, the same form GetPCDirectConectCommport builds
        ' with CStr.
        oKP_INI_Mgr.SetKeyValue("DirectConnectKW", KWSN.ToString, CStr(Comport))

    End Sub

    ''' <summary>
    ''' Marks a kw as excluded on this PC only, since the flag lives in Key-Pro.ini and not in the
    ''' kw's .kpi file.
    ''' </summary>
    Public Sub SetKWExclusion(ByVal KW As String, ByVal ExCludeFlag As Boolean)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("KW_Exclusion", KW, CStr(ExCludeFlag))
    End Sub

    ''' <summary>
    ''' A kw with no entry is not excluded; only "true" in any case excludes it from Build_KW_List.
    ''' </summary>
    Public Function GetKWExclusion(ByVal KW As String) As Boolean
        Dim Flag As Boolean
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Dim s As String
        s = oKP_INI_Mgr.GetKeyValue("KW_Exclusion", KW, "")
        If UCase(s) = "TRUE" Then
            Flag = True
        Else
            Flag = False
        End If
        Return Flag
    End Function

    Public Sub SetPCUserEmail(ByVal Sender As String)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("AutomatedAlert", "SenderID", Sender)
    End Sub

    ''' <summary>
    ''' Unlike LoadKeyPro_Prarams, no fallback is applied here, so a stored 0 is returned as is.
    ''' </summary>
    Public Function GetLastSortType() As Integer
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Dim n As Integer
        n = Val(oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "KeySort", "1"))
        Return n
    End Function

    Public Sub SetLastSortType(ByVal SortType As Integer)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("LastConfig_Info", "KeySort", CStr(SortType))
    End Sub

    ''' <summary>
    ''' Returns 0 when no saved size exists; SetTrans_Size writes both dimensions together.
    ''' </summary>
    Public Function GetTrans_H_Size() As Integer
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Dim n As Integer
        n = Val(oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "Trans_H", "0"))
        Return n
    End Function

    Public Function GetTrans_W_Size() As Integer
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Dim n As Integer
        n = Val(oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "Trans_W", "0"))
        Return n
    End Function

    Public Sub SetTrans_Size(ByVal Width As Integer, ByVal Height As Integer)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("LastConfig_Info", "Trans_W", CStr(Width))
        oKP_INI_Mgr.SetKeyValue("LastConfig_Info", "Trans_H", CStr(Height))
    End Sub

    Public Function GetLastKW() As String
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Dim KW As String
        KW = oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "LastKW", "")
        Return KW
    End Function

    Public Sub SetLastKW(ByVal KW As String)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("LastConfig_Info", "LastKW", KW)

    End Sub

    Public Function GetCardSelectionType() As Integer
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Dim n As Integer
        n = Val(oKP_INI_Mgr.GetKeyValue("LastConfig_Info", "CardType", "0"))
        Return n
    End Function

    Public Sub SetCardSelectionType(ByVal CardType As Integer)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("LastConfig_Info", "CardType", CStr(CardType))
    End Sub

    Public Sub SavePCModemPort(ByVal ModemPort As Integer)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("Modem", "PCModemPort", CStr(ModemPort))
    End Sub

    ''' <summary>
    ''' Returns the stored log position, 0 if none was saved.
    ''' </summary>
    Public Function GetLogFilePtr() As Integer
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Dim ptr As Integer
        ptr = Val(oKP_INI_Mgr.GetKeyValue("Key-Pro", "LogPtr", "0"))
        Return ptr
    End Function

    Public Sub setLogFilePtr(ByVal n As Integer)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("Key-Pro", "LogPtr", n.ToString)

    End Sub

    ''' <summary>
    ''' Only called from LoadKeyPro_Prarams after a new PCID is generated.
    ''' </summary>
    Private Sub SavePCID(ByVal n As Long)
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        oKP_INI_Mgr.SetKeyValue("Key-Pro", "PCID", CStr(n))
    End Sub



    Public Sub SaveTransFrameSettings(ByVal FrameID As Integer, ByVal Data As Integer)
        ' transaction filter
        ' Access UI interface - can't test until users can call in
        ' SQL UI interface - works
        ' UI used to filter transactions from going to the SQL/Access
        ' db. IE if user raising door alarm is not important, then
        ' set the filter to remove door raised alarm. Filter is
        ' not visible as it is UI only. Not affecting real-time
        ' alarm response etc UI sections.
        ' Used to reduce transaction impact on SQL server.

        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")

        ' Frame IDs 1 to 10 map to keys F1 to F10; any other ID matches no case and nothing is
        ' written.
        Select Case FrameID
            Case 1
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F1", CStr(Data))
            Case 2
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F2", CStr(Data))
            Case 3
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F3", CStr(Data))
            Case 4
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F4", CStr(Data))
            Case 5
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F5", CStr(Data))
            Case 6
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F6", CStr(Data))
            Case 7
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F7", CStr(Data))
            Case 8
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F8", CStr(Data))
            Case 9
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F9", CStr(Data))
            Case 10
                oKP_INI_Mgr.SetKeyValue("TransFilterConfig", "F10", CStr(Data))

        End Select
    End Sub

    ''' <summary>
    ''' Reads the page break straight from the file with a default of 40, without going through
    ''' KeyPro_Info.
    ''' </summary>
    Public Function GetReportPageBreak() As Integer
        oKP_INI_Mgr = New IniMgr(mKeyProAppPath & "Key-Pro.ini")
        Return Val(oKP_INI_Mgr.GetKeyValue("KeyPro_Config", "RPT_PageBreak", 40))
    End Function

    ''' <summary>
    ''' Lists the kws that are not excluded into mKW_List and moves an enrollment station to slot 0;
    ''' returns True when at least one kw is listed and False when the folder is missing or
    ''' everything is excluded.
    ''' </summary>
    Public Function Build_KW_List() As Boolean
        Dim TempKW As String
        Dim KW_Index As Integer
        Dim DefaultIndex As Integer
        Dim CharIndex As Integer
        Dim FileNames() As String


        ' Cleared first so names from an earlier call don't remain beyond the new count.
        Array.Clear(mKW_List, 0, mKW_List.Length)
        mTotalKWCount = 0

        If Not System.IO.Directory.Exists(KeyPro_Info.mMainConfigPath) Then
            Return False
        End If

        ' Only files with a .kpi extension are picked up, in the order the directory returns them.
        FileNames = System.IO.Directory.GetFiles(KeyPro_Info.mMainConfigPath, "*.kpi")
        For KW_Index = 0 To FileNames.Length - 1
            ' add any *.kpi files to existing kw name list
            CharIndex = FileNames(KW_Index).LastIndexOfAny(New Char() {"\"c, "/"c})

            ' For "D:\Cfg\Lobby.kpi" the last separator is at index 6, leaving "Lobby.kpi"; the
            ' last "." is at index 5, and removing four characters from there leaves "Lobby".
            TempKW = FileNames(KW_Index).Remove(0, CharIndex + 1)
            CharIndex = TempKW.LastIndexOf(".")
            TempKW = TempKW.Remove(CharIndex, 4) ' length of .kpi

            ' show enrollment KW as first item
            If Not GetKWExclusion(TempKW) Then
                ' Entries are packed by mTotalKWCount, so excluded kws leave no gaps in the list.
                mKW_List(mTotalKWCount) = TempKW
                If GetEnrollmentStationStatus(TempKW) Then
                    ' If more than one kw is an enrollment station, the last one found wins.
                    DefaultIndex = mTotalKWCount
                End If
                mTotalKWCount = mTotalKWCount + 1
            Else
                ' exclude kw
            End If
        Next

        ' Swaps rather than shifts: with [A, B, C] and C the enrollment station, DefaultIndex 2
        ' gives [C, B, A]; when the station is already at slot 0, DefaultIndex stays 0 and nothing
        ' moves.
        If DefaultIndex > 0 Then
            ' if enrollment station found rearrange pos to 1 
            ' only if enrollment is not already pos 1
            Dim s As String
            s = mKW_List(0)
            mKW_List(0) = mKW_List(DefaultIndex)
            mKW_List(DefaultIndex) = s
        End If


        If mTotalKWCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists every .kpi name into mKW_All_List, ignoring exclusions and enrollment status, and
    ''' returns True when at least one file is found.
    ''' </summary>
    Public Function Build_Total_KW_List() As Boolean
        ' for UI list only
        Dim TempKW As String
        Dim KW_Index As Integer
        Dim FileNames() As String
        Dim DefaultIndex As Integer
        Array.Clear(mKW_All_List, 0, mKW_All_List.Length)
        ' This resets the same count Build_KW_List uses, so afterwards mTotalKWCount counts all
        ' files, excluded ones included.
        mTotalKWCount = 0


        If System.IO.Directory.Exists(KeyPro_Info.mMainConfigPath) Then
            FileNames = System.IO.Directory.GetFiles(KeyPro_Info.mMainConfigPath, "*.kpi")
            For KW_Index = 0 To FileNames.Length - 1
                DefaultIndex = FileNames(KW_Index).LastIndexOfAny(New Char() {"\"c, "/"c})

                TempKW = FileNames(KW_Index).Remove(0, DefaultIndex + 1)
                DefaultIndex = TempKW.LastIndexOf(".")
                TempKW = TempKW.Remove(DefaultIndex, 4) ' length of .kpi

                ' Indexed by file position, which matches the count here because nothing is
                ' skipped.
                mKW_All_List(KW_Index) = TempKW
                mTotalKWCount = mTotalKWCount + 1
            Next
        End If

        If mTotalKWCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only the low eight bits of the transaction ID select the filter entry, e.g. 419 (hex 1A3)
    ''' tests entry 163 (hex A3).
    ''' </summary>
    Public Function TransFilter_Test(ByVal TransactionID As Integer) As Boolean
        Dim n As Integer
        n = TransactionID And 255
        Return KeyPro_Info.oTransFilter.Trans(n)

    End Function

    ''' <summary>
    ''' Encoding maps each character code to itself with the 4 and 16 bits flipped and writes it as
    ''' two hex digits; decoding reads hex pairs and flips the same bits back, so applying both in
    ''' turn returns the original text.
    ''' </summary>
    Public Function SimpleCrypt(ByVal PW As String, ByVal EncryptFlag As Boolean) As String
        ' provides an encode/decode capability for some of the cfg params.
        ' PW = password to decode/encode
        ' EncryptFlag = TRUE Encrytion else decryption operation
        '  Returns converted password.

        Dim s As Integer
        Dim Bytes As Integer
        Dim ConvertedBytes As Integer
        Dim Conv_Index As Integer
        Dim S_Tran As String

        Dim sPW_Array(100) As Char
        Dim Read_PW_Array(100) As Char
        Dim Num_Array(100) As Integer
        Dim Conv_Array(100) As Integer

        ' With SQL disabled the input is returned unchanged in both directions.
        If SQLServerFlag Then
            ' get actual string length
            If EncryptFlag = False Then
                sPW_Array = PW.ToCharArray(0, PW.Length)
                Conv_Index = 0
                ' PW stored as hex number as string
                ' i.e. ab, ce, af etc
                For s = 0 To sPW_Array.Length - 1 Step 2
                    ' Each pair of hex characters becomes one byte, e.g. "55" becomes "&h55",
                    ' which Val reads as 85.
                    S_Tran = "&h" & CStr(sPW_Array(s)) & CStr(sPW_Array(s + 1))
                    ConvertedBytes = Val(S_Tran)
                    Conv_Array(Conv_Index) = ConvertedBytes
                    Conv_Index = Conv_Index + 1
                Next
            Else
                Read_PW_Array = PW.ToCharArray(0, PW.Length)
            End If

            ' On decode PW is the hex text, twice as long as the result, so this loop also runs
            ' over unused zero entries of Conv_Array, and the output loop ignores them.
            For s = 0 To PW.Length - 1
                If EncryptFlag Then
                    ConvertedBytes = Convert.ToInt16(Read_PW_Array(s))
                Else
                    ConvertedBytes = Conv_Array(s)
                End If

                ' Subtracting a bit when it is set and adding it when clear flips it without
                ' carry: 'A' (65) becomes 69 and then 85, and decoding 85 gives 81 and then 65
                ' again; a code of 0 is left as 0.
                If ConvertedBytes <> 0 Then
                    If (ConvertedBytes And 4) Then ConvertedBytes = ConvertedBytes - 4 Else ConvertedBytes = ConvertedBytes + 4
                    If (ConvertedBytes And 16) Then ConvertedBytes = ConvertedBytes - 16 Else ConvertedBytes = ConvertedBytes + 16
                End If
                Num_Array(s) = ConvertedBytes
            Next

            If EncryptFlag Then
                ' convert hex to chars
                For s = 0 To PW.Length - 1
                    Bytes = Num_Array(s)
                    ' Values of 15 or less get a leading zero so each character takes exactly two
                    ' hex digits, e.g. 5 becomes "05" and 85 becomes "55", which the decoder's
                    ' pairwise read depends on.
                    If Bytes > 15 Then
                        S_Tran = S_Tran & Hex$(Bytes)
                    Else
                        S_Tran = S_Tran & "0" & Hex$(Bytes)
                    End If
                Next
                PW = S_Tran
            Else
                ' convert to asciii
                S_Tran = ""
                ' Only Conv_Index entries are turned back into characters, one for each hex pair
                ' read.
                For s = 0 To Conv_Index - 1
                    S_Tran = S_Tran & CStr(Chr(Num_Array(s)))
                Next
                S_Tran.TrimEnd()
                PW = S_Tran
            End If
        End If
        Return PW
    End Function

    ''' <summary>
    ''' Creates both parameter objects so callers can use KW_Info and KeyPro_Info before anything is
    ''' loaded.
    ''' </summary>
    Sub New()
        ' get list of kw in config, so this class
        ' will hold all the device types.

        KW_Info = New KWParams
        KeyPro_Info = New KeyProParams
        ' Key-Pro.ini is found beside the program also by callers that load it without Init.
        SetAppPath()

    End Sub


End Class
