' Windows Forms setup dialog that lays out four tab pages of date/time, alarm, return-mode and
' display-format controls, and declares five events through which subscribers receive update and
' close notifications. InitializeComponent builds the controls, Dispose releases them, and two
' KWSetupOptions instances plus a numeric field and a flag hold state beside the controls.
Partial Public Class frmSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public flag that starts False and that other code can set or read.
    ''' </summary>
    Public mParentShutdownRequest As Boolean = False

    ''' <summary>
    ''' Subscribers attach handlers through these events; raising one with no subscriber does
    ''' nothing.
    ''' </summary>
    Public Event UpdateSettings As UpdateSettingsEventHandler
    Public Event UpdateTimeDate As UpdateTimeDateEventHandler
    Public Event UpdateCardReader As UpdateCardReaderEventHandler
    Public Event UpdateSlaveSettings As UpdateSlaveSettingsEventHandler
    Public Event UserCloseForm As UserCloseFormEventHandler

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because each stays Nothing
    ''' until then.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose; a finalizer call passes
        ' False and skips them.
        If disposing Then
            ' components stays Nothing when the designer added no non-visual components, so the
            ' check avoids a null call.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base disposal always runs, whichever branch was taken.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events with Handles clauses, and Friend
    ''' makes them visible across the assembly.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents DateTimeGb As System.Windows.Forms.GroupBox
    Friend WithEvents KWName_lbl As System.Windows.Forms.Label
    Friend WithEvents KWSN_lbl As System.Windows.Forms.Label
    Friend WithEvents KWDayCalander As System.Windows.Forms.MonthCalendar
    Friend WithEvents Alm_5Min_Rad As System.Windows.Forms.RadioButton
    Friend WithEvents Alm_On_Rad As System.Windows.Forms.RadioButton
    Friend WithEvents Alm_Off_Rad As System.Windows.Forms.RadioButton
    Friend WithEvents Line1 As System.Windows.Forms.TextBox
    Friend WithEvents Line2 As System.Windows.Forms.TextBox
    Friend WithEvents SKR_CB As System.Windows.Forms.CheckBox
    Friend WithEvents NRReturnRad As System.Windows.Forms.RadioButton
    Friend WithEvents ManReturnRad As System.Windows.Forms.RadioButton
    Friend WithEvents AutoReturnRad As System.Windows.Forms.RadioButton
    Friend WithEvents NextAvail_Rad As System.Windows.Forms.RadioButton
    Friend WithEvents AllAvail_Rad As System.Windows.Forms.RadioButton
    Friend WithEvents KeyNotTakenAlmCB As System.Windows.Forms.CheckBox
    Friend WithEvents ArchiveWarnAlmCB As System.Windows.Forms.CheckBox
    Friend WithEvents UpdateCmd As System.Windows.Forms.Button
    Friend WithEvents CloseCmd As System.Windows.Forms.Button
    Friend WithEvents SyncWithPC_Cmd As System.Windows.Forms.Button
    Friend WithEvents UpdateTimeDateCmd As System.Windows.Forms.Button
    Friend WithEvents KW_Time As System.Windows.Forms.DateTimePicker
    Friend WithEvents EnableAlarmRelayCB As System.Windows.Forms.CheckBox
    Friend WithEvents AccessEnableAlmCB As System.Windows.Forms.CheckBox
    Friend WithEvents DeptAccessEnableCB As System.Windows.Forms.CheckBox
    Friend WithEvents Euro2Rad As System.Windows.Forms.RadioButton
    Friend WithEvents Euro1Rad As System.Windows.Forms.RadioButton
    Friend WithEvents USRad As System.Windows.Forms.RadioButton
    Friend WithEvents TwelveHrRad As System.Windows.Forms.RadioButton
    Friend WithEvents TwentyFourRad As System.Windows.Forms.RadioButton
#End Region

    ''' <summary>
    ''' Each field builds its own KWSetupOptions, so the private and public instances start as
    ''' separate objects.
    ''' </summary>
    Private mKWOptions As New KWSetupOptions
    Public KWOptions As New KWSetupOptions
    ''' <summary>
    ''' Defaults to 0 until assigned.
    ''' </summary>
    Public mCRType As Integer

End Class
