Imports Ralvaria.Utilities

Partial Public Class frmCheckout
    Inherits System.Windows.Forms.Form

#Region "Windows Forms Designer generated code"
    Public WithEvents Label1 As System.Windows.Forms.Label
#End Region

    Private Sub frmCheckout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Upgrade runs only while SettingsUpdated is False. Saving True stops later starts from
        ' copying earlier user settings over the current ones.
        If My.Settings.SettingsUpdated = False Then
            My.Settings.Upgrade()
            My.Settings.SettingsUpdated = True
            My.Settings.Save()
        End If

        'get our local application version. Do this first thing so we don't have to keep calling this static function later
        ' The version has three parts with no revision, for example 2.4.117. The sync client
        ' receives this string.
        g_sApplicationVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build

        Dim db As New cClientDatabase()
        Dim settings As New cClientSettings()
        m_RalvariaSync = New Ralvaria.DatabaseSyncClient.cDatabaseSync(g_sApplicationVersion, db, settings, True)

        Dim sError As String = ""
        Dim bOK As Boolean = m_RalvariaSync.Initialize(sError)
        If bOK = True Then
            'subscribe to the event that is fired upon connecting to the server
            RemoveHandler m_RalvariaSync.WebsocketConnected, AddressOf HandleConnected
            AddHandler m_RalvariaSync.WebsocketConnected, AddressOf HandleConnected

            'subscribe to the event that is fired upon disconnecting from the server
            RemoveHandler m_RalvariaSync.WebsocketDisconnected, AddressOf HandleDisconnected
            AddHandler m_RalvariaSync.WebsocketDisconnected, AddressOf HandleDisconnected

            'subscribe to the event that is fired upon the threads status being updated
            RemoveHandler m_RalvariaSync.QueueThreadUpdated, AddressOf HandleQueueThreadUpdated
            AddHandler m_RalvariaSync.QueueThreadUpdated, AddressOf HandleQueueThreadUpdated

            'get the database
            m_db = m_RalvariaSync.GetDatabase(sError)
            m_settings = m_RalvariaSync.GetSettings(sError)
            If m_db Is Nothing Then
                bOK = False
                sError = "Failed to get database: " & sError
            End If
            ' Settings are checked only if the database succeeded, so sError keeps the first
            ' failure.
            If bOK = True AndAlso m_settings Is Nothing Then
                bOK = False
                sError = "Failed to get settings: " & sError
            End If

            'Begin the UI
            If bOK = True Then
                InitializeForm()
            Else
                MsgBox(sError)
                Me.Close()
            End If
        Else
            MsgBox(sError)
            Me.Close()
        End If

        ' This flag is cleared on every path, including after Close has been requested.
        m_bLoading = False
    End Sub

    Private Sub btnChangeMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeMode.Click
        Dim listTypes As New List(Of ACTIVITY_TYPES)
        listTypes.Add(ACTIVITY_TYPES.CHECK_OUT)
        listTypes.Add(ACTIVITY_TYPES.CHECK_IN)
        listTypes.Add(ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS)

        m_processStep = PROCESS_STEP.RESET_TO_START
        Dim nCurrentPosition As Integer
        ' The modes cycle CHECK_OUT, CHECK_IN, CHECK_IN_UNIQUE_ITEMS, then wrap. If the current
        ' mode is not in the list, the loop ends on the last index and the next mode becomes
        ' CHECK_OUT.
        For i = 0 To listTypes.Count - 1
            nCurrentPosition = i
            If listTypes.Item(i) = m_modeCurrent Then
                Exit For

            End If
        Next
        ' The old mode is kept so the branch below can tell a CHECK_OUT to CHECK_IN switch apart
        ' from other switches.
        Dim nPrevious As Integer = m_modeCurrent

        If nCurrentPosition = listTypes.Count - 1 Then
            m_modeCurrent = listTypes.Item(0)
        Else
            m_modeCurrent = listTypes.Item(nCurrentPosition + 1)
        End If

        dgvItems.Rows.Clear()
        lblNameTitle.Visible = True

        ' A key of -1 means no entity is selected, and then both entity branches are skipped. Any
        ' mode other than unique check-in stays at RESET_TO_START.
        If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN And nPrevious = ACTIVITY_TYPES.CHECK_OUT And Not m_SelectedEntity.Key = -1 Then
            'check checkout entity if we are switching back from Checkout to Check In. Because we lose our checkout which items are currently checked.
            LoadCheckedOutItemsIntoDGV(m_SelectedEntity.Key, "")
            m_processStep = PROCESS_STEP.GETTING_ITEMS
        ElseIf m_modeCurrent = ACTIVITY_TYPES.CHECK_OUT And Not m_SelectedEntity.Key = -1 Then
            'retain entity group if we switch from check in back to checkout and there is a saved  selected entity.
            m_processStep = PROCESS_STEP.GETTING_ITEMS
        ElseIf m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then
            m_processStep = PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN
            lblNameTitle.Visible = False
        End If

        SetDisplayForOperationMode()
    End Sub

    'takes the color back to the original fill after change of current mode.
    Private Sub tmrFadeHeaderTitle_Tick(sender As Object, e As EventArgs) Handles tmrFadeHeaderTitle.Tick
        ' The step count is Static, so it survives between ticks and goes back to 0 only when it
        ' reaches COLOR_STEP and the timer stops.
        Static nStep As Integer = 0

        If nStep = COLOR_STEP Then
            nStep = 0
            tmrFadeHeaderTitle.Enabled = False
            cpnlInput.BackColor = m_BackColorOrig
        Else
            Dim targetColor As Integer = 254

            'Increase Red
            Dim diffR As Integer = CInt((targetColor - m_BackColorOrig.R) / COLOR_STEP)
            Dim newRed As Integer = targetColor - (diffR * nStep)

            'Increase Green
            Dim diffG As Integer = CInt((targetColor - m_BackColorOrig.G) / COLOR_STEP)
            Dim newGreen As Integer = targetColor - (diffG * nStep)

            'Increase Blue
            Dim diffB As Integer = CInt((targetColor - m_BackColorOrig.B) / COLOR_STEP)
            Dim newBlue As Integer = targetColor - (diffB * nStep)

            cpnlInput.BackColor = System.Drawing.Color.FromArgb(m_BackColorOrig.A, newRed, newGreen, newBlue)
            nStep = nStep + 1
        End If
        cpnlInput.Invalidate()

    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        If ProcessTransaction(False) = False Then
            BeepError()
        End If
    End Sub


    Private Sub btnProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Blank or whitespace-only input is ignored.
        If txtInput.Text.Trim = "" Then
            Return
        End If
        ProcessEntry(-1)
    End Sub


    Private Sub btnCancelTransaction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelTransaction.Click
        resetFormToStart(False)
    End Sub

    Private Sub btnQtyReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQtyReset.Click
        txtQuantity.Text = "1"
    End Sub

    Private Sub btnQtySubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQtySubtract.Click
        ' Quantity never goes below 1 through this button.
        If m_CurrentQty > 1 Then
            txtQuantity.Text = CStr(m_CurrentQty - 1)
        Else
            BeepError()
        End If
    End Sub

    Private Sub dgvItems_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvItems.CellMouseDown
        'get rid of row selection if ctrl is not pressed...

        Dim dgv As DataGridView = CType(sender, System.Windows.Forms.DataGridView)
        ' The row is cleared first, so a header click does not leave a stale row index behind.
        m_CurrentRow = -1

        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then
            'don't allow header clicks
            Return
        Else
            Try
                ' With Ctrl held, the current cell is left alone so the multi-row selection can
                ' grow.
                If Not Control.ModifierKeys = Keys.Control Then
                    dgv.CurrentCell = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex)
                End If
            Catch ex As ArgumentException
                'this is normal that is shouldn't have a lot of reaction to. It may have to do with different selection counts. An error aught to show up maybe in a log file.
            End Try
        End If
    End Sub


#Region "Separate Method Settings (Check Flowing Methods)"

    Private Sub btnIncreaseFontSize_Click(sender As Object, e As EventArgs) Handles btnIncreaseFontSize.Click
        My.Settings.GridFontSize += 1
        My.Settings.Save()
        SetGridFontSize()
        txtInput.Focus()
    End Sub

    Private Sub btnDecreaseFontSize_Click(sender As Object, e As EventArgs) Handles btnDecreaseFontSize.Click
        ' The size never drops below 6 here. The grid is still refreshed so the layout matches the
        ' saved size.
        If My.Settings.GridFontSize > 6 Then
            My.Settings.GridFontSize -= 1
            My.Settings.Save()
        End If
        SetGridFontSize()
        txtInput.Focus()

    End Sub

    Private Sub SetGridFontSize()
        ' New Font objects are built on each call, for headers and cells alike.
        dgvItems.ColumnHeadersDefaultCellStyle.Font = New Font("Microsoft Sans Serif", My.Settings.GridFontSize)
        dgvItems.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", My.Settings.GridFontSize)
        AdjustRowHeights()
        AdjustColumnWidths()
    End Sub

#End Region


    Private Sub dgvItems_SelectionChanged(sender As Object, e As EventArgs) Handles dgvItems.SelectionChanged
        If dgvItems.CurrentCell Is Nothing Then
            Return
        End If

        If dgvItems.Rows(dgvItems.CurrentCell.RowIndex) Is Nothing Then
            Return
        End If

        ' Quantity is loaded only for a single selected row. With several rows selected, the
        ' previous quantity stays.
        If dgvItems.SelectedRows.Count = 1 Then
            m_CurrentRow = dgvItems.SelectedRows(0).Index
            ' CInt throws if the colQty cell does not hold a numeric value.
            m_CurrentQty = CInt(dgvItems.Rows(m_CurrentRow).Cells("colQty").Value)
            txtQuantity.Text = m_CurrentQty.ToString
        End If

        ' The whole row of the current cell is forced to be selected, whatever part was clicked.
        dgvItems.Rows(dgvItems.CurrentCell.RowIndex).Selected = True

        ' Quantity controls turn on if any selected row is not "Unique". With no rows selected,
        ' check stays False and they turn off.
        Dim check As Boolean = False
        For i = 0 To dgvItems.SelectedRows.Count - 1
            check = dgvItems.SelectedRows.Item(i).Cells("colItemType").Value <> "Unique"
            If check = True Then
                Exit For
            End If
        Next

        btnQtyAdd.Enabled = check
        btnQtySubtract.Enabled = check
        btnQtyReset.Enabled = check
        txtQuantity.Enabled = check

    End Sub
End Class
