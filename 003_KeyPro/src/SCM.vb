''' <summary>
''' The communicator between KeyPro and one KeyWatcher cabinet: the bots of SCM_ControlMgr send their
''' KWMsg frames through it and poll mValidMsgFlag / mRx_Msg for the reply.
''' </summary>
Public Class SCM

    Public Enum ConnStats
        AtemptingConnection
        Connected
        NotConnected
    End Enum

    Public Event MsgResponseTimeOut()
    Public Event ConnectionStatus(ByVal N As ConnStats, ByVal S As String)

End Class
