' Sets the captions of the admin form's menus, tabs, list view column headers, labels and buttons
' from the KeyPro.KeyPro string resources for the current culture, and adds a few small form
' handlers. The form's Load handler calls Globalize once. Globalize picks different key captions
' when KWFlavor is AB. It reads the note and reservation feature flags from a freshly initialised
' config object to work out which optional main tabs exist and where they sit. loadGlobStrings
' fills shared yes/no, SKR and key-count strings through gf_Get_GlobalString. The rest swallows
' Enter in three name boxes, opens and tracks the import window, repaints lists on mouse entry,
' sorts list view items by one column, and declares the function-request enum and its delegates.
Option Strict Off
Option Explicit On

Imports System.Globalization

Partial Public Class frmMainDB
	Inherits System.Windows.Forms.Form
	'=====================================================================================
	'= main form for admin and management operations.
	'=====================================================================================
	'= Function:
	' Administration and management Interface
	Private Sub Globalize()
		' i and j hold the main-tab indexes of the optional Notes and Reservation tabs. Both start
		' at 0 and are read only under the same feature flags that set them.
		Dim i As Integer
		Dim j As Integer
		' The resources are looked up by base name in the assembly that holds frmDBUserInt. Each
		' GetString with CurrentCulture falls back through parent cultures to the neutral
		' resources, and returns Nothing when no level has the key.
		Dim rm As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmDBUserInt).Module.Assembly)

        ' The config object is initialised here, before its KeyPro_Info feature flags are read
        ' further down to decide which optional tabs get captions.
        Dim KP3Config As New KeyPro_ConfigMgr
        KP3Config.Init()

		'Globalize Menus
		MenuItem1.Text = rm.GetString("1137", System.Globalization.CultureInfo.CurrentCulture)
		MenuDBBackup.Text = rm.GetString("1138", System.Globalization.CultureInfo.CurrentCulture)
		MenuDBRestore.Text = rm.GetString("1139", System.Globalization.CultureInfo.CurrentCulture)
		MenuDBArchive.Text = rm.GetString("1140", System.Globalization.CultureInfo.CurrentCulture)
		MenuItem2.Text = rm.GetString("1141", System.Globalization.CultureInfo.CurrentCulture)
		MenuBioRestore.Text = rm.GetString("1142", System.Globalization.CultureInfo.CurrentCulture)
		MenuItem6.Text = rm.GetString("1143", System.Globalization.CultureInfo.CurrentCulture)
		MenuImport.Text = rm.GetString("1144", System.Globalization.CultureInfo.CurrentCulture)
		MenuItem3.Text = rm.GetString("3020", System.Globalization.CultureInfo.CurrentCulture)

        ' Tab indexes 0 to 3 are the four fixed main tabs. The optional Notes and Reservation tabs
        ' come after them and are captioned at the end once their indexes are known.
        DBMainTab.TabPages.Item(0).Text = rm.GetString("1145", System.Globalization.CultureInfo.CurrentCulture)
        DBMainTab.TabPages.Item(1).Text = rm.GetString("1146", System.Globalization.CultureInfo.CurrentCulture)
        DBMainTab.TabPages.Item(2).Text = rm.GetString("1147", System.Globalization.CultureInfo.CurrentCulture)
        DBMainTab.TabPages.Item(3).Text = rm.GetString("1148", System.Globalization.CultureInfo.CurrentCulture)

        ' Each column header goes through the VB Trim first and then TrimEnd. Because Trim turns a
        ' missing (Nothing) resource into an empty string, a missing key gives a blank header
        ' rather than a NullReferenceException from TrimEnd.
        Dim tmpString As String = CStr(rm.GetString("1149", System.Globalization.CultureInfo.CurrentCulture))
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(0).Text = tmpString
        tmpString = rm.GetString("1150", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(1).Text = tmpString
        tmpString = rm.GetString("1151", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(2).Text = tmpString
        tmpString = rm.GetString("1152", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(3).Text = tmpString
        tmpString = rm.GetString("1153", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(4).Text = tmpString
        ' Column 5 takes its caption from key 1028, outside the 1149 to 1163 run used by the other
        ' user columns, so renumbering that run leaves this header unchanged.
        tmpString = rm.GetString("1028", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(5).Text = tmpString
        tmpString = rm.GetString("1155", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(6).Text = tmpString
        tmpString = rm.GetString("1156", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(7).Text = tmpString
        tmpString = rm.GetString("1157", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(8).Text = tmpString
        tmpString = rm.GetString("1158", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(9).Text = tmpString
        tmpString = rm.GetString("1159", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(10).Text = tmpString
        tmpString = rm.GetString("1160", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(11).Text = tmpString
        tmpString = rm.GetString("1161", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(12).Text = tmpString
        tmpString = rm.GetString("1162", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(13).Text = tmpString
        tmpString = rm.GetString("1163", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwUser.Columns.Item(14).Text = tmpString

        ' The buttons and Label5 are assigned without trimming, so they keep any leading or
        ' trailing spaces in the resource text.
        CmdAdd.Text = rm.GetString("1164", System.Globalization.CultureInfo.CurrentCulture)
        cmdGetDB.Text = rm.GetString("1165", System.Globalization.CultureInfo.CurrentCulture)
        cmdSendDB.Text = rm.GetString("1166", System.Globalization.CultureInfo.CurrentCulture)
        CmdSyncDB.Text = rm.GetString("1167", System.Globalization.CultureInfo.CurrentCulture)
        Label5.Text = rm.GetString("1168", System.Globalization.CultureInfo.CurrentCulture)

		' For the AB flavor, the first two key columns use keys 1104 and 1105. Every other flavor
		' uses 1169 and 1170. Columns 2 and 3 of LvwKeys get no caption here under either flavor.
		If KWFlavor = KeyProParams.KW_Flavor.AB Then

            tmpString = rm.GetString("1104", System.Globalization.CultureInfo.CurrentCulture)
			tmpString = Trim(tmpString)
			tmpString = tmpString.TrimEnd
			LvwKeys.Columns.Item(0).Text = tmpString
            tmpString = rm.GetString("1105", System.Globalization.CultureInfo.CurrentCulture)
			tmpString = Trim(tmpString)
			tmpString = tmpString.TrimEnd
			LvwKeys.Columns.Item(1).Text = tmpString
		Else

            tmpString = rm.GetString("1169", System.Globalization.CultureInfo.CurrentCulture)
			tmpString = Trim(tmpString)
			tmpString = tmpString.TrimEnd
			LvwKeys.Columns.Item(0).Text = tmpString
            tmpString = rm.GetString("1170", System.Globalization.CultureInfo.CurrentCulture)
			tmpString = Trim(tmpString)
			tmpString = tmpString.TrimEnd
			LvwKeys.Columns.Item(1).Text = tmpString
		End If

        ' Key columns 4 and 5 use the same captions whatever the flavor.
        tmpString = rm.GetString("1171", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		LvwKeys.Columns.Item(4).Text = tmpString
        tmpString = rm.GetString("1172", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		LvwKeys.Columns.Item(5).Text = tmpString

		' The key number and key name edit labels follow the same flavor split as the first two
		' key columns, so each label matches its column header.
		If KWFlavor = KeyProParams.KW_Flavor.AB Then
            LbKeyNo.Text = rm.GetString("1106", System.Globalization.CultureInfo.CurrentCulture)
            LBKeyName.Text = rm.GetString("1107", System.Globalization.CultureInfo.CurrentCulture)
		Else
            LbKeyNo.Text = rm.GetString("1173", System.Globalization.CultureInfo.CurrentCulture)
            LBKeyName.Text = rm.GetString("1174", System.Globalization.CultureInfo.CurrentCulture)
		End If

        Single_rad.Text = rm.GetString("1175", System.Globalization.CultureInfo.CurrentCulture)
        Dual_rad.Text = rm.GetString("1176", System.Globalization.CultureInfo.CurrentCulture)
        Trip_rad.Text = rm.GetString("1177", System.Globalization.CultureInfo.CurrentCulture)
        SKR_Cb.Text = rm.GetString("1178", System.Globalization.CultureInfo.CurrentCulture)
        GroupBox1.Text = rm.GetString("1179", System.Globalization.CultureInfo.CurrentCulture)
        SKR_Gb.Text = rm.GetString("1180", System.Globalization.CultureInfo.CurrentCulture)

        BtnKeyCancel.Text = rm.GetString("1181", System.Globalization.CultureInfo.CurrentCulture)
        BtnKeyUpdate.Text = rm.GetString("1182", System.Globalization.CultureInfo.CurrentCulture)

        ' The first two key-info sub-tabs are always captioned. The third is captioned only when
        ' the flavor is not AB, so the AB path never touches Item(2), while other flavors need
        ' that tab to exist or Item(2) throws.
        tmpString = rm.GetString("1183", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		KeyInfo_TabCtrl.TabPages.Item(0).Text = tmpString
        tmpString = rm.GetString("1184", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		KeyInfo_TabCtrl.TabPages.Item(1).Text = tmpString
		If KWFlavor <> KeyProParams.KW_Flavor.AB Then
            tmpString = rm.GetString("1185", System.Globalization.CultureInfo.CurrentCulture)
			tmpString = Trim(tmpString)
			tmpString = tmpString.TrimEnd
			KeyInfo_TabCtrl.TabPages.Item(2).Text = tmpString
		End If

        lbKeyRing.Text = rm.GetString("1187", System.Globalization.CultureInfo.CurrentCulture)
        Label4.Text = rm.GetString("1188", System.Globalization.CultureInfo.CurrentCulture)
        BtnUpdateKR.Text = rm.GetString("1189", System.Globalization.CultureInfo.CurrentCulture)
        BtnRemoveKRKey.Text = rm.GetString("1190", System.Globalization.CultureInfo.CurrentCulture)
        BtnAddKRKey.Text = rm.GetString("1191", System.Globalization.CultureInfo.CurrentCulture)
        BtnKRSave.Text = rm.GetString("1192", System.Globalization.CultureInfo.CurrentCulture)

        ' The three authorization column headers and the three edit labels below them read the
        ' same keys 1193 to 1195, so each header matches its field label.
        tmpString = rm.GetString("1193", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		LvwAuthrization.Columns.Item(0).Text = tmpString
        tmpString = rm.GetString("1194", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		LvwAuthrization.Columns.Item(1).Text = tmpString
        tmpString = rm.GetString("1195", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		LvwAuthrization.Columns.Item(2).Text = tmpString

        Label7.Text = rm.GetString("1193", System.Globalization.CultureInfo.CurrentCulture)
        Label8.Text = rm.GetString("1194", System.Globalization.CultureInfo.CurrentCulture)
        Label9.Text = rm.GetString("1195", System.Globalization.CultureInfo.CurrentCulture)

        ' The key-authorization buttons and the reason buttons further down share keys 1196 and
        ' 1198, and the reason update button shares 1182 with BtnKeyUpdate.
        ButKeyAuthNew.Text = rm.GetString("1196", System.Globalization.CultureInfo.CurrentCulture)
        ButKeyAuthSave.Text = rm.GetString("1197", System.Globalization.CultureInfo.CurrentCulture)
        ButKeyAuthDelete.Text = rm.GetString("1198", System.Globalization.CultureInfo.CurrentCulture)


        ' Key 1221 captions both the first reason column and the reason number label from one
        ' trimmed string. LbTZ also reads it later, untrimmed.
        tmpString = rm.GetString("1221", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		LvwReason.Columns.Item(0).Text = tmpString
		LbreasonNo.Text = tmpString

        ' Key 2750 captions the second reason column and, when the note feature is on, the Notes
        ' main tab at the end.
        tmpString = rm.GetString("2750", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		LvwReason.Columns.Item(1).Text = tmpString

        ' Label6 is set from key 2062 without trimming.
        Label6.Text = rm.GetString("2062", System.Globalization.CultureInfo.CurrentCulture)

        ButReasonAdd.Text = rm.GetString("1196", System.Globalization.CultureInfo.CurrentCulture)
        ButReasonUpdate.Text = rm.GetString("1182", System.Globalization.CultureInfo.CurrentCulture)
        ButReasonDelete.Text = rm.GetString("1198", System.Globalization.CultureInfo.CurrentCulture)

        ' Group list columns use keys 1200 and 1201.
        tmpString = rm.GetString("1200", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwGroups.Columns.Item(0).Text = tmpString
        tmpString = rm.GetString("1201", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwGroups.Columns.Item(1).Text = tmpString
        ' lvwKeyList and lvwAvKeys get identical headers from one trimmed string for each column,
        ' so the two key lists in the group tab always carry the same captions.
        tmpString = rm.GetString("1202", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwKeyList.Columns.Item(0).Text = tmpString
        lvwAvKeys.Columns.Item(0).Text = tmpString
        tmpString = rm.GetString("1203", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwKeyList.Columns.Item(1).Text = tmpString
        lvwAvKeys.Columns.Item(1).Text = tmpString

        ' The group labels, buttons and group box are assigned without trimming. Label10 uses key
        ' 3103, apart from the 1204 to 1212 run.
        lbGroup.Text = rm.GetString("1204", System.Globalization.CultureInfo.CurrentCulture)
        Label1.Text = rm.GetString("1205", System.Globalization.CultureInfo.CurrentCulture)
        Label2.Text = rm.GetString("1206", System.Globalization.CultureInfo.CurrentCulture)
        Label3.Text = rm.GetString("1207", System.Globalization.CultureInfo.CurrentCulture)
        cmdGrpNew.Text = rm.GetString("1208", System.Globalization.CultureInfo.CurrentCulture)
        cmdGrpDelete.Text = rm.GetString("1209", System.Globalization.CultureInfo.CurrentCulture)
        CmdGrpSave.Text = rm.GetString("1210", System.Globalization.CultureInfo.CurrentCulture)
        BtnGrpCancel.Text = rm.GetString("1211", System.Globalization.CultureInfo.CurrentCulture)
        GrpBoxGrp.Text = rm.GetString("1212", System.Globalization.CultureInfo.CurrentCulture)
        Label10.Text = rm.GetString("3103", System.Globalization.CultureInfo.CurrentCulture)

        ' Time zone columns 0 to 3 and column 6 are captioned. Columns 4 and 5 are left as they
        ' are.
        tmpString = rm.GetString("1213", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTZs.Columns.Item(0).Text = tmpString
        tmpString = rm.GetString("1214", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTZs.Columns.Item(1).Text = tmpString
        tmpString = rm.GetString("1215", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTZs.Columns.Item(2).Text = tmpString
        tmpString = rm.GetString("1216", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTZs.Columns.Item(3).Text = tmpString
        ' Key 2600 is used twice: trimmed for column 6 and untrimmed for TimeLimitFrame, so
        ' padding in the resource would show only on the frame.
        tmpString = rm.GetString("2600", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTZs.Columns.Item(6).Text = tmpString

        TimeLimitFrame.Text = rm.GetString("2600", System.Globalization.CultureInfo.CurrentCulture)
        ' Time detail list columns use keys 1217 to 1219.
        tmpString = rm.GetString("1217", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTDs.Columns.Item(0).Text = tmpString
        tmpString = rm.GetString("1218", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTDs.Columns.Item(1).Text = tmpString
        tmpString = rm.GetString("1219", System.Globalization.CultureInfo.CurrentCulture)
		tmpString = Trim(tmpString)
		tmpString = tmpString.TrimEnd
		lvwTDs.Columns.Item(2).Text = tmpString
        ' LbTZ reads key 1221, the same one used for the reason number caption, without trimming.
        grpBoxTZ.Text = rm.GetString("1220", System.Globalization.CultureInfo.CurrentCulture)
        LbTZ.Text = rm.GetString("1221", System.Globalization.CultureInfo.CurrentCulture)
        lbtzName.Text = rm.GetString("1222", System.Globalization.CultureInfo.CurrentCulture)
        ckTD.Text = rm.GetString("1223", System.Globalization.CultureInfo.CurrentCulture)
        lbStartTime.Text = rm.GetString("1224", System.Globalization.CultureInfo.CurrentCulture)
        lbEndTime.Text = rm.GetString("1225", System.Globalization.CultureInfo.CurrentCulture)
        ' The time zone buttons use keys 1226 to 1229, which the reservation buttons reuse further
        ' down.
        CmdTZNew.Text = rm.GetString("1226", System.Globalization.CultureInfo.CurrentCulture)
        cmdTZSave.Text = rm.GetString("1227", System.Globalization.CultureInfo.CurrentCulture)
        CmdTZDel.Text = rm.GetString("1228", System.Globalization.CultureInfo.CurrentCulture)
        CmdCancel.Text = rm.GetString("1229", System.Globalization.CultureInfo.CurrentCulture)
        SyncAllCB.Text = rm.GetString("2601", System.Globalization.CultureInfo.CurrentCulture)

        ' tmpstr is a separate buffer from here on. It carries the KeyNote_Cb caption and then the
        ' reservation column headers.
        Dim tmpstr As String
        tmpstr = rm.GetString("3315", System.Globalization.CultureInfo.CurrentCulture)

        KeyNote_Cb.Text = tmpstr

        ' Worked example: with notes and reservations both on, i = 4 and j = 5. With only
        ' reservations on, j = 4. With only notes on, i = 4 and j stays 0 but is not read. This
        ' places the optional tabs right after the four fixed ones, with Notes before Reservations
        ' when both are present.
        If KP3Config.KeyPro_Info.mNote_Feature Then
            i = 4
        End If

        If KP3Config.KeyPro_Info.mReservation_Feature Then
            If KP3Config.KeyPro_Info.mNote_Feature Then
                j = 5
            Else
                j = 4
            End If

        End If

        ' The reservation captions are set only when the reservation feature is on, so the
        ' reservation controls are touched only in that case.
        If KP3Config.KeyPro_Info.mReservation_Feature Then
            ' The tab at index j receives the same key 3700 text as lbreservation7.
            DBMainTab.TabPages.Item(j).Text = rm.GetString("3700", System.Globalization.CultureInfo.CurrentCulture)
            lbreservation7.Text = rm.GetString("3700", System.Globalization.CultureInfo.CurrentCulture)
            ' ButRCancel, ButRSave and ButRDel reuse keys 1229, 1227 and 1228 from the time zone
            ' Cancel, Save and Delete buttons.
            ButRNew.Text = rm.GetString("3715", System.Globalization.CultureInfo.CurrentCulture)
            ButRCancel.Text = rm.GetString("1229", System.Globalization.CultureInfo.CurrentCulture)
            ButRSave.Text = rm.GetString("1227", System.Globalization.CultureInfo.CurrentCulture)
            ButRDel.Text = rm.GetString("1228", System.Globalization.CultureInfo.CurrentCulture)


            ' Reservation columns 1 to 4 and 6 are captioned. Columns 0 and 5 keep their designer
            ' text.
            With LvwReservations
                ' Keys 0606 and 0607 are looked up with their leading zero, as written. The same
                ' two keys return further down for several reservation labels.
                tmpstr = rm.GetString("0606", System.Globalization.CultureInfo.CurrentCulture)
                tmpstr = Trim(tmpstr)
                tmpstr = tmpstr.TrimEnd
                .Columns.Item(1).Text = tmpstr
                tmpstr = rm.GetString("0607", System.Globalization.CultureInfo.CurrentCulture)
                tmpstr = Trim(tmpstr)
                tmpstr = tmpstr.TrimEnd
                .Columns.Item(2).Text = tmpstr
                tmpstr = rm.GetString("3716", System.Globalization.CultureInfo.CurrentCulture)
                tmpstr = Trim(tmpstr)
                tmpstr = tmpstr.TrimEnd
                .Columns.Item(3).Text = tmpstr
                tmpstr = rm.GetString("3717", System.Globalization.CultureInfo.CurrentCulture)
                tmpstr = Trim(tmpstr)
                tmpstr = tmpstr.TrimEnd
                .Columns.Item(4).Text = tmpstr
                tmpstr = rm.GetString("3718", System.Globalization.CultureInfo.CurrentCulture)
                tmpstr = Trim(tmpstr)
                tmpstr = tmpstr.TrimEnd
                .Columns.Item(6).Text = tmpstr

            End With

            ' These labels use only the VB Trim, which also removes leading and trailing spaces
            ' and turns a missing resource into an empty string.
            LbReservation3.Text = Trim(rm.GetString("3717", System.Globalization.CultureInfo.CurrentCulture))
            lbreservation4.Text = Trim(rm.GetString("3718", System.Globalization.CultureInfo.CurrentCulture))
            lbR6.Text = Trim(rm.GetString("3719", System.Globalization.CultureInfo.CurrentCulture))

            ' LbR1 to LbR5 take the 0606, 0607 and 3717/3718 texts in a different order from the
            ' columns. LbR4 uses key 1255 and LbR3 uses 3718.
            LbR1.Text = Trim(rm.GetString("0606", System.Globalization.CultureInfo.CurrentCulture))
            LbR2.Text = Trim(rm.GetString("0607", System.Globalization.CultureInfo.CurrentCulture))
            LbR4.Text = Trim(rm.GetString("1255", System.Globalization.CultureInfo.CurrentCulture))
            lbR5.Text = Trim(rm.GetString("3717", System.Globalization.CultureInfo.CurrentCulture))
            LbR3.Text = Trim(rm.GetString("3718", System.Globalization.CultureInfo.CurrentCulture))
            CkRSelect.Text = Trim(rm.GetString("3720", System.Globalization.CultureInfo.CurrentCulture))
            lbReservation1.Text = Trim(rm.GetString("0606", System.Globalization.CultureInfo.CurrentCulture))
            lbReservation2.Text = Trim(rm.GetString("0607", System.Globalization.CultureInfo.CurrentCulture))
            ' The user and key selection labels reuse keys 0607 and 0606, in the opposite order
            ' from LbR1 and LbR2.
            LbRUserselect.Text = Trim(rm.GetString("0607", System.Globalization.CultureInfo.CurrentCulture))
            LbRKeyselect.Text = Trim(rm.GetString("0606", System.Globalization.CultureInfo.CurrentCulture))
            LbRNoResv.Text = Trim(rm.GetString("3741", System.Globalization.CultureInfo.CurrentCulture))

        End If

        ' The Notes tab sits at index i, which the note flag check above set to 4. It gets the key
        ' 2750 text that also heads the second reason column.
        If KP3Config.KeyPro_Info.mNote_Feature Then
            DBMainTab.TabPages.Item(i).Text = rm.GetString("2750", System.Globalization.CultureInfo.CurrentCulture)
        End If

	End Sub

	''' <summary>
	''' Fills the shared yes/no, SKR and single/dual/triple key strings through gf_Get_GlobalString.
	''' Init calls it before the lists are filled.
	''' </summary>
	Private Sub loadGlobStrings()
        YesString = gf_Get_GlobalString("2502")
        NoString = gf_Get_GlobalString("2503")
        SKRstring1 = gf_Get_GlobalString("1378")
        SKRstring2 = gf_Get_GlobalString("1379")
        SKRstring3 = gf_Get_GlobalString("1380")
        SKRstring4 = gf_Get_GlobalString("1381")
        SKRstring5 = gf_Get_GlobalString("1382")
        KeySingle = gf_Get_GlobalString("1383")
        KeyDuel = gf_Get_GlobalString("1384")
        KeyTriple = gf_Get_GlobalString("1385")
    End Sub

	''' <summary>
	''' Globalize runs once per form load, so a culture change after the form is loaded does not
	''' update the captions already set.
	''' </summary>
	Private Sub frmMainDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Globalize()
	End Sub

	Private Sub txtKeyName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKeyName.KeyPress
		' Character code 13 (Enter) is marked handled so the key name box takes no further action
		' on it. Every other key passes through unhandled.
		If Asc(e.KeyChar) <> 13 Then
			e.Handled = False
		Else
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' Same Enter handling as the key name box, for the group name box.
	''' </summary>
	Private Sub txtGrpName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGrpName.KeyPress
		If Asc(e.KeyChar) <> 13 Then
			e.Handled = False
		Else
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' Same Enter handling as the key name box, for the time zone name box.
	''' </summary>
	Private Sub txtTZName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTZName.KeyPress
		If Asc(e.KeyChar) <> 13 Then
			e.Handled = False
		Else
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' When the user edit form raises NextNewUserID, its user ID box is filled from GetNewUserID.
	''' </summary>
	Private Sub frmUserEdit_NextNewUserID() Handles frmUserEdit.NextNewUserID
		frmUserEdit.txtUserID.Text = GetNewUserID()
	End Sub

	''' <summary>
	''' An existing import window is reused, and a new one is created only when none is held. Init
	''' runs on every menu click, even for a reused window, before the window is shown.
	''' </summary>
	Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
		If frmUserImportCard Is Nothing Then
			frmUserImportCard = New KPImportMain
		End If
		frmUserImportCard.Init()
		frmUserImportCard.Show()
	End Sub

	''' <summary>
	''' The user grid is refreshed only when the import saved into the database named by GUIDBName.
	''' Imports into any other database leave the grid as it is.
	''' </summary>
	Private Sub frmUserImportCard_AfterSave(ByVal iDBName As String) Handles frmUserImportCard.AfterSave
		If iDBName = GUIDBName Then
			'Refresh Screen
			RefreshUserGrid()
		End If

	End Sub

	''' <summary>
	''' Clearing the reference when the import window reports done makes the next menu click build a
	''' fresh window instead of reusing a finished one.
	''' </summary>
	Private Sub frmUserImportCard_done() Handles frmUserImportCard.done
		frmUserImportCard = Nothing
	End Sub
	''' <summary>
	''' Each list view repaints itself when the mouse enters it.
	''' </summary>
	Private Sub lvwUser_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwUser.MouseEnter
		lvwUser.Refresh()
	End Sub

	Private Sub lvwKeys_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvwKeys.MouseEnter
		LvwKeys.Refresh()
	End Sub

	Private Sub lvwGroups_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwGroups.MouseEnter
		lvwGroups.Refresh()
	End Sub

	Private Sub lvwTZs_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTZs.MouseEnter
		lvwTZs.Refresh()
	End Sub

	Private Sub lvwTDs_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTDs.MouseEnter
		lvwTDs.Refresh()
	End Sub

#Region "Sorting"
	''' <summary>
	''' Compares two ListViewItems by the text of the subitem at index col, using String.Compare.
	''' The no-argument and one-argument constructors leave AcendingSort False, so those give
	''' descending order. Example: with col 1 and subitem texts "A" and "B", ascending returns a
	''' negative value (A first), and descending swaps the arguments and returns a positive one.
	''' </summary>
	Class ListViewItemComparer
		Implements IComparer

		Private col As Integer
		Private AcendingSort As Boolean
		Public Sub New()
			col = 0
		End Sub
		Public Sub New(ByVal column As Integer)
			col = column
		End Sub
		Public Sub New(ByVal column As Integer, ByVal iFlag As Boolean)
			col = column
			AcendingSort = iFlag
		End Sub
		''' <summary>
		''' Both arguments must be ListViewItems with at least col + 1 subitems. Any other object
		''' fails the CType cast, and too few subitems throws on the SubItems index.
		''' </summary>
		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
			If AcendingSort Then
				Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
			Else
				Return String.Compare(CType(y, ListViewItem).SubItems(col).Text, CType(x, ListViewItem).SubItems(col).Text)
			End If
		End Function
	End Class
#End Region

	''' <summary>
	''' Signature for requests that carry one of the frmDB_FunctionsReq operations together with a
	''' KW name string.
	''' </summary>
	Public Delegate Sub ReqKWFunctStartEventHandler(ByVal FunctionType As frmDB_FunctionsReq, ByVal KWName As String)
	''' <summary>
	''' The members are numbered from 1, so a value of 0 matches no defined request.
	''' </summary>
	Public Enum frmDB_FunctionsReq
		UploadDB = 1
		DownLoadDB = 2
		SyncDB = 3
		SyncAllKWSystems = 4
	End Enum


	''' <summary>
	''' Signature for a completion notice that carries no data.
	''' </summary>
	Public Delegate Sub DoneEventHandler()

End Class
