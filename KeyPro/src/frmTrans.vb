''' <summary>
''' Shows a live, self-refreshing grid of transactions polled from a set of named transaction
''' databases, and sounds an alert for transactions that qualify for alert notification. Init builds
''' DBNameArray (each database name with the last transaction number seen), moves each entry up to
''' the database's current newest number, and starts a timer. Each tick asks LoadTransCollections
''' for rows past the recorded number, keeps those that pass the filter in colTrans, and then
''' PrintTransGrid appends only the entries not yet shown before the rows are recolored.
''' LastTransPrintNumber, mAlarmSoundReadyNumber and the sound flags are shared by loading,
''' printing, the timer and the Clear and Cancel buttons, and must be reset together whenever
''' colTrans is replaced. The host learns of closing and of download requests through the Done and
''' ReqKWFunctStart events.
''' </summary>
Public Class frmTrans

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mDynamicReSizeFlag = True
    End Sub


#Region " Class Var and Types "
    ''' <summary>
    ''' Database name that Button1 passes with a download request; the combo box changes it, but
    ''' polling still covers every entry in DBNameArray.
    ''' </summary>
    Private mActiveKW As String
    Private oTranKWConf As New KeyPro_ConfigMgr
    Private TransDBMgr As New KW_DB_Mgr
    Private oEmailMgr As New Email_Alm_Mgr
    ''' <summary>
    ''' Two-column array built by iniKWDBPathNames: column 0 holds a database name and column 1 the
    ''' last transaction number already handled for it.
    ''' </summary>
    Private DBNameArray As Object

    ''' <summary>
    ''' Transactions waiting to be shown or already shown, keyed by the strings "1", "2" and so on
    ''' in insertion order.
    ''' </summary>
    Private colTrans As New Collection
    ''' <summary>
    ''' How many colTrans entries have been written to the grid; PrintTransGrid resumes at the next
    ''' one.
    ''' </summary>
    Private LastTransPrintNumber As Integer
    Private mAudibleSoundFlag As Boolean = False
    ''' <summary>
    ''' Value of LastTransPrintNumber when the sound was last cancelled; only rows printed after it
    ''' can turn the sound back on.
    ''' </summary>
    Private mAlarmSoundReadyNumber As Integer

    Private mPriorityAlertFlag As Boolean = False

    Private mDynamicReSizeFlag As Boolean = False

    Public Enum frmTrans_FunctionsReq As Integer
        DOWNLOAD_TRANSACTIONS = 1
    End Enum
#End Region


#Region " Form Related Events "

    Public Event Done()

    Public Event ReqKWFunctStart(ByVal FunctionType As frmTrans_FunctionsReq, ByVal KW As String)

    ''' <summary>
    ''' DBNameArray must be built before RefreshTrans, which leaves at once while it is Nothing; the
    ''' form is shown before the saved size is applied.
    ''' </summary>
    Public Sub Init(ByVal KW As String)
        mActiveKW = KW
        InitKW_PullDownCombo(mActiveKW)
        iniKWDBPathNames()
        Me.Show()
        SetFormSize()
        RefreshTrans(True)
        TransTimer.Start()
    End Sub

    Private Sub frmTrans_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The timer is stopped before Done is raised, so no refresh runs against a form that is
        ' closing.
        TransTimer.Stop()
        SaveFormSize()
        RaiseEvent Done()
    End Sub


    Private Sub iniKWDBPathNames()
        Dim i As Integer
        '-- Pick up the KWDBMane Array
        oTranKWConf.Init()
        oTranKWConf.LoadKeyPro_Prarams()
        Dim MainPath As String = oTranKWConf.KeyPro_Info.mMainConfigPath

        TransDBMgr.init(MainPath)

        Dim KWArray(,) As String
        Dim rtime As Long
        '-- Re-Dimension the KWarray
        oTranKWConf.Build_KW_List()
        ReDim KWArray(oTranKWConf.mTotalKWCount - 1, 1)
        '-- Main build loop
        For i = 0 To oTranKWConf.mTotalKWCount - 1
            KWArray(i, 0) = oTranKWConf.mKW_List(i)
            rtime = oTranKWConf.GetLastKWTransactionID(oTranKWConf.mKW_List(i))
            KWArray(i, 1) = rtime
        Next
        DBNameArray = KWArray
    End Sub

    Private Sub InitKW_PullDownCombo(ByVal ActiveSelectedKW As String)
        Dim i As Integer
        Dim KW_Init As New KeyPro_ConfigMgr
        KW_Init.Init()
        For i = 0 To KW_Init.mTotalKWCount - 1
            KWSelector_Combo.Items.Add(KW_Init.mKW_List(i))
        Next
        KWSelector_Combo.Text = ActiveSelectedKW
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' RaiseEvent runs its handlers before returning, so the wait cursor stays up for the whole
        ' download the host carries out.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        RaiseEvent ReqKWFunctStart(frmTrans_FunctionsReq.DOWNLOAD_TRANSACTIONS, mActiveKW)

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region


#Region " Class Related "
    ''' <summary>
    ''' With iniflag True the grid is cleared and each database is only marked at its current newest
    ''' number, so no past rows are loaded; rows appear on later timer ticks as new numbers arrive.
    ''' </summary>
    Public Sub RefreshTrans(ByVal iniflag As Boolean)
        If iniflag Then
            lvwTransactions.Items.Clear()
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        End If
        If DBNameArray Is Nothing Then Exit Sub

        Dim i As Integer
        Dim ikw As String
        Dim iRangeNo As Long

        lvwTransactions.BeginUpdate()
        For i = 0 To UBound(DBNameArray)
            ikw = DBNameArray(i, 0)
            iRangeNo = DBNameArray(i, 1)
            LoadTransCollections(ikw, iRangeNo, iniflag)
        Next
        ' Only entries added since the last print are written, then the whole list is recolored,
        ' alarm colors painted over the alternating ones.
        PrintTransGrid()
        ' Paint the Background alternating colors
        PaintAlternatingBackColor(lvwTransactions, Color.Cyan, Color.White)
        ' Paint all those listitems with non-zero alarm 
        PaintAlarmBalkColor(lvwTransactions, Color.Coral, Color.Yellow)
        lvwTransactions.EndUpdate()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub LoadTransCollections(ByVal iKWNAme As String, ByVal iRangeNo As String, ByVal iniFlag As Boolean)
        Dim mysql As String
        Dim iRow As DataRow
        Dim i As Integer

        Dim LastPollNo As Long

        Dim TempTable As New DataTable
        Dim Trans As DB_Transaction

        ' Both the database manager and the email manager are pointed at this database before any
        ' number is read or any alert is tested.
        TransDBMgr.DBini(iKWNAme)
        oEmailMgr.mInit(TransDBMgr, iKWNAme)

        If iniFlag Then
            LastPollNo = CLng(TransDBMgr.GetLastKWTransactionID())
            ' When the database's newest number differs from the recorded one, both the stored
            ' configuration and DBNameArray take the database value.
            If CDbl(iRangeNo) <> LastPollNo Then
                oTranKWConf.SetLastKWTransactionID(iKWNAme, LastPollNo)
                ResetLastPolledNumber(iKWNAme, LastPollNo)
            End If
        Else
            ' On a tick the newest number is read from the stored configuration, not from the
            ' database, so rows load only after that stored number moves past the one in
            ' DBNameArray.
            LastPollNo = oTranKWConf.GetLastKWTransactionID(iKWNAme)
            If LastPollNo > CDbl(iRangeNo) Then
                Dim currStartNumic As Long
                currStartNumic = CLng(iRangeNo) + 1
                ' Condition text handed to LoadTable; for example, recorded 117 and stored 120
                ' give "KWTransactionNo Between 118 and 120 ORDER BY KWTransactionNo", after which
                ' 120 is recorded.
                mysql = " KWTransactionNo " & _
                        "Between " & _
                        CStr(currStartNumic) & _
                        " and " & _
                        CStr(LastPollNo) & _
                        " ORDER BY KWTransactionNo"
                ResetLastPolledNumber(iKWNAme, LastPollNo)
            Else
                Exit Sub
            End If

            ' Keys continue after the current count, so a key is never reused within the same
            ' collection.
            i = colTrans.Count + 1
            TempTable = TransDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Transactions, mysql)
            For Each iRow In TempTable.Rows

                Trans = New DB_Transaction
                ' The filter is checked against the event code in column 1; rejected rows use up
                ' no collection key.
                If Me.oTranKWConf.TransFilter_Test(CInt(iRow(1))) Then
                    With Trans
                        .mKWTransactionID = CInt(iRow(0))
                        .mEventCode = CInt(iRow(1))
                        .mInvalidTimeFlag = CBool(iRow(2))
                        .mDate = CStr(iRow(3))
                        Dim aTime As String
                        ' With SQLServerFlag set, column 4 is read as a DateTime and only its time
                        ' of day is kept, as TimeSpan text; otherwise the column text is taken as
                        ' it is.
                        If SQLServerFlag Then
                            Dim tempTime As DateTime
                            Dim tt As TimeSpan
                            tempTime = CDate(iRow(4))
                            tt = tempTime.TimeOfDay
                            aTime = tt.ToString
                        Else
                            aTime = CStr(iRow(4))
                        End If
                        .mTime = aTime
                        .mUser_1_ID = CInt(iRow(5))
                        .mUser_1_FN = mTrim(CStr(iRow(6)))
                        .mUser_1_LN = mTrim(CStr(iRow(7)))
                        .mUser_2_ID = CInt(iRow(8))
                        .mUser_2_FN = mTrim(CStr(iRow(9)))
                        .mUser_2_LN = mTrim(CStr(iRow(10)))
                        .mUser_3_ID = CInt(iRow(11))
                        .mUser_3_FN = mTrim(CStr(iRow(12)))
                        .mUser_3_LN = mTrim(CStr(iRow(13)))
                        .mEffectedUserID = CInt(iRow(14))
                        .mEffectedUserIDFlag = CBool(iRow(15))
                        .mNoteEnabled = CBool(iRow(16))
                        ' Appending an empty string lets a null work-order column come through as
                        ' an empty string.
                        .mWorkOrderNum = CStr(iRow(17) & "")
                        .mNote1 = CStr(iRow(18))
                        .mNote2 = CStr(iRow(19))
                        .mComment = CStr(iRow(20))
                        .mKeyNo = CInt(iRow(21))
                        .mKeyName = mTrim(CStr(iRow(22)))
                        .mKeyName2 = mTrim(CStr(iRow(23)))
                        .mLocation = CInt(iRow(24))
                        .mBoxNo = CInt(iRow(25))
                        .mSKR_ErrorCode = CInt(iRow(26))
                        .mTZNo = CInt(iRow(27))
                        .mGrpNo = CInt(iRow(28))
                        .mAlarmNo = CInt(iRow(29))
                        .mAlarmSlotNo = CInt(iRow(30))
                        .mAlarmKeyNo = CInt(iRow(31))
                        .mAlarmUserNo = CInt(iRow(32))
                        .mPOR_Flag = CBool(iRow(33))
                        .mKWDBName = iKWNAme
                        .mAlarmEvent = CInt(iRow(34))
                    End With
                    ' An alert plays its sound at once and sets mAudibleSoundFlag so later ticks
                    ' repeat it; the priority follows the database's audible-alert setting.
                    If oEmailMgr.Test_For_AlertNotification(Trans, iKWNAme, False) Then
                        ' Set the alert priority level depending on weather the alarm was designated audible priority
                        If oEmailMgr.oKP_ConfigMgr.KW_Info.mAudibleEmailAlertFlag Then
                            'Ready to play priority sound
                            mPriorityAlertFlag = True
                        Else
                            mPriorityAlertFlag = False
                        End If
                        mAudibleSoundFlag = True
                        oEmailMgr.oSoundMgr.SoundAlert(True)
                        ' The alarm value is overwritten with 9, which PaintAlarmBalkColor shows
                        ' in its second color.
                        Trans.mAlarmEvent = 9
                    End If
                    ' Holds the collection to about 5000 entries; the replacement collection
                    ' starts its keys at 1. The rows loaded so far are printed first, and the
                    ' counters start again with the new collection, as Clear does.
                    If i > 5000 Then        ' reset the colTrans collection
                        PrintTransGrid()
                        colTrans = New Collection
                        LastTransPrintNumber = 0
                        mAlarmSoundReadyNumber = 0
                        i = 1
                    End If
                    colTrans.Add(Trans, CStr(i))                 ' Add new trans to collection
                    i = i + 1
                End If
            Next

        End If
    End Sub

    Private Sub PrintTransGrid()
        Dim _DB_Trans As DB_Transaction
        Dim ii As Integer
        Dim myValueString As String
        Dim myValueObj As System.Windows.Forms.ListViewItem

        ' Starting after LastTransPrintNumber keeps entries already shown from being added twice;
        ' with nothing new, the loop does not run.
        For ii = LastTransPrintNumber + 1 To colTrans.Count
            LastTransPrintNumber = LastTransPrintNumber + 1
            _DB_Trans = CType(colTrans(ii), DB_Transaction)
            myValueString = _DB_Trans.mKWDBName
            myValueObj = New System.Windows.Forms.ListViewItem(myValueString)
            lvwTransactions.Items.Add(myValueObj)

            ' Data Time
            myValueString = _DB_Trans.mDate
            ' Subitems are added in a fixed order (date, time, event, box, key, key name, user,
            ' alarm), so the alarm value ends up at subitem index 8, which the paint routines
            ' read.
            myValueObj.SubItems.Add(myValueString)

            myValueString = _DB_Trans.mTime
            myValueObj.SubItems.Add(myValueString)

            ' The Type of Event
            myValueString = _DB_Trans.BuildEventDescriptor
            myValueObj.SubItems.Add(myValueString)

            ' Box Number
            If _DB_Trans.mBoxNo = 0 Then
                ' A box or key number of zero is shown as a blank cell.
                myValueString = ""
            Else
                myValueString = _DB_Trans.mBoxNo
            End If
            myValueObj.SubItems.Add(myValueString)

            ' Key Number
            If _DB_Trans.mKeyNo = 0 Then
                myValueString = ""
            Else
                myValueString = _DB_Trans.mKeyNo
            End If

            myValueObj.SubItems.Add(myValueString)


            ' KeyName Number
            myValueString = _DB_Trans.mKeyName
            myValueObj.SubItems.Add(myValueString)

            'User 1
            myValueString = _DB_Trans.mUser_1_FN + " " + _DB_Trans.mUser_1_LN
            myValueObj.SubItems.Add(myValueString)

            myValueString = CStr(_DB_Trans.mAlarmEvent)
            myValueObj.SubItems.Add(myValueString)

            ' for mulitipal users's transactions
            If _DB_Trans.mEventCode = 32 Or _DB_Trans.mEventCode = 37 Then
                AddOneMoreUserToGrid(_DB_Trans, 2)
            End If

            If _DB_Trans.mEventCode = 34 Or _DB_Trans.mEventCode = 39 Then
                AddOneMoreUserToGrid(_DB_Trans, 2)
                AddOneMoreUserToGrid(_DB_Trans, 3)
            End If
            ' Only rows printed after the last cancel with an alarm value of 1 turn the sound back
            ' on.
            If mAlarmSoundReadyNumber < LastTransPrintNumber Then
                If _DB_Trans.mAlarmEvent = 1 Then
                    mAudibleSoundFlag = True
                End If
            End If

            myValueObj.EnsureVisible()

        Next
        ' When no row has been printed since the last cancel, the sound flag is cleared; for
        ' example, cancel at 40 and nothing new since leaves both numbers at 40.
        If mAlarmSoundReadyNumber = LastTransPrintNumber Then
            mAudibleSoundFlag = False
        End If
    End Sub

    ''' <summary>
    ''' Extra row for a second or third user: blank name, date and time cells, then the
    ''' transaction's event, box, key and key name, with the chosen user's name.
    ''' </summary>
    Private Sub AddOneMoreUserToGrid(ByVal iPack As DB_Transaction, ByVal iUserLevel As Integer)
        Dim ii As Integer
        Dim myValueString As String
        Dim myValueObj As System.Windows.Forms.ListViewItem
        myValueString = ""
        myValueObj = New System.Windows.Forms.ListViewItem(myValueString)
        lvwTransactions.Items.Add(myValueObj)

        ' The two blanks stand in for the date and time columns, keeping later cells in the same
        ' columns as the main row.
        For ii = 1 To 2
            myValueObj.SubItems.Add(myValueString)
        Next

        '5  The Type of Event
        myValueString = iPack.BuildEventDescriptor
        myValueObj.SubItems.Add(myValueString)

        ' 6 Box Number
        If iPack.mBoxNo = 0 Then
            myValueString = ""
        Else
            myValueString = CStr(iPack.mBoxNo)
        End If
        myValueObj.SubItems.Add(myValueString)

        ' 7 Key Number
        If iPack.mKeyNo = 0 Then
            myValueString = ""
        Else
            myValueString = CStr(iPack.mKeyNo)
        End If
        myValueObj.SubItems.Add(myValueString)
        '8
        ' KeyName Number
        myValueString = iPack.mKeyName
        myValueObj.SubItems.Add(myValueString)
        '9
        'User 1
        If iUserLevel = 2 Then myValueString = iPack.mUser_2_FN + " " + iPack.mUser_2_LN
        If iUserLevel = 3 Then myValueString = iPack.mUser_3_FN + " " + iPack.mUser_3_LN
        myValueObj.SubItems.Add(myValueString)
        ' 10 Alarm description
        myValueObj.SubItems.Add(CStr(0))

    End Sub

    ''' <summary>
    ''' Row carrying only a name: six blank subitems place the name in the user column, followed by
    ''' a "0" alarm value.
    ''' </summary>
    Private Sub AddOneMoreUserToGrid(ByVal iName As String)
        Dim ii As Integer
        Dim myValueString As String
        Dim myValueObj As System.Windows.Forms.ListViewItem
        myValueString = ""
        myValueObj = New System.Windows.Forms.ListViewItem(myValueString)
        lvwTransactions.Items.Add(myValueObj)

        For ii = 1 To 6
            myValueObj.SubItems.Add(myValueString)
        Next
        myValueString = iName
        myValueObj.SubItems.Add(myValueString)

        ' 10 Alarm description
        myValueObj.SubItems.Add(CStr(0))
    End Sub

    ''' <summary>
    ''' Updates the first entry whose name matches; a name not in DBNameArray changes nothing.
    ''' </summary>
    Private Sub ResetLastPolledNumber(ByVal iKWNAme As String, ByVal PollNo As Long)
        Dim i As Integer
        For i = 0 To UBound(DBNameArray)
            If iKWNAme = DBNameArray(i, 0) Then
                DBNameArray(i, 1) = PollNo
                Exit For
            End If
        Next
    End Sub

    '***************************************************Allternating color backcolor listview*******************************

    Private Sub PaintAlternatingBackColor(ByVal lv As ListView, ByVal color1 As Color, ByVal color2 As Color)
        'paint every second row in listview color 
        ' For Alternating colour in lvw transactions wih Alarm Coral Silver
        Dim lvi As ListViewItem
        Dim lvsi As ListViewItem.ListViewSubItem
        For Each lvi In lv.Items
            ' Colors go by list position, extra user rows included, and each subitem is given the
            ' row color so the whole row shows the same shade.
            If lvi.Index Mod 2 = 0 Then
                lvi.BackColor = color1
            Else
                lvi.BackColor = color2
            End If
            For Each lvsi In lvi.SubItems
                lvsi.BackColor = lvi.BackColor
            Next
        Next
        'end alternate background color in listview
    End Sub

    ''' <summary>
    ''' Every row with a non-zero alarm value gets the same color.
    ''' </summary>
    Private Sub PaintAlarmBalkColor(ByVal lv As ListView, ByVal color1 As Color)
        'Paints Certain Rows(listview items) According to Alarm Dscription in the Event codes 

        Dim lvi As ListViewItem
        Dim lvsi As ListViewItem.ListViewSubItem
        For Each lvi In lv.Items
            If CDbl(lvi.SubItems(8).Text) = 0 Then
            Else
                lvi.BackColor = color1
                For Each lvsi In lvi.SubItems
                    lvsi.BackColor = lvi.BackColor
                Next
            End If
        Next

    End Sub


    ''' <summary>
    ''' A row whose alarm value is 9, set in LoadTransCollections when an alert fired, takes color2;
    ''' any other non-zero value takes color1; a zero leaves the alternating color in place.
    ''' </summary>
    Private Sub PaintAlarmBalkColor(ByVal lv As ListView, ByVal color1 As Color, ByVal color2 As Color)
        'Paints Certain Rows(listview items) According to Alarm Dscription in the Event codes ev

        Dim lvi As ListViewItem
        Dim lvsi As ListViewItem.ListViewSubItem
        For Each lvi In lv.Items
            If CDbl(lvi.SubItems(8).Text) = 0 Then
            Else
                If CDbl(lvi.SubItems(8).Text) = 9 Then
                    lvi.BackColor = color2
                    For Each lvsi In lvi.SubItems
                        lvsi.BackColor = lvi.BackColor
                    Next
                Else
                    lvi.BackColor = color1
                    For Each lvsi In lvi.SubItems
                        lvsi.BackColor = lvi.BackColor
                    Next
                End If
            End If
        Next
    End Sub

    Private Sub TransTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransTimer.Tick
        ' The timer is stopped while the refresh runs, so a slow database read cannot start a
        ' second refresh on top of it.
        TransTimer.Stop()
        RefreshTrans(False)
        ' While the flag stays set, the sound is replayed on every tick with the current priority
        ' and the Cancel button is enabled.
        If mAudibleSoundFlag Then
            CancelSound_Cmd.Enabled = True
            oEmailMgr.oSoundMgr.SoundAlert(mPriorityAlertFlag)
        End If
        TransTimer.Start()
    End Sub

    Private Sub KWSelector_Combo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWSelector_Combo.SelectedIndexChanged
        ' Changes only the database named in download requests; the set of databases polled stays
        ' the same.
        mActiveKW = KWSelector_Combo.Text
    End Sub
#End Region

#Region " Init Form Captions "
    Private Sub Globalize()
        ' Captions come from the "KeyPro.KeyPro" resources in the assembly that holds
        ' frmAlarmView, looked up in the current UI culture.
        Dim MyResourceClass As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmAlarmView).Module.Assembly)

        Dim strCaption As String

        '--init Form Caption--
        Me.Text = MyResourceClass.GetString("1250", System.Globalization.CultureInfo.CurrentCulture)


        '--Init Buttons--
        Trans_Filter.Text = MyResourceClass.GetString("1251", System.Globalization.CultureInfo.CurrentCulture)
        Button1.Text = MyResourceClass.GetString("1252", System.Globalization.CultureInfo.CurrentCulture)
        Label2.Text = MyResourceClass.GetString("1253", System.Globalization.CultureInfo.CurrentCulture)

        '*** Build the ListView Grid ***

        strCaption = Trim(MyResourceClass.GetString("1254", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(0).Text = strCaption

        strCaption = Trim(MyResourceClass.GetString("1255", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(1).Text = strCaption

        strCaption = Trim(MyResourceClass.GetString("1256", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(2).Text = strCaption

        strCaption = Trim(MyResourceClass.GetString("1257", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(3).Text = strCaption

        strCaption = Trim(MyResourceClass.GetString("1258", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(4).Text = strCaption

        strCaption = Trim(MyResourceClass.GetString("1259", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(5).Text = strCaption

        strCaption = Trim(MyResourceClass.GetString("1260", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(6).Text = strCaption

        strCaption = Trim(MyResourceClass.GetString("1261", System.Globalization.CultureInfo.CurrentCulture))
        strCaption = strCaption.TrimEnd()
        lvwTransactions.Columns(7).Text = strCaption

        '*** End Of Grid ***

        Clear_Cmd.Text = MyResourceClass.GetString("2550", System.Globalization.CultureInfo.CurrentCulture)
        CancelSound_Cmd.Text = MyResourceClass.GetString("2551", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

    Private Sub frmTrans_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()
    End Sub
#End Region

    Private Sub Clear_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear_Cmd.Click
        ' Clears the grid and starts a new collection with its counters at zero, so printing
        ' resumes from key 1; DBNameArray is kept, so polling continues from the last numbers
        ' seen.
        lvwTransactions.Items.Clear()
        mAudibleSoundFlag = False
        LastTransPrintNumber = 0
        mAlarmSoundReadyNumber = 0
        colTrans = New Collection
    End Sub

    Private Sub CancelSound_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelSound_Cmd.Click
        ' Setting mAlarmSoundReadyNumber to the current print count means only alarm rows printed
        ' after this point can turn the sound back on.
        mAudibleSoundFlag = False
        CancelSound_Cmd.Enabled = False
        mPriorityAlertFlag = False
        mAlarmSoundReadyNumber = LastTransPrintNumber
    End Sub

    Private WithEvents TransConfigFrm As TransactionConfig
    Private Sub Trans_Filter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Trans_Filter.Click
        TransConfigFrm = New TransactionConfig
        TransConfigFrm.Show()
    End Sub

    Private Sub TransConfigFrm_FilterUpdateRequest() Handles TransConfigFrm.FilterUpdateRequest
        ' Reloading the parameters lets TransFilter_Test use the new filter on the next tick; rows
        ' already listed are not filtered again.
        oTranKWConf.LoadKeyPro_Prarams()
    End Sub

    Private Sub frmTrans_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If mDynamicReSizeFlag Then
            Dim ActiveFormWidth As Integer
            Dim Xfactor As Double
            Try    ' first the active form width
                ActiveFormWidth = Me.Width
                ' Column widths scale from an 848-pixel form; for example, a width of 1272 gives a
                ' factor of 1.5, so column 0 becomes 180.
                Xfactor = ((ActiveFormWidth - 848) / 848) + 1
                'Autosize the column widths
                lvwTransactions.Columns(0).Width = 120 * Xfactor
                lvwTransactions.Columns(1).Width = 70 * Xfactor
                lvwTransactions.Columns(2).Width = 70 * Xfactor
                lvwTransactions.Columns(3).Width = 210 * Xfactor
                lvwTransactions.Columns(4).Width = 35 * Xfactor
                lvwTransactions.Columns(5).Width = 55 * Xfactor
                lvwTransactions.Columns(6).Width = 110 * Xfactor
                lvwTransactions.Columns(7).Width = 150 * Xfactor
            Catch
            End Try
        End If
    End Sub

    Private Sub SaveFormSize()
        oTranKWConf.SetTrans_Size(Me.Width, Me.Height)
    End Sub

    Private Sub SetFormSize()
        Dim cwidth, cheight As Integer
        ' A saved size is used only when it is more than 200 high and 400 wide; otherwise, or when
        ' reading it fails, the designer size stays.
        Try
            cheight = oTranKWConf.GetTrans_H_Size()
            cwidth = oTranKWConf.GetTrans_W_Size()
            If cheight > 200 And cwidth > 400 Then
                Me.Width = cwidth
                Me.Height = cheight
                Me.CenterToScreen()
            End If
        Catch
        End Try
    End Sub

End Class
