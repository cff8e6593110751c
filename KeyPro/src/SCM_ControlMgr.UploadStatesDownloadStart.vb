' Defines the state codes and optional processing codes of the upload bot, and starts the download
' bot's logon. Start keeps the SCM and database manager references, creates a new ComPacket and
' shows the login form modally. The form's Login and Cancel events arrive while that dialog is
' open. Login sends a fingerprint or PIN logon through the SCM, arms a wait for the logon reply
' and runs BotStateControler. Cancel sets a terminate state and a user-cancel exit code and runs
' the same controller.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports KwLogger.ApplicationLogger
Imports KaToolsControl.KeyProData
Imports ADODB
Imports System.Windows.Forms

Partial Public Class SCM_ControlMgr

    Partial Private Class SCM_UploadDBBot


        Implements IDisposable

        ''' <summary>
        ''' Implicit values run Init 0 through StoreTZ 17, as Start/Stream/Store triples for users,
        ''' restrictions, keys, groups and time zones in that order.
        ''' </summary>
        Public Enum FuncSt As Integer
            Init
            UserValidated
            InvalidLogon
            StartUserBackup
            StreamUsers
            StoreUserDB
            StartRestBackup
            StreamRest
            StoreRest
            StartKeyBackup
            StreamKey
            StoreKey
            StartGrpBackup
            StreamGrps
            StoreGrp
            StartTZBackup
            StreamTZ
            StoreTZ
            ''' <summary>
            ''' Codes from 50 count on implicitly: LogOut is 51, SetBackUpSigs 52, ReSync 53. From 249
            ''' they run BotExit 250 through BadResponceCreateAccount 254, so adding a member there
            ''' would duplicate Cancel's 255.
            ''' </summary>
            LogonResponceError = 50
            LogOut
            SetBackUpSigs
            ReSync
            BiometricDisabled = 249
            BotExit
            KwServiceError
            CommError
            InvalidSN
            BadResponceCreateAccount
            Cancel = 255
        End Enum

        ''' <summary>
        ''' Implicit values run NoOp 0 through CaptureDBStats 8; ParseSNValidation is pinned at 10,
        ''' so 9 is unused.
        ''' </summary>
        Public Enum OptProc As Integer
            NoOp
            ParseLogonResponce
            RehydrateUser
            RehydrateBioTemplate
            RehydrateKey
            RehydrateRestriction
            RehydrateGroup
            RehydrateTZ
            CaptureDBStats
            ParseSNValidation = 10
        End Enum

    End Class
#Region " Control User DB Download Class"
    Partial Private Class SCM_DownloadDBBot
        Implements IDisposable

        Public Event BotEvent As BotEventEventHandler
        Public WithEvents frm_KWLogin As frmLogin

        Dim oBotStateControl As BotState_Control
#Region " Local Definitions: "
        Dim oSCMptr As SCM
        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean
        Dim oDBMgrPtr As KW_DB_Mgr
        Dim frmDLStatus As frmSCM_DBStatus

        Dim oDB_List As Object
        Dim oDB_ListColl As Collection

        Private oUserRecord As DB_User_Record
        Private oFPT_Record As CFP_Template
        Private oKeyRecord As DB_Key_Record
        Private oRestNodeRecord As DB_RestNode_Record
        Private oGroupRecord As DB_Group_Record
        Private oTZRecord As DB_TZ_Record
        Private oDBSigPacket As DB_StaticVar
        Private mDB_Ptr As Integer
        Private mBotExitCode As KW_BotEventType

        Private mMsgTimeOutFlag As Boolean

        Private mBioEnabledKW As Boolean
#End Region
        ''' <summary>
        ''' The references are stored before ShowDialog because ShowDialog blocks, and the Login and
        ''' Cancel handlers that use oSCMptr run during that modal loop.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr)

            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr


            ComPacket = New KWMsg

            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()

        End Sub
        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login

            ' A negative PIN selects fingerprint logon; Val turns a non-numeric configured serial
            ' into 0.
            If PIN < 0 Then

                Dim RetCode As Integer = oFP_Mgr.DoFingerPrintLogon(UID, CLng(Val(oKWConfigMgr.KW_Info.mSerial)))

                ' A negative result rejects the logon without contacting the SCM; otherwise the
                ' returned code is sent in the PIN's place.
                If RetCode < 0 Then
                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                    BotStateControler()
                    Exit Sub
                Else
                    oSCMptr.LogOn(UID, RetCode)
                    ' The reply wait is armed before the controller runs, naming the logon reply
                    ' command, the success and error states, and the parse step.
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                    frm_KWLogin.Visible = False
                    ' DoEvents lets the hidden form update before the controller takes over the
                    ' thread.
                    System.Windows.Forms.Application.DoEvents()
                    BotStateControler()
                End If

            Else
                ' The PIN path follows the same send, wait, hide and run order as the fingerprint
                ' path.
                oSCMptr.LogOn(UID, PIN)
                WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                frm_KWLogin.Visible = False
                System.Windows.Forms.Application.DoEvents()
                BotStateControler()
            End If
        End Sub
        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel

            ' Both the state and the exit code are set before the controller runs, so it sees a
            ' user cancel.
            oBotStateControl.mActiveState = FuncSt.Terminate
            mBotExitCode = KW_BotEventType.UserCancel

            BotStateControler()

        End Sub

    End Class
#End Region
End Class
