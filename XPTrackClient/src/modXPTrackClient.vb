''' <summary>
''' Holds shared state: the connection string and type, set together by SetGlobalVariables, a
''' frmCheckout reference, version text, entity-type names and log levels.
''' </summary>
Module modXPTrackClient
    Public Const DEFAULT_PATH As String = "C:\ProgramData\Ralvaria\XPTrackClient"

    Public g_sConn As String = ""
    ''' <summary>
    ''' Stays -1 until SetGlobalVariables runs.
    ''' </summary>
    Public g_iConnType As Integer = -1
    Public objCheckOut As frmCheckout = Nothing
    Public g_sApplicationVersion As String

    Public Sub SetGlobalVariables(sConn As String, iConnType As Integer)
        g_sConn = sConn
        g_iConnType = iConnType
    End Sub

    Public Const ENTITY_TYPE_USER As String = "user"
    Public Const ENTITY_TYPE_COMPANY As String = "company"
    Public Const ENTITY_TYPE_JOB As String = "job"

    Public Enum LOG_LEVEL
        ''' <summary>
        ''' Brackets are needed because Error is a reserved word in Visual Basic.
        ''' </summary>
        [ERROR]
        SYNC
        WEBSOCKET
    End Enum

End Module
