''' <summary>
''' Holds one protocol message: a command code from Cmds, a data length, a communication mode and a
''' private Integer array of data entries indexed 0 to 512. Every indexer, getter and the nested
''' MsgBytes wrapper reads or writes that same array, so a byte written under one name is seen under
''' all the others. flCalculateCRC and flCalculateCRC_II both build the sequence size high byte,
''' size low byte, command high byte, command low byte, then mMsgSize data bytes, and fold it
''' through the same nibble-wise table CRC. mMsgSize, mCommand and the data must be set before
''' either CRC routine is called. Reset zeroes the fields and clears the data.
''' </summary>
Public Class KWMsg

    '*******************************************************************************
    '*              cl_KWCmds - CLASS MODULE
    '*******************************************************************************
    '*      DESCRIPTION: COMMAND CONSTANTS
    '*      These number used to be from 0 to 6000+. These were re-written
    '*      so they can be used as index to Command string table.
    '-------------------------------------------------------------------------------
    Public Enum Cmds
        ''' <summary>
        ''' Members without an explicit value take the previous value plus one, so each explicit
        ''' value restarts the count: AUX_LOGON to AUX_MULTI_USER_LOGIN_REPLY are 1 to 6, and the
        ''' next member jumps to 16. mCommand's number goes into every CRC, so renumbering a member
        ''' changes the CRC of its messages.
        ''' </summary>
        AUX_LOGON = 1
        AUX_LOGON_REPLY
        AUX_LOGOFF
        AUX_LOGOFF_REPLY
        AUX_MULTI_USER_LOGIN
        AUX_MULTI_USER_LOGIN_REPLY
        AUX_SET_SLV_DR_SENSOR_START = 16
        AUX_SET_SLV_DR_SENSOR_START_REPLY
        AUX_SET_SLV_DR_SENSOR_DATA
        AUX_SET_SLV_DR_SENSOR_DATA_REPLY
        AUX_GETSET_CARDREADER_TYPE
        AUX_GETSET_CARDREADER_TYPE_REPLY
        AUX_GET_SYS_SLAVE_SETTINGS
        AUX_GET_SYS_SLAVE_SETTINGS_REPLY
        AUX_ACT_SLV_DR_DIAG_START
        AUX_ACT_SLV_DR_DIAG_REPLY
        AUX_ACT_SLV_DR_DIAG_DATA
        AUX_ACT_SLV_DR_DIAG_STATUS
        AUX_CLEAR_RESERVATION_DB = 67
        AUX_CLEAR_RESERVATION_DB_REPLY
        AUX_UPD_RESERVATION
        AUX_UPD_RESERVATION_REPLY
        AUX_CLEAR_PREDEFINED_NOTES
        AUX_CLEAR_PREDEFINED_NOTES_REPLY
        AUX_UPD_PREDEFINED_NOTE
        AUX_UPD_PREDEFINED_NOTE_REPLY
        AUX_UPD_USER_DB_RECORD
        AUX_UPD_USER_DB_RECORD_REPLY
        AUX_GET_USER_DB_RECORD
        AUX_GET_USER_DB_RECORD_REPLY
        AUX_GET_KEY_DB_RECORD = 80
        AUX_GET_KEY_DB_RECORD_REPLY
        AUX_UPD_KEY_DB_RECORD
        AUX_UPD_KEY_DB_RECORD_REPLY
        AUX_UPD_RESTRIC_NODE_DB_RECORD = 87
        AUX_UPD_RESTRIC_NODE_DB_RECORD_REPLY
        AUX_GET_RESTRIC_NODE_DB_RECORD
        AUX_GET_RESTRIC_NODE_DB_RECORD_REPLY
        AUX_UPD_RESTRIC_DB_RECORD
        AUX_UPD_RESTRIC_DB_RECORD_REPLY
        AUX_UPD_GROUP_DB_RECORD = 96
        AUX_UPD_GROUP_DB_RECORD_REPLY
        AUX_GET_GROUP_DB_RECORD
        AUX_GET_GROUP_DB_RECORD_REPLY
        AUX_UPD_TZ_DB_RECORD
        AUX_UPD_TZ_DB_RECORD_REPLY
        AUX_GET_TZ_DB_RECORD
        AUX_GET_TZ_DB_RECORD_REPLY
        AUX_SETUP_START = 106
        AUX_SETUP_START_REPLY
        AUX_GETSET_SETUP_OPTIONS
        AUX_GETSET_SETUP_OPTIONS_REPLY
        AUX_GET_SYSTEM_TIME_DATE
        AUX_GET_SYSTEM_TIME_DATE_REPLY
        AUX_UPD_SYSTEM_TIME = 114
        AUX_UPD_SYSTEM_TIME_REPLY
        AUX_UPD_SYSTEM_DATE = 118
        AUX_UPD_SYSTEM_DATE_REPLY
        AUX_SYNC_START_REQ = 122
        AUX_SYNC_START_REQ_REPLY
        AUX_REQ_CRC_DATA = 126
        AUX_REQ_CRC_DATA_REPLY
        AUX_GET_DB_FLAG_SIGS
        AUX_GET_DB_FLAG_SIGS_REPLY
        AUX_SET_DB_FLAG_SIGS
        AUX_SET_DB_FLAG_SIGS_REPLY
        AUX_REL_LOCATION_REQ
        ''' <summary>
        ''' The request above is 132, so 133 is left unassigned and the two following members are
        ''' 135 and 136.
        ''' </summary>
        AUX_REL_LOCATION_REPLY = 134
        AUX_REL_LOCATION_DATA
        AUX_REL_LOCATION_DATA_REPLY
        AUX_REMOVE_KEY_START = 144
        AUX_REMOVE_KEY_START_REPLY
        AUX_REMOVE_KEY_LIST
        AUX_REMOVE_KEY_LIST_REPLY
        AUX_REMOVE_GROUP_START = 149
        AUX_REMOVE_GROUP_START_REPLY
        AUX_REMOVE_GROUP_DATA
        AUX_REMOVE_GROUP_DATA_REPLY
        AUX_RETURN_KEY_AUTO_START = 160
        AUX_RETURN_KEY_AUTO_START_REPLY
        AUX_RETURN_KEY_AUTO_KEY_CT
        AUX_RETURN_KEY_AUTO_KEY_CT_REPLY
        AUX_RETURN_KEY_MANUAL_START
        AUX_RETURN_KEY_MANUAL_START_REPLY
        AUX_RETURN_KEY_MANUAL_BOXNO
        AUX_RETURN_KEY_MANUAL_BOXNO_REPLY
        AUX_RETURN_KEY_NONRANDOM_START
        AUX_RETURN_KEY_NONRANDOM_START_REPLY
        AUX_RETURN_KEY_LIST
        AUX_RETURN_KEY_LIST_REPLY
        AUX_RETURN_KEYNOTES_AUTO_START
        AUX_RETURN_KEYNOTES_AUTO_START_REPLY
        AUX_RETURN_KEYNOTES_LIST
        AUX_RETURN_KEYNOTES_LIST_REPLY
        AUX_BACKUP_START
        AUX_BACKUP_START_REPLY
        AUX_BU_STARTFILE
        AUX_BU_STARTFILE_REPLY
        AUX_BU_GETNEXTRECORD
        AUX_RESTORE_START
        AUX_RESTORE_START_REPLY
        AUX_SELECT_DB_RESET
        AUX_SELECT_DB_RESET_REPLY
        AUX_GET_ALARM_LIST_START = 192
        AUX_GET_ALARM_LIST_START_REPLY
        AUX_GET_ALARM_RECORD
        AUX_GET_ALARM_RECORD_REPLY
        AUX_CANCEL_ALARM_LIST_REQ
        AUX_CANCEL_ALARM_LIST_REPLY
        AUX_SYNC_BIO_START_REQ = 200
        AUX_SYNC_BIO_START_REQ_REPLY
        AUX_GET_BIO_FLAG_SIGS
        AUX_GET_BIO_FLAG_SIGS_REPLY
        AUX_CLR_BIO_FLAG_SIGS
        AUX_CLR_BIO_FLAG_SIGS_REPLY
        AUX_BIO_GETUSERTEMPLATE
        AUX_BIO_GETUSERTEMPLATE_REPLY
        AUX_CLR_BIO_FLAG
        AUX_CLR_BIO_FLAG_REPLY
        ''' <summary>
        ''' These four are 216 to 219, and the group below restarts at 210, so source order is not
        ''' numeric order here; no two members share a value.
        ''' </summary>
        AUX_BIO_BACKUP_START = 216
        AUX_BIO_BACKUP_START_REPLY
        AUX_BIO_GETNEXTTEMPLATE
        AUX_BIO_GETNEXTTEMPLATE_REPLY
        AUX_BIO_CLR_USER_TEMPLATE = 210
        AUX_BIO_CLR_USER_TEMPLATE_REPLY
        AUX_BIO_CLR_ALL_TEMPLATES
        AUX_BIO_CLR_ALL_TEMPLATES_REPLY
        AUX_BIO_RESTORE_START = 220
        AUX_BIO_RESTORE_START_REPLY
        AUX_UPD_BIO_TEMPLATE
        AUX_UPD_BIO_TEMPLATE_REPLY
        AUX_ERROR = 240
        AUX_GET_SM_STATUS_SLASH_CONT
        AUX_GET_SM_STATUS_SLASH_CONT_REPLY
        ''' <summary>
        ''' From here on, requests and replies are not adjacent pairs: AUX_CODEPLUG_READ is 257, but
        ''' AUX_CODEPLUG_READ_REPLY is 260.
        ''' </summary>
        AUX_CODEPLUG_PROGRAM = 256
        AUX_CODEPLUG_READ
        AUX_FRONTDOOR_PING_NO_REPLY
        AUX_FUNCTION_ABORT
        AUX_CODEPLUG_READ_REPLY
        AUX_UNLOCK_EEPROM
        AUX_LOCK_EEPROM
        AUX_PROG_SERIAL_NUMBER
        AUX_PROG_RTC_CAL
        AUX_PROG_SERVICE_REC
        AUX_READ_SERVICE_REC
        AUX_READ_SERIAL_NUMBER
        AUX_UNLOCK_EEPROM_REPLY
        AUX_LOCK_EEPROM_REPLY
        AUX_PROG_SERIAL_NUMBER_REPLY
        AUX_PROG_RTC_CAL_REPLY
        AUX_PROG_SERVICE_REC_REPLY
        AUX_READ_SERVICE_REC_REPLY
        AUX_READ_SERIAL_NUMBER_REPLY
        AUX_READ_PROGRAM_REV
        AUX_READ_PROGRAM_REV_REPLY
        AUX_NAK_ERROR = 3840
        AUX_BD_LOGON = 4096
        AUX_BD_LOGON_REPLY
        AUX_BD_LOGOFF
        AUX_BD_LOGOFF_REPLY
        AUX_REQ_UNREPORTED_TRANS_CNT
        AUX_REQ_UNREPORTED_TRANS_CNT_REPLY
        AUX_REQ_TRANSACTION_DL_START
        AUX_REQ_TRANSACTION_DL_START_REPLY
        AUX_GET_TRANSACTION
        AUX_GET_TRANSACTION_REPLY
        AUX_GET_TRANSACTION_ABORT
        AUX_PC_ARCHIVE_CONFIRM
        AUX_PC_ARCHIVE_CONFIRM_REPLY
        AUX_CONFIRM_USER_PIN
        AUX_CONFIRM_USER_PIN_REPLY
        AUX_INDENTIFY
        AUX_INDENTIFY_REPLY
        AUX_GET_KEY_INVENTORY_STATUS = 4352
        AUX_GET_KEY_INVENTORY_STATUS_REPLY
        AUX_GET_USER_KEY_STATUS
        AUX_GET_USER_KEY_STATUS_REPLY
        AUX_GET_USER_23_KEY_STATUS
        AUX_GET_USER_23_KEY_STATUS_REPLY
        AUX_GET_KEY_RETURN_MODE
        AUX_GET_KEY_RETURN_MODE_REPLY
        AUX_BACKDOOR_PING_NORESPONCE = 4368
        AUX_GET_USER_GRP_ACCESS = 4370
        AUX_GET_USER_GRP_ACCESS_REPLY
        AUX_QUERY_USERINVOLVEMENT_MUK = 4384
        AUX_QUERY_USERINVOLVEMENT_MUK_REPLY
        AUX_QUERY_MU_LOGIN_4_KEYLIST
        AUX_QUERY_MU_LOGIN_4_KEYLIST_REPLY
        AUX_VALIDATE_MU_KEYRETURN
        AUX_VALIDATE_MU_KEYRETURN_REPLY
        AUX_GET_SKR_STATUS = 4400
        AUX_GET_SKR_STATUS_REPLY
        AUX_GET_SKR23_STATUS
        AUX_GET_SKR23_STATUS_REPLY
        AUX_LIVE_KEY_START = 4576
        AUX_LIVE_KEY_START_REPLY
        AUX_KEY_INVENTORY_GET
        AUX_KEY_INVENTORY_GET_REPLY
        AUX_LIVE_KEY_GET
        AUX_LIVE_KEY_GET_REPLY
        AUX_KEY_KEY_IN_USE_GET
        AUX_KEY_KEY_IN_USE_GET_REPLY

    End Enum

    ''' <summary>
    ''' Reset stores 0, so a fresh or reset message is in FrontDoor mode.
    ''' </summary>
    Public Enum ComModeType
        FrontDoor = 0
        BackDoor = 1
    End Enum

    ''' <summary>
    ''' Status byte 0 of a transaction reply (AUX_REQ_TRANSACTION_DL_START_REPLY, AUX_GET_TRANSACTION_REPLY).
    ''' </summary>
    Public Enum MsgStatus
        empty_nullPacket = 0        ' a record follows
        ''' <summary>
        ''' Takes its number from the status-reply enum in SCM_ControlMgr, so the two always agree.
        ''' </summary>
        No_More_Data = SCM_ControlMgr.KWStatusReply.AUX_TRANSACTION_DB_EMPTY
        SSN_Invalid = &H60          ' serial number does not match the cabinet
    End Enum

    ''' <summary>
    ''' Status byte 0 of a back-door user/key query reply.
    ''' </summary>
    Public Enum ParamType
        Success = 0
        VERIFY = 1                  ' cabinet asks to verify the back-door password
        Error_Invalid_Logon = 2
    End Enum

    ''' <summary>
    ''' Event byte 1 of an AUX_GET_SM_STATUS_SLASH_CONT_REPLY whose byte 0 has bit 1 set.
    ''' </summary>
    Public Enum MsgMode
        KEY_ACCESS_GRANTED = 5      ' a key was taken or put back; key number at bytes 2-3
    End Enum

    Private Const mlCRC_SEED As Long = &H0           'MAGIC 64 BIT CONSTANT (LSB First)
    ''' <summary>
    ''' MsgData is declared with upper bound MAX_BUFF_SIZE, so it has 513 entries, indexed 0 to 512.
    ''' </summary>
    Private Const MAX_BUFF_SIZE As Integer = 512 'Same as MAX_MESSAGE_BLOCK

    Public mComMode As ComModeType      ' Front-door/back-door communication mode
    Public mHeader As Integer           ' Message header
    Public mCRC As Integer              ' CRC
    ''' <summary>
    ''' Both CRC routines read MsgData(0) to MsgData(mMsgSize - 1), so a value above 513 raises an
    ''' index error; 0 still leaves the four size and command bytes in the CRC.
    ''' </summary>
    Public mMsgSize As Integer          ' message size
    Public mCommand As Cmds             ' message command
    ' ----- change: first level array "Data()" to "MsgData()" to prevent name redundancy
    Dim MsgData(MAX_BUFF_SIZE) As Integer    ' message data

    ''' <summary>
    ''' Computes a 16-bit CRC over the size, the command and the data bytes, carried in a string of
    ''' characters. The running value starts at 0, so leading zero bytes leave it at 0.
    ''' </summary>
    Function flCalculateCRC() As Long
        ' One table entry per 4-bit value; each input byte is handled as two nibbles, low first,
        ' and each nibble selects an entry.
        Dim bccFTable2(15) As Integer
        Dim lRtnCalcCrcValue As Integer
        Dim llCalculateCrcValue As Integer
        Dim llCrcMessage As String
        Dim lIndex As Integer
        Dim llLoopCounter As Integer
        Dim llMessageIndex As Integer

        bccFTable2(0) = &H0
        bccFTable2(1) = &HCC01
        bccFTable2(2) = &HD801
        bccFTable2(3) = &H1400
        bccFTable2(4) = &HF001
        bccFTable2(5) = &H3C00
        bccFTable2(6) = &H2800
        bccFTable2(7) = &HE401
        bccFTable2(8) = &HA001
        bccFTable2(9) = &H6C00
        bccFTable2(10) = &H7800
        bccFTable2(11) = &HB401
        bccFTable2(12) = &H5000
        bccFTable2(13) = &H9C01
        bccFTable2(14) = &H8801
        bccFTable2(15) = &H4400

        'INITIALIZE VALUES
        llCrcMessage = Chr((SCM_Glbl.gf_GetHighByte(mMsgSize))) & Chr((SCM_Glbl.gf_GetLowByte(mMsgSize))) & Chr((SCM_Glbl.gf_GetHighByte(CInt(mCommand)))) & Chr((SCM_Glbl.gf_GetLowByte(CInt(mCommand))))
        ' Appends each data entry as a character so that Asc can read it back below. This loop
        ' runs outside the Try, so an out-of-range mMsgSize raises an exception to the caller
        ' instead of returning 0.
        For lIndex = 0 To mMsgSize - 1
            llCrcMessage = llCrcMessage & Chr(MsgData(lIndex))
        Next

        Try
            'START COMPUTING CRC
            lRtnCalcCrcValue = 0

            ' Mid$ and Len are 1-based, so the loop runs from 1 to the length of the string.
            For llMessageIndex = 1 To Len(llCrcMessage)

                'HEART OF CRC
                If lRtnCalcCrcValue < 0 Then
                    llLoopCounter = (Not lRtnCalcCrcValue) Or &H1
                    llLoopCounter = Not ((llLoopCounter And &HFFF0) / &H10) And &HFFF&
                Else
                    ' Masking with &HFFF0 first makes the division by 16 exact, so this is the
                    ' running value shifted right by 4 and kept to 12 bits.
                    llLoopCounter = ((lRtnCalcCrcValue And &HFFF0) / &H10) And &HFFF&
                End If

                ' Low nibble step: the table entry picked by (byte Xor running value) And &HF is
                ' XORed with the shifted running value.
                llCalculateCrcValue = bccFTable2((Asc(Mid$(llCrcMessage, llMessageIndex, 1)) Xor lRtnCalcCrcValue) And &HF) Xor llLoopCounter

                If llCalculateCrcValue < 0 Then
                    llLoopCounter = (Not llCalculateCrcValue) Or &H1
                    llLoopCounter = Not ((llLoopCounter And &HFFF0) / &H10) And &HFFF&
                Else
                    llLoopCounter = ((llCalculateCrcValue And &HFFF0) / &H10) And &HFFF&
                End If

                ' High nibble step, repeated with the intermediate value. And binds tighter than
                ' Xor, so this computes ((high nibble) Xor intermediate) And &HF. Example: for the
                ' bytes 0, 0, 0, 1, the zeros leave 0, then byte 1 gives &HCC01 and then &HCC01
                ' Xor &H0CC0 = &HC0C1.
                lRtnCalcCrcValue = (((Asc(Mid$(llCrcMessage, llMessageIndex, 1)) And &HF0) / &H10) And &HF& Xor llCalculateCrcValue) And &HF&
                lRtnCalcCrcValue = bccFTable2(lRtnCalcCrcValue) Xor llLoopCounter

            Next llMessageIndex
            'END CRC

            flCalculateCRC = lRtnCalcCrcValue
        Catch ex As Exception
            ' A failure during the computation yields 0, which a caller cannot tell apart from a
            ' real CRC of 0.
            flCalculateCRC = 0
        End Try

    End Function

    ' Alternate method to calculate CRC by passing the message through an array
    Function flCalculateCRC_II() As Long
        ' Gives the same result as flCalculateCRC but keeps the bytes as Integers and uses >> for
        ' the 4-bit shifts, so no character conversion is involved.
        Dim bccFTable2(15) As Integer
        Dim llCalculateCrcValue As Integer
        Dim lRtnCalcCrcValue As Integer
        Dim llLoopIndex As Integer
        Dim lLoopLimit As Integer
        Dim llLoopCounter As Integer
        Dim llMessageIndex As Integer
        ' Upper bound 550, which covers the 4 header bytes plus the largest data length MsgData
        ' itself allows.
        Dim llCrcMessage(4 + MAX_BUFF_SIZE + 34) As Integer ' up to 4 bytes (2*Bytes + 2*Short) + length of data

        bccFTable2(0) = &H0
        bccFTable2(1) = &HCC01
        bccFTable2(2) = &HD801
        bccFTable2(3) = &H1400
        bccFTable2(4) = &HF001
        bccFTable2(5) = &H3C00
        bccFTable2(6) = &H2800
        bccFTable2(7) = &HE401
        bccFTable2(8) = &HA001
        bccFTable2(9) = &H6C00
        bccFTable2(10) = &H7800
        bccFTable2(11) = &HB401
        bccFTable2(12) = &H5000
        bccFTable2(13) = &H9C01
        bccFTable2(14) = &H8801
        bccFTable2(15) = &H4400

        '------------
        llCrcMessage(0) = SCM_Glbl.gf_GetHighByte(mMsgSize)
        llCrcMessage(1) = SCM_Glbl.gf_GetLowByte(mMsgSize)
        llCrcMessage(2) = SCM_Glbl.gf_GetHighByte(mCommand)    ' Msgtype
        llCrcMessage(3) = SCM_Glbl.gf_GetLowByte(mCommand)

        ' Data entries go in after the four size and command bytes, so data byte i sits at index 4
        ' + i.
        For llLoopIndex = 0 To mMsgSize - 1
            llCrcMessage(4 + llLoopIndex) = MsgData(llLoopIndex)
        Next

        ' Counts down over all mMsgSize + 4 bytes, while llLoopIndex walks forward through the
        ' array.
        lLoopLimit = mMsgSize + 4
        llLoopIndex = 0
        lRtnCalcCrcValue = 0

        Do While lLoopLimit > 0
            llMessageIndex = llCrcMessage(llLoopIndex)
            ' Low nibble step: picks the table entry from (byte Xor running value) And 15, then
            ' XORs it with the running value shifted right by 4.
            llLoopCounter = (llMessageIndex Xor lRtnCalcCrcValue) And 15        'MemInx = CalulatedCrc xor message
            llLoopCounter = bccFTable2(llLoopCounter)
            '
            llCalculateCrcValue = lRtnCalcCrcValue >> 4 'rightshift oldCrc  'oldCrc = shiftRight(oldCrc,4) 'right shift 4
            lRtnCalcCrcValue = llLoopCounter Xor llCalculateCrcValue       'oldCrc = oldCrc xor CrcCalTable((message xor oldCrc) and 15)   'oldCrc = oldCrc xor CrcCalTable(MemInx
            '
            llLoopCounter = llMessageIndex >> 4 'message shiftRight 4
            ' High nibble step: the byte's upper 4 bits are XORed with the new running value to
            ' pick the second entry. For the bytes 0, 0, 0, 1 the result is &HC0C1, the same as
            ' flCalculateCRC.
            llLoopCounter = llLoopCounter Xor lRtnCalcCrcValue '
            '                           message shiftRight 4 xor oldCrc and
            llLoopCounter = llLoopCounter And 15
            llLoopCounter = bccFTable2(llLoopCounter)          'CrcCalTable(MemInx
            llCalculateCrcValue = lRtnCalcCrcValue >> 4 'rightshift oldCrc
            lRtnCalcCrcValue = llLoopCounter Xor llCalculateCrcValue

            lLoopLimit = lLoopLimit - 1
            llLoopIndex = llLoopIndex + 1
        Loop
        ' The running value never exceeds 16 bits, even though the return type is Long.
        flCalculateCRC_II = lRtnCalcCrcValue

    End Function

    '********************************************************************************
    '*              KWMsg::MsgReset()
    '********************************************************************************
    '*      DESCRIPTION:
    '*
    '*
    '-------------------------------------------------------------------------------
    Sub Reset()

        ' Zeroes every field and clears the data array, which puts mCommand at 0 (not a Cmds
        ' member) and mComMode at FrontDoor. MsgData is cleared from index 0 for MAX_BUFF_SIZE
        ' entries.
        mComMode = 0                    ' FrontDoor

        mHeader = 0                     ' Message Header
        mCRC = 0                        ' message CRC
        mMsgSize = 0 '
        mCommand = 0

        ' reset message data
        Array.Clear(MsgData, 0, MAX_BUFF_SIZE)

    End Sub

    '********************************************************************************
    '*              KWMsg::MsgGetInteger()
    '********************************************************************************
    '*      DESCRIPTION:
    '*
    '*
    '-------------------------------------------------------------------------------
    Function GetInteger(ByVal NPtr As Integer)

        ' Reads a big-endian 16-bit value from two consecutive entries; with no declared return
        ' type it returns Object. Example: entries &H12 and &H34 at NPtr give 18 * 256 + 52 =
        ' 4660. NPtr + 1 must not exceed 512.
        Dim HiByte, LoByte As Integer

        HiByte = MsgData(NPtr)
        LoByte = MsgData(NPtr + 1)

        GetInteger = HiByte * 256 + LoByte

    End Function


    '-------------------------------------------------------------------------------
    '*              KWMsg::MsgGetString()
    '*
    '*      DESCRIPTION:
    '*
    '*
    '-------------------------------------------------------------------------------
    Function GetString(ByVal NPtr As Integer, ByVal Length As Integer) As String

        Dim llLoopIndex As Integer
        Dim llMsgStr As String

        llMsgStr = ""
        ' Reads at most Length entries from NPtr; a Length of 0 or less returns an empty string.
        For llLoopIndex = 0 To Length - 1
            ' Stops at the first zero entry, so a zero-padded field comes back trimmed. Example:
            ' entries 65, 66, 0, 67 with Length 4 give "AB".
            If MsgData(NPtr + llLoopIndex) > 0 Then
                llMsgStr = llMsgStr & Chr(MsgData(NPtr + llLoopIndex))
            Else
                Exit For
            End If
        Next llLoopIndex

        GetString = llMsgStr

    End Function

    ''' <summary>
    ''' Lets callers index the message directly, as msg(i) or msg.Item(i), with i from 0 to 512. Set
    ''' can only store 0 to 255 because Value is a Byte.
    ''' </summary>
    Default Property Item(ByVal index As Integer) As Byte
        Get
            ' Initialize on an Integer array leaves the stored values as they are, so reading
            ' never changes the data.
            MsgData.Initialize()
            ' Narrows the stored Integer to a Byte. Entries only ever receive Byte values through
            ' the setters or zeros from Reset, so they stay within 0 to 255.
            Return MsgData(index)
        End Get
        Set(ByVal Value As Byte)
            ' An index outside 0 to 512 raises IndexOutOfRangeException; nothing here checks it
            ' against mMsgSize.
            MsgData(index) = Value
        End Set
    End Property

    ' ----- The names the bots and packets also use for the data bytes; all are views of MsgData.
    Property Data(ByVal index As Integer) As Byte
        Get
            ' Same storage as the default Item property, under a different name.
            Return MsgData(index)
        End Get
        Set(ByVal Value As Byte)
            MsgData(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Another name for the same storage.
    ''' </summary>
    Property mMsgArray(ByVal index As Integer) As Byte
        Get
            Return MsgData(index)
        End Get
        Set(ByVal Value As Byte)
            MsgData(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only name for the same storage, so callers using it cannot change the message.
    ''' </summary>
    ReadOnly Property DKeyDataArray(ByVal index As Integer) As Byte
        Get
            Return MsgData(index)
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored entry directly, without calling Initialize as Item does.
    ''' </summary>
    Function GetByte(ByVal NPtr As Integer) As Byte
        Return MsgData(NPtr)
    End Function

    ''' <summary>
    ''' The 16-bit number at NPtr, high byte first (as GetInteger).
    ''' </summary>
    Function DataInt(ByVal NPtr As Integer) As Integer
        ' Same arithmetic as GetInteger but typed Integer, so callers get a number instead of an
        ' Object. Example: entries 1 and 2 give 258.
        Return MsgData(NPtr) * 256 + MsgData(NPtr + 1)
    End Function

    ''' <summary>
    ''' mData(i) and mData.mbytes(i) are the data bytes of this message.
    ''' </summary>
    Public ReadOnly mData As New MsgBytes(Me)

    ''' <summary>
    ''' Forwards each index to the owning message's default property, so mData(i) reads and writes
    ''' the same entry as msg(i).
    ''' </summary>
    Public Class MsgBytes
        Private oMsg As KWMsg

        ''' <summary>
        ''' Friend, so only code in this assembly can create one; the message builds its own in the
        ''' mData initializer.
        ''' </summary>
        Friend Sub New(ByVal Msg As KWMsg)
            oMsg = Msg
        End Sub

        Default Property Item(ByVal index As Integer) As Byte
            Get
                ' Goes through KWMsg.Item, so the same Byte narrowing and the same 0 to 512 index
                ' range apply.
                Return oMsg(index)
            End Get
            Set(ByVal Value As Byte)
                oMsg(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' A second name for the same forwarding, for callers that write mData.mbytes(i).
        ''' </summary>
        Property mbytes(ByVal index As Integer) As Byte
            Get
                Return oMsg(index)
            End Get
            Set(ByVal Value As Byte)
                oMsg(index) = Value
            End Set
        End Property
    End Class

End Class
