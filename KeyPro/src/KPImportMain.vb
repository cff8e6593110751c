Option Strict Off
Option Explicit On
Imports MWSched

''' <summary>
''' Two-step import form. Frame1a and Frame1b pick the cabinet, CSV file and card type. Frame2a and
''' Frame2b then step through the matched cards one at a time.
''' </summary>
Public Class KPImportMain

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub

    Public Event AfterSave(ByVal DBName As String)
    Public Event done()

#Region "Module Level"
    Private oKPConfigMgr As KeyPro_ConfigMgr
    Private odlgFileFolderSelector As dlgFileFolderSeletor
    Private oImportDBMgr As KW_DB_Mgr = New KW_DB_Mgr
    Private ImportDBMainPath As String
    Private colCardInfoP As Collection
    Private ImportLineCount As Integer
    Private UserTable As DataTable
    Private CardImportType As CardInfo.UserCardType
    Private SelectDBName As String

#End Region
    Public Sub Init()

    End Sub

    Private Sub Continue_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Continue_Cmd.Click
        'Start importing 
        'first check if all varaibles have been set....

        Dim strMsg As String
        ' A source path and a cabinet must both be chosen. The card type is checked separately so
        ' its own message can be shown.
        If Not SourcePath_txt.Text = "" And KW_Combo.SelectedIndex > -1 Then
            If CardTypeCombo.SelectedIndex < 0 Then
                strMsg = gf_Get_GlobalString("3003") 'you must select a card data type \n before continuing...."
                MsgBox(strMsg)
                Exit Sub
            End If
            'show the correct frame for this task
            Frame1a.Visible = False
            Frame1b.Visible = False
            Frame2a.Visible = True
            Frame2b.Visible = True
            ' Kept so ImportFinish can name the cabinet in AfterSave.
            SelectDBName = KW_Combo.Text
            oImportDBMgr.DBini(ImportDBMainPath, SelectDBName)
            'now read the csv file and get the cards for processing
            UserTable = oImportDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, "")
            Dim strCSVLine As String
            Dim oStream As IO.StreamReader
            Dim oCardInfoP As New CardInfo
            Dim i As Integer
            i = 0
            colCardInfoP = New Collection
            Try
                oStream = New IO.StreamReader(SourcePath_txt.Text)
                ImportLineCount = 0
                ' The first line is taken as headers and never imported. An empty file gives no
                ' cards.
                strCSVLine = oStream.ReadLine 'this is the headers
                Do While oStream.Peek <> -1
                    strCSVLine = oStream.ReadLine
                    'this is a card to import...
                    oCardInfoP = GetUserCardP(strCSVLine)
                    If Not oCardInfoP Is Nothing Then
                        colCardInfoP.Add(oCardInfoP)
                    End If
                Loop
                oStream.Close()
                'user user info in collection to get user name info for this card as well as any info on primary screen
                If colCardInfoP.Count >= 1 Then
                    LoadCardInfoScreen(colCardInfoP.Item(1))
                    ImportLineCount = 1
                End If
            Catch Ex As Exception
                strMsg = gf_Get_GlobalString("3004") + Ex.Message
                MessageBox.Show(strMsg)
            End Try
        Else
            strMsg = gf_Get_GlobalString("3005")
            MsgBox(strMsg)
        End If
    End Sub
    Private Sub LoadCardInfoScreen(ByVal ip As CardInfo)
        UID_txt.Text = ip.mUserID
        FN_txt.Text = ip.mUserFName
        LN_txt.Text = ip.mUserLName
        RawCardID_txt.Text = ip.mRawData
        Facility_txt.Text = ip.mFacilityCode
    End Sub
    Private Function GetUserCardP(ByVal iLine As String) As CardInfo
        Dim oCardInfoP As New CardInfo
        Dim strArray() As String
        Dim strMsg As String
        'get the card info from file and cast it to card info structure

        Try
            If Not iLine = "" Then
                ' Fields are split on every comma with no quote handling. The order is user ID,
                ' raw card data, facility code, and extra columns are ignored. A line with fewer
                ' than three fields throws, is caught below, and is dropped.
                strArray = Split(iLine, ",", , CompareMethod.Binary)
                'parse strings and poplate cardinfo structure
                With oCardInfoP
                    ' A non-numeric user ID throws and drops the line. Val never throws: it reads
                    ' leading digits and stops, so "12ab" gives 12 and "ab" gives 0.
                    .mUserID = CType(strArray(0), Integer)
                    .mRawData = Val(strArray(1))
                    .mFacilityCode = Val(strArray(2))
                End With
                oCardInfoP = GetCardUserName(oCardInfoP)
                'now check username was found
                If oCardInfoP.mUserFName = "" Then
                    strMsg = gf_Get_GlobalString("3006") & ", UID->" & oCardInfoP.mUserID
                    MsgBox(strMsg)
                    oCardInfoP = Nothing
                End If
            Else
                oCardInfoP = Nothing
            End If
        Catch ex As Exception
            strMsg = gf_Get_GlobalString("3004")
            MessageBox.Show(strMsg + ex.Message)
            oCardInfoP = Nothing
        End Try


        Return oCardInfoP
    End Function
    Private Function GetCardUserName(ByVal iCardP As CardInfo) As CardInfo
        'find the first and last name for this card ID....
        Dim oRow As DataRow
        With UserTable
            For Each oRow In .Rows
                ' The first row whose column 0 equals the user ID wins. With Option Strict Off,
                ' the Integer is compared with the Object cell through late binding.
                If iCardP.mUserID = oRow.Item(0) Then
                    iCardP.mUserFName = mTrim(CType(oRow.Item(1), String))
                    iCardP.mUserLName = mTrim(CType(oRow.Item(2), String))
                    Exit For
                End If
            Next
        End With
        Return iCardP
    End Function


    Private Sub KPImportMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'get the key watcher system to import to
        Dim i As Integer
        Dim oCardInfoP As New CardInfo
        Globalize()

        'init for search mode....
        Frame1a.Visible = True
        Frame1b.Visible = True
        Frame2a.Visible = False
        Frame2b.Visible = False

        oKPConfigMgr = New KeyPro_ConfigMgr
        Select Case oKPConfigMgr.Init()
            Case KeyPro_ConfigMgr.InitStatus.NoErrors
                oKPConfigMgr.Build_KW_List()
                'fill in the combo box with the KW serials in this system
                For i = 0 To oKPConfigMgr.mTotalKWCount - 1
                    KW_Combo.Items.Add(oKPConfigMgr.mKW_List(i))
                Next
                ImportDBMainPath = oKPConfigMgr.KeyPro_Info.mMainConfigPath
        End Select
        'fill in the card type list
        Dim oGenList As GenericListObj
        CardTypeCombo.Items.Clear()
        ' Each entry stores its type number in mID, and CardTypeCombo_SelectedIndexChanged casts
        ' that back to the card type. Index 0 holds ID 1.
        For i = 1 To 4 'make list generic so always start at 1
            oGenList = New GenericListObj
            oGenList.mDescriptor = oCardInfoP.GetCardDescriptor(i)
            oGenList.mID = i
            CardTypeCombo.Items.Add(oGenList)
        Next
        ' The extra entry shows only for this reserved option value. Its ID 100 matches no named
        ' case in CardTypeCombo_SelectedIndexChanged, so the facility field is hidden for it.
        If oKPConfigMgr.KeyPro_Info.mReserved_Op = 1344 Then
            'add a special configuration 
            oGenList = New GenericListObj
            oGenList.mDescriptor = oCardInfoP.GetCardDescriptor(CardInfo.UserCardType.USC_Type1)
            oGenList.mID = 100 'special type
            CardTypeCombo.Items.Add(oGenList)
        End If
        ' Only ImportDBMainPath and the cabinet list are kept from the config manager. If Init
        ' fails, the list stays empty and Continue cannot proceed.
        oKPConfigMgr = Nothing 'so we release COM and colleciton objects
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        'undo all the changes we made and close up
        UserTable = Nothing
        ' Each confirmed card was written when it was confirmed, and nothing more is written on
        ' cancel. AfterSave is not raised on this path, only done.
        oImportDBMgr = Nothing
        Me.Close()

    End Sub

    Private Sub Confirm_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Confirm_Cmd.Click
        'modify the user record with this data
        Dim oCardInfoP As CardInfo
        Dim KWRecord As DB_User_Record
        Dim i As Integer
        If ConfirmAll_CB.Checked Then
            ' When every card has already been confirmed or skipped, ImportLineCount is past the
            ' end and this only finishes.
            If colCardInfoP.Count >= ImportLineCount And colCardInfoP.Count > 0 Then
                'update from the card shown and go to the end
                For i = ImportLineCount To colCardInfoP.Count
                    oCardInfoP = New CardInfo
                    oCardInfoP = colCardInfoP.Item(i)
                    LoadCardInfoScreen(oCardInfoP)
                    ' GetMainUserInfo copies mCardData1 to mCardData9 into the record, so
                    ' ExplodeInfo runs first with the card type chosen on the first screen.
                    oCardInfoP.ExplodeInfo(CardImportType)
                    KWRecord = GetMainUserInfo(oCardInfoP)
                    oImportDBMgr.UserModifyRecord(KWRecord, KW_DB_Mgr.DBModType.Update)
                Next
                ' Setting the position past the end marks every card as handled.
                ImportLineCount = colCardInfoP.Count + 1
            End If
            ImportFinish()
        Else
            ' ImportLineCount stays 0 when no card was loaded, so the Count > 0 test keeps Item(0)
            ' from being read on an empty collection.
            If colCardInfoP.Count >= ImportLineCount And colCardInfoP.Count > 0 Then
                oCardInfoP = New CardInfo
                oCardInfoP = colCardInfoP.Item(ImportLineCount)
                oCardInfoP.ExplodeInfo(CardImportType)
                KWRecord = GetMainUserInfo(oCardInfoP)
                oImportDBMgr.UserModifyRecord(KWRecord, KW_DB_Mgr.DBModType.Update)
                ImportLineCount += 1
                'update and go to next
                If colCardInfoP.Count >= ImportLineCount Then
                    oCardInfoP = colCardInfoP.Item(ImportLineCount)
                    LoadCardInfoScreen(oCardInfoP)
                Else
                    ImportFinish()
                End If
            Else
                ImportFinish()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the full user record from the row loaded at Continue, so every field but the card
    ''' data keeps its stored value. Columns are read by fixed position (0 to 13, 23 to 29 and 31),
    ''' so a change in the Users table layout must be mirrored here. If no row matches, a blank
    ''' record is returned.
    ''' </summary>
    Private Function GetMainUserInfo(ByVal iCardInfoP As CardInfo) As DB_User_Record
        Dim RetDB_User_RecordP As New DB_User_Record
        'get the current user info from current DB so we can get non card type data...
        Dim oRow As DataRow
        With UserTable
            For Each oRow In .Rows
                If iCardInfoP.mUserID = oRow.Item(0) Then
                    With RetDB_User_RecordP
                        .mUserID = CType(oRow.Item(0), Integer)
                        .mUserFName = oRow.Item(1)
                        .mUserLName = oRow.Item(2)
                        .mUserPIN = oRow.Item(3)
                        .mUserAccessLevel = oRow.Item(4)
                        .mRestKeyFlag = oRow.Item(5)
                        .mSingleKeyAccFlag = oRow.Item(6)
                        ' Card access is always switched on for an imported card, whatever column
                        ' 7 holds.
                        .mCardAccessFlag = True
                        .mBiometricAccessFlag = oRow.Item(8)
                        .mEmerRelFlag = oRow.Item(9)
                        .mOneTimeAccFlag = oRow.Item(10)
                        .mInstantKeyRel = oRow.Item(11)
                        .mBiometricModFlag = oRow.Item(12)
                        .mReservedBitFlag = oRow.Item(13)
                        'now fill in the new card data bits.....
                        .mUserCardData(0) = iCardInfoP.mCardData1
                        .mUserCardData(1) = iCardInfoP.mCardData2
                        .mUserCardData(2) = iCardInfoP.mCardData3
                        .mUserCardData(3) = iCardInfoP.mCardData4
                        .mUserCardData(4) = iCardInfoP.mCardData5
                        .mUserCardData(5) = iCardInfoP.mCardData6
                        .mUserCardData(6) = iCardInfoP.mCardData7
                        .mUserCardData(7) = iCardInfoP.mCardData8
                        .mUserCardData(8) = iCardInfoP.mCardData9


                        .mUserStartDate = oRow.Item(23)
                        .mUserEndDate = oRow.Item(24)
                        .mDeptID = oRow.Item(25)
                        .mCRC = oRow.Item(26)
                        .mChkSum = oRow.Item(27)
                        .mModType = CType(oRow.Item(28), KW_DB_Mgr.DBModType)
                        .mBiometric_PC_AccessFlag = oRow.Item(29)
                        ' DBNull.ToString gives "", which Val turns into 0. UnpackLongData must
                        ' run after mPackedData is set.
                        .mPackedData = Val(oRow.Item(31).ToString)
                        .UnpackLongData()
                    End With
                    Exit For
                End If
            Next
        End With
        Return RetDB_User_RecordP
    End Function

    Private Sub Skip_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Skip_cmd.Click
        'skip this one 
        ImportLineCount += 1
        If colCardInfoP.Count >= ImportLineCount Then
            Dim oCardInfoP As CardInfo
            oCardInfoP = colCardInfoP.Item(ImportLineCount)
            LoadCardInfoScreen(oCardInfoP)
        Else
            ImportFinish()
        End If


    End Sub
    ''' <summary>
    ''' AfterSave is raised even when every card was skipped. Closing the form also raises done.
    ''' </summary>
    Private Sub ImportFinish()
        'all done do cleanup and exit
        Dim strMsg As String
        strMsg = gf_Get_GlobalString("3007")
        MsgBox(strMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information Or MsgBoxStyle.OKOnly)
        UserTable = Nothing
        RaiseEvent AfterSave(SelectDBName)
        Me.Close()
    End Sub
    Private Sub InitUserInfoGUI(ByVal UID As Integer, ByVal FN As String, ByVal LN As String, ByVal RawCardInfo As Long)
        UID_txt.Text = UID
        FN_txt.Text = FN
        LN_txt.Text = LN
        RawCardID_txt.Text = RawCardInfo
    End Sub

    Private Sub Search_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search_cmd.Click
        Dim vaReturn As String
        'search for the csv file to use for import
        odlgFileFolderSelector = New dlgFileFolderSeletor
        vaReturn = odlgFileFolderSelector.SelectCSVFileItem
        SourcePath_txt.Text = vaReturn

    End Sub

    Private Sub CardTypeCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardTypeCombo.SelectedIndexChanged
        'depending on index, set the card info to active 
        Dim oGenList As GenericListObj
        oGenList = CType(CardTypeCombo.SelectedItem, GenericListObj)
        CardImportType = oGenList.mID
        ' The facility code field is shown only for the HID Corporate 1000 and standard 26-bit
        ' Wiegand formats.
        Select Case CardImportType
            Case CardInfo.UserCardType.GE_40BitFormat_4002
                Me.Facility_txt.Visible = False
                Me.FC_lbl.Visible = False
            Case CardInfo.UserCardType.HID_Corporate_1000
                Me.Facility_txt.Visible = True
                Me.FC_lbl.Visible = True
            Case CardInfo.UserCardType.Standard_26BitWeigand
                Me.Facility_txt.Visible = True
                Me.FC_lbl.Visible = True
            Case CardInfo.UserCardType.Standard_64Bit_Raw
                Me.Facility_txt.Visible = False
                Me.FC_lbl.Visible = False
                MsgBox("64-bit raw import not supported in this mode", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information Or MsgBoxStyle.OKOnly)
                Me.Facility_txt.Visible = False
                Me.FC_lbl.Visible = False
                ' Resetting the index raises SelectedIndexChanged again for the first entry.
                CardTypeCombo.SelectedIndex = 0
            Case CardInfo.UserCardType.Unselected
                Me.Facility_txt.Visible = False
                Me.FC_lbl.Visible = False
            Case Else
                Me.Facility_txt.Visible = False
                Me.FC_lbl.Visible = False
        End Select
    End Sub

    Private Sub KPImportMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Raised on every close, including Cancel and ImportFinish.
        RaiseEvent done()
    End Sub
    Private Sub Globalize()
        ' Each control's Tag matches its resource key. The designer "*" captions are replaced here
        ' at load.
        Dim rm As New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmLogin).Module.Assembly)

        Me.Text = rm.GetString("3008", System.Globalization.CultureInfo.CurrentCulture)
        Label7.Text = rm.GetString("3009", System.Globalization.CultureInfo.CurrentCulture)
        Label8.Text = rm.GetString("3010", System.Globalization.CultureInfo.CurrentCulture)
        Label10.Text = rm.GetString("3011", System.Globalization.CultureInfo.CurrentCulture)
        Search_cmd.Text = rm.GetString("3012", System.Globalization.CultureInfo.CurrentCulture)
        Frame2a.Text = rm.GetString("3013", System.Globalization.CultureInfo.CurrentCulture)
        Label5.Text = rm.GetString("3014", System.Globalization.CultureInfo.CurrentCulture)
        Label1.Text = rm.GetString("1021", System.Globalization.CultureInfo.CurrentCulture)
        Label2.Text = rm.GetString("1150", System.Globalization.CultureInfo.CurrentCulture)
        Label3.Text = rm.GetString("1151", System.Globalization.CultureInfo.CurrentCulture)
        Label4.Text = rm.GetString("3015", System.Globalization.CultureInfo.CurrentCulture)
        FC_lbl.Text = rm.GetString("3016", System.Globalization.CultureInfo.CurrentCulture)
        Continue_Cmd.Text = rm.GetString("3017", System.Globalization.CultureInfo.CurrentCulture)
        Confirm_Cmd.Text = rm.GetString("1136", System.Globalization.CultureInfo.CurrentCulture)
        Skip_cmd.Text = rm.GetString("3018", System.Globalization.CultureInfo.CurrentCulture)
        Cancel_Cmd.Text = rm.GetString("0581", System.Globalization.CultureInfo.CurrentCulture)
        ConfirmAll_CB.Text = rm.GetString("3019", System.Globalization.CultureInfo.CurrentCulture)
    End Sub
End Class
