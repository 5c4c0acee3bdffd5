Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports XPTrackClient
Imports Mode = XPTrackClient.frmCheckout.ACTIVITY_TYPES
Imports PStep = XPTrackClient.frmCheckout.PROCESS_STEP

''' <summary>Jobs X9-X12 (modes, removing rows, grid font size, Use Images) through frmCheckout, then the rules they rest on.</summary>
Public Class ModesAndSettingsTests

    ''' <summary>
    ''' Mode and step are read from the private fields rather than from labels.
    ''' </summary>
    Private Shared Sub AssertMode(f As frmCheckout, mode As Mode, iStep As PStep)
        Assert.Equal(mode, GetPrivate(f, "m_modeCurrent"))
        Assert.Equal(iStep, GetPrivate(f, "m_processStep"))
    End Sub

    <Fact> Public Sub X9_ChangeMode_CyclesTheModesKeepingTheEmployeeWithTheirColoursAndPictures()
        Dim f = StartForm()
        ' Gloves are issued to John before any scan, so Check In has items to list for him.
        InsertRow(ConnString, "issued_items", "item_id", ITEM_GLOVES, "entity_id", USER_JOHN, "entity_type", "user", "quantity", 3)
        Scan(f, "Main Room")
        Scan(f, "1001")
        ' T-300 goes onto the Check Out grid. The switch to Check In then shows John's issued
        ' gloves, not the tape.
        Scan(f, "T-300")
        ' The picture is captured so the switch can be shown to load a different image.
        Dim imgBefore As Image = f.picModeLeft.Image
        Assert.Equal(Color.FromArgb(129, 210, 225), f.cpnlInput.BackColor)

        ' Each click moves on a mode: Check Out, Check In, Unique Check In, then back to Check
        ' Out.
        f.btnChangeMode.PerformClick()
        Assert.Equal("Check In", f.lblMode.Text)
        AssertMode(f, Mode.CHECK_IN, PStep.GETTING_ITEMS)
        Assert.Equal("Current Employee: John Smith 1001", f.lblNameTitle.Text)
        Assert.Equal({"3 G-200 Commodity"}, GridRows(f))
        Assert.Equal(Color.FromArgb(255, 192, 128), f.cpnlInput.BackColor)
        Assert.Equal(Color.FromArgb(250, 218, 177), f.BackColor)
        Assert.Equal(Color.FromArgb(64, 0, 0), f.lblMode.ForeColor)
        Assert.NotNull(f.picModeLeft.Image)
        Assert.NotSame(imgBefore, f.picModeLeft.Image)

        f.btnChangeMode.PerformClick()
        Assert.Equal("Unique Check In", f.lblMode.Text)
        ' Unique check-in takes items directly, so the grid is emptied.
        AssertMode(f, Mode.CHECK_IN_UNIQUE_ITEMS, PStep.GETTING_UNIQUE_ITEM_FOR_CHECKIN)
        Assert.Empty(GridRows(f))

        f.btnChangeMode.PerformClick()
        Assert.Equal("Check Out", f.lblMode.Text)
        AssertMode(f, Mode.CHECK_OUT, PStep.GETTING_ITEMS)
        ' Back in Check Out, John is still the selected entity even though Unique Check In had no
        ' employee step.
        Assert.Equal(USER_JOHN, CType(GetPrivate(f, "m_SelectedEntity"), KeyValuePair(Of Integer, String)).Key)
        Assert.Equal(Color.FromArgb(201, 233, 240), f.BackColor)
        Assert.Equal(Color.FromArgb(0, 68, 87), f.lblMode.ForeColor)

        ' The menu picks Check In directly. Unlike the button path, the step asks for the employee
        ' again.
        f.mnuModeCheckIn.PerformClick()
        Assert.Equal("Check In", f.lblMode.Text)
        AssertMode(f, Mode.CHECK_IN, PStep.GETTING_USER)
        CloseForm(f)
    End Sub

    ''' <summary>The typed commands and the XPT codes set the mode, and the step follows it: unique check-in takes items with no employee, leaving it asks for the employee.</summary>
    <Theory>
    <InlineData("", "in", "Check In", PStep.GETTING_USER)>
    <InlineData("in", "co", "Check Out", PStep.GETTING_USER)>
    <InlineData("", "unique", "Unique Check In", PStep.GETTING_UNIQUE_ITEM_FOR_CHECKIN)>
    <InlineData("un", "out", "Check Out", PStep.GETTING_USER)>
    <InlineData("", "XPTMOIN", "Check In", PStep.GETTING_USER)>
    <InlineData("in", "XPTMOUT", "Check Out", PStep.GETTING_USER)>
    <InlineData("", "xptmunq", "Unique Check In", PStep.GETTING_UNIQUE_ITEM_FOR_CHECKIN)>
    <InlineData("un", "XPTMOIN", "Check In", PStep.GETTING_USER)>
    <InlineData("un", "XPTMOUT", "Check Out", PStep.GETTING_USER)>
    Public Sub ModeCommandsAndCodes_SetTheModeAndItsStep(sBefore As String, sEntry As String, sMode As String, iStep As PStep)
        Dim f = StartForm()
        Scan(f, "Main Room")
        If sBefore <> "" Then Scan(f, sBefore)
        Scan(f, sEntry)
        Assert.Equal(sMode, f.lblMode.Text)
        Assert.Equal(iStep, GetPrivate(f, "m_processStep"))
        Assert.False(f.lblError.Visible)
        ' A follow-up scan must be accepted: Jane's badge when an employee is due, or the drill's
        ' serial SN-555 in Unique Check In.
        Scan(f, If(iStep = PStep.GETTING_USER, "1002", "SN-555"))
        Assert.False(f.lblError.Visible, f.lblError.Text)
        CloseForm(f)
    End Sub

    <Theory>
    <InlineData("", "THIS IS NOT A RECOGNIZED XPRESS CODE")>
    <InlineData("un", "UNIQUE CHECK IN MODE DOES NOT SUPPORT THIS XPRESS CODE")>
    Public Sub UnknownXptCode_ShowsItsErrorAndKeepsTheMode(sBefore As String, sError As String)
        ' XPTZZZ is an unknown code. Its message depends on whether Unique Check In is active.
        Dim f = StartForm()
        Scan(f, "Main Room")
        If sBefore <> "" Then Scan(f, sBefore)
        ' The mode label is captured so the refused code can be shown to leave it unchanged.
        Dim sMode As String = f.lblMode.Text
        Scan(f, "XPTZZZ")
        Assert.True(f.lblError.Visible)
        Assert.Equal(sError, f.lblError.Text)
        Assert.Equal(sMode, f.lblMode.Text)
        CloseForm(f)
    End Sub

    <Theory>
    <InlineData("clear")>
    <InlineData("XPTCQUE")>
    <InlineData("Escape")>
    Public Sub Clear_EmptiesTheTransactionAndAsksForTheEmployee(sEntry As String)
        Dim f = StartWith("Main Room", "1001", "G-200")
        ' Escape goes through PressKey; the other two go through a normal Enter scan.
        If sEntry = "Escape" Then PressKey(f, Keys.Escape) Else Scan(f, sEntry)
        Assert.Empty(GridRows(f))
        Assert.Equal("", f.lblNameTitle.Text)
        AssertMode(f, Mode.CHECK_OUT, PStep.GETTING_USER)
        CloseForm(f)
    End Sub

    ''' <summary>The branches of the mode cycle that the X9 test does not take: no employee, and a mode outside the list.</summary>
    <Theory>
    <InlineData(Mode.CHECK_OUT, Mode.CHECK_IN)>
    <InlineData(Mode.CHECK_IN_UNIQUE_ITEMS, Mode.CHECK_OUT)>
    <InlineData(CType(7, Mode), Mode.CHECK_OUT)>
    Public Sub ChangeMode_WithNoEmployee_GoesToTheNextModeAndAsksForTheEmployee(modeBefore As Mode, modeAfter As Mode)
        ' The mode is set without scanning an employee. CType(7, Mode) lies outside the listed
        ' modes and falls back to Check Out.
        Dim f = StartForm()
        Scan(f, "Main Room")
        SetPrivate(f, "m_modeCurrent", modeBefore)
        ' The click handler is invoked directly so the forced m_modeCurrent is used as it stands.
        CallPrivate(f, "btnChangeMode_Click", f.btnChangeMode, EventArgs.Empty)
        AssertMode(f, modeAfter, PStep.GETTING_USER)
        Assert.Empty(GridRows(f))
        CloseForm(f)
    End Sub

    ''' <summary>
    ''' CType(9, Mode) is outside the enum and gets the unknown-mode text.
    ''' </summary>
    <Theory>
    <InlineData(Mode.CHECK_OUT, "CHECK OUT")>
    <InlineData(Mode.CHECK_IN, "CHECK IN")>
    <InlineData(Mode.CHECK_IN_UNIQUE_ITEMS, "CHECK IN - UNIQUE ITEM")>
    <InlineData(CType(9, Mode), "ERROR - UNKNOWN MODE")>
    Public Sub GetModeString_NamesTheMode(mode As Mode, sName As String)
        ' Seed is skipped because only the name of the mode is read.
        Dim f = StartForm(False)
        Assert.Equal(sName, f.GetModeString(mode))
        CloseForm(f)
    End Sub

    ''' <summary>The total is the sum of the quantities; the check-in buttons show only in Check In with the employee's checked-out items listed.</summary>
    <Theory>
    <InlineData("2,1,3", Mode.CHECK_IN, True, "6 Items", True)>
    <InlineData("1", Mode.CHECK_IN, True, "1 Item", True)>
    <InlineData("2,1,3", Mode.CHECK_IN, False, "6 Items", False)>
    <InlineData("2,1,3", Mode.CHECK_OUT, True, "6 Items", False)>
    <InlineData("", Mode.CHECK_IN, True, "", False)>
    Public Sub SetToolStripItemCount_TotalsTheQuantitiesAndShowsTheCheckInButtons(sQuantities As String, mode As Mode, bListed As Boolean, sCount As String, bButtons As Boolean)
        ' Rows hold only a quantity and a stock number. "2,1,3" totals 6, shown as "6 Items". A
        ' single 1 shows "1 Item". No rows gives "" and disables the remove button.
        Dim f = StartForm(False)
        For Each s In sQuantities.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            f.dgvItems.Rows.Add(s, "X-1")
        Next
        SetPrivate(f, "m_modeCurrent", mode)
        ' The check-in buttons need both Check In and the listed flag. Any one of the False cases
        ' hides them.
        SetPrivate(f, "m_bUserCheckedOutItemsDisplayed", bListed)
        CallPrivate(f, "SetToolStripItemCount")
        Assert.Equal(sCount, f.tslblRowCount.Text)
        Assert.Equal(bButtons, f.btnCheckInAllItems.Visible)
        Assert.Equal(bButtons, f.btnCheckInSelectedItems.Visible)
        Assert.Equal(sCount <> "", f.btnRemoveItem.Enabled)
        CloseForm(f)
    End Sub

    <Fact> Public Sub X10_RemoveRows_ByTheButtonAndByTheGridsContextMenu()
        Dim f = StartWith("Main Room", "1001", "D-100", "G-200", "T-300")
        ' Row 1 is G-200, removed with the button.
        f.dgvItems.CurrentCell = f.dgvItems.Rows(1).Cells(1)
        f.btnRemoveItem.PerformClick()
        Assert.Equal({"1 D-100 Unique", "1 T-300 Consumable"}, GridRows(f))

        Assert.Same(f.cmsDatagrid, f.dgvItems.ContextMenuStrip)
        f.dgvItems.CurrentCell = f.dgvItems.Rows(0).Cells(1)
        ' The menu is opened over the grid with row 0 (D-100) current, so its item removes D-100.
        f.cmsDatagrid.Show(f.dgvItems, New Point(60, 30))
        f.RemoveItemToolStripMenuItem.PerformClick()
        f.cmsDatagrid.Close()
        Assert.Equal({"1 T-300 Consumable"}, GridRows(f))
        ' The count label is refreshed after the menu removal.
        Assert.Equal("1 Item", f.tslblRowCount.Text)
        CloseForm(f)
    End Sub

    <Fact> Public Sub X11_GridFontSize_UpAndDown_KeptAcrossARestart()
        Dim f = StartWith("Main Room", "1001", "G-200")
        ' Two increases reach 12 points. One decrease then lowers both the cell font and the
        ' header font to 11.
        f.btnIncreaseFontSize.PerformClick()
        f.btnIncreaseFontSize.PerformClick()
        Assert.Equal(12.0F, f.dgvItems.DefaultCellStyle.Font.Size)
        f.btnDecreaseFontSize.PerformClick()
        Assert.Equal(11.0F, f.dgvItems.DefaultCellStyle.Font.Size)
        Assert.Equal(11.0F, f.dgvItems.ColumnHeadersDefaultCellStyle.Font.Size)

        ' Reload rereads stored settings, so the restart shows the value that was saved, not one
        ' held in memory.
        XPTrackClient.My.MySettings.Default.Reload()
        f = RestartForm(f)
        Assert.Equal(11, XPTrackClient.My.MySettings.Default.GridFontSize)
        Assert.Equal(11.0F, f.dgvItems.DefaultCellStyle.Font.Size)
        CloseForm(f)
        ' Settings are reset so later tests start from the defaults.
        XPTrackClient.My.MySettings.Default.Reset()
    End Sub

    <Fact> Public Sub GridFontSize_DoesNotGoBelowSix()
        Dim f = StartWith("Main Room", "1001", "G-200")
        ' The setting is forced to 6. A decrease must leave both the setting and the font at 6.
        XPTrackClient.My.MySettings.Default.GridFontSize = 6
        f.btnDecreaseFontSize.PerformClick()
        Assert.Equal(6, XPTrackClient.My.MySettings.Default.GridFontSize)
        Assert.Equal(6.0F, f.dgvItems.DefaultCellStyle.Font.Size)
        CloseForm(f)
        XPTrackClient.My.MySettings.Default.Reset()
    End Sub

    <Fact> Public Sub X12_UseImages_ResultsAsTilesOrAsAGridWhenOff()
        Dim f = StartForm()
        Scan(f, "Main Room")
        Assert.True(f.mnuUseImages.Checked)
        f.txtInput.Text = "Smith"
        ' The live search runs on a timer, so WaitFor pumps messages. "Smith" matches John and
        ' Jane, giving two tiles.
        WaitFor(Function() f.imgSearch.Visible)
        Assert.Equal(2, f.imgSearch.Count)
        Assert.False(f.dgvList.Visible)

        ' The handler toggles the setting and saves it; Reload then confirms it was stored as
        ' False.
        CallPrivate(f, "mnuUseImages_Click", f.mnuUseImages, EventArgs.Empty)
        XPTrackClient.My.MySettings.Default.Reload()
        Assert.False(XPTrackClient.My.MySettings.Default.UseImages)
        f = RestartForm(f)
        Assert.False(f.mnuUseImages.Checked)
        f.txtInput.Text = "Smith"
        ' With images off, the same search fills dgvList instead, whose columns include last_name.
        WaitFor(Function() f.dgvList.Visible AndAlso f.dgvList.Rows.Count >= 2)
        Assert.False(f.imgSearch.Visible)
        Assert.Contains("Smithers", f.dgvList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("last_name").Value)))
        CloseForm(f)
        XPTrackClient.My.MySettings.Default.Reset()
    End Sub

    ''' <summary>A commodity row is selected at quantity 3; the text set then falls back as the rule says.</summary>
    <Theory>
    <InlineData("", "1")>
    <InlineData("0", "1")>
    <InlineData("abc", "3")>
    Public Sub TxtQuantity_FallsBackToOneOrToTheLastGoodValue(sTyped As String, sQuantity As String)
        ' G-200 is a commodity, so its quantity can be edited.
        Dim f = StartWith("Main Room", "1001", "G-200")
        f.txtQuantity.Text = "3"
        ' Empty and 0 both fall back to 1; non-numeric text returns to the last good value, 3. The
        ' grid row follows the box.
        f.txtQuantity.Text = sTyped
        Assert.Equal(sQuantity, f.txtQuantity.Text)
        Assert.Equal({sQuantity & " G-200 Commodity"}, GridRows(f))
        CloseForm(f)
    End Sub

End Class
