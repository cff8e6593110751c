' Shows the progress of moving database tables in one direction, upload or download, with one
' progress bar per table plus a shared count label and total label. The caller sets the mode, then
' for each table calls SelectDBTable with its row total and calls PingProgress once per row. On
' load, Globalize reapplies the title from the stored mode and fills the static labels from
' resources.
Option Strict Off
Option Explicit On
Public Class frmSCM_DBStatus
	Inherits System.Windows.Forms.Form

	Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
		
	End Sub

    ''' <summary>
    ''' Picks the bar that PingProgress advances; until SelectDBTable runs it is 0, which is Users.
    ''' </summary>
    Private ActiveTableID As Integer
    Private mUploadMode As Boolean
    Public Enum DBTable
        Users = 0
        Keys = 1
        Rest = 2
        Grps = 3
        TZs = 4
    End Enum
    Public Enum UploadDownloadMode
        Upload = 1
        Download = 2
    End Enum
    ''' <summary>
    ''' Any value outside the two enum members leaves both the mode and the title unchanged.
    ''' </summary>
    Public Sub SetUploadDownloadMode(ByVal Mode As UploadDownloadMode)
        Dim msg As String
        Select Case Mode
            Case UploadDownloadMode.Download
                mUploadMode = False
                msg = gf_Get_GlobalString("0857")
                Me.Text = msg
            Case UploadDownloadMode.Upload
                mUploadMode = True
                msg = gf_Get_GlobalString("0858")
                Me.Text = msg
        End Select
    End Sub
    ''' <summary>
    ''' Only the chosen bar's Maximum changes and its Value is not reset; for example Max 50 shows
    ''' "0" of "50".
    ''' </summary>
    Public Sub SelectDBTable(ByVal TableID As DBTable, ByVal Max As Integer)
        Select Case TableID
            Case DBTable.Users
                Me.DBU_PBar.Maximum = Max
            Case DBTable.Keys
                Me.DBK_PBar.Maximum = Max
            Case DBTable.Rest
                Me.DBR_PBar.Maximum = Max
            Case DBTable.Grps
                Me.DBG_PBar.Maximum = Max
            Case DBTable.TZs
                Me.DBTZ_PBar.Maximum = Max
        End Select
        ActiveTableID = TableID
        Me.N_of.Text = 0
        Me.Tot_lbl.Text = Max
    End Sub
    Public Sub PingProgress()
        ' A Value above Maximum throws, and the empty Catch swallows it; with Max 3 a fourth ping
        ' leaves the bar full and the count at "3".
        Try
            Select Case ActiveTableID
                Case DBTable.Users
                    Me.DBU_PBar.Value = Me.DBU_PBar.Value + 1
                    Me.N_of.Text = Me.DBU_PBar.Value
                Case DBTable.Keys
                    Me.DBK_PBar.Value = Me.DBK_PBar.Value + 1
                    Me.N_of.Text = Me.DBK_PBar.Value
                    Me.DBK_PBar.Refresh()
                Case DBTable.Rest
                    Me.DBR_PBar.Value = Me.DBR_PBar.Value + 1
                    Me.N_of.Text = Me.DBR_PBar.Value
                Case DBTable.Grps
                    Me.DBG_PBar.Value = Me.DBG_PBar.Value + 1
                    Me.N_of.Text = Me.DBG_PBar.Value
                Case DBTable.TZs
                    Me.DBTZ_PBar.Value = Me.DBTZ_PBar.Value + 1
                    Me.N_of.Text = Me.DBTZ_PBar.Value
            End Select

        Catch

        End Try

        ' This runs even after a swallowed error, so the form repaints and handles messages while
        ' the caller loops on the UI thread.
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub frmSCM_DBStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call Globalize()

    End Sub
    Private Sub Globalize()
        Dim ResourceManager As System.Resources.ResourceManager

        'Get ResourceManager
        ResourceManager = New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmSCM_DBStatus).Module.Assembly)

        ' The mode defaults to False, so the download title shows unless upload mode was set
        ' before loading.
        If mUploadMode Then
            Me.Text = gf_Get_GlobalString("0858")
        Else
            Me.Text = gf_Get_GlobalString("0857")
        End If
        Label7.Text = ResourceManager.GetString("0851", System.Globalization.CultureInfo.CurrentCulture)
        Label1.Text = ResourceManager.GetString("0852", System.Globalization.CultureInfo.CurrentCulture)
        Label2.Text = ResourceManager.GetString("0853", System.Globalization.CultureInfo.CurrentCulture)
        Label3.Text = ResourceManager.GetString("0854", System.Globalization.CultureInfo.CurrentCulture)
        Label4.Text = ResourceManager.GetString("0855", System.Globalization.CultureInfo.CurrentCulture)
        Label5.Text = ResourceManager.GetString("0856", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

End Class
