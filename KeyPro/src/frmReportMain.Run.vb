Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form
#Region "Members and constants"

#End Region
#Region "frmReportMain - Constructor etc calls for initializing variables"
    Private Sub frmReportMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Globalize()
    End Sub
    Private Sub frmReportMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' With no viewer open, closing only raises done; otherwise the viewer is closed first so
        ' it does not outlive this screen.
        If Not frmRptScreen Is Nothing Then
            If Not frmRptScreen.ProcessFlag Then
                frmRptScreen.Close()
                RaiseEvent done() 'parent will handle
            Else
                ' A viewer whose ProcessFlag is set keeps this form open, and done is not raised,
                ' so the parent is not told the screen is gone while a report is still being
                ' built.
                e.Cancel = True 'user should not close the form while process goes on
            End If
        Else
            RaiseEvent done()
        End If

    End Sub
    ''' <summary>
    ''' This function is used to initiate the screen prior to any other calls and initiate global variables
    ''' Combo is loaded by this parameter
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Init(ByVal iCurrDBname As String, ByVal iUName As String)
        '*******************************************
        'initiates screen and loads global variables
        'loads combo, and starts report packet object
        'this fn() will run only once ever
        '******************************************
        If iCurrDBname <> "" Then
            ' An empty database name shows a message, and the screen is neither set up nor shown.
            Call initScreen()

            RptLOGOnUser = iUName
            'initiate vars and connect to all DB
            'run gar_sql statements to create packect
            'and send that packect if it is not null
            Call LoadKWFlavor()

            Call LoadDBNameComb(iCurrDBname)
            Me.Show()
        Else
            Dim sMsg As String = gf_Get_GlobalString("2075")
            MessageBox.Show(sMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)


        End If





    End Sub

#End Region

#Region "frmReportMain - Initialization of the screen for query setup components -(should be no change)"

    ''' <summary>
    ''' Clearing the reference makes the next run create a new viewer, and the Closing handler then
    ''' sees no viewer to wait for.
    ''' </summary>
    Private Sub frmRptScreen_done() Handles frmRptScreen.done
        Me.WindowState = FormWindowState.Normal
        frmRptScreen = Nothing
    End Sub

#End Region
#Region "frmReportMain - These routines will coordinate all the calls and activities"


    Private Sub ButRptRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRptRun.Click
        'Chcek all conditions and determine whether all values are checked
        'if successful, then show report parameter screen and access the global variable from the screen controls
        'this happens only once an option group is clicked
        'For the particular option group, we determine whether particular items are checked
        '
        'we call a report that we need
        Dim s As String

        'Check if archive is clicked but no archive database selected
        If CkArchiveRpt.Checked = True And CombArchDB.Text = "" Then


            s = gf_Get_GlobalString("2070")

            MessageBox.Show(s, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf CombTransDB.Text = "" Then
            s = gf_Get_GlobalString("2071")
            MessageBox.Show(s, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            InitLoadReportType() 'for that report type 
            If LoadReportParameter() Then
                ' An open viewer is reused rather than a second one created.
                If frmRptScreen Is Nothing Then
                    frmRptScreen = New frmReportViewer
                    frmRptScreen.Show()
                Else
                    frmRptScreen.Show()
                End If
                ' From here until the viewer clears this flag, the Closing handler refuses to
                ' close this screen.
                frmRptScreen.ProcessFlag = True
                ' Live-key reports are only passed on by LoadReportPacket, so the viewer offers no
                ' cancel for them.
                If rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeySystemStatus _
                    Or rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeyInventory _
                    Or rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeyInUse Then
                    frmRptScreen.CmdCancel.Visible = False 'cannot cancel the live key report
                Else
                    frmRptScreen.CmdCancel.Visible = True
                    frmRptScreen.CmdCancel.InitializeLifetimeService()
                    ' This lets pending window messages run, so the viewer can draw before the
                    ' loading below blocks the screen.
                    System.Windows.Forms.Application.DoEvents()
                End If
                'load reports
                LoadReportTimeCreateBy()
                Call LoadReportSubTitlePack()
                Call LoadReportPacket()
                frmRptScreen.init(rptPackPtr)

                ' The done handler may already have cleared the viewer reference, and then this
                ' screen is not minimized.
                If Not frmRptScreen Is Nothing Then
                    Me.WindowState = FormWindowState.Minimized
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads any global sub title array to the rptPackectPtr
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadReportSubTitlePack()
        rptPackPtr.LoadSubTitles()
    End Sub

    ''' <summary>
    ''' Based on selection, provides loading and send information to the report packet object  and send the object information to the report viewer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadReportPacket()

        'now load packet pointer with the information that we need
        'based on packet type load the report packet accordingly
        'to the report viewer
        'call different functions depending on the report type

        Select Case rptPackPtr.CurrentReportType
            ' Each report type fills the packet with its own loader, and a type with no case here
            ' adds nothing.
            Case ReportPackect.ReportType.DBGroups
                Call LoadDBGroupDetail()

            Case ReportPackect.ReportType.DBGroupUsers
                Call LoadDBGroupUserDetail()
            Case ReportPackect.ReportType.DBKeyList
                Call LoadDBKeyListDetail()
            Case ReportPackect.ReportType.DBKeyDetail
                ' Only key detail, user summary and user detail load the yes/no strings before
                ' their loader runs.
                LoadgYesNoString()
                Call LoadDBKeyDetailReportDetail()
            Case ReportPackect.ReportType.IndividualKey
                Call LoadDBIndividualKeyReportDetail()
            Case ReportPackect.ReportType.IndividualKeyRing
                Call LoadDBIndividualKeyRingDetail()
            Case ReportPackect.ReportType.DBUserSummary
                LoadgYesNoString()
                Call LoadDBUserSummmaryListDetail()
            Case ReportPackect.ReportType.DBTimeZones
                Call LoadDBTimeZoneListDetail()
            Case ReportPackect.ReportType.DBKeyReasons
                Call LoadDBKeyReasonListDetail()
            Case ReportPackect.ReportType.DBUserDetail
                LoadgYesNoString()
                Call LoadDBUserDetailDetail()
            Case ReportPackect.ReportType.TransTrans
                ' Transactions and alarms share one loader, told apart by the flag, and so do keys
                ' and inconsistent keys.
                Call LoadTransTransDetail(False)
            Case ReportPackect.ReportType.TransAlarms
                Call LoadTransTransDetail(True)
            Case ReportPackect.ReportType.TransKeys
                Call LoadTransKeysDetail(False)
            Case ReportPackect.ReportType.TransInconsistKeys
                Call LoadTransKeysDetail(True)
            Case ReportPackect.ReportType.TransUsers
                Call LoadTransUsersDetail()
            Case ReportPackect.ReportType.LiveKeyInUse
                ' Live-key types load nothing here; only the database name and report type are
                ' passed on through the event.
                RaiseEvent LiveKeyRequest(rptPackPtr.ReportDBName, ReportPackect.ReportType.LiveKeyInUse)
            Case ReportPackect.ReportType.LiveKeyInventory
                RaiseEvent LiveKeyRequest(rptPackPtr.ReportDBName, ReportPackect.ReportType.LiveKeyInventory)
            Case ReportPackect.ReportType.LiveKeySystemStatus
                RaiseEvent LiveKeyRequest(rptPackPtr.ReportDBName, ReportPackect.ReportType.LiveKeySystemStatus)
            Case ReportPackect.ReportType.TransNoteKeys
                Call LoadNoteKeysDetail()
            Case ReportPackect.ReportType.TransNoteUsers
                Call LoadNoteUsersDetail()
            Case ReportPackect.ReportType.TransNoteNote
                Call LoadNoteNotesDetail()
            Case ReportPackect.ReportType.TransNoteWorkOrder
                Call LoadNoteWorkOrdersDetail()
            Case ReportPackect.ReportType.DBKeyReservation
                Call LoadReservationDetails()
        End Select
        ' The report connection is closed after every report type, including the live-key ones and
        ' types with no case.
        oRptDBMgr.cnnClose()

    End Sub


#End Region

End Class
