' Manages a serial fingerprint reader for the KeyPro program through the BII_ routines: it
' enrolls, verifies, deletes and restores templates, and keeps the PC database copy of each
' template in step with the reader. Each device operation opens the port saved by m_Init_FPMgr,
' does one or a few calls and closes the port again, so m_Init_FPMgr and mInitBioDBConnection must
' run before anything else. The reader's template list is read into mAdminList and filtered per
' user into mUserTemplateIndexList; the maintenance form's events call back into this class and
' refresh that list. A status form shows prompts and is hidden by a one-shot timer.
Imports System.Timers

Public Enum KWConnectionModeType
    NoConnection = 0
    Direct = 1
    LAN = 2
    Modem = 3
    USB = 4
End Enum


''' <summary>
''' Device routines signal success by returning 1; most methods here turn that into a Boolean and
''' leave a Boolean function's default False on paths that assign nothing.
''' </summary>
Public Class CFP_Mgr
    Private WithEvents mFP_Maintfrm As frmFP_Maint
    Private mFPStatusfrm As frmPlaceFinger

    ''' <summary>
    ''' Supplies the reader's port number in KeyPro_Info.mPCBiometricPort.
    ''' </summary>
    Private oKWConfigMgr As KeyPro_ConfigMgr
    Private mDBMgrPtr As KW_DB_Mgr

    ''' <summary>
    ''' Set only by m_Init_FPMgr; until then m_OpenCommPort opens port 0.
    ''' </summary>
    Private mComPort As Long
    Private mUser As DB_User_Record

    Private Const MAXBIOMETRICUSER As Integer = 4000
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 4001 entries (0 to 4000), and the first element
    ''' is passed to the device as the start of its buffer.
    ''' </summary>
    Private mAdminList(MAXBIOMETRICUSER) As BII_AdminList

    Private Const MAXUSERTEMPLATECOUNT As Integer = 255
    ''' <summary>
    ''' Holds 256 template indexes for the current user, padded with -1.
    ''' Get_BioMetric_NewUserTemplateIndex treats it as the list from before an enrollment, so it
    ''' must not be rebuilt between enrolling and that call.
    ''' </summary>
    Private mUserTemplateIndexList(MAXUSERTEMPLATECOUNT) As Integer
    Private mUserTemplateIndexCompareList(MAXUSERTEMPLATECOUNT) As Integer

    ''' <summary>
    ''' Filled by BII_Get_Template in m_Get_n_StoreUserTemplate and then copied field by field into
    ''' a CFP_Template.
    ''' </summary>
    Private FP As BII_Template

    Private oTimeOutTimer As System.Timers.Timer

    ''' <summary>
    ''' Milliseconds the status form stays visible before the timer hides it.
    ''' </summary>
    Public Const STICK_INTERVAL As Integer = 2000

    Public Class BioTemplateInfo
        Public mUserID As Integer
        Public mTemplateID As Integer
        Public mDescriptor As String

        ''' <summary>
        ''' Rebuilds mDescriptor on each call, so it always reflects the current IDs; user 12 with
        ''' template 3 gives "12 &gt;#3".
        ''' </summary>
        Public Overrides Function ToString() As String
            Me.mDescriptor = Me.mUserID.ToString & " >#" & Me.mTemplateID.ToString
            Return Me.mDescriptor
        End Function
    End Class

    ''' <summary>
    ''' Returns True only when the config loads (Init returns 0) and the reader's port opens, is
    ''' purged and closes again. A nonzero Init result falls out of the If and returns the default
    ''' False.
    ''' </summary>
    Public Function m_Init_FPMgr() As Boolean
        Dim TheRetVal As Integer
        oKWConfigMgr = New KeyPro_ConfigMgr
        TheRetVal = oKWConfigMgr.Init

        If TheRetVal = 0 Then
            TheRetVal = BII_Open_PC_Comm(Me.oKWConfigMgr.KeyPro_Info.mPCBiometricPort)
            If TheRetVal = 1 Then
                ' Saved only after the port is proven to open, so later m_OpenCommPort calls reuse
                ' a port that worked.
                mComPort = Me.oKWConfigMgr.KeyPro_Info.mPCBiometricPort
                ' Purges both buffers, 0 and 1; their results are overwritten and only the close
                ' result decides the outcome.
                TheRetVal = BII_Purge_Port(0)
                TheRetVal = BII_Purge_Port(1)
                TheRetVal = BII_Close_PC_Comm()
                If TheRetVal = 1 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function

    Public Sub mInitBioDBConnection(ByVal DBMgrPtr As KW_DB_Mgr)
        Me.mDBMgrPtr = DBMgrPtr
    End Sub

    ''' <summary>
    ''' Probes a candidate port without changing mComPort. If the open fails, the empty branch falls
    ''' through and the function returns the default False.
    ''' </summary>
    Public Function m_Test_CommPort_Comm(ByVal CommPort As Integer) As Boolean
        Dim RetVal As Integer

        RetVal = BII_Open_PC_Comm(CommPort)        'returns 0 or error, 1 if opened
        If RetVal <> 1 Then
        Else
            RetVal = BII_Purge_Port(0)
            RetVal = BII_Purge_Port(1)
            RetVal = BII_Close_PC_Comm()
            If RetVal = 1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets up the maintenance form for one user and fills it with reader usage against the 4000
    ''' limit and the user's template indexes read from the reader. Form events later come back
    ''' through mFP_Maintfrm_AddTemplate and mFP_Maintfrm_DeleteTemplate.
    ''' </summary>
    Public Sub Activate_KP_BioGUI(ByVal User As DB_User_Record, ByVal KWSN As Long)
        'BioGUI Control interfaces directly with the Database

        Me.mFP_Maintfrm = New frmFP_Maint
        ' The new record is replaced at once by the caller's object, so mUser refers to the
        ' caller's record.
        Me.mUser = New DB_User_Record
        Me.mUser = User
        Dim UID_Index As Integer
        Dim UIndex As Integer
        Dim TUsageCount As Integer

        Dim mTempInfo As BioTemplateInfo

        Dim tempret As Boolean
        Dim TemplateCount As Integer
        Dim UserTemplates As Collection

        Dim BioKWUserID As Long
        ' The reader stores templates under a combined ID built from the user ID and serial, not
        ' under the plain user ID.
        BioKWUserID = Me.BuildKP_UserBioID(mUser.mUserID, KWSN)

        mFP_Maintfrm.Init(Me.mUser, BioKWUserID, Me.mDBMgrPtr)

        TUsageCount = Me.GetTotalTemplatesUsed
        mFP_Maintfrm.SetTemplateUsage(TUsageCount, MAXBIOMETRICUSER)

        ' m_GetTemplateList must fill mAdminList before m_BuildUserTemplateList filters it; the
        ' filtered list also becomes the "before" snapshot that a later enrollment compares
        ' against.
        tempret = Me.m_GetTemplateList()
        TemplateCount = Me.m_BuildUserTemplateList(BioKWUserID)

        UserTemplates = New Collection

        For UIndex = 0 To TemplateCount - 1
            mTempInfo = New BioTemplateInfo
            mTempInfo.mTemplateID = Me.GetUserTemplateIndex(UIndex)
            ' The entries show the plain user ID while their template indexes were looked up under
            ' the combined reader ID.
            mTempInfo.mUserID = Me.mUser.mUserID

            UserTemplates.Add(mTempInfo)
        Next

        mFP_Maintfrm.InitUserTemplateList(UserTemplates)
        mFP_Maintfrm.Show()
    End Sub

    ''' <summary>
    ''' Runs one enrollment on the reader and returns True only when both the start and finish calls
    ''' succeed. The status form stays up and is hidden later by the timer, whatever the result.
    ''' </summary>
    Public Function m_Enroll_User(ByVal UserID As Integer) As Boolean
        Dim TheRetVal As Long

        Dim TFingerID As Long
        Dim TFingerTemplateID As Long
        Dim TempStatus As Boolean

        ' Lets pending UI messages run before the blocking device calls begin.
        System.Windows.Forms.Application.DoEvents()

        TempStatus = m_OpenCommPort
        Dim TemplateCreateResult As Boolean

        If TempStatus = True Then
            mFPStatusfrm = New frmPlaceFinger
            mFPStatusfrm.SetLoginMode(False)
            mFPStatusfrm.Show()
            mFPStatusfrm.ShowMsg(frmPlaceFinger.FPMsg.PlaceFinger)
            ' A return of 2 means a finger was detected and the finish call can proceed; -16 means
            ' no finger arrived; any other value is shown as an error.
            TheRetVal = BII_Start_FPREnroll(UserID, 0)   'this should flash the sensor

            If TheRetVal = 2 Then
                mFPStatusfrm.ShowMsg(frmPlaceFinger.FPMsg.FingerDetected)
                ' The template ID and finger ID come back through the two ByRef arguments and are
                ' then shown on the status form.
                TheRetVal = BII_Finish_FPREnroll(TFingerTemplateID, TFingerID, 0)
                If TheRetVal = 1 Then
                    mFPStatusfrm.ShowFingerResults(TFingerTemplateID, TFingerID)
                    TemplateCreateResult = True
                Else
                    MsgBox("Error>" & TheRetVal)
                    TemplateCreateResult = False
                End If
            ElseIf TheRetVal = -16 Then
                mFPStatusfrm.ShowMsg(frmPlaceFinger.FPMsg.NoFingerDetected)
                TemplateCreateResult = False
            Else 'unknown error occurs
                MsgBox("Enroll Error>" & TheRetVal)
                TemplateCreateResult = False
            End If
        Else
            TemplateCreateResult = False
        End If

        Dim RetVal As Boolean

        ' The port is closed on every path, including when it never opened.
        RetVal = Me.m_CloseCommPort
        Me.StartAutoPopDown()

        Return TemplateCreateResult
    End Function

    ''' <summary>
    ''' Erases one template, identified by user ID and template index, from the reader. Only element
    ''' 0 of each array is used and the count passed is 1; if the port cannot open, a message is
    ''' shown and the result stays False.
    ''' </summary>
    Public Function m_DeleteUser(ByVal UID As Long, ByVal UID_Index As Long) As Boolean
        Dim TempPass As Boolean
        Dim RetVal As Long
        Dim USerNumber(100), FingerNumber(100) As Long
        Dim TemplateCount As Integer

        TempPass = m_OpenCommPort()      'opens com port here

        USerNumber(0) = UID
        FingerNumber(0) = UID_Index

        If TempPass = True Then
            RetVal = BII_Erase_Templates(USerNumber(0), FingerNumber(0), 1, 0)
            If RetVal = 1 Then
                m_DeleteUser = True
            Else
                m_DeleteUser = False
            End If
        Else
            MsgBox("Cant Open Port", MsgBoxStyle.Information)
        End If

        TempPass = m_CloseCommPort()      'closes com port here
    End Function

    ''' <summary>
    ''' Returns -2 when the user is not in the database, -1 when the fingerprint check fails, and
    ''' otherwise the user's PIN from the database record.
    ''' </summary>
    Public Function DoFingerPrintLogon(ByVal UID As Integer, ByVal KWSN As Long) As Integer
        Dim RetVal As Integer
        Dim TheUser As DB_User_Record
        Dim BioKWUserID As Integer
        Dim TempPass As Integer

        TheUser = mDBMgrPtr.GetUserRecord(UID)
        If TheUser Is Nothing Then
            RetVal = -2
        Else
            BioKWUserID = Me.BuildKP_UserBioID(UID, KWSN)

            If Me.m_VerifyUser(BioKWUserID) = True Then
                TempPass = TheUser.mUserPIN
            Else
                TempPass = -1
            End If
            RetVal = TempPass
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Rebuilds the reader from the PC database: it wipes every template on the reader, then sends
    ''' the stored ones one at a time. The wipe is skipped when the database holds no templates, so
    ''' an empty database leaves the reader unchanged.
    ''' </summary>
    Public Sub PCBioDB_Restore()
        Dim BioTemplates As Collection
        BioTemplates = Me.mDBMgrPtr.GetUserKPBioTemplates(KW_DB_Mgr.KWDBType.BioKWUsers)
        Dim theTemplates As CFP_Template
        Dim TheRetVal As Integer
        Dim ApplSupported As Boolean

        If BioTemplates.Count >= 1 Then
            ApplSupported = Me.m_OpenCommPort
            If ApplSupported = True Then
                Dim Dum1, dum2 As Integer
                'the device may hold stale data, so all templates are erased before the restore
                TheRetVal = BII_Erase_Templates(Dum1, dum2, -1, 0)

            End If
            ApplSupported = Me.m_CloseCommPort()
        End If

        ' Takes item 1 each time and removes it, so the loop ends when the collection is empty.
        ' Each send opens and closes the port itself, so this runs even when the wipe could not
        ' open the port.
        While (BioTemplates.Count >= 1)
            theTemplates = BioTemplates.Item(1)

            Me.SendUserBioTemplate(theTemplates)
            BioTemplates.Remove(1)
        End While
        ' Shown whether or not each send succeeded; SendUserBioTemplate's result is not checked.
        MsgBox("Biometric Restore Complete", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Rereads usage and the user's template list from the reader and pushes them to the open
    ''' maintenance form. It must run after enrollments and deletions, because it overwrites
    ''' mUserTemplateIndexList.
    ''' </summary>
    Private Sub RefreshGUI_TemplateInfo(ByVal KP_UID As Integer)

        Dim mTempInfo As BioTemplateInfo
        Dim UIndex As Integer


        Dim TemplateCount As Integer
        Dim UserTemplates As Collection


        Dim TUsageCount As Integer = Me.GetTotalTemplatesUsed
        mFP_Maintfrm.SetTemplateUsage(TUsageCount, MAXBIOMETRICUSER)

        Dim tempret As Boolean = Me.m_GetTemplateList()
        TemplateCount = Me.m_BuildUserTemplateList(KP_UID)

        UserTemplates = New Collection

        For UIndex = 0 To TemplateCount - 1
            mTempInfo = New BioTemplateInfo
            mTempInfo.mTemplateID = Me.GetUserTemplateIndex(UIndex)
            mTempInfo.mUserID = Me.mUser.mUserID

            UserTemplates.Add(mTempInfo)
        Next

        Me.mFP_Maintfrm.InitUserTemplateList(UserTemplates)
    End Sub

    ''' <summary>
    ''' Packs the serial and user ID into one reader ID: the serial's low 17 bits are kept, its two
    ''' lowest bits go to bits 14 and 15, its other 15 bits go to bits 16 and up, and the UID is
    ''' ORed into the low bits. Example: KWSN 10 and UID 5 give lsn2 2 and low part (2 &lt;&lt; 14)
    ''' Or 5 = 32773, so the result is 131072 Or 32773 = 163845. A UID above 16383 shares bits with
    ''' the serial's low two bits.
    ''' </summary>
    Private Function BuildKP_UserBioID(ByVal UID As Integer, ByVal KWSN As Long) As Integer
        Dim RetVal As Integer
        Dim Ltemp As Long

        'last bit must be 0-3 
        'first 2 bits are reserved for future use
        Ltemp = KWSN And 131071

        Dim lsn2 As Long
        lsn2 = (Ltemp >> 2)    'strip off last 2 bits
        Ltemp = (Ltemp And 3) << 14

        Ltemp = Ltemp Or UID
        RetVal = lsn2 << 16
        RetVal = RetVal Or Ltemp

        Return RetVal
    End Function

    Private Function m_GetTemplateList() As Boolean
        Dim RetVal As Long
        Dim idxCounter As Integer
        Dim TempReturn As Boolean

        Dim TempPass As Boolean
        TempPass = m_OpenCommPort      'opens com port here

        ' Every slot is reset first, so entries the reader does not fill keep ID 0 and do not
        ' match a real user ID.
        For idxCounter = 0 To MAXBIOMETRICUSER
            mAdminList(idxCounter) = Nothing
            mAdminList(idxCounter).ID = (0)
        Next

        ' The first array element is passed so the device can fill the whole buffer; -1 is passed
        ' as the request argument, and only the 1 return is checked.
        RetVal = BII_Get_Template_Admin_List(mAdminList(0), -1)

        If RetVal = 1 Then        'use this function just to get Uers LIst
            TempReturn = True
        Else
            TempReturn = False
        End If

        TempPass = m_CloseCommPort      'closes com port here
        Return TempReturn
    End Function

    ''' <summary>
    ''' Opens mComPort and sets 38400 baud; returns True only when both succeed. A failed baud
    ''' setting leaves the port open and returns the False set on entry.
    ''' </summary>
    Private Function m_OpenCommPort() As Boolean
        Dim RetVal As Long

        m_OpenCommPort = False
        RetVal = BII_Open_PC_Comm(mComPort)        'returns 0 or error, 1 if opened
        If RetVal = 1 Then
            RetVal = BII_Set_PC_Baud_Rate(38400)
            If RetVal = 1 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Private Function m_CloseCommPort() As Boolean
        Dim RetVal As Long

        RetVal = BII_Close_PC_Comm()        'returns 1 if closed
        If RetVal = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the reader's raw template count even when the port fails to open; whatever
    ''' BII_Get_Num_Templates gives then is passed through.
    ''' </summary>
    Private Function GetTotalTemplatesUsed() As Integer
        Dim TempPass As Boolean
        Dim TotalTemplateCount As Integer = 0

        TempPass = m_OpenCommPort()      'opens com port here

        TotalTemplateCount = BII_Get_Num_Templates()      'use this function to get Total Tcount

        TempPass = m_CloseCommPort()      'closes com port here

        Return (TotalTemplateCount)

    End Function

    ''' <summary>
    ''' Copies the template index of each mAdminList entry whose ID equals SN_UID, in list order,
    ''' into mUserTemplateIndexList and returns how many were found. Unused slots stay -1. The loop
    ''' exits once the count passes 255, so at most 256 indexes are kept, which is exactly the
    ''' array's size.
    ''' </summary>
    Private Function m_BuildUserTemplateList(ByVal SN_UID As Integer) As Integer
        Dim idxCounter As Integer
        Dim TemplateCount As Integer = 0

        For idxCounter = 0 To MAXUSERTEMPLATECOUNT
            mUserTemplateIndexList(idxCounter) = (-1)
        Next

        For idxCounter = 0 To MAXBIOMETRICUSER
            If mAdminList(idxCounter).ID = SN_UID Then
                mUserTemplateIndexList(TemplateCount) = (mAdminList(idxCounter).Index)
                TemplateCount += 1
                If TemplateCount > MAXUSERTEMPLATECOUNT Then
                    Exit For
                End If
            End If
        Next

        Return TemplateCount
    End Function

    ''' <summary>
    ''' Sets the timer and starts it; oTimeOutTimer_OnTimer hides mFPStatusfrm after STICK_INTERVAL.
    ''' mFPStatusfrm must already be set, which both callers do before calling here.
    ''' </summary>
    Private Sub StartAutoPopDown()
        ' The timer hides the form on the form's own thread.
        oTimeOutTimer.SynchronizingObject = mFPStatusfrm
        oTimeOutTimer.Interval = STICK_INTERVAL
        oTimeOutTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the list built by m_BuildUserTemplateList; an index past the found count returns -1.
    ''' </summary>
    Private Function GetUserTemplateIndex(ByVal Index As Integer) As Integer
        Return (mUserTemplateIndexList(Index))
    End Function

    ''' <summary>
    ''' Prompts on the status form and checks a live finger against the templates stored under the
    ''' given reader ID; any count of 1 or more from BII_Verify counts as a match. If the port
    ''' fails, a message is shown and the default False is returned.
    ''' </summary>
    Private Function m_VerifyUser(ByVal UID As Integer) As Boolean
        Dim TempPass As Boolean
        Dim TempCount As Long
        Dim IndexTemp As Integer

        mFPStatusfrm = New frmPlaceFinger
        mFPStatusfrm.SetLoginMode(True)
        TempPass = m_OpenCommPort

        If TempPass = True Then
            mFPStatusfrm.ShowMsg(frmPlaceFinger.FPMsg.PlaceFinger)
            TempCount = BII_Verify(UID, IndexTemp, 0, 0)   'this should flash the sensor
            If TempCount >= 1 Then
                'the User Is valid
                mFPStatusfrm.ShowMsg(frmPlaceFinger.FPMsg.UserValid)
                m_VerifyUser = True
            Else
                m_VerifyUser = False
                mFPStatusfrm.ShowMsg(frmPlaceFinger.FPMsg.UserInvalid)
            End If
        Else
            MsgBox("Can't Open Port")
        End If


        TempPass = m_CloseCommPort      'closes com port here

        Me.StartAutoPopDown()
    End Function

    ''' <summary>
    ''' Finds the template index that enrollment just added for SN_UID. It rereads the reader, lists
    ''' the user's indexes into the compare list, and returns the first one missing from
    ''' mUserTemplateIndexList, which still holds the list from before enrolling. Example: before 3
    ''' and 7, after 3, 7 and 9 gives 9. It returns -1 when nothing new is found.
    ''' </summary>
    Private Function Get_BioMetric_NewUserTemplateIndex(ByVal SN_UID As Long) As Integer
        Dim TempFound As Boolean
        Dim idxCounter As Integer
        Dim CompareCounter As Integer
        Dim UserTIndexCount As Integer
        Dim TempUserIndexReturn As Integer = (-1)

        m_GetTemplateList()
        UserTIndexCount = 0

        For idxCounter = 0 To MAXUSERTEMPLATECOUNT
            mUserTemplateIndexCompareList(idxCounter) = (-1)
        Next

        For idxCounter = 0 To MAXBIOMETRICUSER
            If mAdminList(idxCounter).ID = SN_UID Then
                mUserTemplateIndexCompareList(UserTIndexCount) = (mAdminList(idxCounter).Index)
                UserTIndexCount = UserTIndexCount + 1
                If UserTIndexCount > MAXUSERTEMPLATECOUNT Then
                    Exit For
                End If
            End If
        Next

        ' Slots of -1 are padding and are skipped; each real index is searched in all 256 entries
        ' of the old list.
        For idxCounter = 0 To MAXUSERTEMPLATECOUNT
            If mUserTemplateIndexCompareList(idxCounter) > -1 Then
                'got a new template to check
                TempFound = False
                For CompareCounter = 0 To MAXUSERTEMPLATECOUNT
                    If mUserTemplateIndexList(CompareCounter) = mUserTemplateIndexCompareList(idxCounter) Then
                        TempFound = True
                    End If
                Next
                If TempFound = False Then
                    TempUserIndexReturn = (mUserTemplateIndexCompareList(idxCounter))
                    Exit For
                End If
            End If
        Next

        Return TempUserIndexReturn

    End Function

    ''' <summary>
    ''' Reads one template from the reader into FP and saves it to the PC database as a one-item
    ''' collection, tagged with the user ID, template index and finger digit. Nothing is stored if
    ''' the port or the read fails.
    ''' </summary>
    Private Function m_Get_n_StoreUserTemplate(ByVal UserID As Integer, ByVal Index As Integer, ByVal FingerData As Integer) As Boolean
        Dim TempPass As Boolean
        Dim RetVal As Integer
        Dim mTemplateList As Collection
        Dim CFinger_Template As CFP_Template
        Dim TempPntr As Integer
        mTemplateList = New Collection

        TempPass = m_OpenCommPort    'opens com port here
        If TempPass = True Then      'keep port open until scanner is activated
            RetVal = BII_Get_Template(UserID, Index, FP)       'this function GetsFPData 
            ' The port is closed right after the read, before the copying, so the device call time
            ' stays short.
            TempPass = m_CloseCommPort      'closes com port here
            If RetVal = 1 Then
                CFinger_Template = New CFP_Template
                CFinger_Template.SetFP_LongData(CFP_Template.FPTemplateDataPointers.TemplateID_Ptr, FP.id)
                CFinger_Template.SetFP_LongData(CFP_Template.FPTemplateDataPointers.EmployeeID_Ptr, FP.employee_id)
                CFinger_Template.SetFP_LongData(CFP_Template.FPTemplateDataPointers.Password_Ptr, FP.password)

                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.SensorVersion_Ptr, FP.sensor_version)
                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.TemplateVersion_Ptr, FP.template_version)
                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.FingerType_Ptr, FP.finger)
                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.AdminLevel_Ptr, FP.Admin_Level)
                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.Schedule_Ptr, FP.schedule)
                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.SecurityThresh_Ptr, FP.security_thresh)

                ' Array sizes copied here are 17 noise levels, 2 entries each for the three core
                ' fields, and 284 bytes of finger data; SendUserBioTemplate reads back the same
                ' offsets.
                For TempPntr = 0 To 16
                    CFinger_Template.SetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.NoiseLevel_Ptr) + TempPntr, FP.noise_level(TempPntr))
                Next

                For TempPntr = 0 To 1
                    CFinger_Template.SetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.CoreStatus_Ptr) + TempPntr, FP.corramb(TempPntr))
                Next

                For TempPntr = 0 To 1
                    CFinger_Template.SetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.IHCore_Ptr) + TempPntr, FP.ihcor(TempPntr))
                Next

                For TempPntr = 0 To 1
                    ' This field is turned into a byte through Val before being stored, unlike the
                    ' other fields.
                    CFinger_Template.SetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.IVCore_Ptr) + TempPntr, CByte(Val(FP.ivcore(TempPntr))))
                Next

                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.XOffset_Ptr, FP.temp_xoffset)
                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.YOffset_Ptr, FP.temp_yoffset)
                CFinger_Template.SetFPTemplateData(CFP_Template.FPTemplateDataPointers.Index_Ptr, FP.index)


                For TempPntr = 0 To 283
                    CFinger_Template.SetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.FingerData_Ptr) + TempPntr, FP.inphase(TempPntr))
                Next

                'store the template into the test collection
                CFinger_Template.mUID = UserID
                CFinger_Template.mTemplateIndexID = Index
                CFinger_Template.mDigitID = FingerData
                mTemplateList.Add(CFinger_Template)
                'save the test collection into the database
                mDBMgrPtr.StoreUserKPBioTemplates(mTemplateList)
            Else
                TempPass = m_CloseCommPort      'closes com port here
            End If
        Else
            TempPass = m_CloseCommPort      'closes com port here
        End If
    End Function

    ''' <summary>
    ''' Builds a BII_Template from a stored CFP_Template using the same offsets
    ''' m_Get_n_StoreUserTemplate wrote, then sends it to the reader. It returns True only when the
    ''' port opens and the send returns 1.
    ''' </summary>
    Private Function SendUserBioTemplate(ByVal FPT As CFP_Template) As Boolean
        Dim IDXPntr As Integer
        Dim RetVal As Integer
        Dim BioTemplate As BII_Template
        ' Arrays of 17, 2, 2, 2 and 284 bytes are attached to the template before their elements
        ' are filled.
        Dim b_nLevels(16), b_cLen(1), b_iLen(1), b_vLen(1) As Byte
        Dim b_inphase(283) As Byte
        Dim TempPass As Boolean
        Dim ReturnValue As Boolean = False

        BioTemplate = New BII_Template
        BioTemplate.employee_id = FPT.GetFP_LongData(CFP_Template.FPTemplateDataPointers.EmployeeID_Ptr)
        BioTemplate.password = FPT.GetFP_LongData(CFP_Template.FPTemplateDataPointers.Password_Ptr)
        BioTemplate.sensor_version = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.SensorVersion_Ptr)
        BioTemplate.template_version = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.TemplateVersion_Ptr)
        BioTemplate.finger = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.FingerType_Ptr)
        BioTemplate.Admin_Level = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.AdminLevel_Ptr)
        BioTemplate.schedule = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.Schedule_Ptr)

        BioTemplate.security_thresh = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.SecurityThresh_Ptr)
        BioTemplate.noise_level = b_nLevels
        For IDXPntr = 0 To 16
            BioTemplate.noise_level(IDXPntr) = FPT.GetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.NoiseLevel_Ptr) + IDXPntr)
        Next

        BioTemplate.corramb = b_cLen

        For IDXPntr = 0 To 1
            BioTemplate.corramb(IDXPntr) = FPT.GetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.CoreStatus_Ptr) + IDXPntr)
        Next

        BioTemplate.ihcor = b_iLen

        For IDXPntr = 0 To 1
            BioTemplate.ihcor(IDXPntr) = FPT.GetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.IHCore_Ptr) + IDXPntr)
        Next

        BioTemplate.ivcore = b_vLen

        For IDXPntr = 0 To 1
            BioTemplate.ivcore(IDXPntr) = FPT.GetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.IVCore_Ptr) + IDXPntr)
        Next

        BioTemplate.temp_xoffset = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.XOffset_Ptr)
        BioTemplate.temp_yoffset = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.YOffset_Ptr)
        BioTemplate.index = FPT.GetFPTemplateData(CFP_Template.FPTemplateDataPointers.Index_Ptr)
        BioTemplate.inphase = b_inphase
        For IDXPntr = 0 To 283
            BioTemplate.inphase(IDXPntr) = FPT.GetFPTemplateData(CInt(CFP_Template.FPTemplateDataPointers.FingerData_Ptr) + IDXPntr)
        Next

        ' The ID and index are taken from the record's mUID and mTemplateIndexID; this overrides
        ' the index read a few lines earlier.
        BioTemplate.id = FPT.mUID
        BioTemplate.index = FPT.mTemplateIndexID

        TempPass = m_OpenCommPort()

        If TempPass = True Then

            RetVal = BII_Send_Template(BioTemplate, 0)        'this should flash the sensor
            If RetVal = 1 Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If
        Else
            ReturnValue = False
        End If

        TempPass = m_CloseCommPort        'closes com port here
        Return ReturnValue
    End Function


    ''' <summary>
    ''' Enrolls under the ID the form raised, then finds the new template's index and saves that
    ''' template to the database. The refresh runs last because finding the new index needs the old
    ''' list still in mUserTemplateIndexList.
    ''' </summary>
    Private Sub mFP_Maintfrm_AddTemplate(ByVal KP_UID As Long, ByVal FingerDigitID As Integer) Handles mFP_Maintfrm.AddTemplate
        Dim TempIDX As Integer
        Dim TempRet As Boolean

        TempRet = Me.m_Enroll_User(KP_UID)
        If TempRet Then
            'returns true if this Function succeeded
            TempIDX = Me.Get_BioMetric_NewUserTemplateIndex(KP_UID)
            TempRet = Me.m_Get_n_StoreUserTemplate(KP_UID, TempIDX, FingerDigitID)
        End If

        Me.RefreshGUI_TemplateInfo(KP_UID)
    End Sub

    ''' <summary>
    ''' Erases the template from the reader, then rewrites the database without it, and refreshes
    ''' the form whether or not the erase worked.
    ''' </summary>
    Private Sub mFP_Maintfrm_DeleteTemplate(ByVal KP_UID As Integer, ByVal TemplateIndex As Integer) Handles mFP_Maintfrm.DeleteTemplate
        Dim TempRet As Boolean

        TempRet = Me.m_DeleteUser(KP_UID, TemplateIndex)
        If TempRet Then
            ' The PC database keeps the templates the reader keeps, so the next restore does not
            ' bring the erased one back.
            Dim BioTemplates As Collection = Me.mDBMgrPtr.GetUserKPBioTemplates(KW_DB_Mgr.KWDBType.BioKWUsers)
            Dim KeptTemplates As New Collection
            Dim theTemplate As CFP_Template
            For Each theTemplate In BioTemplates
                ' A template is kept when either its UID or its index differs, so only the exact
                ' pair is dropped.
                If theTemplate.mUID <> KP_UID Or theTemplate.mTemplateIndexID <> TemplateIndex Then KeptTemplates.Add(theTemplate)
            Next
            ' The whole table is cleared and rewritten from the kept collection.
            Me.mDBMgrPtr.DeleteUserKPBioTemplates()
            Me.mDBMgrPtr.StoreUserKPBioTemplates(KeptTemplates)
        End If

        Me.RefreshGUI_TemplateInfo(KP_UID)
    End Sub

    ''' <summary>
    ''' Reads library and firmware version and date strings from the reader into 101-byte buffers
    ''' and returns True when the call returns 1. Any runtime error jumps to the label at the end
    ''' and returns the default False.
    ''' </summary>
    Public Function GetBioScriptVersionInfo() As Boolean

        Dim i As Integer
        Dim n_lib_strVersion, n_lib_strDate, n_sw_strVersion, n_sw_strDate As String
        Dim lib_strVersion(100), lib_strDate(100) As Byte
        Dim sw_strVersion(100), sw_strDate(100) As Byte
        Dim TempPass As Boolean
        Dim RetVal As Long

        On Error GoTo TheErrHandler
        TempPass = m_OpenCommPort()      'opens com port here

        RetVal = BII_Full_Version(lib_strVersion(0), _
                                  lib_strDate(0), _
                                  sw_strVersion(0), _
                                  sw_strDate(0))

        TempPass = m_CloseCommPort()      'closes com port here

        If RetVal = 1 Then
            ' Every one of the 101 bytes is appended, including any past the end of the text.
            For i = 0 To 100
                n_lib_strVersion += Chr(lib_strVersion(i))
            Next i
            For i = 0 To 100
                n_lib_strDate += Chr(lib_strDate(i))
            Next i
            For i = 0 To 100
                n_sw_strVersion += Chr(sw_strVersion(i))
            Next i
            For i = 0 To 100
                n_sw_strDate += Chr(sw_strDate(i))
            Next i
            Return True
        Else
            Return False
        End If
TheErrHandler:
    End Function

    ''' <summary>
    ''' Returns the reader's global match threshold as given by the device, with no success check.
    ''' </summary>
    Public Function Get_Threshold() As Integer
        Dim RetVal As Integer

        Dim TempPass As Boolean
        TempPass = m_OpenCommPort

        RetVal = BII_Get_Global_Thresh()

        TempPass = m_CloseCommPort()

        Return RetVal
    End Function

    ''' <summary>
    ''' Sets the reader's global threshold and returns True only when the device returns 1.
    ''' </summary>
    Public Function Set_Threshold(ByVal N As Long) As Boolean
        Dim RetVal As Long

        Dim TempPass As Boolean
        TempPass = m_OpenCommPort

        RetVal = BII_Set_Global_Thresh(N, 0)
        Dim SetResult As Boolean
        If RetVal = 1 Then
            SetResult = True
        Else
            SetResult = False
        End If

        TempPass = m_CloseCommPort()


        Return SetResult
    End Function

    Public Sub DeletAllNonActiveUsers()

    End Sub

    ''' <summary>
    ''' The timer starts disabled; StartAutoPopDown turns it on after each enroll or verify.
    ''' </summary>
    Public Sub New()
        Me.oTimeOutTimer = New Timers.Timer
        AddHandler oTimeOutTimer.Elapsed, AddressOf Me.oTimeOutTimer_OnTimer
        oTimeOutTimer.Enabled = False

    End Sub

    ''' <summary>
    ''' Turns itself off on the first tick, since the timer would otherwise repeat, so each start
    ''' hides the status form once. With SynchronizingObject set to the form, this runs on the
    ''' form's thread.
    ''' </summary>
    Private Sub oTimeOutTimer_OnTimer(ByVal source As Object, _
                                      ByVal e As ElapsedEventArgs)
        oTimeOutTimer.Enabled = False
        mFPStatusfrm.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class
