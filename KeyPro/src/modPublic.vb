' Holds program-wide shared state and helpers: SQL Server connection settings kept in module
' fields, Declare bindings and marshaled structures for calls into bii_V1100.dll, and lookup
' functions that turn alarm, event, database-edit, key and connection codes into display text. The
' descriptor functions take their text from gf_Get_GlobalString, so labels follow the current
' culture's resource strings. The connection helpers share SQLServerName, SQLServerUID and
' SQLServerPW. SetupSQLServerParas or GetCreateRootSQLParameters sets them, GetSQLParameters reads
' them when building a SQL-authentication string, and clearSAAccount blanks them again.
' CloneObject returns an independent copy by writing an object to XML and reading it back.
Option Strict Off
Option Explicit On 
Imports ADODB
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing
Imports System.Xml.Serialization

Module modPublic

    Public Const REV_NO As String = "v1.9"
    Public Const DefaultRootDB As String = "Velvevel"
    ''' <summary>
    ''' Set by SetupSQLServerParas or GetCreateRootSQLParameters; GetSQLParameters reads this and
    ''' the next two fields only when WindowAuthenticateFlag is False.
    ''' </summary>
    Public SQLServerName As String
    Public SQLServerUID As String
    Public SQLServerPW As String
    Public SQLServerFlag As Boolean = False
    ''' <summary>
    ''' When True, GetSQLParameters ignores the three server fields above and builds a string for
    ''' the local default instance with the Windows identity.
    ''' </summary>
    Public WindowAuthenticateFlag As Boolean = False

    ''' <summary>
    ''' Each Declare binds to an export of bii_V1100.dll and returns an Integer. The DLL is loaded
    ''' on the first call, not at startup. ByRef parameters pass an address that the native code
    ''' writes its results into.
    ''' </summary>
    Public Declare Function BII_Purge_Port Lib "bii_V1100.dll" (ByVal Tx_Rx_Flag As Integer) As Integer
    Public Declare Function BII_Close_PC_Comm Lib "bii_V1100.dll" () As Integer
    Public Declare Function BII_Open_PC_Comm Lib "bii_V1100.dll" (ByVal Port As Integer) As Integer
    Public Declare Function BII_Set_Current_NetID Lib "bii_V1100.dll" (ByVal Netid As Integer) As Integer
    ''' <summary>
    ''' The BII_Template is marshaled by reference, so its fixed-size arrays must already have their
    ''' declared lengths before the call.
    ''' </summary>
    Public Declare Function BII_Get_Template Lib "bii_V1100.dll" (ByVal template_number As Integer, ByVal template_index As Integer, ByRef the_template As BII_Template) As Integer
    Public Declare Function BII_Set_PC_Baud_Rate Lib "bii_V1100.dll" (ByVal BaudRate As Integer) As Integer
    Public Declare Function BII_Verify Lib "bii_V1100.dll" (ByVal Template_ID As Integer, ByRef Score As Integer, ByVal Num_Templates_Compare As Integer, ByVal Async As Integer) As Integer
    Public Declare Function BII_Start_FPREnroll Lib "bii_V1100.dll" (ByVal TemplateID As Integer, ByVal Async As Integer) As Integer
    Public Declare Function BII_Finish_FPREnroll Lib "bii_V1100.dll" (ByRef Quality As Integer, ByRef Content As Integer, ByVal Async As Integer) As Integer
    Public Declare Function BII_Start_FPREnroll_Transfer Lib "bii_V1100.dll" (ByVal TemplateID As Integer) As Integer
    Public Declare Function BII_Finish_FPREnroll_Transfer Lib "bii_V1100.dll" (ByRef FPTemplate As BII_Template, ByRef Quality As Integer, ByRef Content As Integer) As Integer
    ''' <summary>
    ''' Passes the address of a single Integer rather than an array object.
    ''' </summary>
    Public Declare Function BII_Get_Template_List Lib "bii_V1100.dll" (ByRef TemplateListPtr As Integer) As Integer
    Public Declare Function BII_Get_Template_Admin_List Lib "bii_V1100.dll" (ByRef AdminTemplateList As BII_AdminList, ByVal OptionType As Integer) As Integer
    Public Declare Function BII_Get_Num_Templates Lib "bii_V1100.dll" () As Integer
    Public Declare Function BII_Send_Template Lib "bii_V1100.dll" (ByRef FPTemplate As BII_Template, ByVal Async As Integer) As Integer
    ''' <summary>
    ''' Both lists are passed as addresses of single Integers, and the count is passed by value in
    ''' Num_Templates.
    ''' </summary>
    Public Declare Function BII_Erase_Templates Lib "bii_V1100.dll" (ByRef TemplateID_List As Integer, ByRef TemplateIndexList As Integer, ByVal Num_Templates As Integer, ByVal Async As Integer) As Integer
    ''' <summary>
    ''' Each version argument is the address of one Byte that the DLL writes to.
    ''' </summary>
    Public Declare Function BII_Full_Version Lib "bii_V1100.dll" (ByRef DllVersion As Byte, ByRef AlgorithmVersion As Byte, ByRef KernalVersion As Byte, ByRef PICVersion As Byte) As Integer
    Public Declare Function BII_Get_Global_Thresh Lib "bii_V1100.dll" () As Integer
    Public Declare Function BII_Set_Global_Thresh Lib "bii_V1100.dll" (ByVal Thresh As Integer, ByVal Async As Integer) As Integer
    ''' <summary>
    ''' Alias maps the shorter VB name onto the exported entry point, so callers use Capture_Raw
    ''' while the DLL sees its own export name; the same applies to Capture_Downs.
    ''' </summary>
    Public Declare Function Capture_Raw Lib "bii_V1100.dll" Alias "BII_Capture_Raw_Image" (ByRef Image As BII_Raw, ByVal startr As Integer, ByVal startc As Integer, ByVal nr As Integer, ByVal nc As Integer) As Integer
    Public Declare Function Capture_Downs Lib "bii_V1100.dll" Alias "BII_Capture_DownSampled_Image" (ByRef s As BII_DownRaw) As Integer


    Public gYesString As String
    Public gNoString As String

#Region "Modem Configuration"

    ''' <summary>
    ''' Every member has an explicit value, so reordering the members does not change the numbers
    ''' they carry.
    ''' </summary>
    Public Enum KWConnectionModeType
        NoConnection = 0
        Direct = 1
        LAN = 2
        Modem = 3
        USB = 4
    End Enum

    Public ReservationFlag As Boolean
    Public DBReservationFlag As Boolean
#End Region

    Public gsAPPLICATION_NAME As String = "Key-Pro III"

    ''' <summary>
    ''' Its three Integers are laid out sequentially in declared order, which is the layout
    ''' BII_Get_Template_Admin_List receives by reference.
    ''' </summary>
    Public Structure BII_AdminList
        Dim ID As Integer
        Dim Index As Integer
        Dim AdminLevel As Integer
    End Structure

    ''' <summary>
    ''' Field order and types define the native memory layout, so adding, removing or reordering
    ''' fields changes what the DLL reads. Each ByValArray field is an inline block of exactly
    ''' SizeConst bytes. Allocate each array at that exact length before passing the structure,
    ''' because the marshaler rejects an embedded array whose length differs.
    ''' </summary>
    Public Structure BII_Template
        Dim id As Integer
        Dim employee_id As Integer

        Dim password As Integer
        Dim sensor_version As Byte
        Dim template_version As Byte
        ''' <summary>
        ''' A Byte array rather than a String, so no text conversion happens during marshaling;
        ''' callers encode and decode it themselves.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Public nam() As Byte
        Dim finger As Byte
        Dim Admin_Level As Byte
        Dim schedule As Byte
        Dim security_thresh As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=17)> Public noise_level() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public corramb() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public ihcor() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public ivcore() As Byte
        Dim temp_xoffset As Byte
        Dim temp_yoffset As Byte
        Dim index As Byte

        ''' <summary>
        ''' Its length matches TEMPLATE_SIZE; keep the two values equal.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=284)> Public inphase() As Byte

    End Structure

    ''' <summary>
    ''' Equal to the inphase SizeConst, so code sizing template buffers from this constant stays in
    ''' step with the structure.
    ''' </summary>
    Public Const TEMPLATE_SIZE As Integer = 284

    ''' <summary>
    ''' Filled by Capture_Downs through ByRef. The pixel data is not stored in this structure;
    ''' p_image holds an address as a 32-bit Integer.
    ''' </summary>
    Public Structure BII_DownRaw
        Dim nx_pix As Integer
        Dim ny_pix As Integer
        Dim bits_per_pixel As Integer
        Dim p_image As Integer
    End Structure

    ''' <summary>
    ''' Has the same shape as BII_DownRaw but is a separate type, used only by Capture_Raw.
    ''' </summary>
    Public Structure BII_Raw
        Dim nx_pix As Integer
        Dim ny_pix As Integer
        Dim bits_per_pixel As Integer
        Dim p_image As Integer
    End Structure

    ''' <summary>
    ''' The members carry no explicit values, so they number 0 to 4 in declaration order; inserting
    ''' a member shifts every later value.
    ''' </summary>
    Public Enum LockState
        UNLOCKED_POLLED_BY_THIS_PC
        UNLOCKED_POLLED_BY_OTHER_PC
        UNLOCKED_NOT_POLLED
        LOCKED_BY_THIS_PC
        LOCKED_BY_OTHER_PC
    End Enum

    ''' <summary>
    ''' Reservations.RStatus of a reservation still waiting to go to the cabinet as new
    ''' (UpdateReservation stores AddNew or Update; InitSetUpReservation puts every row back to 0).
    ''' </summary>
    Public Enum gDBReservationRecordStatus
        Active = KW_DB_Mgr.DBModType.AddNew
    End Enum

    ''' <summary>
    ''' These are Public Long variables rather than Const, so any code can reassign them at runtime.
    ''' </summary>
    Public glHEADER_FRONTDOOR As Long = 42330
    Public glHEADER_BACKDOOR As Long = 23205
    ''' <summary>
    ''' 65280 is &amp;HFF00 and 255 is &amp;HFF. For example, 4660 (&amp;H1234) And 65280 gives 4608
    ''' (&amp;H1200), and 4660 And 255 gives 52 (&amp;H34).
    ''' </summary>
    Public glMASK_BYTE_HIGH As Long = 65280
    Public glMASK_BYTE_LOW As Long = 255

#Region "Asynch I/O success flags"
#End Region

    ''' <summary>
    ''' Copies the object by serializing it to an XML string and deserializing that string into a
    ''' new instance. Only public read/write fields and properties survive the round trip, and the
    ''' type needs a public parameterless constructor for XmlSerializer. Passing Nothing fails at
    ''' oSource.GetType before anything is written. The result is typed Object, so callers cast it
    ''' back.
    ''' </summary>
    Friend Function CloneObject(ByVal oSource As Object) As Object

        Dim oReturn As Object
        Dim oXmlSer As System.Xml.Serialization.XmlSerializer
        Dim oStrWrtr As IO.StringWriter
        Dim oStrRdr As IO.StringReader
        Dim sInputXML As String

        oStrWrtr = New IO.StringWriter()

        ' The serializer is built from the runtime type, so a derived instance comes back as the
        ' derived type and not as the declared type.
        oXmlSer = New System.Xml.Serialization.XmlSerializer(oSource.GetType)
        oXmlSer.Serialize(oStrWrtr, oSource)

        sInputXML = oStrWrtr.ToString
        oStrRdr = New IO.StringReader(sInputXML)
        oReturn = oXmlSer.Deserialize(oStrRdr)

        oXmlSer = Nothing
        oStrWrtr = Nothing
        oStrRdr = Nothing

        Return oReturn

    End Function

    ''' <summary>
    ''' The function has no As clause and Option Strict is Off, so it returns Object; every branch
    ''' returns a String. ViolationCode matters only for kwAlarm_KeyLocker.
    ''' </summary>
    Public Function gf_GetAlmDescriptor(ByVal AlarmID As Integer, ByVal ViolationCode As Integer)

        Select Case AlarmID
            Case KWAlarm.kwAlarm_LowBatTran
                Return gf_Get_GlobalString("1300")
            Case KWAlarm.kwAlarm_BiometricsFail
                Return gf_Get_GlobalString("1301")
            Case KWAlarm.kwAlarm_DoorForced
                Return gf_Get_GlobalString("1302")
            Case KWAlarm.kwAlarm_DoorNotOpen
                Return gf_Get_GlobalString("1303")
            Case KWAlarm.kwAlarm_InvalidCard
                Return gf_Get_GlobalString("1304")
            Case KWAlarm.kwAlarm_InvalidKeyCode
                Return gf_Get_GlobalString("1305")
            Case KWAlarm.kwAlarm_InvalidNode
                Return gf_Get_GlobalString("1306")
            Case KWAlarm.kwAlarm_InvalidPCCom
                Return gf_Get_GlobalString("1307")
            Case KWAlarm.kwAlarm_InvalidUserCode
                Return gf_Get_GlobalString("1308")
            Case KWAlarm.kwAlarm_LowBatCritical
                Return gf_Get_GlobalString("1309")
            Case KWAlarm.kwAlarm_KeyOpenTooLong
                Return gf_Get_GlobalString("1310")
            Case KWAlarm.kwAlarm_KeyOpenTooLongClear
                Return gf_Get_GlobalString("1311")
            Case KWAlarm.kwAlarm_KeyOutOfHolster
                Return gf_Get_GlobalString("1312")
            Case KWAlarm.kwAlarm_KeyOutOfHolsterClear
                Return gf_Get_GlobalString("1313")
            Case KWAlarm.kwAlarm_KeyReturnedLate
                Return gf_Get_GlobalString("1314")
            Case KWAlarm.kwAlarm_MolexFail
                Return gf_Get_GlobalString("1315")
            Case KWAlarm.kwAlarm_RemovalDuringFault
                Return gf_Get_GlobalString("1316")
            Case KWAlarm.kwAlarm_ReservationAttemptFault
                Return gf_Get_GlobalString("1317")
            Case KWAlarm.kwAlarm_ReservationAttemptFailed
                Return gf_Get_GlobalString("1318")
            Case KWAlarm.kwAlarm_UserAlreadyInside
                Return gf_Get_GlobalString("1319")
            Case KWAlarm.kwAlarm_KeyLocker
                If ViolationCode = KWViolation.kwViolationNone Then
                    Return gf_Get_GlobalString("1320")
                Else
                    ' The code is appended with no separator. For example, violation 3 gives the
                    ' 1320 text followed by "L-3".
                    Return gf_Get_GlobalString("1320") & "L-" & ViolationCode.ToString
                End If

            Case KWAlarm.kwAlarm_ReturnFailLimitExceeded
                Return gf_Get_GlobalString("3700")

            Case Else
                ' Unmatched alarm IDs get fixed English text rather than a resource string, so
                ' this text is not localized.
                Return "Unknown Alarm"
        End Select

    End Function

    ''' <summary>
    ''' Maps an event ID to its resource text. Several IDs share one string, and an unknown ID still
    ''' returns readable text that includes the number.
    ''' </summary>
    Public Function gf_GetEventDescriptor(ByVal EventID As Integer) As String

        Select Case EventID

            ' Key-card and door-card access share string 1321, so the two events read the same in
            ' displays.
            Case KWEvent.kwEvent_AccessGranted_Key_Card
                Return gf_Get_GlobalString("1321")
            Case KWEvent.kwEvent_AccessGranted_Door_Card
                Return gf_Get_GlobalString("1321")
            Case KWEvent.kwEvent_KeyAccessModeRemoval
                Return gf_Get_GlobalString("1322")
            Case KWEvent.kwEvent_DoorAccessMode
                Return gf_Get_GlobalString("1323")
            Case KWEvent.kwEvent_Door_Opened_Closed
                Return gf_Get_GlobalString("1324")
            Case KWEvent.kwEvent_KeyReturned
                Return gf_Get_GlobalString("1325")
            Case KWEvent.kwEvent_KeyWasRemoved
                Return gf_Get_GlobalString("1326")
            Case KWEvent.kwEvent_Nothing
                Return gf_Get_GlobalString("1327")
            Case KWEvent.kwEvent_KeyDoor_Open_With_Keys
                Return gf_Get_GlobalString("1328")
            Case KWEvent.kwEvent_KeyDoor_Closed_Without_Key
                Return gf_Get_GlobalString("1329")
            Case KWEvent.kwEvent_DoorDidNotOpen
                Return gf_Get_GlobalString("3701")
            Case KWEvent.kwEvent_DoorClosed
                Return gf_Get_GlobalString("1330")
            Case KWEvent.kwEvent_SidedoorOpen
                Return gf_Get_GlobalString("1331")
            Case KWEvent.kwEvent_SidedoorLocked
                Return gf_Get_GlobalString("1332")
            Case KWEvent.kwEvent_RexOpen
                Return gf_Get_GlobalString("1333")
            Case KWEvent.kwEvent_EmergencyOpenOn
                Return gf_Get_GlobalString("1334")
            Case KWEvent.kwEvent_EmergencyOpenOff
                Return gf_Get_GlobalString("1335")
            Case KWEvent.kwEvent_SupervisorOverride
                Return gf_Get_GlobalString("1336")
            Case KWEvent.kwEvent_SideDoorWithoutKey
                Return gf_Get_GlobalString("1337")
            Case KWEvent.kwEvent_CommunicationsStarted
                Return gf_Get_GlobalString("1338")
            Case KWEvent.kwEvent_LockDown_Lifted
                Return gf_Get_GlobalString("1339")
            Case KWEvent.kwEvent_Supervisor_Lockdown_Cleared
                Return gf_Get_GlobalString("1340")
            Case KWEvent.kwEvent_Supervisor_Lockdown_Placed
                Return gf_Get_GlobalString("1341")
            Case KWEvent.kwEvent_CommunicationsTerminated
                Return gf_Get_GlobalString("1342")
            Case KWEvent.kwEvent_Set_DoorErrorTimeout
                Return gf_Get_GlobalString("1343")
            Case KWEvent.kwEvent_SetExtLockTimer
                Return gf_Get_GlobalString("1344")
            Case KWEvent.kwEvent_SetPC_Biometrics
                Return gf_Get_GlobalString("1345")
            Case KWEvent.kwEvent_SetMoreUsersTimer
                Return gf_Get_GlobalString("1346")
            Case KWEvent.kwEvent_UserValidationFailure
                Return gf_Get_GlobalString("1347")
            Case KWEvent.kwEvent_HostDownlineLoad
                Return gf_Get_GlobalString("1348")
            Case KWEvent.kwEvent_GroupKeyAccessModeEnable
                Return gf_Get_GlobalString("1349")
            Case KWEvent.kwEvent_GroupKeyAccessModeDisableGroup_Open
                Return gf_Get_GlobalString("1350")
            Case KWEvent.kwEvent_GroupKeyAccessModeDisableTZ
                Return gf_Get_GlobalString("1351")
            Case KWEvent.kwEvent_GroupKeyAccessModeDisableUser
                Return gf_Get_GlobalString("1352")
            Case KWEvent.kwEvent_KSVOverride_SKR
                Return gf_Get_GlobalString("1353")
            Case KWEvent.kwEvent_ExtraUserOverride_SKR
                Return gf_Get_GlobalString("1354")
            Case KWEvent.kwEvent_Bypass_SKR
                Return gf_Get_GlobalString("1355")
            Case KWEvent.kwEvent_ValidatedRemoval_Group
                Return gf_Get_GlobalString("1356")
            Case KWEvent.kwEvent_ValidatedRemoval_Key
                Return gf_Get_GlobalString("1357")
            Case KWEvent.kwEvent_ValidatedRemoval_KeyUser
                Return gf_Get_GlobalString("1358")
            Case KWEvent.kwEvent_EG_KAM
                Return gf_Get_GlobalString("1359")
            Case KWEvent.kwEvent_EK_KAM
                Return gf_Get_GlobalString("1360")
            Case KWEvent.kwEvent_ExitFromIdle
                Return gf_Get_GlobalString("1361")
            Case KWEvent.kwEvent_SKRViolation
                Return gf_Get_GlobalString("1362")
            Case KWEvent.kwEvent_OutOfRestriction
                Return gf_Get_GlobalString("1363")
            Case KWEvent.kwEvent_BypassSkrFromRestriction
                Return gf_Get_GlobalString("1364")
            Case KWEvent.kwEvent_RestrictionViolation
                Return gf_Get_GlobalString("1365")

            Case KWEvent.kwEvent_NoneSelected
                ' This case and kwEvent_CommLost return fixed English literals rather than
                ' resource strings.
                Return "(None)"

            Case KWEvent.kwEvent_CommLost
                Return "ALARM: Comm Lost"

            Case KWEvent.kwEvent_NetworkEthernet
                Return gf_Get_GlobalString("1366")
            Case KWEvent.kwEvent_NetworkModem
                Return gf_Get_GlobalString("1367")
            Case KWEvent.kwEvent_NetworkUSB
                Return gf_Get_GlobalString("1368")
            Case KWEvent.kwEvent_NetworkDirect
                Return gf_Get_GlobalString("1369")
            Case KWEvent.kwEvent_ModemUpload
                Return gf_Get_GlobalString("1370")
            Case KWEvent.kwEvent_Modem
                Return gf_Get_GlobalString("1371")
            Case KWEvent.kwEvent_Ethernet
                Return gf_Get_GlobalString("1372")
            Case KWEvent.kwEvent_Keypad_Logon_Data_Enable
                Return gf_Get_GlobalString("1373")
            Case KWEvent.kwEvent_Keypad_Logon_Data_Disable
                Return gf_Get_GlobalString("1374")
            Case KWEvent.kwEvent_Comm_Timeout
                Return gf_Get_GlobalString("1375")
            Case KWEvent.kwEvent_ExtendedRemoval_Key
                Return gf_Get_GlobalString("1376")
            ' Select Case tests cases in order, so the literal 5 reaches this branch only when no
            ' earlier KWEvent constant equals 5.
            Case 5
                Return gf_Get_GlobalString("1376")

            ' All five extended-removal variants collapse to the single string 3030.
            Case KWEvent.kwEvent_ExtendedRemoval_Key_User, KWEvent.kwEvent_ExtendedRemoval_Key_Group, KWEvent.kwEvent_ExtendedRemoval_Key_KeyUser, KWEvent.kwEvent_ExtendedRemoval_Key_KeyGroup, KWEvent.kwEvent_ExtendedRemoval_Key_KeyKeyUser
                Return gf_Get_GlobalString("3030")
            Case KWEvent.kwEvent_Click_Rest
                Return gf_Get_GlobalString("3031")

            Case Else
                ' For example, event 999 yields the 2074 text followed by ">999", which keeps the
                ' raw ID visible.
                Return gf_Get_GlobalString("2074") & ">" & EventID.ToString

        End Select


    End Function

    ''' <summary>
    ''' Maps a database edit type to its resource text. Any edit type not listed returns "*", not an
    ''' error.
    ''' </summary>
    Public Function gf_GetDBChangeDecriptor(ByVal DBEdit As DB_Transaction.KW3_DB_Edit_Type) As String

        Select Case DBEdit
            Case DB_Transaction.KW3_DB_Edit_Type.EG_KEYS
                Return gf_Get_GlobalString("3032")
            Case DB_Transaction.KW3_DB_Edit_Type.EG_NAME
                Return gf_Get_GlobalString("3033")
            Case DB_Transaction.KW3_DB_Edit_Type.EG_TYPE
                Return gf_Get_GlobalString("3034")
            Case DB_Transaction.KW3_DB_Edit_Type.EK_ACCESS
                Return gf_Get_GlobalString("3035")
            Case DB_Transaction.KW3_DB_Edit_Type.EK_KEYNAME
                Return gf_Get_GlobalString("3036")
            Case DB_Transaction.KW3_DB_Edit_Type.EK_KEYNAME2
                Return gf_Get_GlobalString("3037")
            Case DB_Transaction.KW3_DB_Edit_Type.EK_NOTE_OFF
                Return gf_Get_GlobalString("3038")
            Case DB_Transaction.KW3_DB_Edit_Type.EK_NOTE_ON
                Return gf_Get_GlobalString("3039")
            Case DB_Transaction.KW3_DB_Edit_Type.EK_SKR
                Return gf_Get_GlobalString("3040")
            Case DB_Transaction.KW3_DB_Edit_Type.ER_REST_ADD
                Return gf_Get_GlobalString("3041")
            Case DB_Transaction.KW3_DB_Edit_Type.ER_REST_DEL
                Return gf_Get_GlobalString("3042")
            Case DB_Transaction.KW3_DB_Edit_Type.ER_REST_EDIT
                Return gf_Get_GlobalString("3043")
            Case DB_Transaction.KW3_DB_Edit_Type.ETZ_NAME
                Return gf_Get_GlobalString("3044")
            Case DB_Transaction.KW3_DB_Edit_Type.ETZ_TIME
                Return gf_Get_GlobalString("3045")

                'Users
            Case DB_Transaction.KW3_DB_Edit_Type.EU_ACCESS
                Return gf_Get_GlobalString("3046")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_BIO_DISABLE
                Return gf_Get_GlobalString("3047")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_BIO_ENABLE
                Return gf_Get_GlobalString("3048")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_BIOMOD
                Return gf_Get_GlobalString("3049")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_CARDACCESS_DISABLE
                Return gf_Get_GlobalString("3050")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_CARDACCESS_ENABLE
                Return gf_Get_GlobalString("3051")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_CARDMOD
                Return gf_Get_GlobalString("3052")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_DEACTIVATE_ENABLE
                Return gf_Get_GlobalString("3053")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_DEAVTIVATE_DISABLE
                Return gf_Get_GlobalString("3054")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_DEPT
                Return gf_Get_GlobalString("3055")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_EMERREL_DISABLE
                Return gf_Get_GlobalString("3056")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_EMERREL_ENABLE
                Return gf_Get_GlobalString("3057")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_ENDDATE
                Return gf_Get_GlobalString("3058")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_FNAME
                Return gf_Get_GlobalString("3059")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_INSTANTKEY_DISABLE
                Return gf_Get_GlobalString("3060")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_INSTANTKEY_ENABLE
                Return gf_Get_GlobalString("3061")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_KEYPADLOGON_DISABLE
                Return gf_Get_GlobalString("3062")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_KEYPADLOGON_ENABLE
                Return gf_Get_GlobalString("3063")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_LNAME
                Return gf_Get_GlobalString("3064")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_MULTIKEY
                Return gf_Get_GlobalString("3065")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_ONETIME_DISABLE
                Return gf_Get_GlobalString("3066")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_ONETIME_ENABLE
                Return gf_Get_GlobalString("3067")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_PCBIO_DISABLE
                Return gf_Get_GlobalString("3068")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_PCBIO_ENABLE
                Return gf_Get_GlobalString("3069")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_PIN
                Return gf_Get_GlobalString("3070")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_RESTRICTION_DISABLE
                Return gf_Get_GlobalString("3071")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_RESTRICTION_ENABLE
                Return gf_Get_GlobalString("3072")
            Case DB_Transaction.KW3_DB_Edit_Type.EU_STARTDATE
                Return gf_Get_GlobalString("3073")

            Case Else
                Return "*"
        End Select

    End Function

    ''' <summary>
    ''' Only the five listed SKR types have a string. Any other value falls out of the Select, and
    ''' the function returns Nothing.
    ''' </summary>
    Public Function gf_GetSKRDescriptor(ByVal SKRID As Integer) As String

        Select Case SKRID
            Case DB_Key_Record.SKRType.Deactivated
                Return gf_Get_GlobalString("1378")
            Case DB_Key_Record.SKRType.Full_SecureMode
                Return gf_Get_GlobalString("1379")
            Case DB_Key_Record.SKRType.Dept_SecureMode
                Return gf_Get_GlobalString("1380")
            Case DB_Key_Record.SKRType.Dept_Mode
                Return gf_Get_GlobalString("1381")
            Case DB_Key_Record.SKRType.Unsecure_Mode
                Return gf_Get_GlobalString("1382")

        End Select

    End Function

    ''' <summary>
    ''' Any value other than single, dual or triple access returns Nothing, as in
    ''' gf_GetSKRDescriptor.
    ''' </summary>
    Public Function gf_GetKeyAccessDescriptor(ByVal KeyAccID As Integer) As String

        Select Case KeyAccID
            Case DB_Key_Record.KeyAccessType.SingleUserAccess
                Return gf_Get_GlobalString("1383")
            Case DB_Key_Record.KeyAccessType.DualUserAccess
                Return gf_Get_GlobalString("1384")
            Case DB_Key_Record.KeyAccessType.TripleUserAccess
                Return gf_Get_GlobalString("1385")
        End Select

    End Function

    ''' <summary>
    ''' For an unlisted value, the enum's ToString gives the member name, or its numeric text when
    ''' the value has no name.
    ''' </summary>
    Public Function gf_GetConnectionDescriptor(ByVal N As SCM.ConnStats) As String

        Select Case N
            Case SCM.ConnStats.AtemptingConnection
                Return gf_Get_GlobalString("1386")
            Case SCM.ConnStats.Connected
                Return gf_Get_GlobalString("1387")
            Case SCM.ConnStats.NotConnected
                Return gf_Get_GlobalString("1388")
            Case Else
                Return "Unknown Connection Code>" & N.ToString
        End Select

    End Function

    ''' <summary>
    ''' Returns a fixed number for each table type. Restrictions and TZs share 9. Any other type
    ''' falls through and returns 0, the default for an Integer function.
    ''' </summary>
    Public Function gf_GetModTypeColNumber(ByVal iType As KW_DB_Mgr.KWDBType) As Integer


        Select Case iType
            Case KW_DB_Mgr.KWDBType.Users
                Return 28
            Case KW_DB_Mgr.KWDBType.Keys
                Return 19
            Case KW_DB_Mgr.KWDBType.Groups
                Return 4
            Case KW_DB_Mgr.KWDBType.RestNodes
                Return 3
            Case KW_DB_Mgr.KWDBType.Restrictions
                Return 9
            Case KW_DB_Mgr.KWDBType.TZs
                Return 9
        End Select

    End Function

    ''' <summary>
    ''' Looks up a localized string by its numeric tag, with trailing whitespace removed. A tag
    ''' absent from the resources returns "UnknownTag&gt;" plus the tag, for example
    ''' "UnknownTag&gt;1300". It is not an exception.
    ''' </summary>
    Public Function gf_Get_GlobalString(ByVal TagNo As String) As String

        Dim s As String
        Dim rM As System.Resources.ResourceManager


        ' A new ResourceManager is built on every call. It reads the "KeyPro.KeyPro" resources
        ' from the assembly that contains frmConfigureKP.
        rM = New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmConfigureKP).Module.Assembly)
        ' This call sits outside the Try, so a missing resource set raises to the caller. A
        ' missing tag, by contrast, makes GetString return Nothing, with the usual fallback from
        ' the current culture to neutral resources.
        s = rM.GetString(TagNo, System.Globalization.CultureInfo.CurrentCulture())
        Try
            ' TrimEnd on Nothing throws a NullReferenceException, which is the path that produces
            ' the UnknownTag text.
            s = s.TrimEnd
        Catch ex As Exception
            s = "UnknownTag>" & TagNo
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Turns a Boolean into the localized yes (2502) or no (2503) string, the same strings
    ''' LoadgYesNoString caches.
    ''' </summary>
    Public Function gf_ConvertBoolean(ByVal iCode As Boolean) As String

        If iCode Then
            Return gf_Get_GlobalString("2502")
        Else
            Return gf_Get_GlobalString("2503")
        End If

    End Function

    ''' <summary>
    ''' Reverses gf_ConvertBoolean by a case-insensitive comparison with the localized yes string.
    ''' Anything else, including the no string, Nothing or unrelated text, returns False.
    ''' </summary>
    Public Function gf_ConvertYesNo(ByVal iCode As String) As Boolean

        Dim jhYes As String
        jhYes = UCase(gf_Get_GlobalString("2502"))

        If UCase(iCode) = jhYes Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Caches the yes and no strings in gYesString and gNoString. Those fields stay Nothing until
    ''' this runs, and a later culture change is not picked up until it runs again.
    ''' </summary>
    Public Sub LoadgYesNoString()

        gYesString = gf_Get_GlobalString("2502")
        gNoString = gf_Get_GlobalString("2503")

    End Sub

    ''' <summary>
    ''' Builds an OLE DB connection string for the SQLOLEDB provider for the given database. dbname
    ''' is an Object concatenated as text, and the stored server values are inserted without
    ''' quoting.
    ''' </summary>
    Public Function GetSQLParameters(ByVal dbname As Object) As String

        Dim ConnectionString As String

        If WindowAuthenticateFlag = True Then
            ' Windows-authentication branch: "Data Source=." targets the local default instance,
            ' and the stored server name, user and password are not used.
            ConnectionString = "Provider=SQLOLEDB.1;"
            ConnectionString &= " Data Source=.;;"
            ConnectionString &= " Integrated Security=SSPI;"
            ConnectionString &= " database=" & dbname

        Else
            ' For example, server "srv", uid "u", pwd "p" and database "db" produce
            ' "Provider=SQLOLEDB.1; Server=srv; uid=u; pwd=p; database=db".
            ConnectionString = "Provider=SQLOLEDB.1;"
            ConnectionString &= " Server=" & SQLServerName
            ConnectionString &= "; uid=" & SQLServerUID
            ConnectionString &= "; pwd=" & SQLServerPW
            ConnectionString &= "; database=" & dbname
        End If

        Return ConnectionString

    End Function


    ''' <summary>
    ''' Stores the given server, user and password in the shared module fields before building the
    ''' string. Every later GetSQLParameters call therefore uses these values too. With no As
    ''' clause, the function returns Object.
    ''' </summary>
    Public Function GetCreateRootSQLParameters(ByVal iSeName As String, ByVal iSRID As String, ByVal ISaPW As String, ByVal iDBName As String)

        SQLServerName = iSeName
        SQLServerUID = iSRID
        SQLServerPW = ISaPW
        Return GetSQLParameters(iDBName)

    End Function

    ''' <summary>
    ''' Replaces the shared server settings read by GetSQLParameters when Windows authentication is
    ''' off.
    ''' </summary>
    Public Sub SetupSQLServerParas(ByVal iSQLName As String, ByVal iUID As String, ByVal iPW As String)

        SQLServerName = iSQLName
        SQLServerUID = iUID
        SQLServerPW = iPW

    End Sub

    ''' <summary>
    ''' Blanks the shared server settings. SetupSQLServerParas or GetCreateRootSQLParameters has to
    ''' run again before the next SQL-authentication connection string is built.
    ''' </summary>
    Public Sub clearSAAccount()

        SQLServerName = ""
        SQLServerUID = ""
        SQLServerPW = ""

    End Sub

End Module
