' Fills the report form's list views from the report database manager and keeps a few of them
' filtered or relabelled. LoadLvwsfromDB is the entry point. It opens the chosen live or archive
' database through oRptDBMgr.DBini, then loads the user, key, note, work-order, comment, group,
' time-zone and key-ring lists in that order. LoadOtherLvws runs last because it ends by calling
' oRptDBMgr.cnnClose. The note-comment button narrows the comment list to the checked notes, and
' CommentQualify then drops comments that do not contain the search text. The archive check box
' swaps between the archive selector and a reload of the live database.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmReportMain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rebuilds ilvwCtr as a fixed event list. Each row's text is gf_GetEventDescriptor(code), and
    ''' its first sub-item holds the same code as a string, so callers can read the code back from
    ''' SubItems(1).
    ''' </summary>
    Private Sub LoadLvwEvents(ByVal ilvwCtr As System.Windows.Forms.ListView, ByVal iIndex As Integer)
		
		Dim lvItm As System.Windows.Forms.ListViewItem
		Dim sText As String
		Dim iAlarm As New KWAlarm
		
		With ilvwCtr
			.BeginUpdate()
			.Items.Clear()
			' Any iIndex other than 8, 9 or 12 matches no case, so the list is left empty after
			' the Clear above.
			Select Case iIndex
				' Indexes 8 and 9 share this base list of codes, in this exact display order.
				Case 8, 9
					sText = gf_GetEventDescriptor(1)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(1))
					
					sText = gf_GetEventDescriptor(18)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(18))
					
					sText = gf_GetEventDescriptor(26)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(26))
					
					sText = gf_GetEventDescriptor(20)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(20))
					
					sText = gf_GetEventDescriptor(17)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(17))
					
					sText = gf_GetEventDescriptor(23)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(23))
					
					sText = gf_GetEventDescriptor(29)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(29))
					
					sText = gf_GetEventDescriptor(58)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(58))
					
					sText = gf_GetEventDescriptor(59)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(59))
					
					sText = gf_GetEventDescriptor(57)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(57))
					
					sText = gf_GetEventDescriptor(54)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(54))
					
					sText = gf_GetEventDescriptor(24)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(24))
					
					sText = gf_GetEventDescriptor(128)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(128))
					
					sText = gf_GetEventDescriptor(3)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(3))
					
					sText = gf_GetEventDescriptor(4)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(4))
					
					sText = gf_GetEventDescriptor(2)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(2))
					
					sText = gf_GetEventDescriptor(16)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(16))
					
					sText = gf_GetEventDescriptor(21)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(21))
					
					sText = gf_GetEventDescriptor(25)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(25))
					
					sText = gf_GetEventDescriptor(22)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(22))
					
					sText = gf_GetEventDescriptor(6)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(6))
					
					sText = gf_GetEventDescriptor(67)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(67))
					
					sText = gf_GetEventDescriptor(68)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(68))
					
					sText = gf_GetEventDescriptor(69)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(69))
					
					sText = gf_GetEventDescriptor(64)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(64))
					
					sText = gf_GetEventDescriptor(65)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(65))
					
					sText = gf_GetEventDescriptor(66)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(66))
					
					sText = gf_GetEventDescriptor(48)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(48))
					
					sText = gf_GetEventDescriptor(49)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(49))
					
					sText = gf_GetEventDescriptor(51)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(51))
					
					' Only index 8 appends these four extra codes after the shared list. Index 9
					' stops at the shared list.
					If iIndex = 8 Then
						sText = gf_GetEventDescriptor(96)
						lvItm = New System.Windows.Forms.ListViewItem(sText)
						.Items.Add(lvItm)
						lvItm.SubItems.Add(CStr(96))
						
						sText = gf_GetEventDescriptor(97)
						lvItm = New System.Windows.Forms.ListViewItem(sText)
						.Items.Add(lvItm)
						lvItm.SubItems.Add(CStr(97))
						
						sText = gf_GetEventDescriptor(112)
						lvItm = New System.Windows.Forms.ListViewItem(sText)
						.Items.Add(lvItm)
						lvItm.SubItems.Add(CStr(112))
						
						sText = gf_GetEventDescriptor(30)
						lvItm = New System.Windows.Forms.ListViewItem(sText)
						.Items.Add(lvItm)
						lvItm.SubItems.Add(CStr(30))
					End If
				' Index 12 uses its own shorter list. It overlaps the 8/9 list, but some codes
				' (e.g. 19, 28) appear only here.
				Case 12
					sText = gf_GetEventDescriptor(23)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(23))
					
					sText = gf_GetEventDescriptor(59)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(59))
					
					sText = gf_GetEventDescriptor(58)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(58))
					
					sText = gf_GetEventDescriptor(112)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(112))
					
					sText = gf_GetEventDescriptor(54)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(54))
					
					sText = gf_GetEventDescriptor(19)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(19))
					
					sText = gf_GetEventDescriptor(57)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(57))
					
					sText = gf_GetEventDescriptor(29)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(29))
					
					sText = gf_GetEventDescriptor(24)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(24))
					
					sText = gf_GetEventDescriptor(28)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(28))
					
					sText = gf_GetEventDescriptor(128)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(128))
					
					sText = gf_GetEventDescriptor(30)
					lvItm = New System.Windows.Forms.ListViewItem(sText)
					.Items.Add(lvItm)
					lvItm.SubItems.Add(CStr(30))
					sText = ""
			End Select
			.EndUpdate()
		End With
	End Sub
	
	
	''' <summary>
	''' The database must open before anything is read. On failure no list view is touched and only
	''' the message box is shown, so the lists keep whatever they held before.
	''' </summary>
	Private Sub LoadLvwsfromDB(ByVal iDBName As String, ByVal ArchiveFlag As Boolean)

		Dim bFlag As Boolean
		Dim stitle As String
		Dim sMsg As String
		Dim dbUsrTRows As DataTable
		Dim dbKeyTRows As DataTable
		' The "all notes" box is re-checked on every load, so the note-comment button starts with
		' the full comment list for the new database.
		ckAllNote.Checked = True
		
		' The two-argument DBini overload is used only when ArchiveFlag is set.
		If Not ArchiveFlag Then
			bFlag = oRptDBMgr.DBini(iDBName)
		Else
            bFlag = oRptDBMgr.DBini(iDBName, True)
        End If
		
		If bFlag Then
            ' One Users table read feeds all four user list views, so they always show the same
            ' rows.
            dbUsrTRows = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, "", False)
			LoadUserLvws(LvwRptUsersUser, dbUsrTRows)
			LoadUserLvws(LvwRptKeysUser, dbUsrTRows)
			LoadUserLvws(LvwNoteUser, dbUsrTRows)
			LoadUserLvws(LvwRptDBUser, dbUsrTRows)

            ' One Keys table read feeds all three key list views. LoadKeyLvws also sets their
            ' column order and headers.
            dbKeyTRows = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "", False)
			LoadKeyLvws(LvwRptTransKey, dbKeyTRows)
			LoadKeyLvws(LvwRptDBKey, dbKeyTRows)
			LoadKeyLvws(LvwNoteKey, dbKeyTRows)
			
			' LoadOtherLvws must stay after LoadNoteLvws, since it closes the manager's connection
			' when it finishes.
			LoadNoteLvws()
			LoadOtherLvws()
			
			' The reservation radio button is shown only when the global ReservationFlag and the
			' database's own DBTestReservationFlag are both true. Every branch leaves RadBtnDBUser
			' checked.
			If ReservationFlag Then
				If oRptDBMgr.DBTestReservationFlag Then
					LoadKeyUserResvLvw()
					RadBtnDBKeyReserv.Visible = True
					RadBtnDBUser.Checked = True
				Else
					RadBtnDBKeyReserv.Visible = False
					GrpRptKeyResv.Visible = False
					RadBtnDBUser.Checked = True
				End If
			Else
				RadBtnDBKeyReserv.Visible = False
				GrpRptKeyResv.Visible = False
				RadBtnDBUser.Checked = True
			End If
		Else
			' The message text comes from global string "2076" and the caption from the
			' application name.
			sMsg = gf_Get_GlobalString("2076")
			stitle = gsAPPLICATION_NAME
            System.Windows.Forms.MessageBox.Show(sMsg, stitle, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
		End If
		
	End Sub
    ''' <summary>
    ''' Each row becomes four columns: the zero-padded id, trimmed fields 1 and 2, and field 25
    ''' as-is. For example, an id of 7 displays as "0007". The column positions (0, 1, 2, 25) are
    ''' fixed, so the table must have at least 26 fields.
    ''' </summary>
    Private Sub LoadUserLvws(ByVal lv As System.Windows.Forms.ListView, ByVal iTable As DataTable)

		Dim dRow As DataRow
		Dim sTexts As String
		Dim lvItm As System.Windows.Forms.ListViewItem
		With lv
			.BeginUpdate()
			.Items.Clear()
			For Each dRow In iTable.Rows
				' VB.Format with "0000" pads to four digits but does not truncate larger numbers,
				' so 12345 stays "12345".
				sTexts = VB.Format(dRow.Item(0), "0000")
				lvItm = New System.Windows.Forms.ListViewItem(sTexts)
				.Items.Add(lvItm)
				
				sTexts = mTrim(CStr(dRow.Item(1)))
				lvItm.SubItems.Add(sTexts)
				
				sTexts = mTrim(CStr(dRow.Item(2)))
				lvItm.SubItems.Add(sTexts)

                sTexts = CStr(dRow.Item(25))
                lvItm.SubItems.Add(sTexts)
            Next dRow
			.EndUpdate()
		End With
		
	End Sub
    ''' <summary>
    ''' The column order depends on KWFlavor. Flavor AB shows field 16 first, then field 1, then the
    ''' padded id. Every other flavor shows the padded id, field 1, then field 16. SetKeyGridHeader
    ''' relabels the first two headers to match.
    ''' </summary>
    Private Sub LoadKeyLvws(ByVal lv As System.Windows.Forms.ListView, ByVal iTable As DataTable)

		Dim dRow As DataRow
		Dim sTexts As String
		Dim lvItm As System.Windows.Forms.ListViewItem
		Dim lvItm2 As System.Windows.Forms.ListViewItem
		With lv
			.BeginUpdate()
			.Items.Clear()
			If KWFlavor = KeyProParams.KW_Flavor.AB Then
				For Each dRow In iTable.Rows
					sTexts = mTrim(CStr(dRow.Item(16)))
					lvItm = New System.Windows.Forms.ListViewItem(sTexts)
					.Items.Add(lvItm)
					
					sTexts = mTrim(CStr(dRow.Item(1)))
					lvItm.SubItems.Add(sTexts)
					
					sTexts = VB.Format(dRow.Item(0), "0000")
					lvItm.SubItems.Add(sTexts)
				Next dRow
			Else
				For Each dRow In iTable.Rows
					sTexts = VB.Format(dRow.Item(0), "0000")
					lvItm2 = New System.Windows.Forms.ListViewItem(sTexts)
					.Items.Add(lvItm2)
					
					sTexts = mTrim(CStr(dRow.Item(1)))
					lvItm2.SubItems.Add(sTexts)
					
					sTexts = mTrim(CStr(dRow.Item(16)))
					lvItm2.SubItems.Add(sTexts)
				Next dRow
			End If
			' These three stock columns are hidden on all three key grids whenever any one key
			' grid is loaded, not just the one passed in.
			ColRTransKeyStock.Width = 0
			ColRNoteStock.Width = 0
			ColRDBStock.Width = 0
			' Headers are set after the rows are filled and before EndUpdate, so the grid repaints
			' once with both the data and the labels.
			SetKeyGridHeader(lv)
			
			.EndUpdate()
		End With
	End Sub
	
    ''' <summary>
    ''' Only LvwRptTransKey, LvwRptDBKey and LvwNoteKey are relabelled, and any other list view
    ''' passed in is left unchanged. Only columns 0 and 1 change: strings "1106"/"2077" for flavor
    ''' AB, otherwise "1173"/"1174", matching the swapped column order in LoadKeyLvws.
    ''' </summary>
    Private Sub SetKeyGridHeader(ByVal lv As System.Windows.Forms.ListView)
		Dim sTexts As String
		
		If KWFlavor = KeyProParams.KW_Flavor.AB Then
			If lv Is LvwRptTransKey Then
				With LvwRptTransKey
					sTexts = gf_Get_GlobalString("1106")
					.Columns.Item(0).Text = sTexts
					sTexts = gf_Get_GlobalString("2077")
					.Columns.Item(1).Text = sTexts
				End With
			End If
			If lv Is LvwRptDBKey Then
				With LvwRptDBKey
					sTexts = gf_Get_GlobalString("1106")
					.Columns.Item(0).Text = sTexts
					sTexts = gf_Get_GlobalString("2077")
					.Columns.Item(1).Text = sTexts
				End With
			End If
			If lv Is LvwNoteKey Then
				With LvwNoteKey
					sTexts = gf_Get_GlobalString("1106")
					.Columns.Item(0).Text = sTexts
					sTexts = gf_Get_GlobalString("2077")
					.Columns.Item(1).Text = sTexts
				End With
			End If
		Else
			If lv Is LvwRptTransKey Then
				With LvwRptTransKey
					sTexts = gf_Get_GlobalString("1173")
					.Columns.Item(0).Text = sTexts
					sTexts = gf_Get_GlobalString("1174")
					.Columns.Item(1).Text = sTexts
				End With
			End If
			If lv Is LvwRptDBKey Then
				With LvwRptDBKey
					sTexts = gf_Get_GlobalString("1173")
					.Columns.Item(0).Text = sTexts
					sTexts = gf_Get_GlobalString("1174")
					.Columns.Item(1).Text = sTexts
				End With
			End If
			If lv Is LvwNoteKey Then
				With LvwNoteKey
					sTexts = gf_Get_GlobalString("1173")
					.Columns.Item(0).Text = sTexts
					sTexts = gf_Get_GlobalString("1174")
					.Columns.Item(1).Text = sTexts
				End With
			End If
		End If
		
	End Sub
    ''' <summary>
    ''' Rebuilds the comment list. With "all notes" checked it first loads every distinct non-empty
    ''' comment. If any notes are checked in lvwRNote, that list is then replaced by the comments
    ''' whose Note1 equals one of the checked notes.
    ''' </summary>
    Private Sub ButLoadNoteComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButLoadNoteComment.Click
		Dim iCount As Integer
		Dim iSQL As String
		Dim iTempSQL As String
		iTempSQL = ""
		If ckAllNote.Checked = True Then
			iSQL = "SELECT distinct Transactions.Comment FROM Transactions WHERE Transactions.Comment<>''"
            LoadCommentLvw(iSQL)
        End If
		With lvwRNote
			' When no note is checked, the comment list keeps the "all notes" result, or its
			' previous contents if that box is clear, and CommentQualify does not run.
			If .CheckedItems.Count > 0 Then
				For iCount = 0 To .Items.Count - 1
					If (.Items(iCount).Checked = True) Then
						If iTempSQL = "" Then
                            ' Single quotes in the note text are doubled so the text stays inside
                            ' the SQL literal. For example, checked notes A and B's build "
                            ' Transactions.Note1='A' OR Transactions.Note1='B''s'".
                            iTempSQL = " Transactions.Note1='" & Replace(.Items(iCount).Text, "'", "''") & "'"
						Else
                            iTempSQL = iTempSQL & " OR Transactions.Note1='" & Replace(.Items(iCount).Text, "'", "''") & "'"
                        End If

                    End If
				Next iCount
				iSQL = "SELECT distinct Transactions.Comment FROM Transactions "
				iSQL = iSQL & " WHERE " & iTempSQL
				LoadCommentLvw(iSQL)
				
				' The search-text filter is applied only on this checked-notes path.
				CommentQualify()
				
			End If
		End With
	End Sub
	''' <summary>
	''' Removes from LvwRComment every comment that does not contain txtRComSearch's trimmed text,
	''' ignoring case. For example, the search "door" keeps "Front Door", because InStr finds "DOOR"
	''' at position 7.
	''' </summary>
	Private Sub CommentQualify()
		
        Dim ilngCurrentRecord As Integer
		Dim iStr As String
		Dim iTempStr As String
		Dim iPos As Integer
		
        ' Both sides are upper-cased, so the match ignores case.
        iStr = VB.UCase(Trim(txtRComSearch.Text))
        With LvwRComment
			.BeginUpdate()
	
            ' Check marks are reused as a removal flag. Any check state the user had set on the
            ' comments is overwritten here.
            For ilngCurrentRecord = 0 To .Items.Count - 1
                iTempStr = VB.UCase(.Items(ilngCurrentRecord).Text)
                iPos = InStr(iTempStr, iStr)
                If iPos = 0 Then
                    .Items(ilngCurrentRecord).Checked = True
                Else
                    .Items(ilngCurrentRecord).Checked = False
                End If
            Next ilngCurrentRecord

            ' The loop bound is read once, so this runs exactly as many times as there were
            ' flagged items. Each RemoveNoteChecked call removes one item, which keeps the count
            ' in step as the list shrinks.
            For ilngCurrentRecord = 0 To .CheckedItems.Count - 1
                RemoveNoteChecked()
            Next ilngCurrentRecord
			.EndUpdate()
		End With
		
	End Sub
    ''' <summary>
    ''' Removes only the first checked item in LvwRComment, then stops. CommentQualify calls it once
    ''' per flagged item.
    ''' </summary>
    Private Sub RemoveNoteChecked()
        Dim ilngCurrentRecord As Integer
        With LvwRComment
            For ilngCurrentRecord = 0 To .Items.Count - 1
                If (.Items(ilngCurrentRecord).Checked) = True Then
                    ' Exit For is needed because removing an item shifts the later indexes while
                    ' the loop bound stays fixed.
                    .Items(ilngCurrentRecord).Remove()
                    Exit For
                End If
            Next ilngCurrentRecord
        End With

    End Sub

    ''' <summary>
    ''' Clears LvwRComment, then adds the trimmed first column of each row that iSQL returns. Both
    ''' the initial load and the note-filtered load come through here.
    ''' </summary>
    Private Sub LoadCommentLvw(ByVal iSQL As String)
        Dim dR As DataRow
        Dim dT As DataTable
        Dim StxT As String
        Dim lvI As System.Windows.Forms.ListViewItem
        With LvwRComment
            .BeginUpdate()
            .Items.Clear()
            dT = oRptDBMgr.GetReportData(iSQL)
            For Each dR In dT.Rows
                StxT = mTrim(CStr(dR.Item(0)))
                lvI = New System.Windows.Forms.ListViewItem(StxT)
                .Items.Add(lvI)
            Next dR
            .EndUpdate()
        End With
    End Sub

	''' <summary>
	''' Same pattern as LoadCommentLvw, but it fills the note list lvwRNote.
	''' </summary>
	Private Sub LoadNoteLvw(ByVal iSQL As String)
		Dim dR As DataRow
		Dim dT As DataTable
		Dim StxT As String
		Dim lvI As System.Windows.Forms.ListViewItem
		With lvwRNote
			.BeginUpdate()
			.Items.Clear()
			dT = oRptDBMgr.GetReportData(iSQL)
			For Each dR In dT.Rows
				StxT = mTrim(CStr(dR.Item(0)))
				lvI = New System.Windows.Forms.ListViewItem(StxT)
				.Items.Add(lvI)
			Next dR
			.EndUpdate()
		End With
    End Sub

    ''' <summary>
    ''' Loads the distinct non-empty notes, then the work orders, then the comments.
    ''' </summary>
    Private Sub LoadNoteLvws()
        Dim dR As DataRow
        Dim dT As DataTable
        Dim StxT As String
        Dim lvI As System.Windows.Forms.ListViewItem
        Dim iSQL As String
        iSQL = "SELECT distinct Transactions.Note1 FROM Transactions "
        iSQL = iSQL & "WHERE Transactions.Note1<>''"
        LoadNoteLvw(iSQL)

        With lvwRWorkOrder
            .BeginUpdate()
            .Items.Clear()
            iSQL = "SELECT distinct Transactions.WorkOrderNum FROM Transactions "
            ' Work-order numbers stored as '0' are excluded along with empty ones.
            iSQL = iSQL & "WHERE Transactions.WorkOrderNum<>'0' AND Transactions.WorkOrderNum<>''"
            dT = oRptDBMgr.GetReportData(iSQL)
            For Each dR In dT.Rows
                StxT = mTrim(CStr(dR.Item(0)))
                lvI = New System.Windows.Forms.ListViewItem(StxT)
                .Items.Add(lvI)
            Next dR
            .EndUpdate()
        End With

        ' The SQL Server query has no DISTINCT and uses "not like ''", so a repeated comment can
        ' appear more than once there. The other branch returns each comment once.
        If SQLServerFlag Then
            iSQL = "SELECT Transactions.Comment FROM Transactions "
            iSQL = iSQL & "WHERE Transactions.comment not like ''"
        Else
            iSQL = "SELECT distinct Transactions.Comment FROM Transactions "
            iSQL = iSQL & "WHERE Transactions.comment<>''"
        End If
		LoadCommentLvw(iSQL)
	End Sub
    ''' <summary>
    ''' Fills the group, time-zone, key-ring-name and key-ring-key lists, then closes the manager's
    ''' connection, so it must be the last loader in a refresh.
    ''' </summary>
    Private Sub LoadOtherLvws()
        Dim dR As DataRow
        Dim sTxT As String
        Dim sSQL As String
        Dim dT As DataTable
        Dim s1, s2, s4 As String
        Dim lvI1 As System.Windows.Forms.ListViewItem
        Dim lvI2 As System.Windows.Forms.ListViewItem
        Dim lvI3 As System.Windows.Forms.ListViewItem
        Dim lvi4 As System.Windows.Forms.ListViewItem

        With lvwRGroups
            .BeginUpdate()
            .Items.Clear()

            ' Group ids are padded to three digits, so 5 shows as "005".
            dT = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Groups, "", False)
            For Each dR In dT.Rows
                s1 = VB.Format(dR.Item(0), "000")
                lvI1 = New System.Windows.Forms.ListViewItem(s1)
                .Items.Add(lvI1)

                sTxT = mTrim(CStr(dR.Item(1)))
                lvI1.SubItems.Add(sTxT)

            Next dR
            .EndUpdate()
        End With

        With lvwRTZ
            .BeginUpdate()
            .Items.Clear()
            ' A fixed "00" row labelled with global string "2214" always heads the time-zone list,
            ' before the database rows. Those rows are padded to two digits, so 5 shows as "05".
            s4 = "00"
            lvI1 = New System.Windows.Forms.ListViewItem(s4)
            .Items.Add(lvI1)
            s4 = gf_Get_GlobalString("2214")
            lvI1.SubItems.Add(s4)
            dT = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.TZs, "", False)
            For Each dR In dT.Rows
                s4 = VB.Format(dR.Item(0), "00")
                lvi4 = New System.Windows.Forms.ListViewItem(s4)
                .Items.Add(lvi4)

                sTxT = mTrim(CStr(dR.Item(1)))
                lvi4.SubItems.Add(sTxT)

            Next dR
            .EndUpdate()
        End With

        With lvwIndKey
            .BeginUpdate()
            .Items.Clear()

            ' Key-ring-name ids are padded to four digits, like user ids.
            dT = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.KeyRingName, "", False)
            For Each dR In dT.Rows
                s2 = VB.Format(dR.Item(0), "0000")
                lvI2 = New System.Windows.Forms.ListViewItem(s2)
                .Items.Add(lvI2)

                sTxT = mTrim(CStr(dR.Item(1)))
                lvI2.SubItems.Add(sTxT)

            Next dR
            .EndUpdate()
        End With


        With lvwKeyRing
            .BeginUpdate()
            .Items.Clear()

            sSQL = "SELECT distinct KeyRingKeys.KRKeyName FROM KeyRingKeys"
            dT = oRptDBMgr.GetReportData(sSQL)
            For Each dR In dT.Rows
                sTxT = mTrim(CStr(dR.Item(0)))
                ' Key names that are blank after trimming are skipped, so the key-ring list has no
                ' empty rows.
                If sTxT <> "" Then

                    lvI3 = New System.Windows.Forms.ListViewItem(sTxT)
                    .Items.Add(lvI3)
                End If
            Next dR
            .EndUpdate()
        End With

        ' Every database read in the LoadLvwsfromDB refresh has finished by this point.
        oRptDBMgr.cnnClose()

    End Sub
    Private Sub CkRpt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkArchiveRpt.CheckedChanged
        ' Set to unselect first archive db in combbox
        CombArchDB.SelectedIndex = -1
        ' Nothing else changes unless a transaction database is selected in CombTransDB.
        If CombTransDB.SelectedIndex > -1 Then
            ' Start Loading from an archive db
            If CkArchiveRpt.Checked Then
                lbArch.Visible = True
                CombArchDB.Visible = True
                ' While archive mode is on, the live-key controls are disabled through
                ' LivekeyEnable(False). The data is not reloaded here, and the archive list shows
                ' no selection until one is chosen.
                LivekeyEnable(False)
            Else
                lbArch.Visible = False
                CombArchDB.Visible = False
                LivekeyEnable(True)
                ' Choose from a normal db
                If CombTransDB.SelectedIndex > -1 Then
                    ' Leaving archive mode points the manager back at MainRptDBPath and reloads
                    ' every list from the selected live database. It then calls Clearcontrols.
                    oRptDBMgr.init(MainRptDBPath)
                    LoadLvwsfromDB(CombTransDB.Text, False)
                    Clearcontrols()
                End If
            End If

        End If
    End Sub
    End Class
