''' <summary>
''' Wraps a password-database helper for login and user upkeep, and turns a user's numeric level
''' into per-window permission bitmasks. One of the two Init overloads must run first, since every
''' other method forwards to the helper object it creates. UserKP_Login asks the helper for the
''' level, records the name in LastLoginUser and returns a KP_UserSecurityCP, whose masks callers
''' then query through GetOptionAvailbility. The remaining members pass their arguments to the
''' helper and return its result.
''' </summary>
Public Class KP_SecurityMgr
    Private mConfigPath As String
    Private mPWDB_Mgr As KW_PW_DB

    Public KWPrectionSystem As Boolean
    Public LastLoginUser As String

    ''' <summary>
    ''' Holds one Long bitmask per window; an option is available when its bit is set in the mask of
    ''' the window it belongs to.
    ''' </summary>
    Public Class KP_UserSecurityCP
        Private Const MAX_WINDOW As Integer = 10
        ''' <summary>
        ''' Indexed by MainTabDefinition value; only indexes 0 to 3 are named, and any slot never
        ''' set stays zero, so every option read against it is unavailable.
        ''' </summary>
        Public oKPSecuritySettings() As Long

        Public Enum MainTabDefinition
            Main_Window = 0
            KW_Functions_Window = 1
            KW_Reports_Window = 2
            KW_DB_Window = 3

        End Enum

        ''' <summary>
        ''' Flags mean something only together with a window: KWFunc_RemoveGrp_Cmd and Main_KWDB_Cmd
        ''' are both 1, and KWFunctions equals Main_KWFunction_Cmd at 32, so one bit is read
        ''' differently per window.
        ''' </summary>
        Public Enum TabObjectDefinitions
            Main_KWFunction_Cmd = 32
            Main_KWDB_Cmd = 1
            Main_KWReports_Cmd = 2
            Main_KWTransactions_Cmd = 4
            Main_KP_Setup_Cmd = 8
            Main_KW_Setup_Cmd = 16
            Main_Sched_Cb = 64
            KWFunctions = 32
            KWFunc_RemoveGrp_Cmd = 1
            KWFunc_ReturnKeys_Cmd = 2
            KWFunc_ViewAlm_Cmd = 4
            KWFunc_Identify_Cmd = 8
            KWFunc_Setup_Cmd = 16
        End Enum
        Public Sub New()
            ReDim oKPSecuritySettings(MAX_WINDOW - 1)
        End Sub

        ''' <summary>
        ''' A WindowID outside 0 to 9 raises an index exception rather than returning False.
        ''' </summary>
        Public Function GetOptionAvailbility(ByVal WindowID As MainTabDefinition, ByVal OptionID As TabObjectDefinitions) As Boolean
            GetOptionAvailbility = DetermineMaskOption(oKPSecuritySettings(WindowID), OptionID)
        End Function

        Private Function DetermineMaskOption(ByVal Mask As Long, ByVal OptionID As Integer) As Boolean

            ' Any shared bit gives True: with mask 38 and OptionID 4, 38 And 4 is 4, so the option
            ' is available.
            If (Mask And OptionID) <> 0 Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

    Public Sub Init(ByVal MainConfigPath As String)
        mConfigPath = MainConfigPath
        mPWDB_Mgr = New KW_PW_DB
        mPWDB_Mgr.init(mConfigPath)
    End Sub
    Public Function NewSQLServerPCBioDB(ByVal iSrN As String, ByVal iSaUID As String, ByVal iSaPW As String) As Boolean
        NewSQLServerPCBioDB = mPWDB_Mgr.NewSQLServerPCBioDB(iSrN, iSaUID, iSaPW)
    End Function
    Public Function ServerConnection(ByVal iName As String, ByVal iUID As String, ByVal iPW As String) As Boolean
        ServerConnection = mPWDB_Mgr.testCNN(iName, iUID, iPW)
    End Function
    Public Function RootDBCNN() As Boolean
        RootDBCNN = mPWDB_Mgr.CheckRootDB
    End Function
    ''' <summary>
    ''' Keeps only the new path but hands both paths to the helper.
    ''' </summary>
    Public Sub Init(ByVal OldMainConfigPath As String, ByVal NewMainConfigPath As String)
        mConfigPath = NewMainConfigPath
        mPWDB_Mgr = New KW_PW_DB
        mPWDB_Mgr.init(OldMainConfigPath, NewMainConfigPath)
    End Sub

    Public Function UserKP_Login(ByVal UserName As String, ByVal PW As String) As KP_UserSecurityCP
        Dim oCPSettings As KP_UserSecurityCP
        Dim ouserLevel As Integer
        Dim oErr As String

        ' Levels 1 to 4 grant rights below; any other level besides 98 and 99 yields an object
        ' whose masks are all zero.
        ouserLevel = mPWDB_Mgr.GetPCUsersLevel(UserName, PW)

        ' Levels 99 and 98 each show a message looked up by its code, clear LastLoginUser and exit
        ' without assigning the result, so the caller receives Nothing and must test for it.
        If ouserLevel = 99 Then
            oErr = gf_Get_GlobalString("0940")
            MsgBox(oErr)
            LastLoginUser = ""
            Exit Function
        End If
        If ouserLevel = 98 Then
            oErr = gf_Get_GlobalString("0941")
            MsgBox(oErr)
            LastLoginUser = ""
            Exit Function
        End If

        ' A new object starts with every mask at zero, so each level sets only the bits it grants.
        oCPSettings = New KP_UserSecurityCP
        LastLoginUser = UserName
        With oCPSettings
            ' The added values are distinct bits within each sum, so addition acts as Or: the main
            ' mask is 1+2+4+8+16+32+64 = 127 and the functions mask 1+2+4+8+16+32 = 63.
            If ouserLevel = 1 Then
                .oKPSecuritySettings(KP_UserSecurityCP.MainTabDefinition.Main_Window) = KP_UserSecurityCP.TabObjectDefinitions.Main_KWDB_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KWReports_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KWTransactions_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KP_Setup_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KW_Setup_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KWFunction_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_Sched_Cb
                .oKPSecuritySettings(KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window) = KP_UserSecurityCP.TabObjectDefinitions.KWFunc_RemoveGrp_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_ReturnKeys_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_ViewAlm_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_Identify_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_Setup_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunctions
            End If

            If ouserLevel = 2 Then

                ' Main mask 2+4+32 = 38, with the full functions mask of 63.
                .oKPSecuritySettings(KP_UserSecurityCP.MainTabDefinition.Main_Window) = KP_UserSecurityCP.TabObjectDefinitions.Main_KWReports_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KWTransactions_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KWFunction_Cmd
                .oKPSecuritySettings(KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window) = KP_UserSecurityCP.TabObjectDefinitions.KWFunc_RemoveGrp_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_ReturnKeys_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_ViewAlm_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_Identify_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_Setup_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunctions

            End If

            If ouserLevel = 3 Then

                ' Main mask is 32 alone; functions mask 1+2+32 = 35.
                .oKPSecuritySettings(KP_UserSecurityCP.MainTabDefinition.Main_Window) = KP_UserSecurityCP.TabObjectDefinitions.Main_KWFunction_Cmd
                .oKPSecuritySettings(KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window) = KP_UserSecurityCP.TabObjectDefinitions.KWFunc_RemoveGrp_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunc_ReturnKeys_Cmd + KP_UserSecurityCP.TabObjectDefinitions.KWFunctions

            End If
            ' Main mask 2+4 = 6; the functions window mask stays zero, so nothing there is
            ' available.
            If ouserLevel = 4 Then
                .oKPSecuritySettings(KP_UserSecurityCP.MainTabDefinition.Main_Window) = KP_UserSecurityCP.TabObjectDefinitions.Main_KWReports_Cmd + KP_UserSecurityCP.TabObjectDefinitions.Main_KWTransactions_Cmd
            End If
        End With
        Return oCPSettings
    End Function

    Public Function Add_User(ByVal UID As Integer, ByVal UserName As String, ByVal PW As String, ByVal UserLevel As Integer) As Boolean
        Add_User = mPWDB_Mgr.UpdatePCUserTable(UID, UserName, PW, UserLevel)
    End Function

    Public Function Del_User(ByVal UserName As String) As Boolean
        Del_User = mPWDB_Mgr.DeletePCUser(UserName)
    End Function

    Public Function PCUsers() As DataTable
        PCUsers = mPWDB_Mgr.LoadPCUserTable()
    End Function

    Public Function LevelOneUserExist() As Boolean
        LevelOneUserExist = mPWDB_Mgr.LevelOneUserExist()
    End Function
    Public Function UserExist(ByVal iNo As Long, ByVal iName As String) As Boolean
        UserExist = mPWDB_Mgr.PCUserExist(iNo, iName)
    End Function
    Public Sub StorePCUsers(ByVal iCol As Collection)
        mPWDB_Mgr.StorePCUsers(iCol)
    End Sub
End Class
