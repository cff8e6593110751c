' Decides whether a KeyWatcher event transaction should raise an alert email, and sends that email
' to up to three configured recipients. mInit must run first: it loads the KeyPro and
' per-KeyWatcher configuration, caches the recipients and SMTP host, and then fills the request
' and alarm collections from the database manager. Test_For_AlertNotification maps a transaction's
' event code to one of those collections and asks TestEMA_Req whether the key or user number is
' listed. If it is listed, or the event is an alarm and the all-alarms setting is on, it calls
' SendAlarmEMail once per non-empty recipient. The Save methods write settings back through the
' config manager or database manager. SoundClass separately plays a wav file from the application
' folder through winmm.
Imports System.Web.Mail
Imports System.Environment


Public Class Email_Alm_Mgr

    ''' <summary>
    ''' Database manager handed in by mInit; Load_EMA_Collections, SaveEMAStaticInfo and
    ''' ResetStaticCollection all go through it, so mInit must set it before any of them is called.
    ''' </summary>
    Private oDBMgrPtr As KW_DB_Mgr
    Public mKW As String 'KeyWatcher Name
    Public mKWSN As Long ' KeyWatcher Serial Number

    ''' <summary>
    ''' Copied from the KeyWatcher config in mInit and not re-read afterwards.
    ''' </summary>
    Private mSpecialAudibleAlert As Boolean
    ''' <summary>
    ''' Created with the instance but holds no settings until mInit calls its two Load methods;
    ''' KW_Info and KeyPro_Info are read from it later, at send time.
    ''' </summary>
    Public oKP_ConfigMgr As New KeyPro_ConfigMgr
    Public oSoundMgr As New SoundClass


    Private mAlmEmailSwitch As Boolean ' If TRUE then not send email depites alarm request flag unless added to collection via DESKTOP_CONTROL
    'Request Collection
    Public oRemoveKeyCol As Collection
    Public oReturnKeyCol As Collection

    'Alarm Request Collection
    Public oAlmKeyOverDueCol As Collection
    Public oAlmKeyNotTakenCol As Collection
    Public oAlmDoorLeftOpenCol As Collection
    Public oAlmIllegalEntryCol As Collection
    Public oAlmIllegalAccessCol As Collection
    Public oAlmIllegalKeyReturnCol As Collection
    Public oAlmProblemKeyCol As Collection
    Public oAlmCancelCol As Collection
    Public oAlmACPowerLossCol As Collection  'Since AC loss has no key no or user Id, the StaticVar User /KeyNo=0 for record
    Public oAlmSecureKeyReturnCol As Collection

    ''' <summary>
    ''' Recipient addresses, assigned only in mInit; an empty string makes
    ''' Test_For_AlertNotification skip that slot.
    ''' </summary>
    Private mEmailUser1 As String
    Private mEmailUser2 As String
    Private mEmailUser3 As String
    ''' <summary>
    ''' Overwritten on every SendAlarmEMail call, so it holds the last sender used.
    ''' </summary>
    Private mSentFromAdr As String
    ''' <summary>
    ''' Host name copied from the KeyWatcher config and assigned to the shared SmtpMail.SmtpServer
    ''' before each send.
    ''' </summary>
    Private mSmtpServer As String
    Private mEmailUserName As String
    Private mEmailPW As String

    'Methods and code

    Public Sub mInit(ByVal DBMgr As KW_DB_Mgr, ByVal KW As String)
        ' If any step throws, the remaining assignments and the collection load are skipped and no
        ' error is reported; the collection fields then stay Nothing until Load_EMA_Collections
        ' succeeds.
        Try
            mKW = KW
            oDBMgrPtr = DBMgr

            ' Both configs must be loaded before KW_Info is read below, because every field that
            ' follows comes from it.
            oKP_ConfigMgr.LoadKeyPro_Prarams()
            oKP_ConfigMgr.LoadKW_Config_Params(KW)

            ' The serial is turned into text and then converted to Long; a value that is not
            ' numeric throws here and ends mInit early.
            mKWSN = CType(oKP_ConfigMgr.KW_Info.mSerial.ToString, Long)

            mSpecialAudibleAlert = oKP_ConfigMgr.KW_Info.mAudibleEmailAlertFlag

            mEmailUser1 = oKP_ConfigMgr.KW_Info.mNotifyUser_1
            mEmailUser2 = oKP_ConfigMgr.KW_Info.mNotifyUser_2
            mEmailUser3 = oKP_ConfigMgr.KW_Info.mNotifyUser_3
            mSmtpServer = oKP_ConfigMgr.KW_Info.mSMTPServer

            ' Runs last, after oDBMgrPtr has been set above, because every query it makes goes
            ' through that pointer.
            Load_EMA_Collections()


        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Fills one collection per StaticVarTypes value, and TestEMA_Req scans these to decide whether
    ''' an event is listed. Running it again replaces every field with a fresh GetStaticCollection
    ''' result.
    ''' </summary>
    Public Sub Load_EMA_Collections()
        'Load the collections from the database


        Try

            oRemoveKeyCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_RemoveKey)
            oReturnKeyCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_ReturnKey)

            oAlmKeyOverDueCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue)
            oAlmKeyNotTakenCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken)
            oAlmDoorLeftOpenCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen)
            oAlmIllegalEntryCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry)

            oAlmIllegalAccessCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess)
            oAlmIllegalKeyReturnCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn)
            oAlmProblemKeyCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey)
            oAlmCancelCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel)
            oAlmACPowerLossCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower)
            oAlmSecureKeyReturnCol = oDBMgrPtr.GetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn)


        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the collection chosen by EMA_Type holds an entry whose mN1 equals N. The
    ''' Collection is 1-based, so the scan runs from 1 to Count. An unknown type shows a message box
    ''' and returns False. Any exception, including a collection field still being Nothing, leaves
    ''' the function without a Return, so the caller gets False.
    ''' </summary>
    Public Function TestEMA_Req(ByVal EMA_Type As DB_StaticVar.StaticVarTypes, ByVal N As Integer) As Boolean
        Try

            Dim DummyEma As DB_StaticVar 'Object dummy
            Dim Found As Boolean
            Dim I As Integer
            Found = False
            Select Case EMA_Type

                ' The remove and return request lists need an exact match on N. For example,
                ' entries {3, 10000} with N = 7 give False here.
                Case DB_StaticVar.StaticVarTypes.EMA_RemoveKey
                    If oRemoveKeyCol.Count > 0 Then
                        For I = 1 To oRemoveKeyCol.Count
                            DummyEma = CType(oRemoveKeyCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_ReturnKey
                    If oReturnKeyCol.Count > 0 Then
                        For I = 1 To oReturnKeyCol.Count
                            DummyEma = CType(oReturnKeyCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                ' Each alarm list also matches an entry whose mN1 is 10000, whatever N is. For
                ' example, entries {3, 10000} with N = 7 give True, and entries {3} with N = 7
                ' give False.
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue
                    If oAlmKeyOverDueCol.Count > 0 Then
                        For I = 1 To oAlmKeyOverDueCol.Count
                            DummyEma = CType(oAlmKeyOverDueCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken
                    If oAlmKeyNotTakenCol.Count > 0 Then
                        For I = 1 To oAlmKeyNotTakenCol.Count
                            DummyEma = CType(oAlmKeyNotTakenCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen
                    If oAlmDoorLeftOpenCol.Count > 0 Then
                        For I = 1 To oAlmDoorLeftOpenCol.Count
                            DummyEma = CType(oAlmDoorLeftOpenCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry
                    If oAlmIllegalEntryCol.Count > 0 Then
                        For I = 1 To oAlmIllegalEntryCol.Count
                            DummyEma = CType(oAlmIllegalEntryCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess
                    If oAlmIllegalAccessCol.Count > 0 Then
                        For I = 1 To oAlmIllegalAccessCol.Count
                            DummyEma = CType(oAlmIllegalAccessCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn
                    If oAlmIllegalKeyReturnCol.Count > 0 Then
                        For I = 1 To oAlmIllegalKeyReturnCol.Count
                            DummyEma = CType(oAlmIllegalKeyReturnCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey
                    If oAlmProblemKeyCol.Count > 0 Then
                        For I = 1 To oAlmProblemKeyCol.Count
                            DummyEma = CType(oAlmProblemKeyCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel
                    If oAlmCancelCol.Count > 0 Then
                        For I = 1 To oAlmCancelCol.Count
                            DummyEma = CType(oAlmCancelCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If

                ' Test_For_AlertNotification always passes 0 for this type, so only an entry of 0
                ' or 10000 matches.
                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower
                    If oAlmACPowerLossCol.Count > 0 Then
                        For I = 1 To oAlmACPowerLossCol.Count
                            DummyEma = CType(oAlmACPowerLossCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If

                Case DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn
                    If oAlmSecureKeyReturnCol.Count > 0 Then
                        For I = 1 To oAlmSecureKeyReturnCol.Count
                            DummyEma = CType(oAlmSecureKeyReturnCol.Item(I), DB_StaticVar)
                            If DummyEma.mN1 = N Or DummyEma.mN1 = 10000 Then
                                Found = True
                                Exit For
                            End If
                        Next
                    End If

                Case Else
                    MsgBox("Unknow> " & "TestEMA_Req" & EMA_Type.ToString)
            End Select
            Return Found

        Catch ex As Exception
        End Try


    End Function

    ''' <summary>
    ''' Returns whether the transaction qualifies for an alert email, and sends it when
    ''' SendEmailFlag is True. With the flag False it only computes the answer. The KeyWatcher name
    ''' and serial used in the mail body come from mInit, not from the KW argument.
    ''' </summary>
    Public Function Test_For_AlertNotification(ByVal T As DB_Transaction, ByVal KW As String, ByVal SendEmailFlag As Boolean) As Boolean

        Try

            Dim Descriptor As String
            ' FoundES means the number is listed in the event's collection. FoundEA means the
            ' event is one of the alarm kinds. An event code outside the Select leaves both False,
            ' so the result is False.
            Dim FoundES, FoundEA, EmailSent As Boolean

            FoundEA = False
            EmailSent = False


            Select Case T.mEventCode
                ' Key removal and return events set FoundES only, never FoundEA, so the all-alarms
                ' setting cannot make them send mail.
                Case DB_Transaction.EventCodeList.AccessGrantedKey, DB_Transaction.EventCodeList.ReRmvMultiWithLOut, DB_Transaction.EventCodeList.ReRmvWithLOut
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_RemoveKey, T.mKeyNo)
                Case DB_Transaction.EventCodeList.RetKeyOverMaxAllowableOut, DB_Transaction.EventCodeList.ReRtnMulkeyWithLoutCodeOne, DB_Transaction.EventCodeList.ReRtnWithLOutCodeOne
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_ReturnKey, T.mKeyNo)
                Case DB_Transaction.EventCodeList.KeyOverDue
                    FoundEA = True
                    ' Key-based alarms look up T.mKeyNo, door and entry alarms look up
                    ' T.mUser_1_ID, and AC power and secure return look up 0.
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue, T.mKeyNo)
                Case DB_Transaction.EventCodeList.KeyNotTaken
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken, T.mKeyNo)
                Case DB_Transaction.EventCodeList.DoorLeftOpen
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen, T.mUser_1_ID)
                Case DB_Transaction.EventCodeList.IllegalEntry
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry, T.mUser_1_ID)
                Case DB_Transaction.EventCodeList.IllegalAccess
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess, T.mUser_1_ID)
                Case DB_Transaction.EventCodeList.IllegalKeyReturn
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn, T.mKeyNo)
                Case DB_Transaction.EventCodeList.ProblemKey
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey, T.mKeyNo)
                Case DB_Transaction.EventCodeList.CancelAlarm
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel, T.mUser_1_ID)
                Case DB_Transaction.EventCodeList.AcPowerLoss, DB_Transaction.EventCodeList.AcPowerDown
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower, 0)
                Case DB_Transaction.EventCodeList.ReRtnMulKeyWithoutRmvCodeTwo
                    FoundEA = True
                    FoundES = TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn, 0)
            End Select

            If SendEmailFlag = True Then
                ' A listed number always qualifies. An unlisted alarm qualifies only when
                ' mEmailAlarmAll is True. For example, KeyOverDue for key 12 with an empty overdue
                ' list and mEmailAlarmAll True gives FoundES False and FoundEA True, so mail is
                ' sent.
                If FoundES Or (oKP_ConfigMgr.KW_Info.mEmailAlarmAll And FoundEA) Then
                    ' Set before any send, and it stays True even if a send fails, because
                    ' SendAlarmEMail catches and logs its own mail errors.
                    EmailSent = True
                    ' The descriptor is built once and the same text goes to each recipient as a
                    ' separate message.
                    Descriptor = T.BuildEMailAlertDescriptor()
                    If mEmailUser1 <> "" Then
                        SendAlarmEMail(mEmailUser1, Descriptor)
                    End If
                    If mEmailUser2 <> "" Then
                        SendAlarmEMail(mEmailUser2, Descriptor)
                    End If
                    If mEmailUser3 <> "" Then
                        SendAlarmEMail(mEmailUser3, Descriptor)
                    End If
                Else
                    EmailSent = False
                End If
            Else
                ' Same test as above without sending, so both branches return the same answer for
                ' the same transaction.
                If FoundES Or (oKP_ConfigMgr.KW_Info.mEmailAlarmAll And FoundEA) Then
                    EmailSent = True
                Else
                    EmailSent = False
                End If
            End If
            Return EmailSent
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Writes one request or alarm record through the database manager; any exception is dropped.
    ''' </summary>
    Public Sub SaveEMAStaticInfo(ByVal EMA_StaticPacket As DB_StaticVar)
        'Add record to database
        Try
            oDBMgrPtr.AddStaticPack(EMA_StaticPacket)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other database calls here, this has no Try, so an exception from
    ''' DeleteStaticCollection reaches the caller.
    ''' </summary>
    Public Sub ResetStaticCollection(ByVal StaticType As DB_StaticVar.StaticVarTypes)
        'Delete entire collection in the database

        oDBMgrPtr.DeleteStaticCollection(StaticType)

    End Sub

    ''' <summary>
    ''' Builds a plain-text, high-priority message whose body starts with the KeyWatcher name and
    ''' serial, followed by AlarmDescriptor. An empty EmailUser sends nothing.
    ''' </summary>
    Public Sub SendAlarmEMail(ByVal EmailUser As String, ByVal AlarmDescriptor As String)

        Dim mEmailObj As New MailMessage

        Try


            Dim AlarmInfo As String

            AlarmInfo = "KeyWatcher Name            :" & mKW & vbNewLine
            AlarmInfo = AlarmInfo & "KeyWatcher Serial Number   :" & mKWSN & vbNewLine
            AlarmInfo = AlarmInfo & vbNewLine


            If EmailUser <> "" Then

                Dim UserName As String = System.Environment.UserName
                Dim MachineName As String = System.Environment.MachineName

                ' When no sender is configured, the fixed text ***Key-Pro*** is used as the From
                ' value.
                If oKP_ConfigMgr.KeyPro_Info.mEmailUserName = "" Then
                    mSentFromAdr = "***Key-Pro***"
                Else
                    mSentFromAdr = oKP_ConfigMgr.KeyPro_Info.mEmailUserName
                End If


                mEmailObj.From = mSentFromAdr
                mEmailObj.To = EmailUser
                mEmailObj.Subject = "*** <Automated KeyWatcher Alert> ***"
                mEmailObj.Priority = MailPriority.High 'High  Normal
                mEmailObj.BodyFormat = MailFormat.Text  ' Text  Html
                mEmailObj.Body = AlarmInfo & AlarmDescriptor
                ' SmtpMail.SmtpServer is a shared property, so it is set on every send in case
                ' other code changed it.
                SmtpMail.SmtpServer = mSmtpServer
                Try
                    ' Only HttpException is logged, with both its message and full text. Any other
                    ' exception falls to the outer Catch and is dropped.
                    SmtpMail.Send(mEmailObj)
                Catch ex As System.Web.HttpException
                    Dim WLog As New Logger
                    WLog.AddLogEntry("*EmailErr*1>" & ex.Message)
                    WLog.AddLogEntry("*EmailErr*2>" & ex.ToString)
                End Try
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes the all-alarms setting for this KeyWatcher through the config manager.
    ''' </summary>
    Public Sub SaveAllAlarmFlag(ByVal Flag As Boolean)
        oKP_ConfigMgr.SetAllAlarmReg(mKW, Flag)
    End Sub
    Public Sub SaveAudibleAlertSetting(ByVal Flag As Boolean)
        oKP_ConfigMgr.SaveEmailAudibleAlertSetting(mKW, Flag)
    End Sub

    ''' <summary>
    ''' U1 to U3 are stored under this KeyWatcher, while Sender is stored once through
    ''' SetPCUserEmail. The cached mEmailUser fields are assigned only in mInit, so new recipients
    ''' are used for sending only after mInit runs again.
    ''' </summary>
    Public Sub SaveEmailRecipients(ByVal U1 As String, ByVal U2 As String, ByVal U3 As String, ByVal Sender As String)
        oKP_ConfigMgr.SaveEmailRecipient(mKW, U1, U2, U3)
        oKP_ConfigMgr.SetPCUserEmail(Sender)
    End Sub

End Class

''' <summary>
''' Plays alert sounds through the Win32 PlaySound function in winmm.
''' </summary>
Public Class SoundClass
    ''' <summary>
    ''' Auto lets the runtime choose the ANSI or Unicode entry point, and hmod is passed as 0
    ''' because the sound comes from a file, not a module.
    ''' </summary>
    Public Declare Auto Function PlaySound Lib "winmm.dll" (ByVal name As String, ByVal hmod As Integer, ByVal flags As Integer) As Integer


    Public Const SND_SYNC As Integer = 0 ' play synchronously (default)
    Public Const SND_ASYNC As Integer = 1 ' play asynchronously
    ''' <summary>
    ''' Tells PlaySound that the name argument is a file path.
    ''' </summary>
    Public Const SND_FILENAME As Integer = &H20000
    Public Const SND_RESOURCE As Integer = &H40004


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub PlaySoundFile(ByVal filename As String)

        Try
            ' Only SND_FILENAME is passed, with no SND_ASYNC, so the call plays synchronously and
            ' blocks until the sound has finished.
            PlaySound(filename, 0, SND_FILENAME)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Picks KPAlert1.wav when SpecialAlertFlag is True and KPAlert.wav otherwise, both taken from
    ''' the application's startup folder. It plays the file through a new SoundClass instance.
    ''' </summary>
    Public Sub SoundAlert(ByVal SpecialAlertFlag As Boolean)

        Dim SndMgr As New SoundClass
        Dim AlertSoundFile As String

        AlertSoundFile = System.Windows.Forms.Application.StartupPath
        If SpecialAlertFlag = True Then
            AlertSoundFile += "/KPAlert1.wav"
        Else
            AlertSoundFile += "/KPAlert.wav"
        End If
        Try
            SndMgr.PlaySoundFile(AlertSoundFile)
        Catch ex As System.Exception
            Beep()
        End Try

    End Sub

End Class
