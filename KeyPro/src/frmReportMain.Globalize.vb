#Region " Imports statements "

Imports System.Drawing.Printing
Imports Microsoft.Office
Imports System.Collections

Imports adodb

#End Region

Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A delegate type that takes no arguments. Because it is declared inside the form, outside
    ''' code refers to it as frmReportMain.DoneEventHandler.
    ''' </summary>
    Public Delegate Sub DoneEventHandler()
    ''' <summary>
    ''' A delegate type whose handlers receive a string and a ReportPackect.ReportType value. Any
    ''' matching method can be attached where an event of this type is declared.
    ''' </summary>
    Public Delegate Sub LiveKeyRequestEventHandler(ByVal RDBName As String, ByVal iType As ReportPackect.ReportType)

#Region " GUI Design "

    ''' <summary>
    ''' Sets every caption from the KeyPro.KeyPro resources using CultureInfo.CurrentCulture. It
    ''' touches controls and list view columns directly, so it can only run after the designer code
    ''' has created them. A key missing from the resources makes GetString return Nothing, which
    ''' leaves that caption blank.
    ''' </summary>
    Private Sub Globalize()
        ' The resource base name "KeyPro.KeyPro" is looked up in the assembly that defines
        ' frmReportMain. The manager searches the culture chain from the specific culture to its
        ' parent and then to the neutral resources, so a missing translation shows the neutral
        ' text rather than a blank. The manager is built fresh on every call, and the culture is
        ' read at call time, so calling Globalize again after a culture change refreshes every
        ' caption.
        Dim oRm As New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmReportMain).Module.Assembly)
        ' Each lookup passes CurrentCulture, the formatting culture, instead of CurrentUICulture,
        ' which the one-argument GetString overload would use. The form's language therefore
        ' follows the thread's regional culture.
        Me.Text = oRm.GetString("2000", Globalization.CultureInfo.CurrentCulture)
        ' Keys are not always sequential, and some are shared between controls. To find where a
        ' string appears, search for its key text rather than reasoning from the numbering.
        Me.Label1.Text = oRm.GetString("2001", Globalization.CultureInfo.CurrentCulture)
        Me.Label8.Text = oRm.GetString("2003", Globalization.CultureInfo.CurrentCulture)
        Me.Label10.Text = oRm.GetString("2004", Globalization.CultureInfo.CurrentCulture)
        Me.Label7.Text = oRm.GetString("2005", Globalization.CultureInfo.CurrentCulture)
        Me.Label5.Text = oRm.GetString("2006", Globalization.CultureInfo.CurrentCulture)
        Me.GrpDateTimeFilter.Text = oRm.GetString("2007", Globalization.CultureInfo.CurrentCulture)
        ' Label2 and Label4 reuse keys 2004 and 2006 from Label10 and Label5, so both date filters
        ' show the same words. Editing either resource string changes both places.
        Me.Label2.Text = oRm.GetString("2004", Globalization.CultureInfo.CurrentCulture)
        Me.Label4.Text = oRm.GetString("2006", Globalization.CultureInfo.CurrentCulture)
        ' The seven day-of-week boxes take consecutive keys 2008 to 2014, in the order of their
        ' numeric suffixes. Visual Basic matches identifiers without regard to case, so the mixed
        ' casing of these field names has no effect.
        Me.CkDow0.Text = oRm.GetString("2008", Globalization.CultureInfo.CurrentCulture)
        Me.CkDOW1.Text = oRm.GetString("2009", Globalization.CultureInfo.CurrentCulture)
        Me.CkDOW2.Text = oRm.GetString("2010", Globalization.CultureInfo.CurrentCulture)
        Me.CkDow3.Text = oRm.GetString("2011", Globalization.CultureInfo.CurrentCulture)
        Me.CkDOW4.Text = oRm.GetString("2012", Globalization.CultureInfo.CurrentCulture)
        Me.CkDOW5.Text = oRm.GetString("2013", Globalization.CultureInfo.CurrentCulture)
        Me.ckDOW6.Text = oRm.GetString("2014", Globalization.CultureInfo.CurrentCulture)
        Me.CkArchiveRpt.Text = oRm.GetString("2015", Globalization.CultureInfo.CurrentCulture)
        Me.lbArch.Text = oRm.GetString("2016", Globalization.CultureInfo.CurrentCulture)

        Me.ButRptRun.Text = oRm.GetString("2017", Globalization.CultureInfo.CurrentCulture)

        ' Setting TabPage.Text changes the caption on each tab header. This takes effect
        ' immediately, even if the page is not selected.
        Me.TabRUsers.Text = oRm.GetString("2018", Globalization.CultureInfo.CurrentCulture)
        Me.TabRKeys.Text = oRm.GetString("2019", Globalization.CultureInfo.CurrentCulture)
        Me.TabRTrans.Text = oRm.GetString("2020", Globalization.CultureInfo.CurrentCulture)
        Me.TabRAlarms.Text = oRm.GetString("2021", Globalization.CultureInfo.CurrentCulture)
        Me.TabRDB.Text = oRm.GetString("2022", Globalization.CultureInfo.CurrentCulture)
        Me.TabRNote.Text = oRm.GetString("2023", Globalization.CultureInfo.CurrentCulture)

        Me.CkRUsers.Text = oRm.GetString("2024", Globalization.CultureInfo.CurrentCulture)
        Me.CkRUserEventsAll.Text = oRm.GetString("2025", Globalization.CultureInfo.CurrentCulture)

        Me.RadRKey.Text = oRm.GetString("2026", Globalization.CultureInfo.CurrentCulture)
        Me.RadRInconKey.Text = oRm.GetString("2027", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnInven.Text = oRm.GetString("2028", Globalization.CultureInfo.CurrentCulture)
        Me.RadButInUse.Text = oRm.GetString("2029", Globalization.CultureInfo.CurrentCulture)

        Me.CkRKeyUser.Text = oRm.GetString("2030", Globalization.CultureInfo.CurrentCulture)
        Me.CkRKeyKey.Text = oRm.GetString("2031", Globalization.CultureInfo.CurrentCulture)

        Me.CkRTrans.Text = oRm.GetString("2032", Globalization.CultureInfo.CurrentCulture)
        Me.CkRAlarm.Text = oRm.GetString("2033", Globalization.CultureInfo.CurrentCulture)

        Me.RadBtnDBUser.Text = oRm.GetString("2034", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnDBKey.Text = oRm.GetString("2035", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnDBGrp.Text = oRm.GetString("2036", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnDBTZs.Text = oRm.GetString("2037", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnDBUserDetail.Text = oRm.GetString("2038", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnDBKeyDetail.Text = oRm.GetString("2039", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnDBGrpUser.Text = oRm.GetString("2040", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnDBIndKey.Text = oRm.GetString("2041", Globalization.CultureInfo.CurrentCulture)
        ' This radio button takes key 2751, outside the 2034 to 2041 run used by the other
        ' database buttons.
        Me.RadButDBKeyReason.Text = oRm.GetString("2751", Globalization.CultureInfo.CurrentCulture)

        ' Keys 2620 to 2625 cover the live-key and individual-key controls here and the lvwKeyRing
        ' column further down.
        Me.RadRLiveKey.Text = oRm.GetString("2620", Globalization.CultureInfo.CurrentCulture)
        Me.RadLiveStatus.Text = oRm.GetString("2621", Globalization.CultureInfo.CurrentCulture)

        Me.RadIndKeyRing.Text = oRm.GetString("2622", Globalization.CultureInfo.CurrentCulture)
        Me.RadIndKey.Text = oRm.GetString("2623", Globalization.CultureInfo.CurrentCulture)
        Me.CkIndKeyRing.Text = oRm.GetString("2624", Globalization.CultureInfo.CurrentCulture)

        Me.RadRNoteKey.Text = oRm.GetString("2043", Globalization.CultureInfo.CurrentCulture)
        Me.RadRNoteUser.Text = oRm.GetString("2044", Globalization.CultureInfo.CurrentCulture)

        Me.RadBtnRWork.Text = oRm.GetString("2045", Globalization.CultureInfo.CurrentCulture)
        Me.RadBtnRNote.Text = oRm.GetString("2046", Globalization.CultureInfo.CurrentCulture)

        ' These use the same keys, 2030 and 2031, as CkRKeyUser and CkRKeyKey. Key 2031 is used
        ' again for CkIndKey below.
        Me.ckAllNoteUser.Text = oRm.GetString("2030", Globalization.CultureInfo.CurrentCulture)
        Me.ckAllNoteKeys.Text = oRm.GetString("2031", Globalization.CultureInfo.CurrentCulture)
        Me.ckAllNote.Text = oRm.GetString("2047", Globalization.CultureInfo.CurrentCulture)
        Me.ckAllWorkOrder.Text = oRm.GetString("2048", Globalization.CultureInfo.CurrentCulture)

        ' Key 2058 is assigned before 2050 here, so the order of the lines does not follow the key
        ' order.
        Me.CkRTZs.Text = oRm.GetString("2058", Globalization.CultureInfo.CurrentCulture)
        Me.CkRGrps.Text = oRm.GetString("2050", Globalization.CultureInfo.CurrentCulture)
        Me.CkIndKey.Text = oRm.GetString("2031", Globalization.CultureInfo.CurrentCulture)

        Me.LbDeactive.Text = oRm.GetString("2051", Globalization.CultureInfo.CurrentCulture)
        Me.CkTrpAcc.Text = oRm.GetString("2052", Globalization.CultureInfo.CurrentCulture)
        Me.CkDualAcc.Text = oRm.GetString("2053", Globalization.CultureInfo.CurrentCulture)
        Me.LbUserAccLevel.Text = oRm.GetString("2054", Globalization.CultureInfo.CurrentCulture)
        Me.LbUserDept.Text = oRm.GetString("2055", Globalization.CultureInfo.CurrentCulture)
        Me.CkRestriction.Text = oRm.GetString("2056", Globalization.CultureInfo.CurrentCulture)
        Me.CkSecondUser.Text = oRm.GetString("2057", Globalization.CultureInfo.CurrentCulture)

        ' A later key, 2662, is used for this box.
        Me.CkUserDisabled.Text = oRm.GetString("2662", Globalization.CultureInfo.CurrentCulture)

        ' The four user lists share keys 1021, 1023, 1024 and 1026. Each list needs at least four
        ' columns in the designer, or Columns(3) throws ArgumentOutOfRangeException.
        With Me.LvwRptUsersUser
            .Columns(0).Text = oRm.GetString("1021", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("1023", Globalization.CultureInfo.CurrentCulture)
            .Columns(2).Text = oRm.GetString("1024", Globalization.CultureInfo.CurrentCulture)
            .Columns(3).Text = oRm.GetString("1026", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.LvwRptKeysUser
            .Columns(0).Text = oRm.GetString("1021", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("1023", Globalization.CultureInfo.CurrentCulture)
            .Columns(2).Text = oRm.GetString("1024", Globalization.CultureInfo.CurrentCulture)
            .Columns(3).Text = oRm.GetString("1026", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.LvwRptDBUser
            .Columns(0).Text = oRm.GetString("1021", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("1023", Globalization.CultureInfo.CurrentCulture)
            .Columns(2).Text = oRm.GetString("1024", Globalization.CultureInfo.CurrentCulture)
            .Columns(3).Text = oRm.GetString("1026", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.LvwNoteUser
            .Columns(0).Text = oRm.GetString("1021", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("1023", Globalization.CultureInfo.CurrentCulture)
            .Columns(2).Text = oRm.GetString("1024", Globalization.CultureInfo.CurrentCulture)
            .Columns(3).Text = oRm.GetString("1026", Globalization.CultureInfo.CurrentCulture)
        End With

        ' lvwRTZ, lvwRGroups, lvwIndKey, LvwResvUser and LvwResvKey each need at least two
        ' designer columns. Otherwise Columns(1) throws ArgumentOutOfRangeException.
        With Me.lvwRTZ
            .Columns(0).Text = oRm.GetString("1213", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("1214", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.lvwRGroups
            .Columns(0).Text = oRm.GetString("1200", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("1201", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.lvwRUserEvents
            ' The three event lists share key 2060 for their first column. Each needs at least one
            ' designer column, or Columns(0) throws.
            .Columns(0).Text = oRm.GetString("2060", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.LvwRTrans
            .Columns(0).Text = oRm.GetString("2060", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.LvwRAlarms
            .Columns(0).Text = oRm.GetString("2060", Globalization.CultureInfo.CurrentCulture)
        End With

        ' Only the first column of this list reuses an older key, 1173. The second column takes
        ' 2061.
        With Me.lvwIndKey
            .Columns(0).Text = oRm.GetString("1173", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("2061", Globalization.CultureInfo.CurrentCulture)
        End With

        ' lvwKeyRing, lvwRNote, lvwRWorkOrder and LvwRComment set only column 0. Any further
        ' columns keep the text given in the designer and are not localized here.
        With Me.lvwKeyRing
            .Columns(0).Text = oRm.GetString("2625", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.lvwRNote
            .Columns(0).Text = oRm.GetString("2062", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.lvwRWorkOrder
            .Columns(0).Text = oRm.GetString("2063", Globalization.CultureInfo.CurrentCulture)
        End With

        ' Keys 3710 and 3711 are reserved for the reservation controls.
        Me.RadBtnDBKeyReserv.Text = oRm.GetString("3710", Globalization.CultureInfo.CurrentCulture)
        Me.CkResvDate.Text = oRm.GetString("3711", Globalization.CultureInfo.CurrentCulture)
        ' These two labels reuse keys 2003 and 2005 from Label8 and Label7. The reservation date
        ' range therefore reads the same as the main date filter.
        Me.LbRevDateFrom.Text = oRm.GetString("2003", Globalization.CultureInfo.CurrentCulture)
        Me.lbRevDateTo.Text = oRm.GetString("2005", Globalization.CultureInfo.CurrentCulture)

        ' Both boxes take key 2032, which is also the caption of CkRTrans and RadNoteAll.
        Me.CkresvUser.Text = oRm.GetString("2032", Globalization.CultureInfo.CurrentCulture)
        Me.CkRevKey.Text = oRm.GetString("2032", Globalization.CultureInfo.CurrentCulture)

        With Me.LvwResvUser
            ' Keys are matched as strings, so the leading zero counts: "0607" and "607" are
            ' different entries.
            .Columns(0).Text = oRm.GetString("0607", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("0664", Globalization.CultureInfo.CurrentCulture)
        End With

        With Me.LvwResvKey
            .Columns(0).Text = oRm.GetString("0606", Globalization.CultureInfo.CurrentCulture)
            .Columns(1).Text = oRm.GetString("1170", Globalization.CultureInfo.CurrentCulture)
        End With

        ' Key 2664 continues the 266x run that also supplies CkUserDisabled.
        Me.CkLiveKeySort.Text = oRm.GetString("2664", Globalization.CultureInfo.CurrentCulture)

        With Me.LvwRComment
            .Columns(0).Text = oRm.GetString("1066", Globalization.CultureInfo.CurrentCulture)
        End With

        ' Setting the GroupBox text renames the frame around the note event filter radio buttons.
        ' It does not rename the buttons inside it.
        Me.GrpNoteEventFilter.Text = oRm.GetString("2755", Globalization.CultureInfo.CurrentCulture)
        Me.RadNoteAll.Text = oRm.GetString("2032", Globalization.CultureInfo.CurrentCulture)
        Me.RadNoteKeyRemove.Text = oRm.GetString("1338", Globalization.CultureInfo.CurrentCulture)
        ' Key "0575" keeps its leading zero, like "0606", "0607" and "0664". Each must be written
        ' exactly as stored in the resources.
        Me.RadNoteReturn.Text = oRm.GetString("0575", Globalization.CultureInfo.CurrentCulture)
        Me.LbCommentSearch.Text = oRm.GetString("2756", Globalization.CultureInfo.CurrentCulture)
        Me.ButLoadNoteComment.Text = oRm.GetString("2757", Globalization.CultureInfo.CurrentCulture)

        Me.CkUserInfo.Text = oRm.GetString("3300", Globalization.CultureInfo.CurrentCulture)
        ' These replace the captions given to CkRestriction and CkSecondUser earlier. Keys 3301
        ' and 3302 are the ones shown, and 2056 and 2057 never appear.
        Me.CkRestriction.Text = oRm.GetString("3301", Globalization.CultureInfo.CurrentCulture)
        Me.CkSecondUser.Text = oRm.GetString("3302", Globalization.CultureInfo.CurrentCulture)
        ' This is the last assignment in the method. Anything set after Globalize returns would
        ' replace these captions.
        Me.GrpLiveKey.Text = oRm.GetString("3320", Globalization.CultureInfo.CurrentCulture)

    End Sub
#End Region

#Region " Sorting Columns Method "
    ''' <summary>
    ''' Orders ListViewItem objects by the text of one subitem. Because the comparison is on text,
    ''' numbers sort as strings, so "10" comes before "9".
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' Index into SubItems. The value 0 is the item's own main text, and higher values are the
        ''' extra columns.
        ''' </summary>
        Private col As Integer
        ''' <summary>
        ''' This defaults to False, so the two shorter constructors give descending order.
        ''' </summary>
        Private AsendingFlag As Boolean

        ''' <summary>
        ''' Sorts on the item's main text, in descending order because AsendingFlag stays False.
        ''' </summary>
        Public Sub New()
            col = 0
        End Sub

        ''' <summary>
        ''' Sorts on the given column in descending order.
        ''' </summary>
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

        ''' <summary>
        ''' Passing iFlag as True gives ascending order, and False matches the shorter constructors.
        ''' </summary>
        Public Sub New(ByVal column As Integer, ByVal iFlag As Boolean)
            col = column
            AsendingFlag = iFlag
        End Sub

        ''' <summary>
        ''' Every item compared must have more than col subitems, or SubItems(col) throws. An object
        ''' that is not a ListViewItem throws InvalidCastException. String.Compare here is
        ''' culture-sensitive and case-aware under the current culture.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements IComparer.Compare
            ' The result keeps String.Compare's sign, which may be any negative or positive number
            ' rather than only -1 or 1. ListView only uses the sign. Equal texts return 0 either
            ' way, so ties are equal in both directions. A Nothing text sorts before any string.
            If AsendingFlag Then
                ' Example with col 1: if item A has "apple" and item B has "Banana", Compare(A, B)
                ' is negative here, so A sorts first. In the descending branch the swapped call
                ' makes B come first.
                Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
            Else
                ' Descending order comes from swapping the operands, not from negating the result.
                Return String.Compare(CType(y, ListViewItem).SubItems(col).Text, CType(x, ListViewItem).SubItems(col).Text)
            End If
        End Function

    End Class
#End Region

End Class
