''' <summary>
''' Writes timestamped text to two log files whose paths come from a fresh config manager created on
''' every call. AddLogEntry keeps a ring of fixed-width records in the application folder, using a
''' line pointer stored through the config manager to choose which record to overwrite.
''' AddDBLogEntry appends lines tagged with user and machine to a file in the main config folder and
''' starts it over once it grows past 10 MiB. Both swallow every exception, so logging failures
''' never reach the caller.
''' </summary>
Public Class Logger

    Private Const LOGNAME As String = "KeyPro.log"
    Private Const DBLOGNAME As String = "KeyProDB.log"

    Private Const MAX_LOG_ENTRY As Integer = 10000
    Private mLogFilePath As String
    Private mDBLogFilePath As String
    Private oConfigMgr As KeyPro_ConfigMgr

    Public Sub AddLogEntry(ByVal LogEntry As String)
        Try
            Dim oData As String
            Dim oData2 As String
            Dim oDataLine As String
            Dim oLogPtr As Long

            mInit()
            Dim oStream As System.IO.FileStream
            Dim oWriter As System.IO.StreamWriter
            oStream = New System.IO.FileStream(mLogFilePath, IO.FileMode.OpenOrCreate)
            Try
            oWriter = New System.IO.StreamWriter(oStream)

            oDataLine = Now()
            oLogPtr = oConfigMgr.GetLogFilePtr
            If oLogPtr < 0 Then oLogPtr = 0
            ' Each record is 78 padded characters plus a two-character line break, 80 bytes for
            ' ASCII text, so slot n starts at byte n*80; OpenOrCreate keeps the records beyond the
            ' one overwritten.
            oStream.Seek(oLogPtr * 80, IO.SeekOrigin.Begin)

            LogEntry = oDataLine + "...." + LogEntry

            ' Text past 156 characters is dropped; the second record advances the pointer here and
            ' again below.
            If LogEntry.Length > 78 Then
                oData = LogEntry.Remove(78, LogEntry.Length - 78)
                oData2 = LogEntry.Remove(0, 78)
                If oData2.Length > 78 Then
                    oData2 = oData2.Remove(78, oData2.Length - 78)
                End If
                oData = oData.PadRight(78)
                oWriter.WriteLine(oData)
                oLogPtr = oLogPtr + 1
                oData2 = oData2.PadRight(78)
                oWriter.WriteLine(oData2)
            Else
                LogEntry = LogEntry.PadRight(78)
                oWriter.WriteLine(LogEntry)
            End If
            oWriter.Close()
            Finally
            oStream.Close()
            End Try

            oLogPtr = oLogPtr + 1
            ' Slots 0 to 10000 are used; from 10000 a two-record entry fills 10000 and 10001, and
            ' the pointer reaches 10002 and wraps to 0.
            If oLogPtr > MAX_LOG_ENTRY Then oLogPtr = 0

            oConfigMgr.setLogFilePtr(CInt(oLogPtr))
        Catch
        End Try
    End Sub

    Public Sub AddDBLogEntry(ByVal LogEntry As String)
        Dim oUserName As String
        Dim oMachineName As String
        Dim oDataLine As String

        Try
            oUserName = System.Environment.UserName
            oMachineName = System.Environment.MachineName
            mInit()
            Dim oStream As System.IO.FileStream
            Dim oWriter As System.IO.StreamWriter
            Dim oDBLogFileInfo As New IO.FileInfo(mDBLogFilePath)

            ' Past 10*1024*1024 = 10,485,760 bytes the whole file is deleted, not trimmed.
            If oDBLogFileInfo.Exists AndAlso oDBLogFileInfo.Length > 10 * 1024 * 1024 Then
                oDBLogFileInfo.Delete()
            End If
            oStream = New System.IO.FileStream(mDBLogFilePath, IO.FileMode.Append)
            Try
            oWriter = New System.IO.StreamWriter(oStream)

            oDataLine = Now()
            LogEntry = oDataLine + "...<" + oUserName + "><" + oMachineName + ">" + LogEntry
            LogEntry = LogEntry.PadRight(78)
            oWriter.WriteLine(LogEntry)

            oWriter.Close()
            Finally
            oStream.Close()
            End Try

        Catch
        End Try
    End Sub

    Private Sub mInit()
        oConfigMgr = New KeyPro_ConfigMgr
        oConfigMgr.Init()
        mLogFilePath = oConfigMgr.mKeyProAppPath + "\" + LOGNAME
        mDBLogFilePath = oConfigMgr.KeyPro_Info.mMainConfigPath + "\" + DBLOGNAME
    End Sub

End Class
