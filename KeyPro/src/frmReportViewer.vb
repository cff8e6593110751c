' Builds a text report from a ReportPackect into the rich text box, then lets the user save it,
' open it as an Outlook mail, or print it. init stores the packet, shows the form and runs
' PrintScreen. PrintScreen writes the title block, flattens each record's string array into
' colReportDetailLine entries (GetReportDetailCol and the flag functions), writes those entries,
' then writes the end lines. Printing reuses the same collection: pd_PrintPage fills one page per
' call and keeps its place across calls in the fields i, PageCount and FirstRecordFlag, which it
' resets after the last page. ProcessFlag blocks closing while a build runs, and CancelFlag, set
' by the Cancel button, is polled between lines.
Option Strict Off
Option Explicit On 
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Font
Imports System.Drawing.Printing
Imports System.Resources
Imports System.Math
Imports System.Reflection
Imports System.Globalization
Imports Outlook = Microsoft.Office.Interop.Outlook
Public Class frmReportViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Packet handed in by init; its colReportDetailLine is rebuilt by GetReportDetailCol and then
    ''' read by both the screen and the print paths.
    ''' </summary>
    Private ReportGenPacket As ReportPackect
    ''' <summary>
    ''' Reassigned by nearly every print helper. Its height sets the row pitch, so the font most
    ''' recently stored decides spacing for the next Y computation.
    ''' </summary>
    Private PrintFont As Font
    ''' <summary>
    ''' Row index on the page being printed: reset to 0 at each pd_PrintPage call, and each helper
    ''' advances it by the rows it uses; Y = top margin + PrintCount * font height.
    ''' </summary>
    Private PrintCount As Integer = 0
    ''' <summary>
    ''' Page number drawn in the footer; raised when more pages follow and set back to 1 after the
    ''' last page.
    ''' </summary>
    Private PageCount As Integer = 1
    Private RecordCount As Integer = 0
    ''' <summary>
    ''' 1-based cursor into colReportDetailLine shared by successive pd_PrintPage calls; it is
    ''' incremented before each read, so 0 means the next entry read is the first.
    ''' </summary>
    Private i As Integer = 0
    ''' <summary>
    ''' Decides whether a separator bar is drawn before the footer of a full page.
    ''' </summary>
    Private EndPageLineFlag As Boolean
    ''' <summary>
    ''' When False, the next record start is drawn without a separator bar above it; headers and
    ''' page starts leave it in a state that suppresses a bar directly under them.
    ''' </summary>
    Private FirstRecordFlag As Boolean = False
    Private HeaderLineCount As Integer
    ''' <summary>
    ''' Read from configuration on every page; 0 falls back to 56 rows.
    ''' </summary>
    Private linesPerPage As Single = 0
    ''' <summary>
    ''' Set when a page ends mid-list so the next page repeats the column header before continuing.
    ''' </summary>
    Private ExtraHeaderFlag As Boolean = False
    ''' <summary>
    ''' Scratch reference used while building; a new instance is created for each line, so
    ''' collection entries never share an object.
    ''' </summary>
    Private RptPrintPack As RptDetailPrintPack
    ''' <summary>
    ''' Upper bound of the current record's line array; set before getDetailFlag runs so its
    ''' LiveKeySystemStatus case can see how many lines the record has.
    ''' </summary>
    Private LastLiveKeyIndex As Integer
    Public CancelFlag As Boolean       'Set to TRUE when USER clicks "Cancel"    
    Public ProcessFlag As Boolean       'Set to TRUE while the report is being built
    ''' <summary>
    ''' Lets the first printed header of a LiveKeySystemStatus report clear LiveKeyAlarmHeaderFlag
    ''' only once per print run; reset to True after the last page.
    ''' </summary>
    Private LiveKeyHeaderFlag As Boolean = True

    ''' <summary>
    ''' A new PrintDocument is assigned for each print, and its PrintPage handler is attached with
    ''' AddHandler in RptPrintFile.
    ''' </summary>
    Private WithEvents pD As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Raised only when the Closing handler lets the form close.
    ''' </summary>
    Public Event done()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Report viewer Methods"
    ''' <summary>
    ''' Runs the whole build synchronously. ProcessFlag stays True during PrintScreen so the Closing
    ''' handler refuses to close the form; Show and Refresh come first so the form is painted before
    ''' the long build starts.
    ''' </summary>
    Public Sub init(ByRef RptPtr As ReportPackect)
        ReportGenPacket = RptPtr
        ProcessFlag = True
        Me.Show()
        Me.Refresh()
        PrintScreen()
        ProcessFlag = False
    End Sub
#End Region

#Region "Report Viewer Events"
    Private Sub frmReportViewer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close while a build runs keeps the form alive while the build still
        ' writes to rtfReport.
        If ProcessFlag Then 'Don't allow close if active process
            e.Cancel = True
        Else
            RaiseEvent done()
        End If
    End Sub
    ''' <summary>
    ''' Flattens the packet into colReportDetailLine. For each packet slot, ReportDetailsLine(iPack)
    ''' gives a string array, and each string before the first Nothing becomes one
    ''' RptDetailPrintPack keyed by a running count from 1. The record's first entry is marked
    ''' RptRecordStart, and when a Nothing ends the record, that entry's RptDetailLineCoount is set
    ''' to the record's line span so pd_PrintPage can keep the record on one page.
    ''' </summary>
    Private Sub GetReportDetailCol()
        Dim iLineDetails As Integer
        Dim iCount As Integer = 0
        Dim FlagDetail, x, FlagSubHeader As Boolean
        Dim sTemp() As String
        Dim StartLine As Integer = 0
        Dim iPack, j As Integer

        ' With no detail pack the collection is not rebuilt; PrintDetails then finds it Nothing on
        ' a first build and shows the warning.
        If ReportGenPacket.RptDetailPack Is Nothing Then
            Exit Sub
        End If
        ' A fresh collection per build, so a rebuild does not append to the previous entries.
        ReportGenPacket.colReportDetailLine = New Collection
        For iPack = 0 To UBound(ReportGenPacket.RptDetailPack)
            ' The first empty slot ends the packet; later slots are not read.
            If ReportGenPacket.RptDetailPack(iPack) Is Nothing Then
                Exit For
            End If

            sTemp = ReportGenPacket.ReportDetailsLine(iPack)
            ' A record with no lines shows a localized warning and stops; entries already added
            ' stay and are still shown.
            If sTemp Is Nothing Then
                Dim mssg As String
                mssg = gf_Get_GlobalString("2084")
                MessageBox.Show(mssg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit For
            End If

            iLineDetails = UBound(sTemp)
            ' Must be set before getDetailFlag is called in the loop below.
            LastLiveKeyIndex = iLineDetails
            For j = 0 To iLineDetails
                FlagDetail = getDetailFlag(j)
                ' A Nothing string marks the end of the record's lines; anything after it in the
                ' array is ignored.
                If sTemp(j) Is Nothing Then
                    If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.DBKeyDetail Then
                        If j > 0 Then
                            ' DBKeyDetail span is keylinecount + 2, e.g. keylinecount 3 gives 5.
                            ' Item(StartLine) finds the start entry by position, which matches its
                            ' key because entries are appended in order from 1.
                            ReportGenPacket.colReportDetailLine.Item(StartLine).RptDetailLineCoount = ReportGenPacket.RptDetailPack(iPack).keylinecount + 2
                        End If
                    ElseIf ReportGenPacket.CurrentReportType = ReportPackect.ReportType.DBUserDetail Then
                        ' DBUserDetail span is Userlinescount + 2, e.g. 7 gives 9.
                        ReportGenPacket.colReportDetailLine.Item(StartLine).RptDetailLineCoount = ReportGenPacket.RptDetailPack(iPack).Userlinescount + 2
                    Else
                        If j > 0 Then
                            ' Other types use the number of strings before the Nothing, e.g. a
                            ' Nothing at j = 4 gives a span of 4.
                            ReportGenPacket.colReportDetailLine.Item(StartLine).RptDetailLineCoount = j
                        End If
                    End If
                    Exit For
                End If

                ' Counts across all records, so keys keep rising over the whole report rather than
                ' restarting per record.
                iCount = iCount + 1
                RptPrintPack = New RptDetailPrintPack
                RptPrintPack.RptDetailPrintLine = sTemp(j)
                RptPrintPack.RptDetailDetail = FlagDetail
                RptPrintPack.RptMainRecord = False
                RptPrintPack.RptSubHeader = False

                ' Remembers the start entry's position so its span can be written when the
                ' record's terminating Nothing is reached.
                If j = 0 Then
                    StartLine = iCount
                    RptPrintPack.RptRecordStart = True
                Else
                    RptPrintPack.RptRecordStart = False
                End If

                If FlagDetail = False Then
                    If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.DBKeyDetail Then
                        If j = ReportGenPacket.RptDetailPack(iPack).keylinecount Then
                            x = True
                        Else
                            x = False
                        End If
                    ElseIf ReportGenPacket.CurrentReportType = ReportPackect.ReportType.DBUserDetail Then
                        If j = ReportGenPacket.RptDetailPack(iPack).UserLinesCount Then
                            x = True
                        Else
                            x = False
                        End If
                    Else
                        ' Other record types take their header index from GetReportDetailFlag and
                        ' their subheader range from GetReportSubHeaderFlag.
                        x = GetReportDetailFlag(j)
                    End If

                    RptPrintPack.RptDetailHeader = x
                    'get subheader flag
                    If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.DBKeyDetail Then
                        If j < ReportGenPacket.RptDetailPack(iPack).keylinecount Then
                            FlagSubHeader = True
                        Else
                            FlagSubHeader = False
                        End If
                    ElseIf ReportGenPacket.CurrentReportType = ReportPackect.ReportType.DBUserDetail Then
                        If j < ReportGenPacket.RptDetailPack(iPack).userlinescount Then
                            FlagSubHeader = True
                        Else
                            FlagSubHeader = False
                        End If
                    Else
                        FlagSubHeader = GetReportSubHeaderFlag(j)
                    End If

                    RptPrintPack.RptSubHeaderLine = FlagSubHeader
                    ' For TransInconsistKeys each record's header line adds one to the packet's
                    ' record count.
                    If x = True And ReportGenPacket.CurrentReportType = ReportPackect.ReportType.TransInconsistKeys Then
                        ReportGenPacket.RecordCount += 1
                    End If
                Else
                    ' Lines of detail-style reports are all marked as headers; PrintDetails and
                    ' pd_PrintPage only draw a header for such lines when they come first, because
                    ' their other header branch requires RptDetailDetail False.
                    RptPrintPack.RptDetailHeader = True
                    RptPrintPack.RptSubHeaderLine = False
                End If
                ' Default span of 1; only a record's start entry is later overwritten, and only if
                ' its array contains a Nothing.
                RptPrintPack.RptDetailLineCoount = 1
                ReportGenPacket.colReportDetailLine.Add(RptPrintPack, iCount)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Chooses, per report type, whether lines are standalone detail rows (True) or parts of
    ''' multi-line records (False). For LiveKeySystemStatus with an upper bound above 2, only index
    ''' 1 is a record line. For example, bound 4 gives False at index 1 and True at 0, 2, 3 and 4,
    ''' and a bound of 2 or less makes every line a detail row.
    ''' </summary>
    Private Function getDetailFlag(ByVal index As Integer) As Boolean
        Select Case ReportGenPacket.CurrentReportType
            Case ReportPackect.ReportType.DBKeyDetail
                Return False
            Case ReportPackect.ReportType.DBUserDetail
                Return False
            Case ReportPackect.ReportType.TransKeys, ReportPackect.ReportType.TransInconsistKeys
                Return False
            Case ReportPackect.ReportType.TransUsers
                Return False
            Case ReportPackect.ReportType.TransNoteKeys
                Return False
            Case ReportPackect.ReportType.TransNoteNote
                Return False
            Case ReportPackect.ReportType.TransNoteUsers
                Return False
            Case ReportPackect.ReportType.TransNoteWorkOrder
                Return False
            Case ReportPackect.ReportType.LiveKeySystemStatus
                If LastLiveKeyIndex > 2 Then
                    If index = 1 Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            Case ReportPackect.ReportType.DBKeyList
                Return True
            Case ReportPackect.ReportType.DBGroups
                Return True
            Case ReportPackect.ReportType.DBTimeZones
                Return True
            Case ReportPackect.ReportType.TransTrans
                Return True
            Case ReportPackect.ReportType.TransAlarms
                Return True
            Case ReportPackect.ReportType.LiveKeyInUse
                Return True
            Case ReportPackect.ReportType.IndividualKey
                Return True
            Case ReportPackect.ReportType.IndividualKeyRing
                Return True
            Case Else
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns True only for index 0 of a TransUsers report and False for everything else.
    ''' </summary>
    Private Function GetSubHeaderFlag(ByVal index As Integer) As Boolean
        Select Case ReportGenPacket.CurrentReportType
            Case ReportPackect.ReportType.TransUsers
                If index = 0 Then
                    Return True
                Else
                    Return False
                End If
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Returns True at the line index that holds the column header for each record type: 2 for
    ''' DBKeyDetail, 7 for DBUserDetail, and 1 for the Trans key, user and note types. Any other
    ''' type treats every index as a header.
    ''' </summary>
    Private Function GetReportDetailFlag(ByVal index As Integer) As Boolean
        Select Case ReportGenPacket.CurrentReportType
            Case ReportPackect.ReportType.DBKeyDetail
                If index = 2 Then
                    Return True
                Else
                    Return False
                End If
            Case ReportPackect.ReportType.DBUserDetail
                If index = 7 Then
                    Return True
                Else
                    Return False
                End If
            Case ReportPackect.ReportType.TransKeys, ReportPackect.ReportType.TransInconsistKeys
                If index = 1 Then
                    Return True
                Else
                    Return False
                End If
            Case ReportPackect.ReportType.TransUsers
                If index = 1 Then
                    Return True
                Else
                    Return False
                End If

            Case ReportPackect.ReportType.TransNoteUsers, ReportPackect.ReportType.TransNoteKeys, ReportPackect.ReportType.TransNoteWorkOrder, ReportPackect.ReportType.TransNoteNote
                If index = 1 Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Complements GetReportDetailFlag: lines before the header index are subheader lines. For
    ''' example, TransKeys gives True at index 0 and False from index 1 on, and any other type
    ''' returns True for all indexes.
    ''' </summary>
    Private Function GetReportSubHeaderFlag(ByVal index As Integer) As Boolean
        Select Case ReportGenPacket.CurrentReportType
            Case ReportPackect.ReportType.DBKeyDetail
                If index < 2 Then
                    Return True
                Else
                    Return False
                End If
            Case ReportPackect.ReportType.DBUserDetail
                If index < 7 Then
                    Return True
                Else
                    Return False
                End If
            Case ReportPackect.ReportType.TransKeys, ReportPackect.ReportType.TransInconsistKeys
                If index < 1 Then
                    Return True
                Else
                    Return False
                End If
            Case ReportPackect.ReportType.TransUsers
                If index < 1 Then
                    Return True
                Else
                    Return False
                End If
            Case ReportPackect.ReportType.TransNoteUsers, ReportPackect.ReportType.TransNoteKeys, ReportPackect.ReportType.TransNoteWorkOrder, ReportPackect.ReportType.TransNoteNote
                If index < 1 Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return True
        End Select

    End Function
    ''' <summary>
    ''' Order matters: the title block is written before the collection is built, and details only
    ''' after it, so they appear below the titles. The Cancel button is shown only for the duration
    ''' of the build.
    ''' </summary>
    Private Sub PrintScreen()
        CmdCancel.Visible = True
        Cursor = Cursors.WaitCursor
        rtfReport.Clear()
        PrintTitleHeader()
        PrintSubTitleLines()
        GetReportDetailCol()
        PrintDetails()
        If CancelFlag = True Then
            ' The build is over, so the Closing handler lets the cancelled viewer go; the next run
            ' opens a new one.
            ProcessFlag = False
            CancelFlag = False
            Me.Close()
        Else
            ' The end lines are written only when the build ran to completion.
            printEndHeader()
            ' Moving the caret back to 0 brings the view back to the top of the report.
            rtfReport.SelectionStart = 0
            System.Windows.Forms.Application.DoEvents()
            Cursor = Cursors.Default
            CmdCancel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Writes the report title at 20 pt, centered, bold and underlined, then the company centered
    ''' with three blank lines below it. The first subheader is right aligned and the second left
    ''' aligned; alignment values 0, 1 and 2 map to HorizontalAlignment Left, Right and Center.
    ''' </summary>
    Private Sub PrintTitleHeader()
        Dim sTemp As String

        sTemp = ReportGenPacket.ReportTitle
        mPrintScreen(20, 2, True, True, sTemp)

        sTemp = ReportGenPacket.ReportCompany
        mPrintScreen(8, 2, True, False, sTemp & vbCrLf & vbCrLf & vbCrLf)

        sTemp = ReportGenPacket.ReportSubHeader1
        mPrintScreen(8, 1, False, False, sTemp)

        sTemp = ReportGenPacket.ReportSubHeader2
        mPrintScreen(10, 0, False, False, sTemp)
    End Sub
    Private Sub PrintSubTitleLines()
        Dim sTemp As String
        Dim iSub As Integer
        ' RptSubTitlePack is read as a 1-based collection; each subtitle gets its own CrLf.
        For iSub = 1 To ReportGenPacket.RptSubTitlePack.Count()
            sTemp = ReportGenPacket.RptSubTitlePack(iSub) & vbCrLf
            mPrintScreen(10, 0, False, False, sTemp)
        Next
    End Sub
    ''' <summary>
    ''' Wraps the column header between two dash bars; the header string gets no CrLf added here.
    ''' </summary>
    Private Sub PrintDetailHeader()

        mPrintScreen(10, 0, True, False, mSpcBar)
        mPrintScreen(10, 0, True, False, ReportGenPacket.ReportHeader)
        mPrintScreen(10, 0, True, False, mSpcBar)

    End Sub
    ''' <summary>
    ''' The screen uses the first and third end lines; the print path also draws ReportEndHeader2
    ''' followed by the page number.
    ''' </summary>
    Private Sub printEndHeader()

        mPrintScreen(10, 0, False, False, mSpcBar)
        Dim sTemp As String = ReportGenPacket.ReportEndHeader1 & vbCrLf
        mPrintScreen(10, 0, False, False, sTemp)

        sTemp = ReportGenPacket.ReportEndHeader3 & vbCrLf
        mPrintScreen(10, 0, False, False, sTemp)

    End Sub
    Private Sub PrintDetails()
        Dim iIndex As Integer
        Dim RptDetails As RptDetailPrintPack
        Dim sTemp As String
        Dim FirstRec As Boolean = False
        ' A Nothing collection means nothing was built, so a localized warning is shown and no
        ' detail lines are written.
        If ReportGenPacket.colReportDetailLine Is Nothing Then
            Dim msg As String
            If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.LiveKeyInUse Or ReportGenPacket.CurrentReportType = ReportPackect.ReportType.LiveKeyInventory Then
                msg = gf_Get_GlobalString("2084")
                MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                msg = gf_Get_GlobalString("2084")
                MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Exit Sub
        End If
        For iIndex = 1 To ReportGenPacket.colReportDetailLine.Count Step 1
            RptDetails = ReportGenPacket.colReportDetailLine(iIndex)
            ' Before each multi-line record: a blank line before the first one and a dash bar
            ' before each later one.
            If RptDetails.RptDetailDetail = False And RptDetails.RptRecordStart = True Then
                If FirstRec = True Then
                    mPrintScreen(10, 0, False, False, mSpcBar() & vbCrLf)
                Else
                    mPrintScreen(10, 0, False, False, vbCrLf)
                    FirstRec = True
                End If
            End If
            ' The column header is written for the first entry if it is a header, and after that
            ' only for header entries of multi-line records. A detail-style report therefore gets
            ' a single header at the top, while record reports get one per record.
            If iIndex = 1 And RptDetails.RptDetailHeader = True Then
                If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.LiveKeySystemStatus Then
                    ReportGenPacket.LiveKeyAlarmHeaderFlag = False
                End If
                PrintDetailHeader()
            ElseIf RptDetails.RptDetailHeader = True And RptDetails.RptDetailDetail = False Then
                If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.LiveKeySystemStatus Then
                    ReportGenPacket.LiveKeyAlarmHeaderFlag = True
                End If
                PrintDetailHeader()
            End If

            sTemp = RptDetails.RptDetailPrintLine
            ' Strings.Right gives the last two characters. For example "abc" gives "bc", so CrLf is
            ' appended.
            If Strings.Right(sTemp, 2) <> vbCrLf Then
                sTemp = sTemp & vbCrLf
            End If
            mPrintScreen(10, 0, False, False, sTemp)
            ' The Cancel click can only be handled here because mPrintScreen calls DoEvents after
            ' every line; the check runs once per line.
            If CancelFlag = True Then
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends text at the end of rtfReport with the given size, style and alignment; RAI is
    ''' converted to the box's alignment value. An empty line returns before any font or alignment
    ''' is set.
    ''' </summary>
    Public Sub mPrintScreen(ByVal RptFont As Integer, ByVal RAI As Integer, ByVal BoldFlag As Boolean, ByVal underlineFlag As Boolean, ByVal RptLine As String)

        'The passed parameter is a printer font size.
        'Prints a single line on the screen at the 
        'current position.
        If RptLine = "" Then
            Exit Sub
        End If
        Dim LenLine As Integer
        With rtfReport
            LenLine = Len(.Text)            'Get position of caret which is point
            .SelectionStart = LenLine           'where the next text will be inserterd.
            If BoldFlag And underlineFlag Then
                .SelectionFont = New Font("Courier New", RptFont, FontStyle.Bold Or FontStyle.Underline) 'Set font for selected text
            ElseIf BoldFlag Then
                .SelectionFont = New Font("Courier New", RptFont, FontStyle.Bold) 'Set font for selected text
            ElseIf underlineFlag Then
                .SelectionFont = New Font("Courier New", RptFont, FontStyle.Underline) 'Set font for selected text
            Else
                .SelectionFont = New Font("Courier New", RptFont, FontStyle.Regular) 'Set font for selected text
            End If

            .SelectionAlignment = RAI                       'Justification bit
            .SelectedText = RptLine 'Insert text at caret's point
        End With
        Me.CmdCancel.InitializeLifetimeService()                    'Required to properly display text box
        System.Windows.Forms.Application.DoEvents()                       'Required to properly move caret in text box

    End Sub
    ''' <summary>
    ''' 86 dashes plus CrLf, 88 characters in all.
    ''' </summary>
    Private Function mSpcBar() As String
        'Returns a sequence o '-' characters to be
        'printed on the screen, with a CrLf at the end.
        Return (StrDup(86, "-")) & vbCrLf       'Return value with cr,lf at ens
    End Function
    Private Sub RptViewerToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles RptViewerToolBar.ButtonClick
        ' Dispatch depends on button order: index 0 saves, 1 mails, 2 prints, the same indexes
        ' Globalize uses for the tooltips.
        Select Case RptViewerToolBar.Buttons.IndexOf(e.Button)
            Case 0
                RptSavetoFile()
            Case 1
                RptEmailFile()
            Case 2
                RptPrintFile()
        End Select

    End Sub
    ''' <summary>
    ''' FilterIndex is 1-based: 1 (TEXT) saves plain text, so formatting is lost, and 2 or 3 save
    ''' rich text.
    ''' </summary>
    Private Sub RptSavetoFile()
        Dim mOpen As New SaveFileDialog()
        mOpen.DefaultExt = "*.txt"
        mOpen.Filter = "TEXT(*.TXT)|*.txt|RTF(*.rtf)|*.rtf|All files (*.*)|*.*"
        If mOpen.ShowDialog = DialogResult.OK And mOpen.FileName.Length > 0 Then
            If mOpen.FilterIndex = 1 Then
                rtfReport.SaveFile(mOpen.FileName, RichTextBoxStreamType.PlainText)
            Else
                rtfReport.SaveFile(mOpen.FileName, RichTextBoxStreamType.RichText)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts Outlook through COM and creates a mail item with the report title as subject and the
    ''' box's plain text as body. It then displays the item for the user to finish rather than
    ''' sending it.
    ''' </summary>
    Private Sub RptEmailFile()
        Dim OlApp As New Outlook.Application
        Dim OlMSg As Outlook.NameSpace
        Dim OlMailItem As Outlook.MailItem
        Dim DefaultEmailAccount As String
        DefaultEmailAccount = ""
        OlMSg = OlApp.GetNamespace("MAPI")
        OlMailItem = OlApp.CreateItem(Outlook.OlItemType.olMailItem)

        With OlMailItem
            .Subject = ReportGenPacket.ReportTitle
            .Body = rtfReport.Text

            If DefaultEmailAccount <> "" Then
                Dim Recip As Outlook.Recipient
                Recip = .Recipients.Add(DefaultEmailAccount)
                Recip.Type = Outlook.OlMailRecipientType.olTo
                If Not Recip.Resolve Then
                    Dim msg As String
                    msg = gf_Get_GlobalString("2086")
                    MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Recip = Nothing
            End If

            .Display()
        End With
        OlApp = Nothing
        OlMSg = Nothing
        OlMailItem = Nothing
    End Sub
    ''' <summary>
    ''' Shows the print dialog; on OK it creates a new PrintDocument with half-inch margins (50
    ''' hundredths of an inch), copies the chosen printer name, and calls Print. Print then calls
    ''' pd_PrintPage once per page until HasMorePages is False.
    ''' </summary>
    Private Sub RptPrintFile()
        With PrintDialog
            'Setup dialog form
            .AllowPrintToFile = False
            .AllowSelection = False         'No user selected text to print
            .AllowSomePages = False         'Will print the entire document
            ' A fresh PrinterSettings each time, so the dialog starts from the defaults rather
            ' than the last choice.
            .PrinterSettings = New PrinterSettings
            'Call up dialog form
            If .ShowDialog <> DialogResult.OK Then Exit Sub
        End With
        Try
            ' Gives PrintFont a value before the first GetHeight call in the page helpers.
            PrintFont = rtfReport.Font   'Font is defined at forms level
            Try

                'Set up the printing handler
                pD = New PrintDocument
                'Define margins left, right, top, bottom (in 1/100 of an inch)
                Dim pm As New Drawing.Printing.Margins(50, 50, 50, 50)
                pD.DefaultPageSettings.Margins = pm
                AddHandler pD.PrintPage, AddressOf pd_PrintPage
                pD.PrinterSettings.PrinterName = PrintDialog.PrinterSettings.PrinterName
                pD.Print()

            Finally
            End Try
        Catch ex As Exception
            ' Any exception from setting up or running the print job is shown as a message box.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills one page per call: the title and subtitles first, then entries from i + 1 onward, one
    ''' per row, until linesPerPage rows are used or the collection runs out. A record that would
    ''' cross the page end but fits on a fresh page is pushed to the next page. The footer then sets
    ''' HasMorePages.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        'Called once for each page to be printed
        Dim CurrentYStart As Integer
        Dim PrintY As Single = 0
        Dim PrintX As Single = ev.MarginBounds.Left 'GET LEFT CONTENT SIDE OF OUTER MARGIN
        Dim PrintYStart As Single = ev.MarginBounds.Top   'GET TOP CONTENT SIDE OF OUTER MARGIN 
        Dim PrintYEnd As Single = ev.MarginBounds.Right    'Get RIGHT CONTENT SIDE OF OUTER MARGIN
        Dim PrintLine As String = Nothing
        Dim PageLineCount As Integer = 0
        Dim incrementFlag As Boolean = False
        Dim iCount As Integer
        Dim RptDetails As RptDetailPrintPack
        Dim RptSubHeaderFlag As Boolean

        linesPerPage = GetLinesPrePageINI()
        If linesPerPage = 0 Then
            linesPerPage = 56
        End If
        PrintCount = 0
        ' Rows a column header's text occupies: 2 for DBUserSummary, 1 otherwise; PrintHeaderLine
        ' advances by this amount.
        If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.DBUserSummary Then
            iCount = 2
        Else
            iCount = 1
        End If
        While PrintCount < linesPerPage 'Get more lines until this report page is full
            ' True only at the top of each call, since PrintTitle always advances PrintCount by 6;
            ' so the title and subtitles repeat on every page.
            If PrintCount = 0 Then     'Is this first page of a report?

                PrintTitle(ev)                  'Print page report heading
                PrintSubTitle(ev)
                ' Estimates the first free row below a column header on a fresh page, e.g. 6 title
                ' rows + 1 subtitle row = 7, with iCount 1, gives 9.
                CurrentYStart = PrintCount + iCount + 1
            Else                            'Get next line of text to be printed
                i = i + 1
                PageLineCount = PageLineCount + 1
                If ReportGenPacket.colReportDetailLine Is Nothing Then
                    Exit While
                Else
                    ' Past the last entry, PrintLine is set to Nothing, which after the loop means
                    ' the report has ended.
                    If ReportGenPacket.colReportDetailLine.Count < i Then
                        PrintLine = Nothing
                        Exit While
                    End If
                End If
                RptDetails = ReportGenPacket.colReportDetailLine(i)

                ' Keep-together test. A record is moved only if its span plus the rows a fresh
                ' page uses first stays under the page height, and it would overflow here. With 56
                ' rows, CurrentYStart 9 and span 10, 19 < 56; at PrintCount 50, 60 > 56, so the
                ' page ends early. Span-1 entries never trigger this because the loop only runs
                ' while PrintCount is below linesPerPage.
                If CurrentYStart + RptDetails.RptDetailLineCoount < linesPerPage Then
                    If (RptDetails.RptDetailLineCoount + PrintCount) > linesPerPage Then

                        PrintLine = vbCrLf
                        PrintSepBarLine(ev)
                        EndPageLineFlag = False
                        ' Stepping i back makes the next page reread the record's first entry.
                        i = i - 1
                        PrintCount = linesPerPage
                        ' The moved record then starts the next page without a separator bar above
                        ' it.
                        FirstRecordFlag = False
                        Exit While
                    Else
                        EndPageLineFlag = True
                    End If
                Else
                    EndPageLineFlag = True

                End If

                ' Each record start after the first on a page gets a bar; either way one row is
                ' skipped, so a bar takes two rows.
                If RptDetails.RptDetailDetail = False And RptDetails.RptRecordStart = True Then
                    If FirstRecordFlag = True Then
                        PrintSepBarLine(ev)
                    Else
                        FirstRecordFlag = True
                    End If

                    PrintCount = PrintCount + 1
                    EndPageLineFlag = False
                ElseIf RptDetails.RptDetailDetail = True Then
                    EndPageLineFlag = True
                End If

                ' The header is drawn for the page's first entry when it is a header, or for any
                ' header entry of a multi-line record. Otherwise it is repeated after a page that
                ' ended mid-list, unless the entry is a detail row or a subheader line.
                If PageLineCount = 1 And RptDetails.RptDetailHeader = True Then
                    If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.LiveKeySystemStatus Then
                        If LiveKeyHeaderFlag = True Then
                            ReportGenPacket.LiveKeyAlarmHeaderFlag = False
                            LiveKeyHeaderFlag = False
                        End If
                    End If
                    PrintHeaderLine(ev, iCount)
                    ExtraHeaderFlag = False
                    HeaderLineCount = 0
                    FirstRecordFlag = True
                ElseIf RptDetails.RptDetailHeader = True And RptDetails.RptDetailDetail = False Then
                    If ReportGenPacket.CurrentReportType = ReportPackect.ReportType.LiveKeySystemStatus Then
                        ReportGenPacket.LiveKeyAlarmHeaderFlag = True
                    End If
                    PrintHeaderLine(ev, iCount)
                    ExtraHeaderFlag = False
                    HeaderLineCount = 0
                    FirstRecordFlag = True
                ElseIf ExtraHeaderFlag = True Then
                    If RptDetails.RptDetailDetail = False And RptDetails.RptSubHeaderLine = False Then
                        PrintHeaderLine(ev, iCount)
                    End If
                    ExtraHeaderFlag = False
                    HeaderLineCount = 0
                    FirstRecordFlag = True
                End If
                ' Uses the current PrintFont height, which PrintHeaderLine and PrintSepBarLine
                ' leave at regular 10 pt.
                PrintY = PrintYStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))


                PrintLine = RptDetails.RptDetailPrintLine

                If RptDetails.RptSubHeader = False Then
                    PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
                Else
                    PrintFont = New Font("Courier New", 10, FontStyle.Bold) 'Set font for printing
                End If

                ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintX, PrintY, New StringFormat) 'Print Line
                HeaderLineCount = HeaderLineCount + 1                                   'Increment Line count   
                PrintCount = PrintCount + 1
            End If
        End While

        ' A non-Nothing PrintLine means the page filled or broke early with entries left; Nothing
        ' means the collection is exhausted.
        If Not PrintLine Is Nothing Then
            ' Only a page filled by detail or mid-record lines gets a closing bar and asks the
            ' next page to repeat the column header; an early break has already drawn its bar.
            If EndPageLineFlag = True Then
                PrintSepBarLine(ev)
                ExtraHeaderFlag = True
                FirstRecordFlag = False
            End If
            printEndPageLine(ev)
            ev.HasMorePages = True
            PageCount = PageCount + 1
        Else                                'End of report
            PrintEndReportLine(ev)
            ev.HasMorePages = False
            ' Lets a later print start again from the first entry, on page 1, laid out as the
            ' first print was.
            i = 0
            PageCount = 1
            FirstRecordFlag = False
            LiveKeyHeaderFlag = True
        End If
    End Sub
    ''' <summary>
    ''' Draws the title block and advances PrintCount by 6 rows. Centering estimates text width at
    ''' 16 units per character for the title and 7 for the company. For example, right edge 800,
    ''' left 50 and a 20-character title give X = 50 + (800 - 320) / 2 = 290. The company is always
    ''' drawn at Y 75, whatever PrintCount is.
    ''' </summary>
    Private Sub PrintTitle(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim PrintLine As String
        Dim PrintX As Single
        ' Here and in the helpers below, PrintYStart holds the left margin edge and is used as X,
        ' and PrintXStart holds the top edge and is the Y base.
        Dim PrintYStart As Single = ev.MarginBounds.Left
        Dim PrintXStart As Single = ev.MarginBounds.Top
        Dim PrintXEnd As Single = ev.MarginBounds.Right
        Dim PrintYPt As Single = 0
        PrintLine = ReportGenPacket.ReportTitle
        ' PrintCount is 0 here, so the title sits at the top margin whatever font height is
        ' current.
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        PrintX = PrintYStart + (PrintXEnd - (Len(PrintLine) * 16)) / 2
        PrintFont = New Font("Courier New", 16, FontStyle.Bold Or FontStyle.Underline)
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintX, PrintYPt, New StringFormat)
        PrintCount = PrintCount + 1
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        PrintLine = ReportGenPacket.ReportCompany
        PrintFont = New Font("Courier New", 7, FontStyle.Bold)
        PrintX = PrintYStart + (PrintXEnd - (Len(PrintLine) * 7)) / 2
        PrintYPt = 75
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintX, PrintYPt, New StringFormat)
        PrintCount = PrintCount + 1

        PrintLine = vbCrLf
        PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat)
        PrintCount = PrintCount + 1
        ''''''''''''''''''''
        PrintLine = ReportGenPacket.ReportSubHeader1
        PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat)
        PrintCount = PrintCount + 1

        ''''''''''''''''''''''
        PrintLine = ReportGenPacket.ReportSubHeader2
        PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat)
        PrintCount = PrintCount + 1

        ''''''''''''''''''''''
        PrintLine = vbCrLf
        PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat)
        PrintCount = PrintCount + 1

    End Sub
    ''' <summary>
    ''' Draws each subtitle and advances by its CrLf line count, so a subtitle holding several lines
    ''' reserves that many rows. The local i hides the field i, so this loop leaves the page's entry
    ''' cursor alone.
    ''' </summary>
    Private Sub PrintSubTitle(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim i As Integer
        Dim PrintY As Single
        Dim PrintYStart As Single = ev.MarginBounds.Left
        Dim PrintXStart As Single = ev.MarginBounds.Top
        Dim PrintLine As String
        Dim leng As Integer

        For i = 1 To ReportGenPacket.RptSubTitlePack.Count
            PrintLine = ReportGenPacket.RptSubTitlePack(i) & vbCrLf
            PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
            PrintY = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
            ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintY, New StringFormat)
            leng = GetLineCount(PrintLine)
            PrintCount = PrintCount + leng
        Next 'i
    End Sub
    ''' <summary>
    ''' Draws a rule 5 units below the current row, the bold column header on the next row, and
    ''' after iCount rows a second rule 4 units down. That uses 2 + iCount rows; the font is then
    ''' left at regular 10 pt for the detail rows.
    ''' </summary>
    Private Sub PrintHeaderLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal iCount As Integer)
        'Print detail report column heading with box
        Dim aPensingle As New System.Drawing.Pen(Color.Black, 1)
        Dim PointStart, PointEnd As System.Drawing.PointF
        Dim PrintLine As String
        Dim PrintYStart As Single = ev.MarginBounds.Left
        Dim PrintXStart As Single = ev.MarginBounds.Top
        Dim PrintXEnd As Single = ev.MarginBounds.Right
        Dim PrintYPt As Single = 0
        'Print first line of heading box
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics)) + 5
        PointStart = New System.Drawing.PointF(PrintYStart, PrintYPt)
        PointEnd = New System.Drawing.PointF(PrintXEnd, PrintYPt)
        ev.Graphics.DrawLine(aPensingle, PointStart, PointEnd)
        PrintCount = PrintCount + 1

        ''''''''''''''''''''''''''''''''
        'Print heading line 
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        PrintLine = ReportGenPacket.ReportHeader
        PrintFont = New Font("Courier New", 10, FontStyle.Bold) 'Set font for printing
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat) 'Print Line
        PrintCount = PrintCount + iCount

        ''''''''''''''''''''''''''''
        ' Print bottom line of heading box
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics)) + 4
        PointStart = New System.Drawing.PointF(PrintYStart, PrintYPt)
        PointEnd = New System.Drawing.PointF(PrintXEnd, PrintYPt)
        ev.Graphics.DrawLine(aPensingle, PointStart, PointEnd)
        PrintCount = PrintCount + 1
        ''''''''''''''''''''''''''''''''''''''''''
        PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
    End Sub
    ''' <summary>
    ''' Draws the page number at the left edge on the bottom margin line, just below the content
    ''' area; PageCount is converted to text by assignment.
    ''' </summary>
    Private Sub printEndPageLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        'Print page number at the bottom of the page
        Dim aPensingle As New System.Drawing.Pen(Color.Black, 1)
        Dim PrintYStart As Single = ev.MarginBounds.Left
        Dim PrintXEnd As Single = ev.MarginBounds.Right
        Dim PrintYEnd As Single = ev.MarginBounds.Bottom
        Dim PrintLine As String

        PrintLine = PageCount
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYEnd, New StringFormat)

    End Sub
    ''' <summary>
    ''' Draws a rule, then the first end line, the second end line followed by the page number, and
    ''' the third end line, each one row apart. The page number is drawn again at the bottom margin.
    ''' </summary>
    Private Sub PrintEndReportLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        'Print end of report lines and page number
        Dim aPensingle As New System.Drawing.Pen(Color.Black, 1)
        Dim PointStart, PointEnd As System.Drawing.PointF
        Dim PrintLine As String
        Dim PrintYStart As Single = ev.MarginBounds.Left
        Dim PrintXStart As Single = ev.MarginBounds.Top
        Dim PrintXEnd As Single = ev.MarginBounds.Right
        Dim PrintYEnd As Single = ev.MarginBounds.Bottom
        Dim PrintYPt As Single = 0
        ''''''''''''''''''''''''''''''''''''''''''
        PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
        'Print separator line
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics)) + 5
        PointStart = New System.Drawing.PointF(PrintYStart, PrintYPt)
        PointEnd = New System.Drawing.PointF(PrintXEnd, PrintYPt)
        ev.Graphics.DrawLine(aPensingle, PointStart, PointEnd)
        PrintCount = PrintCount + 1

        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        PrintLine = ReportGenPacket.ReportEndHeader1
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat)

        PrintCount = PrintCount + 1
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        PrintLine = ReportGenPacket.ReportEndHeader2 & PageCount
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat)

        PrintCount = PrintCount + 1
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics))
        PrintLine = ReportGenPacket.ReportEndHeader3
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYPt, New StringFormat)

        PrintLine = PageCount
        ev.Graphics.DrawString(PrintLine, PrintFont, Brushes.Black, PrintYStart, PrintYEnd, New StringFormat)
    End Sub
    ''' <summary>
    ''' Draws a full-width rule 4 units below the current row and uses one row; it also resets
    ''' PrintFont to regular 10 pt so the rows after it keep the same spacing.
    ''' </summary>
    Private Sub PrintSepBarLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        'Print separator line
        Dim aPensingle As New System.Drawing.Pen(Color.Black, 1)
        Dim PointStart, PointEnd As System.Drawing.PointF
        Dim PrintYStart As Single = ev.MarginBounds.Left
        Dim PrintXStart As Single = ev.MarginBounds.Top
        Dim PrintXEnd As Single = ev.MarginBounds.Right
        Dim PrintYEnd As Single = ev.MarginBounds.Bottom
        Dim PrintYPt As Single = 0
        PrintFont = New Font("Courier New", 10, FontStyle.Regular) 'Set font for printing
        PrintYPt = PrintXStart + (PrintCount * PrintFont.GetHeight(ev.Graphics)) + 4
        PointStart = New System.Drawing.PointF(PrintYStart, PrintYPt)
        PointEnd = New System.Drawing.PointF(PrintXEnd, PrintYPt)
        ev.Graphics.DrawLine(aPensingle, PointStart, PointEnd)
        PrintCount = PrintCount + 1
    End Sub
    ''' <summary>
    ''' Creates and initialises a new config manager on each call and returns its page-break value;
    ''' the caller treats 0 as "use 56".
    ''' </summary>
    Private Function GetLinesPrePageINI() As Integer
        Dim ConfigMgr As New KeyPro_ConfigMgr
        Dim PageBreaks As Integer
        ConfigMgr.Init()
        PageBreaks = ConfigMgr.KeyPro_Info.mPageBreak
        Return PageBreaks
    End Function
    ''' <summary>
    ''' Counts CrLf-ended lines. "a" &amp; CrLf returns 1 at once, since InStr gives 2 and 2 + 1
    ''' equals the length 3. For "a" CrLf "b" CrLf the loop finds two breaks and returns 2. A string
    ''' with no CrLf and more than one character returns 0.
    ''' </summary>
    Private Function GetLineCount(ByVal iLine As String) As Integer
        Dim index, leng As Integer
        Dim subLine As String
        leng = 0
        index = InStr(iLine, vbCrLf)
        If index + 1 = Len(iLine) Then
            Return 1
        Else
            subLine = Mid(iLine, index + 1)
            While index > 0
                index = InStr(subLine, vbCrLf)
                leng = leng + 1
                subLine = Mid(subLine, index + 1)
            End While
            Return leng
        End If
    End Function
#End Region

    Private Sub frmReportViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Use the ResourceManager to load location-specific
        ' version of Resource File (<ResourceFile>..resx). 
        Globalize()
    End Sub
    ''' <summary>
    ''' Loads the form caption, the three toolbar tooltips and the Cancel button text from the
    ''' assembly's resources for the current culture. Tooltips are set by button index 0 to 2, the
    ''' same order the toolbar click handler dispatches on.
    ''' </summary>
    Private Sub Globalize()
        ' Use the ResourceManager to load location-specific
        ' version of Resource File (<ResourceFile>..resx). 
        Dim currentAsm As Assembly = GetType(frmReportViewer).Module.Assembly
        Dim rm As New ResourceManager("KeyPro.KeyPro", currentAsm)

        Me.Text = rm.GetString("2080", System.Globalization.CultureInfo.CurrentCulture)

        Dim ctlText As String

        ctlText = rm.GetString("2081", System.Globalization.CultureInfo.CurrentCulture)
        RptViewerToolBar.Buttons.Item(0).ToolTipText = ctlText

        ctlText = rm.GetString("2082", System.Globalization.CultureInfo.CurrentCulture)
        RptViewerToolBar.Buttons.Item(1).ToolTipText = ctlText

        ctlText = rm.GetString("2083", System.Globalization.CultureInfo.CurrentCulture)
        RptViewerToolBar.Buttons.Item(2).ToolTipText = ctlText

        ctlText = rm.GetString("0803", System.Globalization.CultureInfo.CurrentCulture)
        Me.CmdCancel.Text = ctlText

    End Sub

    ''' <summary>
    ''' Only sets the flag: PrintDetails checks it after each line, and PrintScreen then closes the
    ''' form.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        CancelFlag = True
    End Sub

    ''' <summary>
    ''' Shows the normal cursor over the Cancel button so it looks clickable during the wait cursor
    ''' of a build.
    ''' </summary>
    Private Sub CmdCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.MouseEnter
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Restores the wait cursor on leaving the button, but only while a build is still running.
    ''' </summary>
    Private Sub CmdCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.MouseLeave
        If ProcessFlag Then
            Cursor = Cursors.WaitCursor
        End If

    End Sub
End Class
