' Handles the completion event raised by each KeyWatcher bot in SCM_ControlMgr. Every handler
' disconnects oSCM, disposes its bot, clears mActiveFunctionFlag and raises KWFunctionComplete
' with its function type, so listeners see the controller free again. The transaction and sync
' handlers also keep the per-KeyWatcher comm-lost counter and queue the KeyWatcher for a retry on
' failure. DisplayExitResults turns an exit code into a logged entry and, for real failures, a
' modal message. Nested types hold a bot's login start-up, its state numbers and a first-in,
' first-out queue of KeyWatcher names whose keys follow their positions.
#Region " Imports "
Imports KeyPro.modPublic
Imports MWSched
#End Region
Partial Public Class SCM_ControlMgr

#Region " Members "


#Region " KW Control Teir Info "
#End Region

#End Region

#Region " Main Download Transaction From KeyWatcher Code Block "

    ''' <summary>
    ''' A scheduled run (SchedFlag True) only logs the exit code, because no user is watching. An
    ''' interactive run shows the message through DisplayExitResults.
    ''' </summary>
    Private Sub oSCM_UL_TransBot_BotEvent(ByVal BotEvent As KW_BotEventType, ByVal SchedFlag As Boolean) Handles oSCM_UL_TransBot.BotEvent
        If SchedFlag = False Then
            DisplayExitResults(BotEvent)
        Else
            oLogger.AddLogEntry("Function Terminate>" & BotEvent.ToString)
        End If

        ' Each comm error raises the named KeyWatcher's lost-comm count, and any other exit code
        ' resets it. Once the max flag is reached, one critical box is shown and the count resets,
        ' so the box returns only after another full run of failures.
        If BotEvent = KW_BotEventType.Comm_Error Then
            oKWConfigMgr.IncrementCommLostErrCt(oKWConfigMgr.KW_Info.mKWName)
            If oKWConfigMgr.GetMaxCommLostErrCt_Flag(oKWConfigMgr.KW_Info.mKWName) = True Then
                MsgBox("KeyPro has been unable to communicate with KeyWatcher(" & oKWConfigMgr.KW_Info.mKWName & ") Please check communication configurations, and equipment.", MsgBoxStyle.Critical)
                oKWConfigMgr.ResetCommLostErrCt(oKWConfigMgr.KW_Info.mKWName)
            End If
        Else
            oKWConfigMgr.ResetCommLostErrCt(oKWConfigMgr.KW_Info.mKWName)
        End If

        oSCM.Disconnect()

        'We need to Increment Transaction counter at this point.  This ensures that Transactions that are Captured will not be recaptured.
        ' Only once the bot has stored them: a run that failed before has no last ID (0).
        If oSCM_UL_TransBot.mBotLastTransID > 0 Then oKWConfigMgr.SetLastKWTransactionID(mActiveKW, oSCM_UL_TransBot.mBotLastTransID)

        'Email Alarm Notification Process
        If oKWConfigMgr.KW_Info.mEmailAlarmConfigFlag = True Then
            ' The email manager is set up with the DB manager and the active KeyWatcher before any
            ' record is tested for an alert.
            oSCMEmailMgr.mInit(oDBMgrPtr, oSCM_UL_TransBot.mKWActive)

            Dim oTransDB As DB_Transaction
            Dim mCtr As Int32
            ' The records are walked from index 0 and the loop stops at the first empty slot, so
            ' only the leading filled entries are tested. The UBound guard skips arrays whose
            ' upper bound is 0 or 1.
            If (UBound(oSCM_UL_TransBot.oTransRecordDB) > 1) Then
                For mCtr = 0 To oSCM_UL_TransBot.oTransRecordDB.Length - 1
                    oTransDB = oSCM_UL_TransBot.oTransRecordDB(mCtr)
                    If Not oTransDB Is Nothing Then
                        oSCMEmailMgr.Test_For_AlertNotification(oTransDB, oSCM_UL_TransBot.mKWActive, True)
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        ' The bot is disposed only after its transaction array and last ID have been read above.
        oSCM_UL_TransBot.Dispose()
        ' Unresolved notes are deleted after every transaction run, whatever the exit code was.
        oDBMgrPtr.DeleteUnresolvedNotes()

        ' The queue changes only in two cases: a scheduled comm error queues mActiveKW for a later
        ' retry, and an interactive success removes it. For example, a scheduled success leaves
        ' the queue unchanged.
        If BotEvent = KW_BotEventType.Comm_Error And SchedFlag = True Then
            'Add KW to the Que System.
            oKW_QueMgr.Add_KW(mActiveKW)
        ElseIf BotEvent = KW_BotEventType.FunctionComplete And SchedFlag = False Then
            'Remove KW from the Que System.
            oKW_QueMgr.Remove_KW(mActiveKW)
        End If

        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.DOWNLOAD_TRANSACTIONS)

    End Sub
#End Region

#Region " Main Download DataBase To KeyWatcher Code Block "

    ''' <summary>
    ''' Same close-down order as the other single-purpose bots: show the result, disconnect,
    ''' dispose, clear the flag, then raise completion last, so listeners never see a busy
    ''' controller.
    ''' </summary>
    Private Sub oSCM_DownLoadDBBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_DownLoadDBBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_DownLoadDBBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.DOWNLOAD_DB)
    End Sub
#End Region

#Region " Main Smart Remove Key From KeyWatcher Code Block "

    ''' <summary>
    ''' The remove-key bot follows the common close-down order with REMOVE_KEY as the reported
    ''' function.
    ''' </summary>
    Private Sub oSCM_RemoveKeyBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_RemoveKeyBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_RemoveKeyBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.REMOVE_KEY)
    End Sub
#End Region

#Region " Main KW Alarm Code Block "

    ''' <summary>
    ''' The alarm bot follows the common close-down order with ALARM as the reported function.
    ''' </summary>
    Private Sub oSCM_AlarmBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_AlarmBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_AlarmBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.ALARM)
    End Sub
#End Region

#Region " Main KW Identify Code Block "

    ''' <summary>
    ''' The identify bot follows the common close-down order with IDENTIFY as the reported function.
    ''' </summary>
    Private Sub oSCM_IdentifyBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_IdentifyBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_IdentifyBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.IDENTIFY)
    End Sub
#End Region

#Region " Main Return Key To KeyWatcher Code Block "

    ''' <summary>
    ''' The return-key bot follows the common close-down order with RETURN_KEY as the reported
    ''' function.
    ''' </summary>
    Private Sub oSCM_ReturnKeyBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_ReturnKeyBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_ReturnKeyBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.RETURN_KEY)
    End Sub
#End Region

#Region " Main System Synchronization Code Block "
    ''' <summary>
    ''' When system sync is enabled, no result is shown, and a comm error or busy reply puts the
    ''' KeyWatcher name on the sync queue for a retry. When sync is disabled, only the message is
    ''' shown.
    ''' </summary>
    Private Sub oSCM_SyncBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_SyncBot.BotEvent
        If Not mSCM_SytemSyncEnabled Then
            DisplayExitResults(BotEvent)
        End If

        ' A comm error raises the lost-comm count but, unlike the transaction handler, never
        ' checks the maximum here. SystemBusy leaves the count as it is, and every other code
        ' resets it.
        If BotEvent = KW_BotEventType.Comm_Error Then
            oKWConfigMgr.IncrementCommLostErrCt(oKWConfigMgr.KW_Info.mKWName)
            If mSCM_SytemSyncEnabled Then
                oSystemSync_QueMgr.Add_KW(oKWConfigMgr.KW_Info.mKWName)
            End If
        ElseIf BotEvent = KW_BotEventType.SystemBusy Then
            If mSCM_SytemSyncEnabled Then
                'Add KW to the Que System.
                oSystemSync_QueMgr.Add_KW(oKWConfigMgr.KW_Info.mKWName)
            End If
        Else
            oKWConfigMgr.ResetCommLostErrCt(oKWConfigMgr.KW_Info.mKWName)
        End If

        oSCM.Disconnect()

        oSCM_SyncBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.SYSNC_DB)
    End Sub
#End Region

#Region " Main KW Setup Code Block "

    ''' <summary>
    ''' The setup bot follows the common close-down order with SETUP as the reported function.
    ''' </summary>
    Private Sub oSCM_SetupBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_SetupBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_SetupBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.SETUP)
    End Sub
#End Region

#Region " Main Remove Group Holder Code Block "

    ''' <summary>
    ''' The remove-group bot follows the common close-down order with REMOVE_GROUP as the reported
    ''' function.
    ''' </summary>
    Private Sub oSCM_RemoveGrpBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_RemoveGrpBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_RemoveGrpBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.REMOVE_GROUP)
    End Sub
#End Region

#Region " Live Key Repot Group Code Block "

    ''' <summary>
    ''' The report mode and key collection are read from the bot before Dispose, and LiveKeyData is
    ''' raised first, so subscribers get the data while the bot still exists.
    ''' </summary>
    Private Sub oSCM_LiveKeyRptBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_LiveKeyRptBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()

        Dim mKeyMode As LiveKeyReport_Types
        mKeyMode = oSCM_LiveKeyRptBot.mKeyInUseMode
        RaiseEvent LiveKeyData(oSCM_LiveKeyRptBot.oLiveKeyCol)
        oSCM_LiveKeyRptBot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False

        'Raise KW Complete Event
        If mKeyMode = LiveKeyReport_Types.INUSE Then
            RaiseEvent KWFunctionComplete(KW_FunctionType.LIVEKEY_INUSE_REPORT)
        ElseIf mKeyMode = LiveKeyReport_Types.INVENTORY Then
            RaiseEvent KWFunctionComplete(KW_FunctionType.LIVEKEY_INVENTORY_REPORT)
        Else
            ' Any mode other than INUSE or INVENTORY is reported as the combined live key and
            ' alarm report.
            RaiseEvent KWFunctionComplete(KW_FunctionType.LIVEKEY_AND_ALARM_REPORT)
        End If

    End Sub

#End Region

#Region " Release Panel Mgmt Function  "

    ''' <summary>
    ''' The release-location bot follows the common close-down order with RELEASE_LOCATION as the
    ''' reported function.
    ''' </summary>
    Private Sub oSCM_Release_Location_Bot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_Release_Location_Bot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_Release_Location_Bot.Dispose()
        'Inactivate mActiveFunctionFlag Variable
        mActiveFunctionFlag = False
        'Raise KW Complete Event
        RaiseEvent KWFunctionComplete(KW_FunctionType.RELEASE_LOCATION)
    End Sub
#End Region

#Region " Display Exit Results - TSK Code Block "

    ''' <summary>
    ''' Every exit code is logged first, so the log holds codes even when no box is shown.
    ''' </summary>
    Private Sub DisplayExitResults(ByVal BotEvent As KW_BotEventType)
        oLogger.AddLogEntry("Function Terminate>" & BotEvent.ToString)

        Dim mMsgStr As String
        ' Each known exit code picks a global string by its ID. An unmatched code falls back to
        ' literal text with the numeric value appended.
        Select Case BotEvent
            Case KW_BotEventType.FunctionComplete
                mMsgStr = gf_Get_GlobalString("0953")
            Case KW_BotEventType.Comm_Error
                mMsgStr = gf_Get_GlobalString("0954")
            Case KW_BotEventType.SystemBusy
                mMsgStr = gf_Get_GlobalString("0955")
            Case KW_BotEventType.KWNotResponding
                mMsgStr = gf_Get_GlobalString("0956")
            Case KW_BotEventType.Invalid_Logon
                mMsgStr = gf_Get_GlobalString("0957")
            Case KW_BotEventType.KW_LockedOut
                mMsgStr = gf_Get_GlobalString("0958")
            Case KW_BotEventType.UserCancel
                mMsgStr = gf_Get_GlobalString("0959")
            Case KW_BotEventType.Grp_DoesNotExist
                mMsgStr = gf_Get_GlobalString("0960")
            Case KW_BotEventType.IncorrectKWSN
                mMsgStr = gf_Get_GlobalString("0961")
            Case KW_BotEventType.NoAccess
                mMsgStr = gf_Get_GlobalString("0962")
            Case KW_BotEventType.ColdBootKW
                mMsgStr = gf_Get_GlobalString("0963")
            Case KW_BotEventType.ABSwitchError
                mMsgStr = gf_Get_GlobalString("2552")
            Case Else
                mMsgStr = "UNKNOWN EXIT CODE>" & BotEvent
        End Select

        ' Success and user cancel pass silently. Every other code shows a SystemModal box, which
        ' stays above other windows until it is acknowledged.
        If BotEvent <> KW_BotEventType.FunctionComplete And BotEvent <> KW_BotEventType.UserCancel Then
            MsgBox(mMsgStr, MsgBoxStyle.SystemModal)
        End If

        ' The flag is cleared here as well, so callers that clear it again afterwards only repeat
        ' the same value.
        mActiveFunctionFlag = False
    End Sub

#End Region

#Region " Sync All KW System  "

    ''' <summary>
    ''' The login form is marked for shutdown and closed before the sync starts, so it is gone while
    ''' SyncKWSystem runs with the entered UID and PIN.
    ''' </summary>
    Private Sub frm_KW_SyncAll_Login_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KW_SyncAll_Login.Login
        frm_KW_SyncAll_Login.mParentShutdownRequest = True
        frm_KW_SyncAll_Login.Close()

        SyncKWSystem(UID, PIN)
    End Sub

    ''' <summary>
    ''' Cancel must clear mActiveFunctionFlag itself, because no sync bot runs and no completion
    ''' event will do it.
    ''' </summary>
    Private Sub frm_KW_SyncAll_Login_Cancel() Handles frm_KW_SyncAll_Login.Cancel
        mActiveFunctionFlag = False
        frm_KW_SyncAll_Login.mParentShutdownRequest = True
        frm_KW_SyncAll_Login.Close()
    End Sub

#End Region

    Private Partial Class SCM_UploadDBBot : Implements IDisposable

#Region "Data Record Version"

        ''' <summary>
        ''' The bot reports its outcome through BotEvent, which the controller's handlers above
        ''' receive.
        ''' </summary>
        Public Event BotEvent As BotEventEventHandler
        Public WithEvents frm_KWLogin As frmLogin
#End Region

#Region " Data Mgmt Structure "

        Private Const MAX_USERS As Integer = 2000
        Private Const MAX_KEYS As Integer = 2000
        Private Const MAX_NODES As Integer = 2000
        Private Const MAX_GRPS As Integer = 250
        Private Const MAX_TZS As Integer = 100
        Private Const MAX_USER_BIO_TEMPLATE_CT As Integer = 3
        Private Const MAX_TEMPLATE_ALLOC As Integer = 5

        Private frmULStatus As frmSCM_DBStatus
        Private mBioEnabledKW As Boolean
        Private mRequestBioUpdate As Boolean
        Private mActiveBioUserID As Integer
        Private mTemplateIndex As Integer

        Private oUserRecord As DB_User_Record
        Private oKeyRecord As DB_Key_Record
        Private oRestNodeRecord As DB_RestNode_Record
        Private oGroupRecord As DB_Group_Record
        Private oTZRecord As DB_TZ_Record

        Private mUserDBPtr As Integer
        Private mKeyDBPtr As Integer
        Private mNodePtr As Integer
        Private mGrpPtr As Integer
        Private mTZPtr As Integer

        Private mMaxUserCt As Integer
        Private mMaxKeyCt As Integer
        Private mMaxRestCt As Integer
        Private mMaxGrpCt As Integer
        Private mMaxTZCt As Integer

#End Region

#Region " Class Level Decl "

        Private mBotExitCode As KW_BotEventType
        Private oDBSigPacket As DB_StaticVar
        Private oBotStateControl As BotState_Control
        Private oSCMptr As SCM
        Private oDBMgrPtr As KW_DB_Mgr
        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean

#End Region

#Region " Bot Start Routine Mgr "

        ''' <summary>
        ''' The SCM and DB manager references are stored and a new ComPacket is created before the
        ''' login form opens. ShowDialog blocks, so Start returns only after that form closes.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr)
            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr

            'Enable Starting Screen to Appear
            ComPacket = New KWMsg

            frm_KWLogin = New frmLogin(SCM_ControlMgr.mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds a bot's state-machine position as plain public fields: the command it waits for and
    ''' its next, error, active and optional state numbers.
    ''' </summary>
    Private Class BotState_Control
        Public mWaitOnCmd As KWMsg.Cmds
        Public mNextState As Integer
        Public mErrorState As Integer
        Public mActiveState As Integer
        Public mOptionalProccess As Integer
    End Class

    ''' <summary>
    ''' Names are kept in a VB Collection keyed by the string form of each entry's mQueID.
    ''' mTotalQueCt is counted alongside the collection.
    ''' </summary>
    Private Class Que_mgr
        Private oKW_Que As New Collection
        Public mTotalQueCt As Integer = 0

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' A name already queued is ignored. A new name goes in under the temporary key 10000 and
        ''' then the whole collection is rebuilt, so the IDs match positions. For example, with A(1)
        ''' and B(2) queued, adding C stores it as "10000" and the rebuild gives it ID 3.
        ''' </summary>
        Public Sub Add_KW(ByVal KW As String)
            Dim mNewQQ As New KWQueObj
            Dim mQueID As Long

            mQueID = TestForDuplicateQueMembers(KW)
            If mQueID = 0 Then
                mNewQQ.mKW = KW
                mNewQQ.mQueID = 10000
                oKW_Que.Add(mNewQQ, mNewQQ.mQueID.ToString)
                oKW_Que = Re_indexQue()
                mTotalQueCt = mTotalQueCt + 1
            End If
        End Sub

        ''' <summary>
        ''' Takes the first entry and removes it, which gives first-in, first-out order. An empty
        ''' queue returns an empty string.
        ''' </summary>
        Public Function Get_KW() As String
            Dim i As Int32
            Dim mNewQQ As New KWQueObj

            If oKW_Que.Count > 0 Then
                mNewQQ = oKW_Que.Item(1)
                oKW_Que.Remove(1)
                mTotalQueCt = mTotalQueCt - 1
                Return mNewQQ.mKW
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' Reads by 1-based position without removing the entry. An empty queue returns an empty
        ''' string.
        ''' </summary>
        Public Function Read_KW(ByVal i As Integer) As String
            Dim mi As Integer
            Dim mNewQQ As New KWQueObj

            If oKW_Que.Count > 0 Then
                mNewQQ = oKW_Que.Item(i)
                Return mNewQQ.mKW
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' The entry's mQueID is used as its collection key. A name that is not found gives 0, and
        ''' nothing is removed.
        ''' </summary>
        Public Sub Remove_KW(ByVal KW As String)
            Dim mIndex As Integer
            mIndex = TestForDuplicateQueMembers(KW)
            If mIndex > 0 Then
                oKW_Que.Remove(mIndex.ToString)
                mTotalQueCt = mTotalQueCt - 1
            End If
        End Sub

        ''' <summary>
        ''' The same objects are added in order to a new collection, and each one's mQueID is
        ''' rewritten to its 1-based position, which becomes its new key.
        ''' </summary>
        Private Function Re_indexQue() As Collection
            Dim mNewColl As New Collection
            Dim mNewQQ As New KWQueObj
            Dim mIndex As Integer

            For mIndex = 1 To oKW_Que.Count
                mNewQQ = oKW_Que.Item(mIndex)
                mNewQQ.mQueID = mIndex
                mNewColl.Add(mNewQQ, mNewQQ.mQueID.ToString)
            Next mIndex

            Return mNewColl

        End Function

        ''' <summary>
        ''' Returns the mQueID of the first entry whose name matches, or 0 if there is none. This is
        ''' unambiguous because IDs start at 1.
        ''' </summary>
        Private Function TestForDuplicateQueMembers(ByVal KW As String) As Long
            Dim mPtr As Integer
            Dim mNewQQ As KWQueObj = New KWQueObj

            TestForDuplicateQueMembers = 0
            For mPtr = 1 To oKW_Que.Count
                mNewQQ = oKW_Que.Item(mPtr)
                If mNewQQ.mKW = KW Then
                    TestForDuplicateQueMembers = mNewQQ.mQueID
                    Exit For
                End If
            Next mPtr

        End Function

        ''' <summary>
        ''' One queue entry: a KeyWatcher name and its current position ID. ToString returns just
        ''' the name.
        ''' </summary>
        Private Class KWQueObj
            Public mKW As String
            Public mQueID As Integer

            Public Overrides Function ToString() As String
                Return Me.mKW
            End Function
        End Class
    End Class
End Class
