Option Strict Off
Option Explicit On

Imports System.ComponentModel                                '-- added 6-25-05 so I can use BackgrounWorker Objects
Imports System.Threading                                     '-- added 6-25-05 so i can use deley timeouts

Partial Public Class SCM_ControlMgr

#Region " Base Interface to this DLL "

#Region " Fields "

    Private Shared ComPacket As KWMsg = New KWMsg
    Private WithEvents oSCM As SCM
    ''' <summary>
    ''' Shared, so every SCM_ControlMgr instance uses this same config manager, and each Init
    ''' call reloads it for all of them.
    ''' </summary>
    Private Shared oKWConfigMgr As KeyPro_ConfigMgr
    Private oDBMgrPtr As KW_DB_Mgr
    Private oKW_QueMgr As Que_mgr                    '-- transaction Upload que 
    Private oSystemSync_QueMgr As Que_mgr            '-- System sync que
    Private Shared oFP_Mgr As CFP_Mgr
    Private Shared oLogger As Logger
    Private oSCMEmailMgr As Email_Alm_Mgr
    Private WithEvents oKW_Scheduler As MWSched.KWSched
    Private WithEvents oQueTimer As System.Timers.Timer
    Private mKWSyncAllPtr As Integer
    Private frm_SyncAllStstus As frmSyncAllStats
    Private WithEvents frm_KW_SyncAll_Login As frmLogin
    ''' <summary>
    ''' Shared, so the last Init call sets the cabinet flavor for every instance.
    ''' </summary>
    Private Shared mKWType As KeyProParams.KW_Flavor
    Private WithEvents oSCM_IdentifyBot As SCM_IdentifyBot
    Private WithEvents oSCM_RemoveKeyBot As SCM_RemoveKeyBot
    Private WithEvents oSCM_UploadDBBot As SCM_UploadDBBot
    Private WithEvents oSCM_UL_TransBot As SCM_UL_TransactionBot
    Private WithEvents oSCM_ReturnKeyBot As SCM_ReturnKeyBot
    Private WithEvents oSCM_DownLoadDBBot As SCM_DownloadDBBot
    Private WithEvents oSCM_AlarmBot As SCM_AlarmBot
    Private WithEvents oSCM_SyncBot As SCM_SyncDBBot
    Private WithEvents oSCM_SetupBot As SCM_SetupBot
    Private WithEvents oSCM_RemoveGrpBot As SCM_RemoveGrp
    Private WithEvents oSCM_LiveKeyRptBot As SCM_LiveKey_Bot
    Private WithEvents oSCM_Release_Location_Bot As SCM_Release_LocationBot
    Private Shared mSCM_SytemSyncEnabled As Boolean = False
    Private Shared mSCM_KPBioModeFlag As Boolean                '-- key pro bio, single key user mode 
    Public mActiveFunctionFlag As Boolean                   '-- prevents multi-tasking for some mouse functions
    Private mActiveFuntionID As Integer                     '-- supports mActiveFunctionFlag    
    Private mDisableSchedulerFlag As Boolean                '-- used to disable collection of KW transactions  
    Public mActiveKW As String                              '-- 1-29-08 temp for testing bot
    Private mActiveSchedulerQueing As Boolean
#End Region

#Region "Events"

    Public Event KWFunctionComplete As KWFunctionCompleteEventHandler

    Public Event LiveKeyData As LiveKeyDataEventHandler

    Public Event CommStatus As CommStatusEventHandler

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Order matters here: config Init must run before the baud rate is read, and the DB
    ''' pointer and bio flag are set only afterwards.
    ''' </summary>
    Public Sub Init(ByRef DB_Mgr As KW_DB_Mgr, ByVal BioEnabledKP As Boolean, ByVal KWType As KeyProParams.KW_Flavor)
        '-- setup KW configuration manager object pointers  
        mKWType = KWType
        oKWConfigMgr.Init()                                 '-- rememebr you can not change this before loading your DB parameters
        oSCM.Init_BaudRate(oKWConfigMgr.KeyPro_Info.mBaudRate)
        '-- setup DB Pointer   
        oDBMgrPtr = DB_Mgr
        '-- init Key Pro, Bio Mode 
        mSCM_KPBioModeFlag = BioEnabledKP

        '-- NEW SCHEDULER CODE
        '-- Scan through each KW tied to this KP, load transaction collection settings into the scheduler. 
        Dim i As Integer, KW_ID As String
        ' With zero cabinets nothing is queued, but the scheduler is still enabled below.
        For i = 0 To oKWConfigMgr.mTotalKWCount - 1   '-- 4-29-06 , was KeyPro_Info.mKWCount
            ' A new KWParams for each cabinet, so one cabinet's schedule settings never carry
            ' into the next.
            Dim NewDevice As New KeyPro.KWParams
            KW_ID = oKWConfigMgr.mKW_List(i)
            ' Must come before the test below, which reads KW_Info for this cabinet.
            oKWConfigMgr.LoadKW_Config_Params(KW_ID)
            ' VB And does not short-circuit, so both sides are always evaluated. Only cabinets
            ' polled by this PC with transaction download on are queued.
            If oKWConfigMgr.KeyPro_Info.mPCID = oKWConfigMgr.KW_Info.mPollingPC_ID And oKWConfigMgr.KW_Info.mTransDownload Then  '-- Get list of KW that use this PC as a polling PC
                Dim Setting As String, QueOk As Boolean = False
                Setting = oKWConfigMgr.GetKWSchedulerSettings(KW_ID)
                NewDevice.SetTransactionParams(Setting)
                QueOk = oKW_Scheduler.QueKW(KW_ID, NewDevice.oTransSchedulerInfo.mFreq, NewDevice.oTransSchedulerInfo.mPeriodicMinRate, NewDevice.oTransSchedulerInfo.mMonthDay, NewDevice.oTransSchedulerInfo.mWeekDay, NewDevice.oTransSchedulerInfo.mHour, NewDevice.oTransSchedulerInfo.mMin, NewDevice.oTransSchedulerInfo.mActivated)
                '-- the type will be the order of operation in the transaction collection process. 
            End If
        Next
        ' Runs after the loop, so the scheduler is switched on with the full list queued.
        oKW_Scheduler.Enabled(True)  'LIVE RELEASE STATUS

    End Sub
    ''' <summary>
    ''' Only records the flag; this call leaves oKW_Scheduler enabled.
    ''' </summary>
    Public Sub DisableTransactionCollecting(ByVal DisableFlag As Boolean)
        '-- init System mode
        mDisableSchedulerFlag = DisableFlag

    End Sub

#End Region

#End Region

End Class
