' Shows the configured keywords as a checkable list with the active keyword pre-checked, and
' reports the choice through events. Init loads the keywords from KeyPro_ConfigMgr, fills the list
' and then blocks in ShowDialog, so callers must subscribe to UserOK_Cmd and UserCancel_Cmd first.
' On OK the checked names are packed from the front of KWList and passed out with the event.
Option Strict Off
Option Explicit On 
Public Class frmMultipleKWSelector
	Inherits System.Windows.Forms.Form
       ''' <summary>
       ''' Holds 201 entries (indices 0 to 200); after OK the selected names fill the lowest indices
       ''' and every later slot is an empty string.
       ''' </summary>
       Public KWList(200) As String
	Private KW_ConfigMgr As KeyPro_ConfigMgr
	
       Public Event UserCancel_Cmd()
       Public Event UserOK_Cmd(ByVal KW_List() As String)

       Sub Init(ByVal ActiveKW As String)
           KW_ConfigMgr = New KeyPro_ConfigMgr
           KW_ConfigMgr.Init()

           ' With no configured keywords the list is left as it is, and the dialog still opens.
           If KW_ConfigMgr.mTotalKWCount > 0 Then
               lvwDatabaseName.BeginUpdate()
               lvwDatabaseName.Items.Clear()

               Dim i As Integer
               For i = 0 To KW_ConfigMgr.mTotalKWCount - 1
                   Dim lvwTmp As New ListViewItem(KW_ConfigMgr.mKW_List(i))

                   ' Every entry equal to ActiveKW gets checked, so duplicates would all start
                   ' selected.
                   If KW_ConfigMgr.mKW_List(i) = ActiveKW Then
                       lvwDatabaseName.Items.Add(lvwTmp)
                       Dim index As Integer
                       index = lvwDatabaseName.Items.Count - 1
                       lvwDatabaseName.Items(index).Checked = True
                   Else
                       lvwDatabaseName.Items.Add(lvwTmp)
                   End If

               Next i
           End If

           ShowDialog()
       End Sub
	Private Sub OK_Cmd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Cmd.Click

		Dim i As Integer
		Dim TmpIndex As Integer
           ' Clearing first stops names from an earlier OK from surviving past the new selection;
           ' three checked items fill indices 0 to 2, and index 3 onward stays empty.
           Call clearKWList()
           TmpIndex = 0
           For i = 0 To lvwDatabaseName.Items.Count - 1
               If (lvwDatabaseName.Items(i).Checked = True) Then
                   KWList(TmpIndex) = lvwDatabaseName.Items(i).Text
                   TmpIndex = TmpIndex + 1
               End If
           Next
           RaiseEvent UserOK_Cmd(KWList)
	End Sub
	
	Private Sub Cancel_Cmd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Cmd.Click
		' Only the event is raised; the form is not closed here.
		RaiseEvent UserCancel_Cmd()
	End Sub
	
	Private Sub clearKWList()
		Dim i As Integer
		For i = 0 To 200
			KWList(i) = ""
		Next 
       End Sub
	Private Sub Globalize()
		Dim Loader As New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmMultipleKWSelector).Module.Assembly)
		Dim temp As String
		
		Me.Text = Loader.GetString("0800", System.Globalization.CultureInfo.CurrentCulture)
		
		temp = Trim(Loader.GetString("0801", System.Globalization.CultureInfo.CurrentCulture))
		
		temp = temp.TrimEnd
		
		lvwDatabaseName.Columns(0).Text = temp
		
		OK_Cmd.Text = Loader.GetString("0802", System.Globalization.CultureInfo.CurrentCulture)
		
		Cancel_Cmd.Text = Loader.GetString("0803", System.Globalization.CultureInfo.CurrentCulture)
       End Sub

       Private Sub frmMultipleKWSelector_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           Call Globalize()
       End Sub
   End Class
