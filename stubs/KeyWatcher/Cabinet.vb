' Stands in for a KeyWatcher electronic key cabinet (its controller, reached over the LAN port). It
' speaks the frames KeyPro's SCM class sends and answers each command KeyPro's bots send, keeping its
' own serial number, users, keys and where they are (in their box/slot, or out and by whom), groups,
' time zones, restrictions, alarms, predefined notes, reservations and transaction log in memory.
'
'   mono KeyWatcher.exe [port, default 3001] [data file]
'
' One connection at a time, on 127.0.0.1. Frame, every 16-bit field high byte first:
'   header(2: A55A front door, 5AA5 back door) size(2) command(2) data(size) CRC(2)
' CRC-16 (polynomial A001 reflected, seed 0) over size, command and data; a frame with a bad CRC is
' dropped. A reply is the command + 1 with byte 0 the status (0 = done). The cabinet is not biometric.
' Data file, one item a line (# starts a comment):
'   serial <number>
'   user <uid> <pin> <access level> <first name> <last name>
'   key <key no> <name> <box> <slot> [dual|trip] [out <uid> [due <minutes from now>]]
'   group <no> <name> <key no> ...
'   tz <no> <name> <start hour> <end hour>
'   alarm <alarm type> <key no> <box> <slot>
'   note <no> <text>
'   option <setup option byte> <value>    (as frmSetup sets them: 3 return method, 11 SKR ...)
'   keypad <uid>                          (a user works at the keypad: PC user logons are answered busy)
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets

Public Module Cabinet

    Enum Command
        LOGON = 1 : LOGOFF = 3 : MULTI_USER_LOGIN = 5 : SET_SLV_DR_SENSOR_DATA = 18 : GETSET_CARDREADER_TYPE = 20
        GET_SYS_SLAVE_SETTINGS = 22 : CLEAR_RESERVATION_DB = 67 : UPD_RESERVATION = 69 : CLEAR_PREDEFINED_NOTES = 71
        UPD_PREDEFINED_NOTE = 73 : UPD_USER_DB_RECORD = 75 : GET_USER_DB_RECORD = 77 : GET_KEY_DB_RECORD = 80
        UPD_KEY_DB_RECORD = 82 : UPD_RESTRIC_NODE_DB_RECORD = 87 : GET_RESTRIC_NODE_DB_RECORD = 89
        UPD_GROUP_DB_RECORD = 96 : GET_GROUP_DB_RECORD = 98 : UPD_TZ_DB_RECORD = 100 : GET_TZ_DB_RECORD = 102
        SETUP_START = 106 : GETSET_SETUP_OPTIONS = 108 : GET_SYSTEM_TIME_DATE = 110 : UPD_SYSTEM_TIME = 114
        UPD_SYSTEM_DATE = 118 : SYNC_START_REQ = 122 : REQ_CRC_DATA = 126 : GET_DB_FLAG_SIGS = 128
        SET_DB_FLAG_SIGS = 130 : REL_LOCATION_REQ = 132 : REL_LOCATION_REPLY = 134 : REL_LOCATION_DATA = 135
        REMOVE_KEY_START = 144 : REMOVE_KEY_LIST = 146 : REMOVE_GROUP_START = 149 : REMOVE_GROUP_DATA = 151
        RETURN_KEY_AUTO_START = 160 : RETURN_KEY_AUTO_KEY_CT = 162 : RETURN_KEY_MANUAL_START = 164
        RETURN_KEY_MANUAL_BOXNO = 166 : RETURN_KEY_NONRANDOM_START = 168 : RETURN_KEY_LIST = 170
        BACKUP_START = 176 : BU_STARTFILE = 178 : BU_GETNEXTRECORD = 180 : RESTORE_START = 181 : SELECT_DB_RESET = 183
        GET_ALARM_LIST_START = 192 : GET_ALARM_RECORD = 194 : CANCEL_ALARM_LIST_REQ = 196 : BIO_GETUSERTEMPLATE = 206
        CLR_BIO_FLAG = 208 : BIO_CLR_USER_TEMPLATE = 210 : BIO_CLR_ALL_TEMPLATES = 212 : UPD_BIO_TEMPLATE = 222
        ERR = 240 : GET_SM_STATUS_SLASH_CONT = 241 : FRONTDOOR_PING_NO_REPLY = 258
        BD_LOGON = 4096 : BD_LOGOFF = 4098 : REQ_UNREPORTED_TRANS_CNT = 4100 : REQ_TRANSACTION_DL_START = 4102
        GET_TRANSACTION = 4104 : PC_ARCHIVE_CONFIRM = 4107 : CONFIRM_USER_PIN = 4109 : INDENTIFY = 4111
        GET_USER_KEY_STATUS = 4354 : GET_KEY_RETURN_MODE = 4358 : BACKDOOR_PING_NORESPONCE = 4368
        QUERY_MU_LOGIN_4_KEYLIST = 4386 : GET_SKR_STATUS = 4400 : GET_SKR23_STATUS = 4402 : LIVE_KEY_START = 4576
        KEY_INVENTORY_GET = 4578 : LIVE_KEY_GET = 4580 : KEY_KEY_IN_USE_GET = 4582
    End Enum

    ' Tables 0 users, 1 keys, 2 restrictions, 3 groups, 4 time zones: record bytes by record number, as
    ' the PC's FreezeDry packs them; each record ends with its CRC and checksum at CrcPos.
    Const USERS As Integer = 0, KEYS As Integer = 1, GROUPS As Integer = 3, TZS As Integer = 4
    ReadOnly RecLen() As Integer = {56, 45, 106, 223, 27}
    ReadOnly CrcPos() As Integer = {52, 40, 102, 219, 23}
    ReadOnly RecCmd() As Command = {Command.GET_USER_DB_RECORD, Command.GET_KEY_DB_RECORD, Command.GET_RESTRIC_NODE_DB_RECORD, Command.GET_GROUP_DB_RECORD, Command.GET_TZ_DB_RECORD}
    ReadOnly UpdCmd() As Command = {Command.UPD_USER_DB_RECORD, Command.UPD_KEY_DB_RECORD, Command.UPD_RESTRIC_NODE_DB_RECORD, Command.UPD_GROUP_DB_RECORD, Command.UPD_TZ_DB_RECORD}
    ' Event codes (KeyPro's DB_Transaction.KW3_T)
    Const EV_LOGON As Integer = 1, EV_RETURN As Integer = 17, EV_REMOVE As Integer = 18, EV_REMOVE_REL_LOC As Integer = 20
    Const EV_TIME_SET As Integer = 48, EV_DATE_SET As Integer = 49, EV_ALARM_CANCEL As Integer = 128

    Dim mSerial As Long = 123456
    Dim mTables() As SortedDictionary(Of Integer, Byte()) = Enumerable.Range(0, 5).Select(Function(i) New SortedDictionary(Of Integer, Byte())).ToArray
    Dim mOutBy As New Dictionary(Of Integer, Integer)           ' key no -> user who took it
    Dim mOutSince As New Dictionary(Of Integer, Date)
    Dim mDueBack As New Dictionary(Of Integer, Date)            ' key no -> when the key out is due back
    Dim mKeypadBusy As Boolean
    Dim mAlarms As New List(Of Byte())                          ' AUX_GET_ALARM_RECORD_REPLY bytes 1-16
    Dim mNotes As New SortedDictionary(Of Integer, String)
    Dim mReservations As New List(Of Byte())
    Dim mTrans As New List(Of Byte())                           ' AUX_GET_TRANSACTION_REPLY bytes 1..
    Dim mReported As Integer                                    ' transactions archived by the PC
    Dim mSigs(9) As Byte
    Dim mOptions(51) As Byte                                    ' AUX_GETSET_SETUP_OPTIONS bytes 1-51
    Dim mCardReader, mTimeFormat As Integer
    Dim mDoorSensor(63) As Byte
    Dim mClockOffset As TimeSpan
    Dim mNextAlarmID As Integer = 1
    ' The session
    Dim mUser As Integer = -1                                   ' front-door user, -1 none
    Dim mBackDoor As Boolean
    Dim mUser2, mUser3 As Integer                               ' users 2 and 3 of a multi-user action
    Dim mEvents As New Queue(Of Byte())                         ' replies for AUX_GET_SM_STATUS_SLASH_CONT
    Dim mTable, mCursor As Integer

    Public Sub Main(ByVal Args() As String)
        Dim Port As Integer = If(Args.Length > 0, CInt(Args(0)), 3001)
        mOptions(3) = 1 : PutText(mOptions, 15, "KEYWATCHER", 16) : PutText(mOptions, 31, "STAND-IN", 16)
        If Args.Length > 1 Then Load(Args(1))
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("KeyWatcher stand-in, serial " & mSerial & ", listening on 127.0.0.1:" & Port)
        Do
            Using Client As TcpClient = Listener.AcceptTcpClient()
                Console.WriteLine("connected")
                Serve(Client.GetStream())
                Console.WriteLine("disconnected")
            End Using
        Loop
    End Sub

#Region "Frames"
    Sub Serve(ByVal Link As Stream)
        Dim Hdr(5) As Byte
        Dim Data() As Byte
        Dim Size, Cmd As Integer
        Dim RCmd As Command
        Dim Reply() As Byte
        mUser = -1 : mBackDoor = False : mEvents.Clear()
        Try
            Do
                ReadAll(Link, Hdr, 0, 2)
                Do Until (Hdr(0) = &HA5 And Hdr(1) = &H5A) Or (Hdr(0) = &H5A And Hdr(1) = &HA5)
                    Hdr(0) = Hdr(1)
                    ReadAll(Link, Hdr, 1, 1)
                Loop
                ReadAll(Link, Hdr, 2, 4)
                Size = Hdr(2) * 256 + Hdr(3)
                If Size > 512 Then Continue Do
                ReDim Data(Size + 1)
                ReadAll(Link, Data, 0, Size + 2)
                If Crc16(0, Hdr.Skip(2).Concat(Data.Take(Size))) <> Data(Size) * 256 + Data(Size + 1) Then
                    Console.WriteLine("CRC error, frame dropped")
                    Continue Do
                End If
                Cmd = Hdr(4) * 256 + Hdr(5)
                ReDim Preserve Data(Size - 1)
                RCmd = CType(Cmd + 1, Command)
                Try
                    Reply = Answer(CType(Cmd, Command), Data, RCmd)
                Catch ex As Exception                                   ' a request the cabinet cannot read
                    RCmd = Command.ERR : Reply = {66}
                End Try
                Console.WriteLine("{0} {1}({2}) -> {3}", If(Hdr(0) = &H5A, "BD", "FD"), CType(Cmd, Command), Size, If(Reply Is Nothing, "-", RCmd.ToString & " [" & String.Join(" ", Reply.Take(8)) & If(Reply.Length > 8, " ..", "") & "]"))
                If Reply IsNot Nothing Then
                    Dim F As New List(Of Byte) From {Hdr(0), Hdr(1)}
                    PutWord(F, Reply.Length) : PutWord(F, RCmd) : F.AddRange(Reply)
                    PutWord(F, Crc16(0, F.Skip(2)))
                    Link.Write(F.ToArray, 0, F.Count)
                End If
            Loop
        Catch ex As IOException
        End Try
    End Sub

    Sub ReadAll(ByVal Link As Stream, ByVal Buf() As Byte, ByVal Offset As Integer, ByVal Count As Integer)
        Dim N As Integer
        Do While Count > 0
            N = Link.Read(Buf, Offset, Count)
            If N <= 0 Then Throw New EndOfStreamException
            Offset += N : Count -= N
        Loop
    End Sub

    ''' <summary>CRC-16, polynomial A001 reflected; KeyPro uses seed 0 for frames, AAAA for user IDs and PINs.</summary>
    Function Crc16(ByVal Seed As Integer, ByVal Bytes As IEnumerable(Of Byte)) As Integer
        Dim Crc As Integer = Seed
        For Each B As Byte In Bytes
            Crc = Crc Xor B
            For i As Integer = 1 To 8
                Crc = If((Crc And 1) <> 0, (Crc >> 1) Xor &HA001, Crc >> 1)
            Next
        Next
        Return Crc
    End Function
#End Region

#Region "Commands"
    Function Answer(ByVal Cmd As Command, ByVal D() As Byte, ByRef RCmd As Command) As Byte()
        Dim R As New List(Of Byte) From {0}
        Dim i, K As Integer
        Select Case Cmd
            Case Command.LOGON, Command.LOGOFF, Command.BD_LOGON, Command.BD_LOGOFF, Command.FRONTDOOR_PING_NO_REPLY, Command.BACKDOOR_PING_NORESPONCE
            Case Else
                ' Back-door commands (4096 and up) need the back door open, the others a user logged on.
                If If(Cmd >= 4096, Not mBackDoor, mUser < 0) Then RCmd = Command.ERR : Return {2}
        End Select

        Select Case Cmd
            Case Command.FRONTDOOR_PING_NO_REPLY, Command.BACKDOOR_PING_NORESPONCE
                Return Nothing
            Case Command.LOGON
                If mKeypadBusy Then RCmd = Command.ERR : Return {3}
                K = Word(D, 0)
                If Not mTables(USERS).ContainsKey(K) OrElse Word(mTables(USERS)(K), 2) <> Word(D, 2) OrElse (mTables(USERS)(K)(47) And &H20) <> 0 Then Return {2}
                mUser = K : mUser2 = -1 : mUser3 = -1 : mBackDoor = False : mEvents.Clear()
                R = New List(Of Byte) : PutWord(R, K) : PutWord(R, K) : R.AddRange(UserName(K, 32))
                AddTrans(EV_LOGON, R)
                Return {0}
            Case Command.LOGOFF
                mUser = -1
                Return {0}
            Case Command.BD_LOGON
                If D.Length < 4 OrElse Serial(D, 0) <> mSerial Then Return {&H60}
                mBackDoor = True
                Return {0}
            Case Command.BD_LOGOFF
                mBackDoor = False
                Return {0}

                ' ----- users 2 and 3, key status
            Case Command.CONFIRM_USER_PIN, Command.QUERY_MU_LOGIN_4_KEYLIST
                If mKeypadBusy And Cmd = Command.CONFIRM_USER_PIN Then RCmd = Command.ERR : Return {3}
                K = UserByCrc(D, 1)
                If K < 0 Then Return {2}
                If Cmd = Command.CONFIRM_USER_PIN Then Return {0}
                If D(0) = 2 Then mUser2 = K Else mUser3 = K
                R.Add(D(0)) : PutWord(R, K) : R.Add(D(5))
                For i = 6 To D.Length - 2 Step 2
                    PutWord(R, Word(D, i)) : R.Add(If(mTables(KEYS).ContainsKey(Word(D, i)), 1, 0))
                Next
            Case Command.MULTI_USER_LOGIN
                mUser2 = UserByCrc(D, 0) : mUser3 = UserByCrc(D, 4)
            Case Command.GET_USER_KEY_STATUS, Command.GET_SKR_STATUS
                K = Word(D, 2)
                R.Add(0) : PutWord(R, K)
                If Not mTables(KEYS).ContainsKey(K) Then
                    R.Add(6)
                ElseIf Cmd = Command.GET_USER_KEY_STATUS Then
                    R.Add(If(mOutBy.ContainsKey(K), 0, {1, 3, 4}(MultiUser(K))))    ' 0 out (by), 1 in, 3/4 in for 2/3 users
                Else
                    R.Add(If(mOutBy.ContainsKey(K), ReturnStatus(K), 1))             ' returning a key that is in: 1
                End If
                PutWord(R, If(mOutBy.ContainsKey(K), mOutBy(K), 0))
            Case Command.GET_SKR23_STATUS
                R.Add(0) : R.Add(0)
                For i = 7 To D.Length - 2 Step 2
                    K = Word(D, i)
                    PutWord(R, K) : R.Add(If(mOutBy.ContainsKey(K) AndAlso mTables(KEYS).ContainsKey(K), ReturnStatus(K), 0))
                Next
            Case Command.GET_KEY_RETURN_MODE
                R = New List(Of Byte) From {CByte({2, 1, 3}(mOptions(3) Mod 3)), CByte(MaxBox()), CByte(If(mOptions(11) <> 0, 1, 0))}

                ' ----- key removal and return
            Case Command.REMOVE_KEY_START, Command.REMOVE_GROUP_START, Command.RETURN_KEY_AUTO_START, Command.RETURN_KEY_MANUAL_START, Command.RETURN_KEY_NONRANDOM_START
                mEvents.Clear()
            Case Command.REMOVE_KEY_LIST
                mUser2 = UserByCrc(D, 0) : mUser3 = UserByCrc(D, 4)
                Return ReleaseKeys(Enumerable.Range(0, (D.Length - 9) \ 4).ToDictionary(Function(n) Word(D, 9 + 4 * n), Function(n) Word(D, 11 + 4 * n)))
            Case Command.REMOVE_GROUP_DATA
                If Not mTables(GROUPS).ContainsKey(D(0)) Then Return {1}
                Dim G() As Byte = mTables(GROUPS)(D(0))
                Return ReleaseKeys(Enumerable.Range(0, 100).Select(Function(n) Word(G, 17 + 2 * n)).Where(Function(n) n > 0).ToDictionary(Function(n) n, Function(n) 0))
            Case Command.RETURN_KEY_AUTO_KEY_CT, Command.RETURN_KEY_MANUAL_BOXNO, Command.RETURN_KEY_LIST
                Dim Notes As Dictionary(Of Integer, Integer) = Enumerable.Range(0, (D.Length - 1) \ 4).ToDictionary(Function(n) Word(D, 1 + 4 * n), Function(n) Word(D, 3 + 4 * n))
                Dim KeyList As IEnumerable(Of Integer) = Notes.Keys.ToList
                ' Without a list the user puts back his keys: any D(0) of them, or those of box D(0).
                If Not KeyList.Any And Cmd = Command.RETURN_KEY_AUTO_KEY_CT Then KeyList = mOutBy.Keys.OrderBy(Function(n) If(mOutBy(n) = mUser, 0, 1)).Take(D(0)).ToList
                If Not KeyList.Any And Cmd = Command.RETURN_KEY_MANUAL_BOXNO Then KeyList = mOutBy.Keys.Where(Function(n) mOutBy(n) = mUser And mTables(KEYS)(n)(36) = D(0)).ToList
                For Each K In KeyList
                    If mOutBy.ContainsKey(K) Then
                        KeyTrans({EV_RETURN, 37, 39}(MultiUser(K)), K, If(Notes.ContainsKey(K), Notes(K), 0))
                        mOutBy.Remove(K) : mDueBack.Remove(K)
                        mEvents.Enqueue(KeyEvent(K))
                    End If
                Next
            Case Command.GET_SM_STATUS_SLASH_CONT
                ' One key taken or put back per reply (bit 1, event 5, key); then done (bits 1 and 0).
                Return If(mEvents.Count > 0, mEvents.Dequeue(), New Byte() {3, 0, 0, 0, 0})
            Case Command.REL_LOCATION_REQ
                RCmd = Command.REL_LOCATION_REPLY
                R.Add(CByte(MaxBox()))
            Case Command.REL_LOCATION_DATA
                If D(0) < 1 Or D(0) > MaxBox() Or Word(D, 1) < 1 Then Return {71}
                For Each K In mTables(KEYS).Keys.Where(Function(n) Not mOutBy.ContainsKey(n) And (mTables(KEYS)(n)(36) And &H3F) = D(0) And mTables(KEYS)(n)(37) = Word(D, 1)).ToList
                    KeyTrans(EV_REMOVE_REL_LOC, K, 0)
                    mOutBy(K) = mUser : mOutSince(K) = Clock()
                Next

                ' ----- settings
            Case Command.SETUP_START
                R.Add(0) : R.AddRange(Text(Format(mSerial, "000000"), 6)) : R.Add(2)
            Case Command.GET_SYSTEM_TIME_DATE
                R = New List(Of Byte) : PutWord(R, DateWord(Clock())) : PutWord(R, TimeWord(Clock()))
                R.Add(CByte(Clock().Second)) : R.Add(CByte(mTimeFormat)) : R.Add(mOptions(1))
            Case Command.UPD_SYSTEM_TIME
                mClockOffset = Clock().Date.AddHours(D(0)).AddMinutes(D(1)).AddSeconds(D(2)) - Date.Now
                mTimeFormat = D(3)
                MiscTrans(EV_TIME_SET)
            Case Command.UPD_SYSTEM_DATE
                mClockOffset = New Date(2000 + D(2), D(1), D(0)).Add(Clock().TimeOfDay) - Date.Now
                mOptions(1) = D(3)
                MiscTrans(EV_DATE_SET)
            Case Command.GETSET_SETUP_OPTIONS
                If D(0) = 1 Then Array.Copy(D, 1, mOptions, 1, Math.Min(51, D.Length - 1)) Else R.AddRange(mOptions.Skip(1))
            Case Command.GETSET_CARDREADER_TYPE
                If D(0) = 1 Then mCardReader = D(1) Else R.Add(0) : R.Add(CByte(mCardReader))
            Case Command.GET_SYS_SLAVE_SETTINGS
                R.Add(CByte(MaxBox())) : R.AddRange(mDoorSensor.Skip(1).Take(MaxBox()))
            Case Command.SET_SLV_DR_SENSOR_DATA
                mDoorSensor(D(0) And 63) = D(1)
            Case Command.INDENTIFY
                R.Add(0) : R.AddRange(Text(Format(mSerial, "000000"), 6)) : R.AddRange(Text("SIM 1.0", 7)) : R.AddRange(Text("10", 2))
                R.AddRange(New Byte(5) {}) : R.AddRange(Text("0100ENG ", 8)) : R.AddRange(Text(New String("0"c, 33), 33))

                ' ----- alarms
            Case Command.GET_ALARM_LIST_START
                mCursor = 0
            Case Command.GET_ALARM_RECORD
                If D(0) = 1 Then mCursor = 0
                If mCursor >= mAlarms.Count Then Return {69}
                R.AddRange(mAlarms(mCursor)) : mCursor += 1
            Case Command.CANCEL_ALARM_LIST_REQ
                For i = 0 To D.Length - 2 Step 2
                    Dim ID As Integer = Word(D, i)
                    For Each A In mAlarms.Where(Function(x) ID > 0 And Word(x, 0) = ID).ToList
                        Dim T As New List(Of Byte) : PutWord(T, mUser) : PutWord(T, 0) : T.AddRange(UserName(mUser, 39)) : T.Add(A(7))
                        AddTrans(EV_ALARM_CANCEL, T)
                        mAlarms.Remove(A)
                    Next
                Next

                ' ----- transactions
            Case Command.REQ_UNREPORTED_TRANS_CNT
                R = New List(Of Byte) : PutWord(R, mTrans.Count - mReported)
            Case Command.REQ_TRANSACTION_DL_START
                If Serial(D, 0) <> mSerial Then Return {&H60}
                mCursor = mReported
            Case Command.GET_TRANSACTION
                If mCursor >= mTrans.Count Then Return {68}
                R.AddRange(mTrans(mCursor)) : mCursor += 1
            Case Command.PC_ARCHIVE_CONFIRM
                mReported = Math.Max(mReported, mCursor)

                ' ----- database: backup, restore, sync
            Case Command.BACKUP_START, Command.RESTORE_START, Command.SYNC_START_REQ
                If Serial(D, 0) <> mSerial Then Return {&H60}
                R.Add(0)                                                ' not biometric
                If Cmd = Command.BACKUP_START Then
                    For Each T In {0, 1, 3, 4, 2}
                        PutWord(R, mTables(T).Count)
                    Next
                End If
            Case Command.BU_STARTFILE
                mTable = D(0) : mCursor = 0
            Case Command.BU_GETNEXTRECORD
                RCmd = RecCmd(mTable) + 1
                If mCursor >= mTables(mTable).Count Then Return {1}
                R.AddRange(mTables(mTable).Values.ElementAt(mCursor)) : mCursor += 1
            Case Command.GET_USER_DB_RECORD, Command.GET_KEY_DB_RECORD, Command.GET_RESTRIC_NODE_DB_RECORD, Command.GET_GROUP_DB_RECORD, Command.GET_TZ_DB_RECORD
                Dim T As Integer = Array.IndexOf(RecCmd, Cmd)
                K = If(T >= GROUPS, D(0), Word(D, 0))
                If Not mTables(T).ContainsKey(K) Then Return {1}
                R.AddRange(mTables(T)(K))
            Case Command.SELECT_DB_RESET
                mTables(D(0)).Clear()
                If D(0) = KEYS Then mOutBy.Clear()
            Case Command.UPD_USER_DB_RECORD, Command.UPD_KEY_DB_RECORD, Command.UPD_RESTRIC_NODE_DB_RECORD, Command.UPD_GROUP_DB_RECORD, Command.UPD_TZ_DB_RECORD
                Dim T As Integer = Array.IndexOf(UpdCmd, Cmd)
                Dim Rec(RecLen(T) - 1) As Byte
                Array.Copy(D, If(T >= GROUPS, 1, 3), Rec, 0, Math.Min(RecLen(T), D.Length - If(T >= GROUPS, 1, 3)))
                K = RecNo(T, Rec)
                If D(0) = 2 Then mTables(T).Remove(K) Else mTables(T)(K) = Rec      ' 2 = delete
            Case Command.GET_DB_FLAG_SIGS
                R.AddRange(mSigs)                                       ' no table changed here
            Case Command.SET_DB_FLAG_SIGS
                Array.Copy(D, 1, mSigs, 0, 10)
            Case Command.REQ_CRC_DATA
                R.Clear()
                For Each Pair In mTables(D(0)).Where(Function(x) x.Key >= Word(D, 1)).Take(80)
                    PutWord(R, Pair.Key) : PutWord(R, Word(Pair.Value, CrcPos(D(0)))) : PutWord(R, Word(Pair.Value, CrcPos(D(0)) + 2))
                Next
            Case Command.BIO_GETUSERTEMPLATE
                Return {1}
            Case Command.CLR_BIO_FLAG, Command.BIO_CLR_USER_TEMPLATE, Command.BIO_CLR_ALL_TEMPLATES, Command.UPD_BIO_TEMPLATE
            Case Command.CLEAR_PREDEFINED_NOTES
                mNotes.Clear()
            Case Command.UPD_PREDEFINED_NOTE
                mNotes(D(0)) = Str(D, 1, 40)
            Case Command.CLEAR_RESERVATION_DB
                mReservations.Clear()
            Case Command.UPD_RESERVATION
                mReservations.Add(D.Skip(1).ToArray)

                ' ----- live reports: keys out, keys in, each key and alarm
            Case Command.LIVE_KEY_START
                mCursor = 0
            Case Command.KEY_KEY_IN_USE_GET, Command.KEY_INVENTORY_GET
                Dim Out As Boolean = (Cmd = Command.KEY_KEY_IN_USE_GET)
                Dim List = mTables(KEYS).Keys.Where(Function(n) mOutBy.ContainsKey(n) = Out).Skip(mCursor).Take(If(Out, 24, 120)).ToList
                If List.Count = 0 Then Return {1}
                R.Add(CByte(List.Count))                                ' records from byte 2
                For Each K In List
                    If Out Then
                        R.Add(EV_REMOVE) : R.Add(mTables(KEYS)(K)(36)) : PutWord(R, K) : PutWord(R, DateWord(mOutSince(K))) : PutWord(R, TimeWord(mOutSince(K)))
                        R.Add(CByte(mOutSince(K).Second)) : PutWord(R, mOutBy(K)) : PutWord(R, 0) : PutWord(R, 0) : R.AddRange(New Byte(5) {})
                    Else
                        PutWord(R, K) : R.Add(mTables(KEYS)(K)(36)) : R.Add(mTables(KEYS)(K)(37))
                    End If
                Next
                mCursor += List.Count
            Case Command.LIVE_KEY_GET
                ' One key or alarm a reply: 2 transaction, 3 alarm, 4 key in, 5 box, 6 slot, 8 key, 10 date,
                ' 12 time, 14 seconds, 15 user 1, 17 user 2, 19 user 3, 21 flags.
                If mCursor >= mTables(KEYS).Count + mAlarms.Count Then Return {1}
                R.Add(0)
                If mCursor < mTables(KEYS).Count Then
                    K = mTables(KEYS).Keys.ElementAt(mCursor)
                    Dim Out As Boolean = mOutBy.ContainsKey(K)
                    Dim Since As Date = If(Out, mOutSince(K), Clock())
                    R.Add(CByte(If(Out, 1, 0))) : R.Add(0) : R.Add(CByte(If(Out, 0, 1)))
                    R.Add(CByte(mTables(KEYS)(K)(36) And &H3F)) : PutWord(R, mTables(KEYS)(K)(37)) : PutWord(R, K)
                    PutWord(R, DateWord(Since)) : PutWord(R, TimeWord(Since)) : R.Add(CByte(Since.Second))
                    PutWord(R, If(Out, mOutBy(K), 0)) : PutWord(R, 0) : PutWord(R, 0) : R.Add(0)
                Else
                    Dim A() As Byte = mAlarms(mCursor - mTables(KEYS).Count)
                    Dim AT As Integer = Word(A, 4)                      ' alarm time: seconds / 2, minute << 5, hour << 11
                    R.Add(0) : R.Add(A(7)) : R.Add(1) : R.Add(A(8)) : R.Add(0) : R.Add(A(9)) : R.AddRange(A.Skip(12).Take(2))
                    R.AddRange(A.Skip(2).Take(2)) : PutWord(R, (AT >> 11) + ((AT >> 5) And 63) * 32) : R.Add(CByte((AT And 31) * 2))
                    R.AddRange(A.Skip(14).Take(2)) : R.AddRange(New Byte(4) {})
                End If
                mCursor += 1
            Case Else
                RCmd = Command.ERR : Return {1}                               ' unknown command
        End Select
        Return R.ToArray
    End Function

    ''' <summary>
    ''' Opens the slots of the keys (key no -> note ID) the user (with users 2 and 3 for dual and triple
    ''' keys) may take: each taken key is logged with its note and reported by the next status polls. Byte 1 = 72 with the number
    ''' of the first key that could not be given out.
    ''' </summary>
    Function ReleaseKeys(ByVal KeyList As Dictionary(Of Integer, Integer)) As Byte()
        Dim Refused As Integer
        For Each K In KeyList.Keys
            If mTables(KEYS).ContainsKey(K) AndAlso Not mOutBy.ContainsKey(K) AndAlso {True, mUser2 >= 0, mUser3 >= 0}(MultiUser(K)) AndAlso (MultiUser(K) < 2 Or mUser2 >= 0) Then
                KeyTrans({EV_REMOVE, 32, 34}(MultiUser(K)), K, KeyList(K))
                mOutBy(K) = mUser : mOutSince(K) = Clock()
                mEvents.Enqueue(KeyEvent(K))
            ElseIf Refused = 0 Then
                Refused = K
            End If
        Next
        Return If(Refused > 0, New Byte() {0, 72, CByte(Refused And 255)}, New Byte() {0, 0})
    End Function

    ''' <summary>A key out being returned: 11 (returned past due) after its due time, else 0, 3 or 4 by its users.</summary>
    Function ReturnStatus(ByVal K As Integer) As Integer
        Return If(mDueBack.ContainsKey(K) AndAlso Clock() > mDueBack(K), 11, {0, 3, 4}(MultiUser(K)))
    End Function

    ''' <summary>A status reply: a key taken or put back (bit 1, event 5), its number and its box.</summary>
    Function KeyEvent(ByVal K As Integer) As Byte()
        Return {2, 5, CByte(K >> 8), CByte(K And 255), CByte(mTables(KEYS)(K)(36) And &H3F)}
    End Function

    ''' <summary>0 single user, 1 dual, 2 triple (key record byte 27).</summary>
    Function MultiUser(ByVal K As Integer) As Integer
        Dim F As Integer = mTables(KEYS)(K)(27)
        Return If((F And 2) <> 0, 2, If((F And 1) <> 0, 1, 0))
    End Function

    ''' <summary>The user whose UID and PIN give the two CRCs (seed AAAA) at D(i), or -1.</summary>
    Function UserByCrc(ByVal D() As Byte, ByVal i As Integer) As Integer
        For Each Pair In mTables(USERS)
            If Crc16(&HAAAA, Pair.Value.Take(2)) = Word(D, i) And Crc16(&HAAAA, Pair.Value.Skip(2).Take(2)) = Word(D, i + 2) Then Return Pair.Key
        Next
        Return -1
    End Function

    Function MaxBox() As Integer
        Return Math.Max(1, mTables(KEYS).Values.Select(Function(x) x(36) And &H3F).DefaultIfEmpty().Max())
    End Function

    Function RecNo(ByVal T As Integer, ByVal Rec() As Byte) As Integer
        Return If(T >= GROUPS, Rec(0), If(T = KEYS, (Rec(0) And 15) * 256 + Rec(1), Word(Rec, 0)))
    End Function
#End Region

#Region "Transaction log"
    ''' <summary>A record as KeyPro's DB_Transaction reads it: event, ID, date, time, seconds, then Payload from byte 10.</summary>
    Sub AddTrans(ByVal Code As Integer, ByVal Payload As IEnumerable(Of Byte))
        Dim T As New List(Of Byte) From {CByte(Code)}
        Dim N As Date = Clock()
        PutWord(T, mTrans.Count + 1) : T.Add(0) : PutWord(T, DateWord(N)) : PutWord(T, TimeWord(N)) : T.Add(CByte(N.Second))
        T.AddRange(Payload)
        mTrans.Add(T.ToArray)
    End Sub

    ''' <summary>A key event by the user logged on, then one record each for users 2 and 3 (code + 1, + 2).</summary>
    Sub KeyTrans(ByVal Code As Integer, ByVal K As Integer, ByVal NoteID As Integer)
        Dim Users() As Integer = {mUser, mUser2, mUser3}
        For i As Integer = 0 To If(Code = 32 Or Code = 37, 1, If(Code = 34 Or Code = 39, 2, 0))
            Dim T As New List(Of Byte)
            PutWord(T, Users(i)) : PutWord(T, K) : PutWord(T, NoteID) : T.Add(mTables(KEYS)(K)(36)) : T.Add(0)
            T.AddRange(UserName(Users(i), 32)) : T.AddRange(mTables(KEYS)(K).Skip(2).Take(16))
            AddTrans(If(i = 0, Code, Code + i), T)
        Next
    End Sub

    Sub MiscTrans(ByVal Code As Integer)
        Dim T As New List(Of Byte)
        PutWord(T, mUser) : T.AddRange(New Byte(7) {}) : T.AddRange(UserName(mUser, 32))
        AddTrans(Code, T)
    End Sub

    ''' <summary>First and last name (16 characters each) from the user record, padded to Size bytes.</summary>
    Function UserName(ByVal U As Integer, ByVal Size As Integer) As Byte()
        Dim N(Size - 1) As Byte
        If mTables(USERS).ContainsKey(U) Then Array.Copy(mTables(USERS)(U), 5, N, 0, 32)
        Return N
    End Function
#End Region

#Region "Bytes"
    Function Clock() As Date
        Return Date.Now + mClockOffset
    End Function

    Function DateWord(ByVal N As Date) As Integer
        Return N.Day + N.Month * 32 + (N.Year - 2000) * 512
    End Function

    Function TimeWord(ByVal N As Date) As Integer
        Return N.Hour + N.Minute * 32
    End Function

    Function Word(ByVal D() As Byte, ByVal i As Integer) As Integer
        Return If(i + 1 < D.Length, D(i) * 256 + D(i + 1), 0)
    End Function

    Function Serial(ByVal D() As Byte, ByVal i As Integer) As Long
        Return CLng(Word(D, i)) * 65536 + Word(D, i + 2)
    End Function

    Sub PutWord(ByVal L As List(Of Byte), ByVal V As Integer)
        L.Add(CByte((V >> 8) And 255)) : L.Add(CByte(V And 255))
    End Sub

    Function Text(ByVal S As String, ByVal N As Integer) As Byte()
        Return (S & New String(ChrW(0), N)).Take(N).Select(Function(x) CByte(AscW(x) And 255)).ToArray
    End Function

    Sub PutText(ByVal D() As Byte, ByVal At As Integer, ByVal S As String, ByVal N As Integer)
        Array.Copy(Text(S, N), 0, D, At, N)
    End Sub

    Function Str(ByVal D() As Byte, ByVal At As Integer, ByVal N As Integer) As String
        Return New String(D.Skip(At).Take(N).TakeWhile(Function(x) x <> 0).Select(Function(x) ChrW(x)).ToArray)
    End Function
#End Region

#Region "Data file"
    Sub Load(ByVal FileName As String)
        For Each Line As String In File.ReadAllLines(FileName)
            Dim W() As String = Line.Split("#"c)(0).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If W.Length < 2 Then Continue For
            Dim N As Integer = CInt(Val(W(1)))
            Dim Rec() As Byte
            Select Case W(0).ToLower
                Case "serial"
                    mSerial = CLng(W(1))
                Case "user"                                         ' uid pin access first last
                    Rec = New Byte(RecLen(USERS) - 1) {}
                    Rec(0) = CByte(N >> 8) : Rec(1) = CByte(N And 255) : Rec(2) = CByte(CInt(W(2)) >> 8) : Rec(3) = CByte(CInt(W(2)) And 255)
                    Rec(4) = CByte(W(3)) : PutText(Rec, 5, W(4), 16) : PutText(Rec, 21, If(W.Length > 5, W(5), ""), 16)
                    mTables(USERS)(N) = Rec
                Case "key"                                          ' no name box slot [dual|trip] [out uid]
                    Rec = New Byte(RecLen(KEYS) - 1) {}
                    Rec(0) = CByte(N >> 8) : Rec(1) = CByte(N And 255) : PutText(Rec, 2, W(2), 16)
                    Rec(36) = CByte(W(3)) : Rec(37) = CByte(W(4))
                    Rec(27) = CByte(If(W.Contains("trip"), 2, If(W.Contains("dual"), 1, 0)))
                    If Array.IndexOf(W, "out") > 0 Then mOutBy(N) = CInt(W(Array.IndexOf(W, "out") + 1)) : mOutSince(N) = Date.Now
                    If Array.IndexOf(W, "due") > 0 Then mDueBack(N) = Date.Now.AddMinutes(CInt(W(Array.IndexOf(W, "due") + 1)))
                    mTables(KEYS)(N) = Rec
                Case "group"                                        ' no name keys...
                    Rec = New Byte(RecLen(GROUPS) - 1) {}
                    Rec(0) = CByte(N) : PutText(Rec, 1, W(2), 16)
                    For i As Integer = 3 To Math.Min(W.Length - 1, 102)
                        Rec(17 + 2 * (i - 3)) = CByte(CInt(W(i)) >> 8) : Rec(18 + 2 * (i - 3)) = CByte(CInt(W(i)) And 255)
                    Next
                    mTables(GROUPS)(N) = Rec
                Case "tz"                                           ' no name start end
                    Rec = New Byte(RecLen(TZS) - 1) {}
                    Rec(0) = CByte(N) : PutText(Rec, 1, W(2), 16) : Rec(17) = CByte(W(3)) : Rec(18) = CByte(W(4))
                    mTables(TZS)(N) = Rec
                Case "alarm"                                        ' type key box slot
                    Dim A As New List(Of Byte)
                    PutWord(A, mNextAlarmID) : PutWord(A, DateWord(Date.Now)) : PutWord(A, Date.Now.Second \ 2 + Date.Now.Minute * 32 + Date.Now.Hour * 2048)
                    A.Add(0) : A.Add(CByte(N)) : A.Add(CByte(W(3))) : A.Add(CByte(W(4))) : PutWord(A, CInt(W(3)) + CInt(W(4)) * 64) : PutWord(A, CInt(W(2))) : PutWord(A, 65535)
                    mAlarms.Add(A.ToArray) : mNextAlarmID += 1
                Case "note"
                    mNotes(N) = String.Join(" ", W.Skip(2))
                Case "option"
                    mOptions(N) = CByte(W(2))
                Case "keypad"
                    mKeypadBusy = True
            End Select
        Next
    End Sub
#End Region

End Module
