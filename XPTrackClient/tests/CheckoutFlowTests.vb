Imports System.Drawing
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports XPTrackClient
Imports PStep = XPTrackClient.frmCheckout.PROCESS_STEP

''' <summary>Jobs X1-X8 through frmCheckout as the program joins it: text typed into txtInput with Enter, the grid, labels and database read back.</summary>
Public Class CheckoutFlowTests

    ''' <summary>
    ''' Each items_zones row in id order as item:zone:on_hand/total, for example "2:1:8/8";
    ''' group_concat and || make this SQLite syntax.
    ''' </summary>
    Friend Shared Function ZoneCounts() As String
        Return CStr(QueryValue("SELECT group_concat(item_id || ':' || zone_id || ':' || on_hand || '/' || total_count) FROM (SELECT * FROM items_zones ORDER BY id)"))
    End Function

    ''' <summary>
    ''' The quantities of every issued_items row for one item, joined by commas, so a test can tell
    ''' a zeroed row ("0") from one that was never written.
    ''' </summary>
    Friend Shared Function Issued(iItem As Integer) As String
        Return Convert.ToString(QueryValue("SELECT group_concat(quantity) FROM issued_items WHERE item_id = " & iItem))
    End Function

    ''' <summary>
    ''' The picture shown must be the 40x30 image whose pixel (5,5) is pure red.
    ''' </summary>
    Private Shared Sub AssertRed(bmp As Bitmap)
        Assert.Equal(New Size(40, 30), bmp.Size)
        Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(5, 5).ToArgb())
    End Sub

    <Fact> Public Sub X1_Start_OpensInCheckOutModeWithTheDatabaseInTheStatusBar()
        Dim f = StartForm(False)
        Assert.Equal("Check Out", f.lblMode.Text)
        ' The status bar shows the connection string with the test database's full path under
        ' BaseDir.
        Assert.Equal("Data Source=" & Path.Combine(BaseDir, "XPTrackClient.Tests.db"), f.tslblDatabase.Text)
        Assert.Equal("XPTrack Checkout Client - Test Counter", f.Text)
        Assert.Equal(PStep.SETTING_ZONE, GetPrivate(f, "m_processStep"))
        Assert.Equal(1L, QueryValue("SELECT COUNT(*) FROM sqlite_master WHERE name = 'items_zones'"))
        CloseForm(f)
    End Sub

    <Fact> Public Sub X1_FailingStart_ShowsItsMessageAndCloses()
        Dim sConfig As String = Path.Combine(BaseDir, "XPTrackClient.Tests.dll.config")
        Dim sSaved As String = File.ReadAllText(sConfig)
        Try
            ' Points the config at a directory that does not exist, so opening the database fails
            ' during start-up.
            File.WriteAllText(sConfig, sSaved.Replace("Data Source=XPTrackClient.Tests.db", "Data Source=" & Path.Combine(BaseDir, "missing", "x.db")))
            Dim f As frmCheckout = Nothing
            Dim lTexts = AnswerMessageBoxes(DialogResult.OK, Sub() f = StartForm(False))
            Assert.StartsWith("Cannot open the client database", Assert.Single(lTexts))
            Assert.True(f.IsDisposed)
        Finally
            ' The config is restored even if an assertion fails, so later tests open the real test
            ' database.
            File.WriteAllText(sConfig, sSaved)
        End Try
    End Sub

    <Fact> Public Sub X2_Zone_SetByNameClearedByTheLinkPickedFromTheListAndKeptAcrossARestart()
        Dim f = StartForm()
        ' Scanning a zone name sets the zone and moves the form on to asking for an employee.
        Scan(f, "Annex")
        Assert.Equal("Annex", f.lblCurrentZone.Text)
        Assert.False(f.picReadyToSetZone.Visible)
        Assert.Equal(PStep.GETTING_USER, GetPrivate(f, "m_processStep"))

        CallPrivate(f, "lblCurrentZone_LinkClicked", f.lblCurrentZone, Nothing)
        Assert.Equal("SET ZONE", f.lblCurrentZone.Text)
        Assert.Equal(PStep.SETTING_ZONE, GetPrivate(f, "m_processStep"))

        ' The text is set without Enter, so the live search fills dgvList on its own; WaitFor
        ' polls until the expected row appears.
        f.txtInput.Text = "Yard"
        WaitFor(Function() f.dgvList.Visible AndAlso f.dgvList.Rows.Count > 0 AndAlso "Main Yard".Equals(f.dgvList.Rows(0).Cells("name").Value))
        CallPrivate(f, "dgvList_DoubleClick", f.dgvList, EventArgs.Empty)
        Assert.Equal("Main Yard", f.lblCurrentZone.Text)

        ' The chosen zone must still be set after the form restarts, so the form starts by asking
        ' for an employee.
        f = RestartForm(f)
        Assert.Equal("Main Yard", f.lblCurrentZone.Text)
        Assert.Equal(PStep.GETTING_USER, GetPrivate(f, "m_processStep"))
        CloseForm(f)
    End Sub

    <Fact> Public Sub X3_Employee_ByBadgeByNameAndPickedFromTilesAndFromTheGrid()
        Dim f = StartForm()
        Scan(f, "Main Room")
        Scan(f, "1001")
        Assert.Equal("Current Employee: John Smith 1001", f.lblNameTitle.Text)
        AssertRed(CType(f.picEmpOrItemImage.Image, Bitmap))
        Assert.Equal(PStep.GETTING_ITEMS, GetPrivate(f, "m_processStep"))

        ' Escape clears the current employee, so each lookup that follows starts again from
        ' GETTING_USER.
        PressKey(f, Keys.Escape)
        Scan(f, "Jane")
        Assert.Equal("Current Employee: Jane Smithers 1002", f.lblNameTitle.Text)

        PressKey(f, Keys.Escape)
        f.txtInput.Text = "Smi"
        ' "Smi" matches both Smith and Smithers, so two tiles appear while image tiles are turned
        ' on.
        WaitFor(Function() f.imgSearch.Visible AndAlso f.imgSearch.Count() = 2)
        f.imgSearch.SelectFirstImage()
        CallPrivate(f, "imgSearch_DoubleClick", f.imgSearch, EventArgs.Empty)
        Assert.Equal("Current Employee: John Smith 1001", f.lblNameTitle.Text)

        PressKey(f, Keys.Escape)
        ' With image tiles off, the same live search shows its results in dgvList instead.
        f.mnuUseImages.Checked = False
        f.txtInput.Text = "Smithers"
        WaitFor(Function() f.dgvList.Visible AndAlso f.dgvList.Rows.Count > 0 AndAlso "Jane".Equals(f.dgvList.Rows(0).Cells("first_name").Value))
        CallPrivate(f, "dgvList_DoubleClick", f.dgvList, EventArgs.Empty)
        Assert.Equal("Current Employee: Jane Smithers 1002", f.lblNameTitle.Text)
        CloseForm(f)
    End Sub

    <Fact> Public Sub X4_Items_ByStockSerialSearchAndLivePick_CommodityAgainAddsOne()
        Dim f = StartForm()
        Scan(f, "Main Room")
        Scan(f, "1001")
        Scan(f, "D-100")
        Assert.Equal("Desc: Drill" & vbCrLf & "Catalog: Cordless Drill" & vbCrLf & "Stock #: D-100" & vbCrLf & "Serial #: SN-555", f.txtStatusWithPic.Text)
        AssertRed(CType(f.picEmpOrItemImage.Image, Bitmap))
        ' The lowercase serial finds S-400, "Glove" finds G-200 by search, and scanning G-200 a
        ' second time raises the commodity row to 2 instead of adding a row.
        Scan(f, "sn-777")
        Scan(f, "Glove")
        Scan(f, "G-200")

        f.txtInput.Text = "Tape"
        WaitFor(Function() f.imgSearch.Visible AndAlso f.imgSearch.Count() = 1)
        f.imgSearch.SelectFirstImage()
        CallPrivate(f, "imgSearch_DoubleClick", f.imgSearch, EventArgs.Empty)

        ' Rows appear in the order they were first scanned, shown as quantity, stock number and
        ' item type.
        Assert.Equal({"1 D-100 Unique", "1 S-400 Unique", "2 G-200 Commodity", "1 T-300 Consumable"}, GridRows(f))
        CloseForm(f)
    End Sub

    <Fact> Public Sub X5_Quantity_ButtonsTypedValueAndCodesOnTheSelectedRowsThatAreNotUnique()
        Dim f = StartWith("Main Room", "1001", "D-100", "G-200", "T-300")
        ' The quantity buttons act on the current row, T-300, which is the last row added: 1
        ' becomes 3, then 2, then back to 1.
        CallPrivate(f, "btnQtyAdd_Click", Nothing, EventArgs.Empty)
        CallPrivate(f, "btnQtyAdd_Click", Nothing, EventArgs.Empty)
        Assert.Equal("3 T-300 Consumable", GridRows(f)(2))
        CallPrivate(f, "btnQtySubtract_Click", Nothing, EventArgs.Empty)
        Assert.Equal("2 T-300 Consumable", GridRows(f)(2))
        CallPrivate(f, "btnQtyReset_Click", Nothing, EventArgs.Empty)
        Assert.Equal("1 T-300 Consumable", GridRows(f)(2))

        f.dgvItems.SelectAll()
        ' A typed quantity applies to every selected row that is not Unique, so D-100 stays at 1.
        f.txtQuantity.Text = "5"
        Assert.Equal({"1 D-100 Unique", "5 G-200 Commodity", "5 T-300 Consumable"}, GridRows(f))
        ' These two scanned codes take the selected non-unique rows from 5 to 12, and XPTCQTY then
        ' sets them back to 1.
        Scan(f, "XPTQTY1")
        Scan(f, "XPTQTY2")
        Assert.Equal({"1 D-100 Unique", "12 G-200 Commodity", "12 T-300 Consumable"}, GridRows(f))
        Scan(f, "XPTCQTY")
        Assert.Equal({"1 D-100 Unique", "1 G-200 Commodity", "1 T-300 Consumable"}, GridRows(f))
        CloseForm(f)
    End Sub

    <Theory>
    <InlineData("go")>
    <InlineData("XPTPROC")>
    <InlineData("btnFinish")>
    Public Sub X6_CheckOut_WritesTheCountsQueuesOneRequestAndResets(sFinish As String)
        Dim f = StartWith("Main Room", "1001", "D-100", "G-200", "G-200", "T-300")
        ' All three ways of finishing a checkout must leave the same counts, issued rows and
        ' queued request.
        If sFinish = "btnFinish" Then CallPrivate(f, "btnFinish_Click", f.btnFinish, EventArgs.Empty) Else Scan(f, sFinish)

        ' Item 4 is in zone 2 and was not scanned, so its count must stay unchanged.
        Assert.Equal("1:1:0/1,2:1:8/8,3:1:9/10,4:2:1/1", ZoneCounts())
        Assert.Equal("1:1,2:2,3:1", QueryValue("SELECT group_concat(item_id || ':' || quantity) FROM issued_items WHERE entity_id = 1 AND entity_type = 'user'"))
        Assert.Equal("check_out", QueryValue("SELECT group_concat(request_type) FROM sync_queue"))
        Assert.Contains("item_ids=1,2,3" & vbLf & "quantities=1,2,1" & vbLf & "entity_type=user" & vbLf & "entity_id=1", CStr(QueryValue("SELECT body FROM sync_queue")))
        ' "4 Items" is the sum of the quantities 1 + 2 + 1, not the number of rows.
        Assert.Equal("Last Transaction - CHECK OUT" & vbCrLf & "John Smith 1001: 4 Items ", f.lblLastCatalogTransaction.Text)
        Assert.Empty(GridRows(f))
        ' The employee is cleared, but the zone stays set, so the next step is asking for an
        ' employee.
        Assert.Equal("", f.lblNameTitle.Text)
        Assert.Equal(PStep.GETTING_USER, GetPrivate(f, "m_processStep"))
        CloseForm(f)
    End Sub

    <Fact> Public Sub X6_CheckOut_AUniqueItemLastIssuedToAnother_IsIssuedToTheEmployee()
        Dim f = StartWith("Main Room", "1001")
        ' A zero-quantity row leaves the drill last issued to Jane.
        InsertRow(ConnString, "issued_items", "item_id", ITEM_DRILL, "entity_id", USER_JANE, "entity_type", "user", "quantity", 0)
        Scan(f, "D-100")
        Scan(f, "go")
        ' After the checkout exactly one issued_items row remains for the drill, held by John with
        ' a quantity of 1.
        Assert.Equal("1:1", QueryValue("SELECT group_concat(entity_id || ':' || quantity) FROM issued_items WHERE item_id = 1"))
        CloseForm(f)
    End Sub

    ''' <summary>Jane has 2 gloves and the saw (kept in the Annex) checked out; the counter is in Main Room, in Check In mode.</summary>
    Private Shared Function StartCheckIn() As frmCheckout
        Dim f = StartForm()
        InsertRow(ConnString, "issued_items", "item_id", ITEM_GLOVES, "entity_id", USER_JANE, "entity_type", "user", "quantity", 2)
        InsertRow(ConnString, "issued_items", "item_id", ITEM_SAW, "entity_id", USER_JANE, "entity_type", "user", "quantity", 1)
        ' The saw's zone row is set to none on hand, which matches its being checked out.
        QueryValue("UPDATE items_zones SET on_hand = 0 WHERE item_id = 4")
        Scan(f, "Main Room")
        ' Scanning "ci" switches the form to Check In, and the employee scan then loads her issued
        ' items into the grid.
        Scan(f, "ci")
        Scan(f, "1002")
        Assert.Equal({"2 G-200 Commodity", "1 S-400 Unique"}, GridRows(f))
        Return f
    End Function

    <Fact> Public Sub X7_CheckInAll_ConfirmsTheItemOutsideTheZone()
        Dim f = StartCheckIn()
        ' Both prompts are answered Yes: first the check-in-all confirmation, then the warning
        ' that S-400 belongs to another zone.
        Dim lTexts = AnswerMessageBoxes(DialogResult.Yes, Sub() CallPrivate(f, "btnCheckInAllItems_Click", Nothing, EventArgs.Empty))
        Assert.Equal(2, lTexts.Count)
        Assert.Equal("This will check in all this user's items - are you sure?", lTexts(0))
        Assert.StartsWith("Item Stock Numbers-S-400, ", lTexts(1))
        Assert.Contains("do not belong to the selected zone", lTexts(1))
        ' Once the warning is accepted, the saw's zone row shows zone 1 with 1/1.
        Assert.Equal("1:1:1/1,2:1:12/12,3:1:10/10,4:1:1/1", ZoneCounts())
        ' Issued rows are left with a quantity of 0 rather than removed.
        Assert.Equal("0", Issued(ITEM_GLOVES))
        Assert.Equal("0", Issued(ITEM_SAW))
        Assert.Contains("item_ids=2,4" & vbLf & "quantities=2,1", CStr(QueryValue("SELECT body FROM sync_queue WHERE request_type = 'check_in'")))
        Assert.Equal("Last Transaction - CHECK IN" & vbCrLf & "Jane Smithers 1002: 3 Items ", f.lblLastCatalogTransaction.Text)
        CloseForm(f)
    End Sub

    <Fact> Public Sub X7_CheckInSelected_ChecksInOnlyTheSelectedRow()
        Dim f = StartCheckIn()
        ' Only the gloves row is selected, so the saw from the other zone is never checked and no
        ' prompt appears.
        f.dgvItems.CurrentCell = f.dgvItems.Rows(0).Cells(1)
        Dim lTexts = AnswerMessageBoxes(DialogResult.Yes, Sub() CallPrivate(f, "btnCheckInSelectedItems_Click", Nothing, EventArgs.Empty))
        Assert.Empty(lTexts)
        Assert.Equal("0", Issued(ITEM_GLOVES))
        Assert.Equal("1", Issued(ITEM_SAW))
        Assert.Contains("item_ids=2" & vbLf & "quantities=2" & vbLf, CStr(QueryValue("SELECT body FROM sync_queue")))
        CloseForm(f)
    End Sub

    ''' <summary>Scanning replaces the loaded list; more gloves than issued are asked about, and a row the operator refuses is neither written nor queued.</summary>
    <Theory>
    <InlineData(DialogResult.Yes, "-1", "1:13/13", "item_ids=2,3" & vbLf & "quantities=3,1")>
    <InlineData(DialogResult.No, "2", "1:10/10", "item_ids=3" & vbLf & "quantities=1")>
    Public Sub X7_CheckInScanned_MoreThanIssuedIsConfirmed(answer As DialogResult, sGlovesIssued As String, sGlovesZone As String, sQueued As String)
        Dim f = StartCheckIn()
        ' The first scan replaces the loaded grid, so only the scanned gloves and tape are checked
        ' in.
        For Each s In {"G-200", "G-200", "G-200", "T-300"}
            Scan(f, s)
        Next
        Assert.Equal({"3 G-200 Commodity", "1 T-300 Consumable"}, GridRows(f))
        ' Three gloves against two issued raises exactly one prompt, and the test's answer decides
        ' whether that row is written and queued.
        Dim lTexts = AnswerMessageBoxes(answer, Sub() Scan(f, "go"))
        Assert.StartsWith("User Jane Smithers 1002 only has 2 of Stock Number: G-200 checked out.", Assert.Single(lTexts))
        ' Accepting leaves 2 - 3 = -1 issued and adds all three gloves to the zone; refusing
        ' leaves both the issued rows and the zone unchanged.
        Assert.Equal(sGlovesIssued, Issued(ITEM_GLOVES))
        Assert.Equal(sGlovesZone, CStr(QueryValue("SELECT zone_id || ':' || on_hand || '/' || total_count FROM items_zones WHERE item_id = 2")))
        Assert.Contains(sQueued & vbLf, CStr(QueryValue("SELECT body FROM sync_queue")))
        CloseForm(f)
    End Sub

    <Fact> Public Sub X8_UniqueCheckIn_WithNoEmployeeQueuesAUniqueCheckInRequest()
        Dim f = StartForm()
        ' The drill is issued to John, yet the unique check-in below never picks an employee.
        InsertRow(ConnString, "issued_items", "item_id", ITEM_DRILL, "entity_id", USER_JOHN, "entity_type", "user", "quantity", 1)
        Scan(f, "Main Room")
        CallPrivate(f, "mnuModeCheckInUniqueItems_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Unique Check In", f.lblMode.Text)

        Scan(f, "SN-555")
        ' G-200 is a commodity, so this mode refuses it with an error and leaves the grid
        ' unchanged.
        Scan(f, "G-200")
        Assert.StartsWith("No Items Match", f.lblError.Text)
        Assert.Equal({"1 D-100 Unique"}, GridRows(f))

        Scan(f, "go")
        Assert.Equal("check_in_unique", QueryValue("SELECT group_concat(request_type) FROM sync_queue"))
        ' The unique check-in request carries only the zone and the item ids, with no entity or
        ' quantities.
        Assert.Equal("zone_id=1" & vbLf & "item_ids=1", QueryValue("SELECT body FROM sync_queue"))
        Assert.Equal("Last Transaction - CHECK IN - UNIQUE ITEM" & vbCrLf & "1 Item ", f.lblLastCatalogTransaction.Text)
        Assert.Empty(GridRows(f))
        ' The form stays in unique check-in, ready for the next serial, instead of returning to
        ' asking for an employee.
        Assert.Equal(PStep.GETTING_UNIQUE_ITEM_FOR_CHECKIN, GetPrivate(f, "m_processStep"))
        CloseForm(f)
    End Sub

End Class
