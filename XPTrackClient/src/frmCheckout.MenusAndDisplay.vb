' Handles user input and screen state for the checkout form. The mode menus set m_modeCurrent and
' m_processStep, then call SetDisplayForOperationMode. That method recolours and relabels the form
' and always ends in setDisplayForProcessStep, which shows the view for the current step and turns
' RESET_TO_START into GETTING_USER or SETTING_ZONE depending on whether a zone is set. The
' dgvItems grid is shared state: quantity edits write into it, removal drops rows, and the
' counting routines add up its first column. Window size, location and state are saved to
' My.Settings and restored in InitializeForm, and queue-size updates are moved onto the UI thread
' before the badge changes.
Imports System.ComponentModel
Imports Ralvaria.Utilities
Imports Ralvaria.DatabaseSyncClient
Imports Ralvaria.Forms
Imports Ralvaria.Forms.modImageProcessing
Imports Ralvaria.DatabaseSyncClient.modDatabaseSync


Partial Public Class frmCheckout
    Inherits Form

#Region " Event Handlers "
    ''' <summary>
    ''' Keeps the quantity box and the selected rows in step. Empty text becomes 1, a parsed value
    ''' goes into m_CurrentQty and each selected row, and unparseable text is put back to the last
    ''' good quantity. Setting Text here raises TextChanged again. Typing "0" stores 0 and writes
    ''' "1", and the nested call then stores 1 and writes 1 into the rows.
    ''' </summary>
    Private Sub txtQuantity_TextChanged(sender As Object, e As EventArgs) Handles txtQuantity.TextChanged
        If String.IsNullOrEmpty(txtQuantity.Text) Then
            txtQuantity.Text = 1
        End If
        Dim iQuantity As Integer = 1

        If Integer.TryParse(txtQuantity.Text, iQuantity) Then
            m_CurrentQty = iQuantity
            If m_CurrentQty < 1 Then
                txtQuantity.Text = 1
            End If

            ' Rows whose colItemType is "Unique" keep their quantity, whether one row or several
            ' are selected.
            If dgvItems.SelectedRows.Count > 1 Then
                For i As Integer = 0 To dgvItems.SelectedRows.Count - 1
                    If dgvItems.SelectedRows(i).Cells("colItemType").Value <> "Unique" Then
                        dgvItems.SelectedRows(i).Cells("colQty").Value = m_CurrentQty
                    End If
                Next
            ElseIf dgvItems.SelectedRows.Count = 1 Then
                If dgvItems.SelectedRows(0).Cells("colItemType").Value <> "Unique" Then
                    dgvItems.SelectedRows(0).Cells("colQty").Value = m_CurrentQty
                End If
            End If
        Else
            txtQuantity.Text = m_CurrentQty
        End If

        ' Runs on every path, including after a rejected value, so the item count label and
        ' check-in buttons match the grid.
        SetToolStripItemCount()
    End Sub
    ''' <summary>
    ''' Whole selected rows are removed first. Otherwise m_CurrentRow is used, where -1 means no
    ''' current row and nothing is removed, followed by the rows of any selected cells.
    ''' </summary>
    Private Sub btnRemoveItem_Click(sender As Object, e As EventArgs) Handles btnRemoveItem.Click, RemoveItemToolStripMenuItem.Click

        If dgvItems.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In dgvItems.SelectedRows
                dgvItems.Rows.Remove(row)
            Next
        Else
            If m_CurrentRow = -1 Then Exit Sub
            dgvItems.Rows.RemoveAt(m_CurrentRow)
            For Each cell As DataGridViewCell In dgvItems.SelectedCells
                If cell.RowIndex >= 0 Then
                    dgvItems.Rows.RemoveAt(cell.RowIndex)
                End If
            Next
        End If

        ' Re-runs the step display so an emptied grid swaps back to the ready-to-scan picture.
        setDisplayForProcessStep()
    End Sub
    ''' <summary>
    ''' Only changes the text; the TextChanged handler updates m_CurrentQty and the rows, so 3
    ''' becomes "4" and then 4 everywhere.
    ''' </summary>
    Private Sub btnQtyAdd_Click(sender As Object, e As EventArgs) Handles btnQtyAdd.Click
        txtQuantity.Text = m_CurrentQty + 1
    End Sub
    Private Sub btnCheckInSelectedItems_Click(sender As Object, e As EventArgs) Handles btnCheckInSelectedItems.Click
        ' This handler passes True to ProcessTransaction; the check-in-all handler passes False,
        ' and only after a Yes answer.
        ProcessTransaction(True)
    End Sub
    Private Sub btnCheckInAllItems_Click(sender As Object, e As EventArgs) Handles btnCheckInAllItems.Click
        If MsgBox("This will check in all this user's items - are you sure?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ProcessTransaction(False)
        End If
    End Sub
    Private Sub mnuModeCheckIn_Click(sender As Object, e As EventArgs) Handles mnuModeCheckIn.Click
        ' Check-in and check-out restart at RESET_TO_START, so the step display asks for an
        ' employee again, or for a zone if none is set.
        m_modeCurrent = frmCheckout.ACTIVITY_TYPES.CHECK_IN

        m_processStep = frmCheckout.PROCESS_STEP.RESET_TO_START
        SetDisplayForOperationMode()
    End Sub
    Private Sub mnuModeCheckOut_Click(sender As Object, e As EventArgs) Handles mnuModeCheckOut.Click
        m_modeCurrent = frmCheckout.ACTIVITY_TYPES.CHECK_OUT

        m_processStep = frmCheckout.PROCESS_STEP.RESET_TO_START
        SetDisplayForOperationMode()
    End Sub
    Private Sub mnuModeCheckInUniqueItems_Click(sender As Object, e As EventArgs) Handles mnuModeCheckInUniqueItems.Click
        ' Unique check-in skips the employee step and goes straight to item scanning.
        m_modeCurrent = frmCheckout.ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS
        m_processStep = frmCheckout.PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN
        SetDisplayForOperationMode()
    End Sub
    ''' <summary>
    ''' Clearing the zone sets both the field and the saved setting to -1. The zone checks use "&gt;
    ''' 0", so -1 counts as unset and the step display asks for a zone. mnuSettings_Click also calls
    ''' this directly with Nothing arguments.
    ''' </summary>
    Private Sub lblCurrentZone_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblCurrentZone.LinkClicked
        lblCurrentZone.Text = "SET ZONE"
        m_iZoneId = -1
        m_settings.Zone = -1
        m_processStep = frmCheckout.PROCESS_STEP.SETTING_ZONE
        SetDisplayForOperationMode()
    End Sub

    Private Sub mnuSettings_Click(sender As System.Object, e As System.EventArgs) Handles mnuSettings.Click

        ' bChanged is read after OpenSettings returns to decide whether the form is rebuilt.
        Dim bChanged As Boolean = False
        m_RalvariaSync.OpenSettings(bChanged)

        ' Without both a credential and a reader ID the form closes. Return keeps InitializeForm
        ' from running on a closing form. Or evaluates both tests.
        If (String.IsNullOrEmpty(m_settings.Credential) Or
                String.IsNullOrEmpty(m_settings.ReaderID)) Then
            MsgBox("Checkout Client is not connected to a server.  Exiting Application")
            Me.Close()
            Return
        End If

        If bChanged Then
            ' The zone is cleared before InitializeForm. SetZoneLabel then reads -1 and keeps the
            ' "SET ZONE" text, and resetFormToStart lands in SETTING_ZONE.
            lblCurrentZone_LinkClicked(Nothing, Nothing) 'force the program to ask for a zone
            InitializeForm()
        End If

    End Sub

    Private Sub mnuUseImages_Click(sender As System.Object, e As System.EventArgs) Handles mnuUseImages.Click
        ' The new check state is saved at once, so it survives a restart without a clean shutdown.
        mnuUseImages.Checked = Not mnuUseImages.Checked
        My.Settings.UseImages = mnuUseImages.Checked
        My.Settings.Save()
    End Sub
    Private Sub AboutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        frmAbout.Show()
    End Sub

    Private Sub miChangeDatabase_Click(sender As Object, e As EventArgs) Handles miChangeDatabase.Click
        objDBInfo.ShowSetDialogInfo(g_sConn, g_iConnType)
    End Sub

    ''' <summary>
    ''' Wired to DoubleClick, not Click, so a single click on the connection icon does nothing.
    ''' </summary>
    Private Sub pbConnected_Click(sender As Object, e As EventArgs) Handles pbConnected.DoubleClick
        m_RalvariaSync.ToggleSyncLog()
    End Sub
    Private Sub SyncNowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SyncNowToolStripMenuItem.Click
        m_RalvariaSync.SyncNow()
    End Sub

    Private Sub frmCheckout_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' m_bLoading keeps size changes made during startup from overwriting the saved window
        ' settings.
        If m_bLoading Then Exit Sub

        My.Settings.FormState = CInt(Me.WindowState)
        My.Settings.FormSize = Me.Size
        My.Settings.Save()

        setDisplayForProcessStep()
    End Sub
    Private Sub frmCheckout_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        If m_bLoading Then Exit Sub

        My.Settings.FormLocation = Me.Location
        My.Settings.Save()
    End Sub
    Private Sub tmrMaximize_Tick(sender As Object, e As EventArgs) Handles tmrMaximize.Tick
        ' One-shot: WndProc enables the timer before the base handler applies the window command.
        ' The relayout then runs on a later tick, once the window has its new size, and disabling
        ' first stops it from repeating.
        tmrMaximize.Enabled = False
        setDisplayForProcessStep()
    End Sub

    ''' <summary>
    ''' Saves the new window state for maximize, restore and minimize system commands and arms
    ''' tmrMaximize for a relayout. Other messages pass straight through.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)

        If m.Msg = &H112 Then ' is &H112 WM_SYSCOMMAND?
            If m.WParam = New IntPtr(&HF030) Then ' &HF030 = SC_MAXIMIZE
                My.Settings.FormState = FormWindowState.Maximized
                My.Settings.Save()
                tmrMaximize.Enabled = True
            ElseIf m.WParam = New IntPtr(&HF120) Then ' &HF120 = SC_RESTORE
                My.Settings.FormState = FormWindowState.Normal
                My.Settings.Save()
                tmrMaximize.Enabled = True
            ElseIf m.WParam = New IntPtr(&HF020) Then ' &HF020 = SC_MINIMIZE
                My.Settings.FormState = FormWindowState.Minimized
                My.Settings.Save()
                tmrMaximize.Enabled = True
            End If
        End If

        ' Always called, so every system command still takes effect after its state is recorded.
        MyBase.WndProc(m)
    End Sub
#End Region

#Region " Form Settings and Functions "
    ''' <summary>
    ''' Hides and docks the three result views, shows the database name, restores window geometry,
    ''' applies grid sizing, and finishes with resetFormToStart. It runs again from
    ''' mnuSettings_Click when settings change.
    ''' </summary>
    Private Sub InitializeForm()

        btnQtyAdd.Enabled = False
        btnQtySubtract.Enabled = False
        btnQtyReset.Enabled = False
        txtQuantity.Enabled = False

        imgSearch.Visible = False
        imgSearch.Dock = DockStyle.Fill

        dgvList.Visible = False
        dgvList.Dock = DockStyle.Fill

        dgvResults.Visible = False
        Me.PrepareForGrid(False)
        dgvResults.Dock = DockStyle.Fill

        Dim sConnString As String = m_db.m_sConnString
        ' Keeps only the text before the first semicolon, so "Server=x;Database=y" shows
        ' "Server=x". The connection string must contain a semicolon.
        g_sConn = sConnString.Substring(0, sConnString.IndexOf(";"))
        tslblDatabase.Text = g_sConn

        lblLastCatalogTransaction.Text = ""

        Me.Text = "XPTrack Checkout Client" & " - " & m_settings.ReaderName

        'center the form on startup
        If My.Settings.FormState = -1 OrElse My.Settings.FormState = FormWindowState.Minimized Then
            ' A saved state of -1 (none) or Minimized is replaced by the default size centred on
            ' the primary screen, and saved.
            Dim iWidth As Integer = Screen.PrimaryScreen.Bounds.Width
            Dim iHeight As Integer = Screen.PrimaryScreen.Bounds.Height
            ' Centers the default size on the primary screen. For 850x650 on a 1920x1080 screen
            ' this gives (535, 215).
            My.Settings.FormSize = New Size(850, 650)
            My.Settings.FormLocation = New Point((iWidth - My.Settings.FormSize.Width) / 2, (iHeight - My.Settings.FormSize.Height) / 2)
            My.Settings.FormState = FormWindowState.Normal
            My.Settings.Save()
        End If

        ' Mono moves only visible anchored controls: the queue badge takes part while the form takes
        ' its size, so that it stays on the connection icon.
        Dim bBadgeVisible As Boolean = numOval.Visible : numOval.Visible = True
        Me.Location = My.Settings.FormLocation
        Me.Size = My.Settings.FormSize

        ' A minimized value never reaches this point because the block above rewrote it, so only
        ' Maximized or Normal is applied here.
        If My.Settings.FormState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Maximized
        ElseIf My.Settings.FormState = FormWindowState.Normal Then
            Me.WindowState = FormWindowState.Normal
        End If
        ' The badge goes back to the visibility it had before the resize.
        numOval.Visible = bBadgeVisible


        mnuUseImages.Checked = My.Settings.UseImages

        ' Font size is set before column widths and row heights, and all three run before the
        ' first display.
        SetGridFontSize()
        AdjustColumnWidths()
        AdjustRowHeights()

        ShowLastTransaction(True)

        SetZoneLabel()

        resetFormToStart()
    End Sub
    ''' <summary>
    ''' Reads the zone id from settings and looks up its name only for a positive id. If the lookup
    ''' or the existing label is empty, "Zone Not Set" is shown. A non-empty label such as "SET
    ''' ZONE" is left as it is.
    ''' </summary>
    Private Sub SetZoneLabel()

        'print last zone avail

        m_iZoneId = m_settings.Zone

        If m_iZoneId > 0 Then
            lblCurrentZone.Text = m_db.GetFieldFromID(m_iZoneId, "zones", "name")
        End If

        If String.IsNullOrEmpty(lblCurrentZone.Text) Then
            lblCurrentZone.Text = "Zone Not Set"
        End If
    End Sub
    ''' <summary>
    ''' Returns the form to its starting view. Unique check-in keeps its item picture and detail
    ''' text and stays on item scanning, while the other modes clear them and restart at
    ''' RESET_TO_START.
    ''' </summary>
    Private Sub resetFormToStart(ByVal Optional bClearNoteAndTracking As Boolean = False)


        cbTransactionBack.BackColor = Color.White

        txtStatus.Show()
        txtInput.SearchColor = Color.Black
        btnRemoveItem.Enabled = False

        If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then
            m_processStep = PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN
        Else
            txtStatusWithPic.Clear()
            txtStatusWithPic.Hide()
            picEmpOrItemImage.Image = Nothing
            picEmpOrItemImage.Hide()
            m_processStep = PROCESS_STEP.RESET_TO_START
        End If

        ' The mode display runs before the grid is cleared and the quantity reset, and it
        ' re-derives the step display.
        SetDisplayForOperationMode()

        ' The rows are cleared before the quantity text is set to "1", so the TextChanged handler
        ' finds no rows to overwrite. It still sets m_CurrentQty to 1 and refreshes the count.
        dgvItems.Rows.Clear()
        lblError.Hide()
        txtQuantity.Text = "1"

        ' -1 means no current row, which btnRemoveItem_Click checks before removing by index.
        m_CurrentRow = -1

        txtInput.Clear()
        txtInput.Focus()

        ''reset the interface
        m_SelectedEntity = New KeyValuePair(Of Integer, String)(-1, "")
        lblNameTitle.Text = ""

    End Sub
    ''' <summary>
    ''' Applies mode colours and images, sets which panels and tooltips show for the mode,
    ''' normalises m_processStep so it fits the mode, writes the status text, then hands off to
    ''' setDisplayForProcessStep.
    ''' </summary>
    Private Sub SetDisplayForOperationMode()
        lblMode.Font = New Font("Microsoft Sans Serif", 24)
        txtInput.Text = ""
        If Me.Visible Then
            txtInput.Focus()
        End If

        lblError.Hide()
        btnRemoveItem.Enabled = False

        ' Both mode pictures are cleared first, so a mode outside the three cases is left with no
        ' images.
        If picModeLeft.Image IsNot Nothing Then
            picModeLeft.Image = Nothing
        End If

        If picModeRight.Image IsNot Nothing Then
            picModeRight.Image = Nothing
        End If

        ' Check-out uses the blue set and both check-in modes use the orange set. Each set
        ' recolours the controls matched by the three keys, and the form back colour is set as
        ' well.
        Select Case m_modeCurrent
            Case frmCheckout.ACTIVITY_TYPES.CHECK_OUT
                ChangeControlColor(Me, "ChangeColorDark", CONTROL_COLOR_PROPERTY.BACKCOLOR, ColorBlue)
                ChangeControlColor(Me, "ChangeColorLight", CONTROL_COLOR_PROPERTY.BACKCOLOR, ColorLightBlue)
                ChangeControlColor(Me, "ChangeTextColor", CONTROL_COLOR_PROPERTY.FORECOLOR, ColorDarkBlue)
                picModeLeft.Image = My.Resources.CHECK_OUT
                picModeRight.Image = My.Resources.CHECK_OUT
                Me.BackColor = ColorLightBlue

            Case frmCheckout.ACTIVITY_TYPES.CHECK_IN, frmCheckout.ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS
                ChangeControlColor(Me, "ChangeColorDark", CONTROL_COLOR_PROPERTY.BACKCOLOR, ColorOrange)
                ChangeControlColor(Me, "ChangeColorLight", CONTROL_COLOR_PROPERTY.BACKCOLOR, ColorLightOrange)
                ChangeControlColor(Me, "ChangeTextColor", CONTROL_COLOR_PROPERTY.FORECOLOR, ColorDarkBrown)
                picModeLeft.Image = My.Resources.CHECK_IN
                picModeRight.Image = My.Resources.CHECK_IN
                Me.BackColor = ColorLightOrange

        End Select

        Select Case m_modeCurrent
            Case frmCheckout.ACTIVITY_TYPES.CHECK_IN, frmCheckout.ACTIVITY_TYPES.CHECK_OUT
                ' Leaving unique check-in by a typed command or code starts again at the employee.
                If m_processStep = PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN Then m_processStep = PROCESS_STEP.RESET_TO_START
                btnFinish.Visible = True
                pnlCheckInOut.Visible = True
                btnRemoveItem.Visible = True

                pnlQuantity.Visible = True

                If m_modeCurrent = frmCheckout.ACTIVITY_TYPES.CHECK_IN Then
                    lblMode.Text = "Check In"
                    ToolTip1.SetToolTip(btnCancelTransaction, "Cancel This Check In Transaction")
                    ToolTip1.SetToolTip(btnFinish, "Complete This Check In Transaction")
                Else
                    lblMode.Text = "Check Out"
                    ToolTip1.SetToolTip(btnCancelTransaction, "Cancel This Check Out Transaction")
                    ToolTip1.SetToolTip(btnFinish, "Complete This Check Out Transaction")
                End If

                btnFinish.Visible = True

            Case frmCheckout.ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS
                ' Unique check-in scans items with no employee, however the mode was chosen.
                If m_processStep <> PROCESS_STEP.SETTING_ZONE Then m_processStep = PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN
                pnlCheckInOut.Visible = True
                lblMode.Text = "Unique Check In"
                ' Hidden here, and SetToolStripItemCount shows it again only in plain CHECK_IN
                ' mode.
                btnCheckInSelectedItems.Visible = False
                ToolTip1.SetToolTip(btnCancelTransaction, "Clear Unique Check In Transaction")

                btnRemoveItem.Visible = True
                ' Quantity controls are hidden because unique items are not counted by quantity.
                pnlQuantity.Visible = False

        End Select
        txtStatus.BackColor = Color.White
        ' With CHECK_OUT this reads "MODE: CHECK OUT", then "READY FOR INPUT" on the next line.
        txtStatus.Text = "MODE: " & GetModeString(m_modeCurrent) & vbCrLf & "      READY FOR INPUT"

        Me.Invalidate()
        setDisplayForProcessStep()

    End Sub
    ''' <summary>
    ''' Hides every step view, then shows the ones for m_processStep. RESET_TO_START is never left
    ''' in place: it becomes GETTING_USER when m_iZoneId is positive and SETTING_ZONE otherwise.
    ''' </summary>
    Private Sub setDisplayForProcessStep()

        txtStatus.Visible = False
        txtStatusWithPic.Visible = False
        picEmpOrItemImage.Visible = False
        picReadyToSetZone.Visible = False
        picReadyToScanUsers.Visible = False
        pnlReadyToScanItems.Visible = False
        dgvItems.Visible = False
        dgvList.Visible = False
        imgSearch.Visible = False

        btnIncreaseFontSize.Visible = False
        btnDecreaseFontSize.Visible = False

        Select Case m_processStep
            Case frmCheckout.PROCESS_STEP.RESET_TO_START
                txtStatus.Visible = True
                picReadyToScanUsers.Visible = True
                If m_iZoneId > 0 Then
                    m_processStep = PROCESS_STEP.GETTING_USER
                    txtInput.SearchText = "Enter Employee"
                    txtInput.Clear()
                    fitPicToPanel(cpnlDBView, picReadyToScanUsers, SIZE_PIC_USER, 90)
                Else
                    m_processStep = PROCESS_STEP.SETTING_ZONE
                    txtInput.SearchText = "Enter Zone"
                    fitPicToPanel(cpnlDBView, picReadyToSetZone, SIZE_PIC_USER, 90)
                    txtInput.Clear()
                End If

            Case frmCheckout.PROCESS_STEP.SETTING_ZONE
                picReadyToSetZone.Visible = True
                txtInput.SearchText = "Enter Zone"
                fitPicToPanel(cpnlDBView, picReadyToSetZone, SIZE_PIC_USER, 90)

            Case frmCheckout.PROCESS_STEP.GETTING_USER
                txtStatus.Visible = True
                picReadyToScanUsers.Visible = True
                txtInput.SearchText = "Enter Employee"
                fitPicToPanel(cpnlDBView, picReadyToScanUsers, SIZE_PIC_USER, 90)

            ' In unique check-in with an empty grid, the plain status box shows in place of the
            ' picture and details. The last-transaction label shows while the grid is empty and
            ' hides once unique items are scanned.
            Case frmCheckout.PROCESS_STEP.GETTING_ITEMS, frmCheckout.PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN
                picReadyToScanItems.Visible = True
                If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS And dgvItems.Rows.Count = 0 Then
                    picEmpOrItemImage.Visible = False
                    txtStatusWithPic.Visible = False
                    txtStatus.Visible = True
                Else
                    picEmpOrItemImage.Visible = True
                    txtStatusWithPic.Visible = True
                    txtStatus.Visible = False
                End If
                txtInput.SearchText = "Enter Items"

                If dgvItems.Rows.Count < 1 Then
                    If m_processStep = PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN Then
                        ShowLastTransaction(True)
                    End If
                    fitPicToPanel(cpnlDBView, picReadyToScanItems, SIZE_PIC_ITEM, 80)
                Else
                    ' Font buttons appear only when there are rows to resize.
                    btnIncreaseFontSize.Visible = True
                    btnDecreaseFontSize.Visible = True
                    If m_processStep = PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN Then
                        ShowLastTransaction(False)
                    End If
                    dgvItems.Visible = True
                    'using the parent panel because the dgvItems may not be sized right
                    fitPicToPanel(pnlReadyToScanItems, picReadyToScanItems, SIZE_PIC_ITEM, 95)
                End If

        End Select

        ' Refreshes the count and check-in buttons for whatever grid the step now shows.
        SetToolStripItemCount()

    End Sub
    ''' <summary>
    ''' Gives fixed text for the status box and last-transaction label. An unknown value returns an
    ''' error string rather than throwing.
    ''' </summary>
    Public Function GetModeString(mode As ACTIVITY_TYPES) As String
        Select Case mode
            Case ACTIVITY_TYPES.CHECK_OUT
                Return "CHECK OUT"
            Case ACTIVITY_TYPES.CHECK_IN
                Return "CHECK IN"
            Case ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS
                Return "CHECK IN - UNIQUE ITEM"
            Case Else
                Return "ERROR - UNKNOWN MODE"
        End Select

    End Function
    ''' <summary>
    ''' Adds up the first column of every row as quantities, so rows of 2, 1 and 1 show "4 Items", a
    ''' single 1 shows "1 Item", and 0 clears the label. Remove is enabled only for a positive
    ''' total.
    ''' </summary>
    Private Sub SetToolStripItemCount()

        Dim iTotalItems As Integer = 0
        For r As Integer = 0 To dgvItems.Rows.Count - 1
            iTotalItems += dgvItems(0, r).Value
        Next

        btnCheckInSelectedItems.Visible = False
        btnCheckInAllItems.Visible = False

        ' The check-in buttons need all three: the user's checked-out items shown, a positive
        ' total, and plain CHECK_IN mode.
        If m_bUserCheckedOutItemsDisplayed And iTotalItems > 0 And m_modeCurrent = ACTIVITY_TYPES.CHECK_IN Then
            btnCheckInSelectedItems.Visible = True
            btnCheckInAllItems.Visible = True
        End If

        btnRemoveItem.Enabled = iTotalItems > 0

        If iTotalItems > 0 Then
            tslblRowCount.Text = iTotalItems & " Item" & IIf(iTotalItems > 1, "s", "")
        Else
            tslblRowCount.Text = ""
        End If
    End Sub
    Private Sub ShowLastTransaction(bShow As Boolean)
        lblLastCatalogTransaction.Visible = bShow
    End Sub
    ''' <summary>
    ''' Must run before the grid is cleared, because the count comes from the rows. Rows of 1 and 2
    ''' in check-out give "Last Transaction - CHECK OUT", then a line with the name and "3 Items".
    ''' Unique check-in leaves the name out.
    ''' </summary>
    Private Sub AfterTransactionSuccess(sName As String, Optional sFrom As String = "")

        ShowLastTransaction(True)

        Dim iTotalItems As Integer = 0
        For r As Integer = 0 To dgvItems.Rows.Count - 1
            iTotalItems += dgvItems(0, r).Value
        Next
        Dim sItem As String = " Items "
        If iTotalItems = 1 Then sItem = " Item "

        If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then
            lblLastCatalogTransaction.Text = "Last Transaction - " & GetModeString(m_modeCurrent) & vbCrLf & iTotalItems & sItem
        Else
            lblLastCatalogTransaction.Text = "Last Transaction - " & GetModeString(m_modeCurrent) & vbCrLf & sName & ": " & iTotalItems & sItem
        End If

        ' The header colour is captured right before the fade timer is enabled, so m_BackColorOrig
        ' holds the colour it had at that moment.
        m_BackColorOrig = cpnlEmployeeOrWarehouse.BackColor
        tmrFadeHeaderTitle.Enabled = True
        ' Cleared before resetFormToStart, which clears again and resets quantity and input.
        dgvItems.Rows.Clear()

        resetFormToStart()
    End Sub
    ''' <summary>
    ''' Fills the detail box and picture from an item row that needs the columns description,
    ''' catalog_description, "Stock #", "Serial #" and picture. Null or empty text fields show
    ''' "N/A", and a null picture uses the NO_PIC resource.
    ''' </summary>
    Private Sub DisplayItemInfo(drItem As DataRow)

        txtStatusWithPic.Visible = True
        picEmpOrItemImage.Visible = True

        'Name: AL-01 SCSI Attachement
        Dim sDescription As String = NullToString(drItem("description"), "")
        Dim sCatalogDesc As String = NullToString(drItem("catalog_description"), "")
        Dim sStockNumber As String = NullToString(drItem("Stock #"), "")
        Dim sSerialNumber As String = NullToString(drItem("Serial #"), "")

        txtStatusWithPic.Text = "Desc: " & IIf(String.IsNullOrEmpty(sDescription), "N/A", sDescription) & vbCrLf _
                & "Catalog: " & IIf(String.IsNullOrEmpty(sCatalogDesc), "N/A", sCatalogDesc) & vbCrLf _
                & "Stock #: " & IIf(String.IsNullOrEmpty(sStockNumber), "N/A", sStockNumber) & vbCrLf _
                & "Serial #: " & IIf(String.IsNullOrEmpty(sSerialNumber), "N/A", sSerialNumber)

        Dim imgPic As Image = My.Resources.NO_PIC
        If Not IsDBNull(drItem("picture")) Then
            imgPic = ConvertByteArrayToImage(drItem("picture"))
        End If

        'clear the existing image
        If picEmpOrItemImage.Image IsNot Nothing Then
            picEmpOrItemImage.Image.Dispose()
            picEmpOrItemImage.Image = Nothing
        End If

        ''''set the size of the box for the pic
        Dim rect As New Rectangle()

        ' The picture is fitted into a 100x92 box at y=5. It is then right-aligned 8 pixels from
        ' the parent's edge: a 400-wide parent and 100-wide picture give x=292.
        rect.Location = New Point(picEmpOrItemImage.Location.X, 5)
        rect.Size = New Size(100, 92)

        setImageIntoPicRect(imgPic, picEmpOrItemImage, rect)

        Dim iWidth As Integer = picEmpOrItemImage.Width
        Dim iNewX As Integer = picEmpOrItemImage.Parent.Width - iWidth - 8
        picEmpOrItemImage.Location = New Point(iNewX, picEmpOrItemImage.Location.Y)

        ' Restores white backgrounds on the transaction and status boxes after an item is shown.
        cbTransactionBack.BackColor = Color.White
        txtStatusWithPic.BackColor = Color.White
        txtStatus.BackColor = Color.White

    End Sub
    ''' <summary>
    ''' Swaps the connection icon only; the double-click handler stays wired to the same control.
    ''' </summary>
    Private Sub HandleConnected()
        pbConnected.Image = My.Resources.ic_server_connected
    End Sub
    Private Sub HandleDisconnected()
        pbConnected.Image = My.Resources.ic_server_disconnected
    End Sub
    ''' <summary>
    ''' May be called from a non-UI thread. In that case BeginInvoke queues the same call with the
    ''' same size on the UI thread and returns at once. The UI pass sets the number and shows the
    ''' badge only for a positive size.
    ''' </summary>
    Private Sub HandleQueueThreadUpdated(ByVal iSize As Integer)

        If Me.InvokeRequired Then
            Me.BeginInvoke(New HandleQueueThreadUpdatedDelegate(AddressOf HandleQueueThreadUpdated), New Object() {iSize})
        Else
            numOval.Number = iSize
            If iSize > 0 Then
                numOval.Visible = True
            Else
                numOval.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Matches HandleQueueThreadUpdated's signature so BeginInvoke can post it with its size
    ''' argument.
    ''' </summary>
    Private Delegate Sub HandleQueueThreadUpdatedDelegate(ByVal iSize As Integer)

#End Region

End Class
