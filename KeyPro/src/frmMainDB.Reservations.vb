' Runs the reservation tab of the main database form, and also restores and archives the active
' keyway's database file. Restore copies `<keyway>.Bak` over the live `.mdb`. Archive copies the
' `.mdb` to a dated, numbered file in a per-keyway folder, can purge all transaction logs, then
' compacts the database. Reservation setup deletes reservations that went out before today,
' reloads the key reservation collection into `CombRKey` and the list view, and fills the user
' combo. `CkRSelect` picks key-first (`CombRKey` then `CombRUser`) or user-first (`CombRUser1`
' then `CombRKey1`) selection, and `RefreshFlag` gates the user-first key reload.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmMainDB
	Inherits System.Windows.Forms.Form
	
	'Name of currently selected keyowrkery (menu control name)
	Dim r As Integer

#Region "Reservation Tab"

#Region "Generic Routines"

	''' <summary>
	''' Nothing is copied unless the user confirms and a backup exists. After the copy,
	''' `RefreshDBScreens` redraws the screens from the restored file. There is no Try block here,
	''' so a `FileCopy` exception is not caught in this handler.
	''' </summary>
	Private Sub MenuDBRestore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDBRestore.Click
		Dim mBackupPath As String
		Dim mBackupFile As String
		Dim mKeywayFile As String
		Dim opConfig As New KeyPro_ConfigMgr
		
		Dim Msg As String
		Dim MsgStyle As MsgBoxResult
		
		Msg = gf_Get_GlobalString("1134")
		'Are you sure you want to restore the database with your latest backup file (Type|mmddyy.bak)?
		MsgStyle = MsgBox(Msg, MsgBoxStyle.YesNo, gsAPPLICATION_NAME)
		
		If MsgStyle = MsgBoxResult.Yes Then
			opConfig.Init()
			mBackupPath = opConfig.KeyPro_Info.mMainDBBackupPath
			' The backup name has no date in it. For active keyway `KW1` it is `<backup
			' path>\KW1.Bak`.
			mBackupFile = mBackupPath & "\" & mActiveKW & ".Bak"
			mKeywayFile = mDBPath & "\" & mActiveKW & ".mdb"
			
			' `Dir` returns an empty string when no file matches, which is the only "no backup"
			' test.
			If Dir(mBackupFile) = "" Then
				Msg = gf_Get_GlobalString("1135")
				'Sorry, there are no backup files available to restore to your database.
				MsgBox(Msg, , gsAPPLICATION_NAME)
				Exit Sub
			End If
			
			' The live keyway database is overwritten with the single file <keyway>.Bak from the
			' configured backup folder.
			FileCopy(mBackupFile, mKeywayFile)
			RefreshDBScreens(mActiveKW)
		End If
		
	End Sub
	
	''' <summary>
	''' Archiving makes sure a `&lt;archive path&gt;\&lt;keyway&gt;` folder exists, gets the next
	''' free name and copies the live `.mdb` there. Two Yes answers are needed before every
	''' Transactions row is deleted (the empty where clause). Compaction runs whether or not the
	''' logs were purged. An empty name skips both the copy and the compaction. Errors are logged
	''' with the `MainDB04` prefix.
	''' </summary>
	Private Sub MenuDBArchive_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDBArchive.Click
		Dim mArchiveFileName As String
		Dim mArchivePath As String
		Dim mArchivePathTwo As String
		Dim mArchiveFile As String
		Dim mKeywayFile As String
		Dim opConfig As New KeyPro_ConfigMgr
		Dim Msg As String
		Dim MsgStyle As MsgBoxResult
		
		Try
			opConfig.Init()
			mArchivePath = opConfig.KeyPro_Info.mMainDBArchivePath
			mArchivePathTwo = mArchivePath & "\" & mActiveKW
			If Dir(mArchivePathTwo, FileAttribute.Directory) = "" Then
				MkDir(mArchivePathTwo)
			End If
			' An empty return means the day's counter is used up. See `CreateNewArchiveName`.
			mArchiveFile = CreateNewArchiveName(mArchivePathTwo)
			If mArchiveFile = "" Then
				GoTo getout
			End If
			mArchiveFileName = mArchivePathTwo & "\" & mArchiveFile
			mKeywayFile = mDBPath & "\" & mActiveKW & ".mdb"
			
			FileCopy(mKeywayFile, mArchiveFileName)
			Msg = gf_Get_GlobalString("1132")
			'Archive file created. Do you want to dump all of the logs now?
			MsgStyle = MsgBox(Msg, MsgBoxStyle.YesNo, gsAPPLICATION_NAME)
			If MsgStyle = MsgBoxResult.Yes Then
				Msg = gf_Get_GlobalString("1133")
				'Are you sure you want to permanently remove all of the logs from this keyway?
				MsgStyle = MsgBox(Msg, MsgBoxStyle.YesNo, gsAPPLICATION_NAME)
				If MsgStyle = MsgBoxResult.Yes Then
					oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.Transactions, "")
				End If
			End If
			
			oDBMgrPtr.CompactDB(mActiveKW)
			
getout: 
			
		Catch 
			oLogger.AddLogEntry("MainDB04: " & VB.Err.Number & ">" & Err.Description)
		End Try
	End Sub
	
	''' <summary>
	''' Builds names as `MMddyy` plus a two-digit counter plus `.rpt`. It tries counters from 01
	''' upward until `Dir` finds no file of that name. Example: if today's prefix is `P` and
	''' `P01.rpt` and `P02.rpt` exist, the loop stops at 3 and returns `P03.rpt`.
	''' </summary>
	Private Function CreateNewArchiveName(ByVal iArchivePath As String) As String
		
		Dim mCurrDate As String
		Dim mCurrCount As Integer
		Dim masCount As String 'string value of mCurrCount
		Dim iCurrName As String
		Dim iMasterName As String
		Dim mCount As Integer
		Dim mTestName As String
		
		mCurrDate = String.Format("{0:MMddyy}", Now)
		' This only tests whether any `.rpt` file exists at all. An empty folder skips the probing
		' and takes counter 01 at once.
		iCurrName = Dir(iArchivePath & "\" & "**.rpt")
		mCurrCount = 1
		If iCurrName = "" Then 'directory is the current date is empty
			iCurrName = mCurrDate & String.Format("{0:D2}", mCurrCount) & ".rpt"
			
		Else 
			iMasterName = mCurrDate & String.Format("{0:D2}", mCurrCount) & ".rpt"
			mTestName = Dir(iArchivePath & "\" & iMasterName)
			Do While mTestName <> ""
				
				mCurrCount = mCurrCount + 1
				iMasterName = mCurrDate & String.Format("{0:D2}", mCurrCount) & ".rpt"
				mTestName = Dir(iArchivePath & "\" & iMasterName)
			Loop
			
			iCurrName = iMasterName
			
		End If 
		
		' A counter of 99 or more returns an empty string, even when that name is free. So at most
		' 98 names per day per keyway are ever handed out.
		If mCurrCount < 99 Then
			CreateNewArchiveName = iCurrName
		Else
			CreateNewArchiveName = ""
		End If
		
	End Function
	
	
	''' <summary>
	''' The order matters: stale reservations are purged before the list is loaded, so the list view
	''' never shows them. The user combo is filled before `CkRSelect` is checked and `CkUserSelect`
	''' runs.
	''' </summary>
	Private Sub InitReservations()
		
		Dim iDay As Integer
		Dim iMonth As Integer
		Dim iWhereClause As String
		
		Try
			
			iDay = DatePart(DateInterval.Day, System.DateTime.Today)
			iMonth = DatePart(DateInterval.Month, System.DateTime.Today)
			' The date is written month/day/year between `#` signs, the literal form the database
			' expects. For example, month 7, day 4 gives `RDateOut< #7/4/<year>#`.
			iWhereClause = " RDateOut< #" & CStr(iMonth) & "/" & CStr(iDay) & "/" & CStr(DatePart(DateInterval.Year, System.DateTime.Today)) & "#"
			oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.KeyReservations, iWhereClause)
			LoadReservationScreen()
			
			LoadUserLeadComb()
			CkRSelect.CheckState = System.Windows.Forms.CheckState.Checked
			CkUserSelect()
			
		Catch ex As Exception 
			
			oLogger.AddLogEntry("MainRes01: " & VB.Err.Number & ">" & Err.Description)
		End Try
		
	End Sub
	
	''' <summary>
	''' Clears every reservation editing control, reloads the key reservation collection and
	''' rebuilds `CombRKey` and the list view. `CombRKey` holds key record objects, not strings.
	''' `ChangeFlag` is False while the controls are reset and becomes True only after a full load.
	''' An exception is logged and leaves both `ChangeFlag` and the wait cursor as they were.
	''' </summary>
	Private Sub LoadReservationScreen()
		Dim noKeys As Integer
		Dim noReservs As Integer
		Dim Item As System.Windows.Forms.ListViewItem
		Dim mReservRecCount As Integer
		Dim mKeyRecord As DB_Key_Record
		Dim mResvRecord As DB_Resv_Record
		Dim tmpStr As String
		
		Try
			ChangeFlag = False
			
			Me.Cursor = Cursors.WaitCursor
			
			TimeOutPicker.Text = "00:00"
			TimeInPicker.Text = "00:00"
			LbRStartDate.Text = ""
			LbREndDate.Text = ""
			dtReservStart.Value = System.DateTime.Today
			dtReservEnd.Value = System.DateTime.Today
			LbRKey.Text = ""
			lbRUser.Text = ""
			lbRResv.Text = ""
			LbROut.Text = ""
			LbRIn.Text = ""
			LbGrpFlag.Text = ""
			CombRKey.Items.Clear()
			CombRKey.Text = ""
			CombRUser1.SelectedIndex = -1
			CombRKey1.SelectedIndex = -1
			CombRUser.SelectedIndex = -1
			CombRKey.SelectedIndex = -1
			
			' The new Collection is replaced at once by the one the database manager returns.
			KeyResvCollection = New Collection
			KeyResvCollection = oDBMgrPtr.LoadKeyReservationCol
			
			With LvwReservations
				noReservs = 1
				.BeginUpdate()
				.Items.Clear()
				' Every key goes into `CombRKey`, whether or not it has reservations. Only keys
				' with reservations add rows.
				For noKeys = 1 To KeyResvCollection.Count
					mKeyRecord = KeyResvCollection.Item(noKeys)
					CombRKey.Items.Add(mKeyRecord)
					'fill out listview
					If mKeyRecord.ReservationRecords.Count > 0 Then
						For mReservRecCount = 1 To mKeyRecord.ReservationRecords.Count
							
							mResvRecord = mKeyRecord.ReservationRecords.Item(mReservRecCount)
							tmpStr = CStr(mResvRecord.mReservationNo)
							' Columns are reservation number, key, user, date out, time out, date
							' in, time in. `LvwReservations_Click` reads sub items by these
							' positions. `noReservs` is a running row count passed as the image
							' index.
							Item = New System.Windows.Forms.ListViewItem(tmpStr, noReservs)
							.Items.Add(Item)
							tmpStr = Format(mResvRecord.mResvKeyNo, "0000")
							Item.SubItems.Add(tmpStr)
							tmpStr = Format(mResvRecord.mResvUserNo, "0000")
							Item.SubItems.Add(tmpStr)
							tmpStr = CStr(mResvRecord.mResvDateOut)
							Item.SubItems.Add(tmpStr)
							tmpStr = Format(mResvRecord.mResvHrOut, "00") & ":" & Format(mResvRecord.mResvMinOut, "00")
							Item.SubItems.Add(tmpStr)
							tmpStr = CStr(mResvRecord.mResvDateIn)
							Item.SubItems.Add(tmpStr)
							tmpStr = Format(mResvRecord.mResvHrIn, "00") & ":" & Format(mResvRecord.mResvMinIn, "00")
							Item.SubItems.Add(tmpStr)
							
							' Status 1 rows are painted light green and status 3 rows yellow. Any
							' other status keeps the default colour.
							If mResvRecord.mResvStatus = 1 Then
								paintRowBackColor(LvwReservations, Item.Index, System.Drawing.Color.LightGreen)
							ElseIf mResvRecord.mResvStatus = 3 Then 
								paintRowBackColor(LvwReservations, Item.Index, System.Drawing.Color.Yellow)
							End If
							noReservs = noReservs + 1
						Next mReservRecCount
					End If
				Next noKeys
				.EndUpdate()
				.Refresh()
				tmpStr = gf_Get_GlobalString("3742") 'Reservations Count:
				' With 12 rows the label reads `<label>: 12 / 100`. The 100 is fixed text, not a
				' limit checked here.
				LbResvCount.Text = tmpStr & ": " & CStr(.Items.Count) & " / 100"
			End With
			
			ButRSave.Text = gf_Get_GlobalString("1197") 'Save
			ChangeFlag = True
			Me.Cursor = Cursors.Default
		Catch ex As Exception 
			
			oLogger.AddLogEntry("MainRes02: " & VB.Err.Number & ">" & Err.Description)
		End Try
	End Sub
	
	''' <summary>
	''' Fills `CombRUser1` with users whose `RestKeyFlag` is 0 plus users listed in Restrictions.
	''' Both queries write into `strHold` at index UserID. A user found by both appears once, and
	''' the list comes out in ascending ID order. An ID above 2000 throws before the final loop, so
	''' `CombRUser1` stays empty and the error is logged.
	''' </summary>
	Private Sub LoadUserLeadComb()
		' The function will load reservation combo box
		
		Dim i As Integer
		Dim strHold(2000) As String
		Dim strKey As String
		Dim strSQL As String
		Dim tblResults As DataTable
		Dim current As DataRow
		Dim iNumb As Integer
		Dim mItem As String
		Try
			CombRUser1.Items.Clear()
			
			'Load users that do not have restrictions
			strSQL = "SELECT Users.UserID, Users.UserFName, Users.UserLName FROM Users "
			strSQL = strSQL & "WHERE Users.RestKeyFlag = 0"
			tblResults = oDBMgrPtr.GetReportData(strSQL)
			For Each current In tblResults.Rows
				iNumb = current(0)
				' IDs are padded to four digits, so ID 7 gives `0007: First Last`. Other handlers
				' rely on that four-character prefix.
				mItem = Format(iNumb, "0000") & ": " & mTrim(current(1)) & " " & mTrim(current(2))
				strHold(iNumb) = mItem
			Next current
			
			'Load users that do have restrictions
			strSQL = "SELECT distinct Users.UserID, Users.UserFName, Users.UserLName "
			strSQL = strSQL & "FROM Users INNER JOIN Restrictions ON Users.UserID = Restrictions.RestUID"
			tblResults = oDBMgrPtr.GetReportData(strSQL)
			For Each current In tblResults.Rows
				iNumb = current(0)
				mItem = Format(current(0), "0000") & ": " & mTrim(current(1)) & " " & mTrim(current(2))
				strHold(iNumb) = mItem
			Next current
			
			For i = 0 To 2000
				If strHold(i) <> "" Then
					CombRUser1.Items.Add(strHold(i))
				End If
			Next 
			CombRUser1.SelectedIndex = -1
		Catch ex As Exception 
			
			oLogger.AddLogEntry("MainRes03: " & VB.Err.Number & ">" & Err.Description)
			
		End Try
	End Sub
	
	''' <summary>
	''' Shows the chosen key's number and rebuilds `CombRUser` from that key's reservation user
	''' records. For records whose `mKeyFlag` is False, it first asks `ExistUserKeys` whether the ID
	''' is already in `CombRUser`. As in `LoadUserLeadComb`, `strHold` is indexed by user ID to sort
	''' and merge entries. IDs above 2000 are caught and logged.
	''' </summary>
	Private Sub CombRKey_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CombRKey.SelectedIndexChanged
		Dim i As Integer
		Dim strHold(2000) As String
		Dim iResult As Boolean
		Dim iUser As String
		Dim mKeyRecord As DB_Key_Record
		
		Dim mItem As String
		
		Try
			If CombRKey.SelectedIndex > -1 Then
				mKeyRecord = CombRKey.Items.Item(CombRKey.SelectedIndex)
				LbRKey.Text = Format(mKeyRecord.mKeyNo, "0000")
				
				CombRUser.Items.Clear()
				CombRUser.Text = ""
				For i = 1 To mKeyRecord.ReservUserRecords.Count
					iUser = Format(mKeyRecord.ReservUserRecords.Item(i).mRestUID, "0000")
					mItem = iUser & ": "
					mItem = mItem & mKeyRecord.ReservUserRecords.Item(i).mUFName & " " & mKeyRecord.ReservUserRecords.Item(i).mULName
					
					iResult = False
					If mKeyRecord.ReservUserRecords.Item(i).mKeyFlag = False Then
						iResult = ExistUserKeys(iUser, True)
					End If
					If Not iResult Then
						strHold(CInt(iUser)) = mItem
					End If
				Next 
				
				
				For i = 0 To 2000
					If strHold(i) <> "" Then
						CombRUser.Items.Add(strHold(i))
					End If
				Next 
				CombRUser.SelectedIndex = -1
				lbRUser.Text = ""
				
			End If
		Catch ex As Exception 
			
			oLogger.AddLogEntry("MainRes04: " & VB.Err.Number & ">" & Err.Description)
		End Try
	End Sub
	
	''' <summary>
	''' Checks `CombRUser` when `iKeyFlag` is True, otherwise `CombRKey1`. It compares the first
	''' four characters of each item with `iID`, so `0042` matches `0042: ...` but `42` does not.
	''' Each check sets `SelectedIndex`, so the combo's SelectedIndexChanged handler fires per item,
	''' and the selection is left on the match or on the last item.
	''' </summary>
	Private Function ExistUserKeys(ByVal iID As String, ByVal iKeyFlag As Boolean) As Boolean
		'CheckBox combo box for already existing entries
		'(arguments( id number,user id or key id boolean))
		
		Dim CtrlGroup As System.Windows.Forms.ComboBox
		Dim i As Integer
		Dim mCombItem As String
		
		Try
			If iKeyFlag Then
				CtrlGroup = CombRUser
			Else
				CtrlGroup = CombRKey1
			End If
			
			With CtrlGroup
				For i = 0 To .Items.Count - 1
					.SelectedIndex = i
					mCombItem = VB.Left(.Text, 4)
					If mCombItem = iID Then
						ExistUserKeys = True
						Exit Function
					End If
				Next 
			End With
			ExistUserKeys = False
		Catch ex As Exception 
			
			oLogger.AddLogEntry("MainRes05: " & VB.Err.Number & ">" & Err.Description)
			ExistUserKeys = False
		End Try
	End Function
	
	Private Sub CombRKey1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CombRKey1.SelectedIndexChanged
		
		Dim iID As String
		
		' `CombRKey1` items look like `0042---Name`, so the first four characters are the key
		' number.
		iID = VB.Left(CombRKey1.Text, 4)
		LbRKey.Text = iID
	End Sub
	
	''' <summary>
	''' `r` flips between 1 and 2 on every header click, whatever the column. Each click reverses
	''' the previous direction, and the first click (`r` starts at 0) passes True. The sorter is
	''' removed after sorting, so later added rows are not sorted automatically.
	''' </summary>
	Private Sub LvwReservations_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles LvwReservations.ColumnClick
		Dim bFlg As Boolean
		
		If r = 1 Then
			r = 2
			bFlg = False
		Else
			r = 1
			bFlg = True
		End If
		LvwReservations.ListViewItemSorter = New ListViewItemComparer(eventArgs.Column, bFlg)
		LvwReservations.Sort()
		LvwReservations.ListViewItemSorter = Nothing
	End Sub
	
	''' <summary>
	''' Loads the clicked reservation into the editor. With `CkRSelect` unchecked it selects the key
	''' in `CombRKey` (whose handler refills `CombRUser`), then finds the user. Checked, it finds
	''' the user in `CombRUser1`, which refills `CombRKey1`, then finds the key. A missing key or
	''' user offers to delete that reservation and reload. Cancel keeps filling the fields. With no
	''' selected row, `SelectedItems(0)` throws and is logged.
	''' </summary>
	Private Sub LvwReservations_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LvwReservations.Click
		
		Dim iActFlag As Boolean
		Dim iResvTrnID As String
		Dim mMsgResult As DialogResult
		Dim Msg As String
		Dim sTitle As String
		Dim mResvKey As Integer
		Dim mResvUser As Integer
		Dim mTmpDate As String
		Dim mTmpTime As String
		Dim j As Integer
		
		Dim mKeyRecord As DB_Key_Record
		Dim mTmpName As String
		
		Try
			
			
			With LvwReservations
				
				If .Items.Count > 0 Then
					
					iActFlag = False
					
					lbRResv.Text = .SelectedItems(0).SubItems(0).Text
					' Sub items hold zero-padded text, and `CInt` turns `0042` into 42. So the
					' labels show the number without padding.
					mResvKey = CInt(.SelectedItems(0).SubItems(1).Text)
					mResvUser = CInt(.SelectedItems(0).SubItems(2).Text)
					LbRKey.Text = CStr(mResvKey)
					lbRUser.Text = CStr(mResvUser)
					If CkRSelect.CheckState = System.Windows.Forms.CheckState.Unchecked Then
						For j = 0 To CombRKey.Items.Count - 1
							mKeyRecord = CombRKey.Items.Item(j)
							If mKeyRecord.mKeyNo = mResvKey Then
								CombRKey.SelectedIndex = j
								iActFlag = True
								Exit For
							End If
						Next j
						CkRSelect.CheckState = System.Windows.Forms.CheckState.Unchecked
						' Key-first mode shows the key group and hides the user group.
						GrpBoxRKey.Visible = True
						grpBoxRUser.Visible = False
						If Not iActFlag Then
							CombRKey.SelectedIndex = -1
							'This reservation was made with the key that does not exist anymore.
							'Do you want to remove it from the database?
							Msg = gf_Get_GlobalString("3721")
							sTitle = gf_Get_GlobalString("3722") 'No Key ID
							mMsgResult = MessageBox.Show(Msg, sTitle, System.Windows.Forms.MessageBoxButtons.OKCancel)
							If mMsgResult = System.Windows.Forms.DialogResult.OK Then
								iResvTrnID = "ReservationNo=" & lbRResv.Text
								oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.KeyReservations, iResvTrnID)
								LoadReservationScreen()
								Exit Sub
							End If
						Else
							iActFlag = False
						End If
						For j = 0 To CombRUser.Items.Count - 1
							
							CombRUser.SelectedIndex = j
							mTmpName = VB.Left(CombRUser.Text, 4)
							' `CDbl` of the four-character prefix turns `0042: ...` into 42 to
							' compare with the reservation's user.
							If CDbl(mTmpName) = mResvUser Then iActFlag = True : Exit For
						Next 
						
						If iActFlag Then
							iActFlag = False
						Else
							CombRUser.SelectedIndex = -1
							'This reservation was made with the user that does not exist anymore.
							'Do you want to remove it from the database?
							Msg = gf_Get_GlobalString("3723")
							sTitle = gf_Get_GlobalString("3722") 'No Key ID
							mMsgResult = MessageBox.Show(Msg, sTitle, System.Windows.Forms.MessageBoxButtons.OKCancel)
							If mMsgResult = System.Windows.Forms.DialogResult.OK Then
								iResvTrnID = "ReservationNo=" & lbRResv.Text
								oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.KeyReservations, iResvTrnID)
								LoadReservationScreen()
								Exit Sub
							End If
						End If
					Else
						' `RefreshFlag` stays False while probing users, so
						' `CombRUser1_SelectedIndexChanged` ignores each trial selection.
						RefreshFlag = False
						iActFlag = False
						For j = 0 To CombRUser1.Items.Count - 1
							
							CombRUser1.SelectedIndex = j
							mTmpName = VB.Left(CombRUser1.Text, 4)
							' On a match the selection is cleared, `RefreshFlag` set and the index
							' selected again. This makes the handler do one real reload of
							' `CombRKey1` for this user, which the key search below depends on.
							If CDbl(mTmpName) = mResvUser Then iActFlag = True : CombRUser1.SelectedIndex = -1 : RefreshFlag = True : CombRUser1.SelectedIndex = j : Exit For
						Next 
						
						If Not iActFlag Then
							'This reservation was made with the user that does not exist anymore.
							'Do you want to remove it from the database?
							Msg = gf_Get_GlobalString("3723")
							sTitle = gf_Get_GlobalString("3722") 'No Key ID
							mMsgResult = MessageBox.Show(Msg, sTitle, System.Windows.Forms.MessageBoxButtons.OKCancel)
							If mMsgResult = System.Windows.Forms.DialogResult.OK Then
								iResvTrnID = "ReservationNo=" & lbRResv.Text
								oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.KeyReservations, iResvTrnID)
								LoadReservationScreen()
								Exit Sub
							End If
							
						Else
							
							iActFlag = False
							
							' `CombRKey1` now holds the keys the reload above produced for this
							' user.
							For j = 0 To CombRKey1.Items.Count - 1
								
								CombRKey1.SelectedIndex = j
								mTmpName = VB.Left(CombRKey1.Text, 4)
								If CDbl(mTmpName) = mResvKey Then iActFlag = True : Exit For
							Next 
							
							If Not iActFlag Then
								CombRKey1.SelectedIndex = -1
								'This reservation was made with the key that does not exist anymore.
								'Do you want to remove it from the database?
								Msg = gf_Get_GlobalString("3721")
								sTitle = gf_Get_GlobalString("3722") 'No Key ID
								mMsgResult = MessageBox.Show(Msg, sTitle, System.Windows.Forms.MessageBoxButtons.OKCancel)
								If mMsgResult = System.Windows.Forms.DialogResult.OK Then
									iResvTrnID = "ReservationNo=" & lbRResv.Text
									oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.KeyReservations, iResvTrnID)
									LoadReservationScreen()
									Exit Sub
								End If
							End If
						End If
					End If
					
					LbRStartDate.Text = .SelectedItems(0).SubItems(3).Text
					LbREndDate.Text = .SelectedItems(0).SubItems(5).Text
					' `CDate` parses the date text the list view got from `CStr`, so both use the
					' same culture format.
					dtReservStart.Value = CDate(LbRStartDate.Text)
					dtReservEnd.Value = CDate(LbREndDate.Text)
					' Sub item 6 is the time in and sub item 4 the time out, both `hh:mm`.
					mTmpTime = .SelectedItems(0).SubItems(6).Text
					TimeInPicker.Text = mTmpTime
					mTmpTime = .SelectedItems(0).SubItems(4).Text
					TimeOutPicker.Text = mTmpTime
					ButRSave.Text = gf_Get_GlobalString("1182") 'Cancel
				End If
				
			End With
			
		Catch ex As Exception 
			
			oLogger.AddLogEntry("MainRes06: " & VB.Err.Number & ">" & Err.Description)
		End Try
		
	End Sub
	
	Private Sub CombRUser_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CombRUser.SelectedIndexChanged
		Dim iID As String
		
		iID = VB.Left(CombRUser.Text, 4)
		lbRUser.Text = iID
	End Sub
	
	''' <summary>
	''' Does nothing unless `RefreshFlag` is True. Then it clears `CombRKey1` and `LbRKey` and shows
	''' the user's four-digit prefix. When `UserSelectFlag` is set it lists that user's keys, sorted
	''' by key number through `strHold`. If the user has no keys, every `KeyTable` row is listed
	''' instead, as `0000---name`.
	''' </summary>
	Private Sub CombRUser1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CombRUser1.SelectedIndexChanged
		
		Dim i As Integer
		Dim strHold(2000) As String
		Dim mKeys As Collection
		Dim iResult As Boolean
		Dim cName As String
		Dim mKeyRecord As DB_Key_Record
		Dim mKeyNo As String
		Dim mItem As String
		Dim mTmpKeyRecord As DB_Key_Record
		Dim current As DataRow
		
		Try
			If RefreshFlag Then
				CombRKey1.Items.Clear()
				CombRKey1.Text = ""
				' `mKeyNo` holds the user's four-character ID here, not a key number.
				mKeyNo = VB.Left(CombRUser1.Text, 4)
				lbRUser.Text = mKeyNo
				If UserSelectFlag And mKeyNo <> "" Then
					mKeys = New Collection
					mKeys = oDBMgrPtr.LoadUserKeyCol(mKeyNo)
					If mKeys.Count < 1 Then
						For Each current In KeyTable.Rows
							mItem = Format(current(0), "0000") & "---"
							mItem = mItem & current(1)
							CombRKey1.Items.Add(mItem)
						Next current
					End If
					For i = 1 To mKeys.Count
						mKeyRecord = mKeys.Item(i)
						cName = Format(mKeyRecord.mKeyNo, "0000")
						mItem = cName & "---" & mKeyRecord.mKeyName
						iResult = False
						' Keys whose mod type is `FromSystem` skip the duplicate check against
						' `CombRKey1`.
						If mKeyRecord.mModType <> KW_DB_Mgr.DBModType.FromSystem Then
							iResult = ExistUserKeys(cName, False)
						End If
						If Not iResult Then
							strHold(CInt(cName)) = mItem
						End If
					Next 
					' This loop starts at 1, so a key numbered 0 is never added from the user's
					' own key list.
					For i = 1 To 2000
						If strHold(i) <> "" Then
							CombRKey1.Items.Add(strHold(i))
						End If
					Next 
					
				End If
				CombRKey1.SelectedIndex = -1
				LbRKey.Text = ""
			End If
		Catch ex As Exception 
			
			oLogger.AddLogEntry("MainRes07: " & VB.Err.Number & ">" & Err.Description)
		End Try
	End Sub
	
#End Region 
	
	
#End Region 
	
End Class
