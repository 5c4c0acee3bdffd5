' Stand-in for Ralvaria.DatabaseSyncClient.cDatabaseSync, the sync client. It opens the client database
' (tables from the schema file when missing, plus its queue table sync_queue), queues requests in the
' caller's transaction and delivers them with a queue thread. The sync server is not rebuilt: the settings'
' ServerFolder stands in for it. Delivering writes the request into a file there and marks it sent; the
' client counts as connected while that folder exists and a credential and reader ID are set.
Imports System.Data.Common
Imports System.IO
Imports System.Threading
Imports Ralvaria.Utilities

Namespace Ralvaria.DatabaseSyncClient

    Public Class cDatabaseSync
        Public Event WebsocketConnected()
        Public Event WebsocketDisconnected()
        Public Event QueueThreadUpdated(iSize As Integer)

        Private ReadOnly m_sVersion As String
        Private ReadOnly m_clientDb As cClientDatabase
        Private ReadOnly m_settings As cClientSettings
        Private ReadOnly m_bStartQueueThread As Boolean
        Private m_db As cDb = Nothing
        Private ReadOnly m_oLock As New Object()
        Private m_bConnected As Boolean? = Nothing
        Private ReadOnly m_lLog As New List(Of String)
        Private m_frmLog As Form = Nothing
        Private m_txtLog As TextBox = Nothing

        Public Sub New(sVersion As String, db As cClientDatabase, settings As cClientSettings, bStartQueueThread As Boolean)
            m_sVersion = sVersion
            m_clientDb = db
            m_settings = settings
            m_bStartQueueThread = bStartQueueThread
        End Sub

        Public Function Initialize(ByRef sError As String) As Boolean
            Try
                Dim db As New cDb(m_clientDb.m_sConnString)
                Using conn As DbConnection = db.CreateDbConnection("")
                    conn.Open()
                    If CInt(Exec(conn, Nothing, "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name <> 'sync_queue'")) = 0 Then
                        Using trans As DbTransaction = conn.BeginTransaction()
                            For Each sStatement As String In File.ReadAllText(m_clientDb.m_sSchemaFile).Split(";"c)
                                If sStatement.Trim() <> "" Then Exec(conn, trans, sStatement)
                            Next
                            trans.Commit()
                        End Using
                        Log("Created the client database tables from " & m_clientDb.m_sSchemaFile)
                    End If
                    Exec(conn, Nothing, "CREATE TABLE IF NOT EXISTS sync_queue (id INTEGER PRIMARY KEY AUTOINCREMENT, request_type TEXT NOT NULL, body TEXT NOT NULL, created_at DATETIME, sent_at DATETIME)")
                End Using
                m_db = db
            Catch ex As Exception
                sError = "Cannot open the client database: " & ex.Message
                Return False
            End Try
            If m_bStartQueueThread Then
                Dim iInterval As Integer = CInt(Val(If(cClientDatabase.AppSetting("SyncIntervalSeconds"), "5")) * 1000)
                Dim thread As New Thread(Sub()
                                             Do
                                                 Thread.Sleep(iInterval)
                                                 SyncNow()
                                             Loop
                                         End Sub) With {.IsBackground = True, .Name = "SyncQueue"}
                thread.Start()
            End If
            Return True
        End Function

        Public Function GetDatabase(ByRef sError As String) As cDb
            If m_db Is Nothing Then sError = "The sync client is not initialized."
            Return m_db
        End Function

        Public Function GetSettings(ByRef sError As String) As cClientSettings
            Return m_settings
        End Function

        ''' <summary>Writes the request into the queue on the caller's connection and transaction.</summary>
        Public Function EnqueueRequest(db As cDb, req As cBaseRequest, conn As DbConnection, trans As DbTransaction, ByRef sErr As String, dtDate As Date) As Boolean
            Try
                Exec(conn, trans, "INSERT INTO sync_queue (request_type, body, created_at) VALUES (@p0, @p1, @p2)", req.m_sType, req.m_sBody, dtDate)
                Log("Queued a " & req.m_sType & " request")
                Return True
            Catch ex As Exception
                sErr = "Cannot queue the request: " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>One pass of the queue thread: delivers the waiting requests when the server stand-in
        ''' is reachable, then raises the connection state and the number still waiting.</summary>
        Public Sub SyncNow()
            Dim iWaiting As Integer = -1
            Dim bConnected As Boolean
            SyncLock m_oLock
                bConnected = Directory.Exists(m_settings.ServerPath) AndAlso Not String.IsNullOrEmpty(m_settings.Credential) AndAlso Not String.IsNullOrEmpty(m_settings.ReaderID)
                If Not m_bConnected.HasValue OrElse m_bConnected.Value <> bConnected Then
                    Log(If(bConnected, "Connected to ", "Cannot reach ") & m_settings.ServerPath)
                    m_bConnected = bConnected
                End If
                Try
                    Using conn As DbConnection = m_db.CreateDbConnection("")
                        conn.Open()
                        If bConnected Then Deliver(conn)
                        iWaiting = CInt(Exec(conn, Nothing, "SELECT COUNT(*) FROM sync_queue WHERE sent_at IS NULL"))
                    End Using
                Catch ex As Exception
                    Log("Error: " & ex.Message)
                End Try
            End SyncLock
            If bConnected Then RaiseEvent WebsocketConnected() Else RaiseEvent WebsocketDisconnected()
            If iWaiting >= 0 Then RaiseEvent QueueThreadUpdated(iWaiting)
        End Sub

        Private Sub Deliver(conn As DbConnection)
            Dim dt As New DataTable()
            Using cmd As DbCommand = conn.CreateCommand()
                cmd.CommandText = "SELECT id, request_type, body, created_at FROM sync_queue WHERE sent_at IS NULL ORDER BY id"
                dt.Load(cmd.ExecuteReader())
            End Using
            For Each row As DataRow In dt.Rows
                Dim sFile As String = Path.Combine(m_settings.ServerPath, String.Format("{0}_{1:D6}_{2}.txt", m_settings.ReaderID, row("id"), row("request_type")))
                File.WriteAllText(sFile, "type=" & row("request_type").ToString() & vbLf & "created_at=" & String.Format("{0:yyyy-MM-dd HH:mm:ss}", row("created_at")) & vbLf &
                                  "reader_id=" & m_settings.ReaderID & vbLf & "credential=" & m_settings.Credential & vbLf & "client_version=" & m_sVersion & vbLf & row("body").ToString() & vbLf)
                Exec(conn, Nothing, "UPDATE sync_queue SET sent_at = @p0 WHERE id = @p1", Date.UtcNow, row("id"))
                Log("Sent " & Path.GetFileName(sFile))
            Next
        End Sub

        ''' <summary>Runs one statement with its values as parameters @p0, @p1, ...; the first column of the first row.</summary>
        Private Shared Function Exec(conn As DbConnection, trans As DbTransaction, sSQL As String, ParamArray aoValues() As Object) As Object
            Using cmd As DbCommand = conn.CreateCommand()
                cmd.Transaction = trans
                cmd.CommandText = sSQL
                For i As Integer = 0 To aoValues.Length - 1
                    Dim param As DbParameter = cmd.CreateParameter()
                    param.ParameterName = "@p" & i
                    param.Value = aoValues(i)
                    cmd.Parameters.Add(param)
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Private Sub Log(sLine As String)
            sLine = Date.Now.ToString("HH:mm:ss") & "  " & sLine
            SyncLock m_lLog
                m_lLog.Add(sLine)
            End SyncLock
            Dim txt As TextBox = m_txtLog
            If txt IsNot Nothing AndAlso txt.IsHandleCreated Then txt.BeginInvoke(Sub() txt.AppendText(sLine & vbCrLf))
        End Sub

        ''' <summary>Shows or hides the window with the queue thread's log.</summary>
        Public Sub ToggleSyncLog()
            If m_frmLog IsNot Nothing AndAlso Not m_frmLog.IsDisposed AndAlso m_frmLog.Visible Then
                m_frmLog.Hide()
                Return
            End If
            If m_frmLog Is Nothing OrElse m_frmLog.IsDisposed Then
                m_frmLog = New Form With {.Text = "Sync Log", .Name = "frmSyncLog", .Size = New Size(520, 320)}
                m_txtLog = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
                m_frmLog.Controls.Add(m_txtLog)
            End If
            SyncLock m_lLog
                m_txtLog.Text = String.Join(vbCrLf, m_lLog) & vbCrLf
            End SyncLock
            m_frmLog.Show()
        End Sub

        ''' <summary>The Sync Setup dialog; bChanged tells whether any setting changed.</summary>
        Public Sub OpenSettings(ByRef bChanged As Boolean)
            Dim asLabels() As String = {"Credential", "Reader ID", "Reader Name", "Server Folder"}
            Dim asValues(asLabels.Length - 1) As String
            For i As Integer = 0 To asLabels.Length - 1
                asValues(i) = m_settings.GetValue(asLabels(i).Replace(" ", ""))
            Next
            bChanged = False
            If Not EditValues("Sync Setup", asLabels, asValues) Then Return
            For i As Integer = 0 To asLabels.Length - 1
                If m_settings.SetValue(asLabels(i).Replace(" ", ""), asValues(i)) Then bChanged = True
            Next
        End Sub
    End Class

End Namespace
