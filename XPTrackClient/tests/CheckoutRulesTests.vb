Imports System.Data.Common
Imports System.Drawing
Imports System.Windows.Forms
Imports Ralvaria.Utilities
Imports XPTrackClient
Imports Mode = XPTrackClient.frmCheckout.ACTIVITY_TYPES
Imports ItemType = XPTrackClient.frmCheckout.ITEM_TYPE

''' <summary>The rules that jobs X2-X8 rest on, through frmCheckout's own members.</summary>
Public Class CheckoutRulesTests

    ''' <summary>A zone, an employee or an item that doesn't match once is refused with its reason, and the step and grid stay.</summary>
    <Theory>
    <InlineData("", "Main", "Too Many Zones Match")>
    <InlineData("", "xyz", "No Zones Match")>
    <InlineData("Main Room", "Smith", "Too Many Users Match")>
    <InlineData("Main Room", "Zed", "No Users Match")>
    <InlineData("Main Room|1001", "zzz", "No Items Match")>
    <InlineData("Main Room|1001|D-100", "D-100", "Unique Item D-100 already scanned. Please scan another item")>
    Public Sub Entry_NotMatchingOnce_IsRefusedWithItsReason(sBefore As String, sEntry As String, sReason As String)
        ' The scans before the refused entry come from sBefore, split on "|" with empty entries
        ' dropped. An empty sBefore scans nothing and leaves the form at its first step. "Main
        ' Room|1001|D-100" scans the zone, John's badge and the drill first.
        Dim f = StartWith(sBefore.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries))
        ' The step and the grid rows are captured before the bad scan, so the asserts below can
        ' show that the refusal changed neither.
        Dim oStep As Object = GetPrivate(f, "m_processStep")
        Dim aRows = GridRows(f)
        ' Seed has two zones starting with "Main" (Main Room, Main Yard) and two users matching
        ' "Smith" (John Smith, Jane Smithers). Those entries get a "Too Many" reason instead of a
        ' pick.
        Scan(f, sEntry)
        ' Only the first line of lblError is compared, so any text after the first vbCrLf is not
        ' checked.
        Assert.Equal(sReason, f.lblError.Text.Split({vbCrLf}, StringSplitOptions.None)(0))
        Assert.True(f.lblError.Visible)
        Assert.Equal(oStep, GetPrivate(f, "m_processStep"))
        Assert.Equal(aRows, GridRows(f))
        CloseForm(f)
    End Sub

    ''' <summary>
    ''' kitten to sitting takes two substitutions and one insertion, so the distance is 3. Against
    ''' an empty string the distance is the other string's length: 3 for "abc" and 5 for "Smith".
    ''' </summary>
    <Theory>
    <InlineData("kitten", "sitting", 3)>
    <InlineData("", "abc", 3)>
    <InlineData("Smith", "", 5)>
    Public Sub LevenshteinDistance_CountsTheEdits(s As String, t As String, iDistance As Integer)
        Using f As New frmCheckout()
            ' The private method is reached by reflection on a form that is only constructed,
            ' never shown or seeded.
            Assert.Equal(iDistance, CallPrivate(f, "LevenshteinDistance", s, t))
        End Using
    End Sub

    ''' <summary>Rows rank by their closest field, ties by the display text, and only the limit is kept.</summary>
    <Fact> Public Sub GetBestResults_RanksByTheClosestFieldThenTheDisplay()
        ' DataTable columns added by name alone are String columns, so every searched value is
        ' compared as text.
        Dim dt As New DataTable()
        For Each sCol In {"first_name", "last_name", "badge_no_top", "display_name"}
            dt.Columns.Add(sCol)
        Next
        dt.Rows.Add("Jane", "Smithers", "1002", "Jane Smithers 1002")
        dt.Rows.Add("John", "Smith", "1001", "John Smith 1001")
        dt.Rows.Add("Bob", "Miller", "2003", "Bob Miller 2003")
        ' Nothing in badge_no_top is stored as DBNull, so this row checks that a null field does
        ' not stop a row from ranking.
        dt.Rows.Add("Jon", "Smyth", Nothing, "Jon Smyth")
        Using f As New frmCheckout()
            ' Trace for "Jon": Jon Smyth scores 0 and John scores 1 (one insertion). Bob scores 2
            ' and Jane scores 2 (J-a-n-e to J-o-n is one substitution and one deletion). The tie
            ' is broken by display text, so "Bob Miller 2003" sorts before "Jane Smithers 1002",
            ' and the limit of 3 drops Jane.
            Dim dtBest = CType(CallPrivate(f, "GetBestResults", dt, "Jon", New List(Of String) From {"first_name", "last_name", "badge_no_top"}, "display_name", 3, ""), DataTable)
            Assert.Equal({"Jon Smyth", "John Smith 1001", "Bob Miller 2003"}, dtBest.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("display_name"))).ToArray())
            ' Returned rows keep their other columns, not just the display text.
            Assert.Equal("Smith", dtBest.Rows(1)("last_name"))
        End Using
    End Sub

    ''' <summary>XPTQTY0 can't start a quantity (it gives 1 and the next digit replaces it) but extends a run; XPTCQTY ends a run.</summary>
    <Theory>
    <InlineData("XPTQTY0|XPTQTY7", "7")>
    <InlineData("XPTQTY2|XPTQTY0|XPTQTY0", "200")>
    <InlineData("XPTQTY4|XPTCQTY|XPTQTY6", "6")>
    Public Sub XptQuantityCodes_BuildTheQuantity(sCodes As String, sQuantity As String)
        ' The codes are scanned with no zone or employee first. "2,0,0" builds 2, then 20, then
        ' 200. In "0,7" the 0 gives 1 and the 7 replaces it. In "4,CQTY,6" the run is closed, so 6
        ' starts a new quantity.
        Dim f = StartWith(sCodes.Split("|"c))
        Assert.Equal(sQuantity, f.txtQuantity.Text)
        CloseForm(f)
    End Sub

    ''' <summary>
    ''' The cases show that padding and an extra word (" Commodity Item ") and capitals
    ''' ("CONSUMABLE") are still recognised. A name matching neither type ("Tool") reads as UNIQUE.
    ''' </summary>
    <Theory>
    <InlineData(" Commodity Item ", ItemType.COMMODITY)>
    <InlineData("CONSUMABLE", ItemType.CONSUMABLE)>
    <InlineData("Tool", ItemType.UNIQUE)>
    Public Sub GetItemTypeFromName_ReadsTheGridsTypeName(sName As String, iType As ItemType)
        Using f As New frmCheckout()
            Assert.Equal(iType, CallPrivate(f, "GetItemTypeFromName", sName))
        End Using
    End Sub

    ''' <summary>
    ''' UNKNOWN is named "Unique", the same as UNIQUE, so an unknown type appears in the grid as
    ''' Unique.
    ''' </summary>
    <Theory>
    <InlineData(ItemType.UNIQUE, "Unique")>
    <InlineData(ItemType.COMMODITY, "Commodity")>
    <InlineData(ItemType.CONSUMABLE, "Consumable")>
    <InlineData(ItemType.UNKNOWN, "Unique")>
    Public Sub GetItemTypeName_NamesTheTypeForTheGrid(iType As ItemType, sName As String)
        Using f As New frmCheckout()
            Assert.Equal(sName, f.getItemTypeName(iType))
        End Using
    End Sub

    <Fact> Public Sub LoadCheckedOutItemsIntoDGV_MergesRowsByStockNumber()
        Dim f = StartWith("Main Room")
        ' A second unique item, id 5, shares stock number D-100 with the drill but has another
        ' serial. This gives two unique rows with one stock number.
        InsertRow(ConnString, "items", "id", 5, "stock_no", "D-100", "serial_number", "SN-556", "description", "Drill", "item_type", 0)
        ' The array holds (item id, quantity) pairs. Expected: gloves 2+3 merge into one row of 5,
        ' tape 1 stays, both D-100 items keep a row of 1 each, and the saw at quantity 0 gets no
        ' row.
        Dim a = {ITEM_GLOVES, 2, ITEM_TAPE, 1, ITEM_GLOVES, 3, ITEM_DRILL, 1, ITEM_SAW, 0, 5, 1}
        For i As Integer = 0 To a.Length - 1 Step 2
            InsertRow(ConnString, "issued_items", "item_id", a(i), "entity_id", USER_JOHN, "entity_type", "user", "quantity", a(i + 1))
        Next
        Assert.True(CBool(CallPrivate(f, "LoadCheckedOutItemsIntoDGV", USER_JOHN, "")))
        ' Sorting removes any dependence on the order in which the method adds rows.
        Assert.Equal({"1 D-100 Unique", "1 D-100 Unique", "1 T-300 Consumable", "5 G-200 Commodity"}, GridRows(f).OrderBy(Function(s) s).ToArray())
        Assert.True(CBool(GetPrivate(f, "m_bUserCheckedOutItemsDisplayed")))
        CloseForm(f)
    End Sub

    ''' <summary>
    ''' UpdateItemZone and UpdateIssuedItems for John in a zone: unique items are found by item whatever the zone and
    ''' move to it, commodity moves on hand and total, consumable on hand only; a missing row is inserted; unique check-in leaves the counts.
    ''' </summary>
    <Theory>
    <InlineData(ITEM_DRILL, Mode.CHECK_OUT, 1, 1, 0, "1:0/1", "1")>
    <InlineData(ITEM_DRILL, Mode.CHECK_IN, 1, 1, 1, "1:1/1", "0")>
    <InlineData(ITEM_SAW, Mode.CHECK_OUT, 1, 1, 0, "1:0/1", "1")>
    <InlineData(ITEM_GLOVES, Mode.CHECK_OUT, 3, 1, 0, "1:7/7", "3")>
    <InlineData(ITEM_GLOVES, Mode.CHECK_IN, 3, 3, 5, "1:10/10,3:3/3", "2")>
    <InlineData(ITEM_TAPE, Mode.CHECK_OUT, 3, 1, 0, "1:7/10", "3")>
    <InlineData(ITEM_TAPE, Mode.CHECK_IN, 3, 1, 5, "1:13/10", "2")>
    <InlineData(ITEM_DRILL, Mode.CHECK_IN_UNIQUE_ITEMS, 1, 1, 1, "1:1/1", "1")>
    Public Sub UpdateItemZoneAndIssuedItems_CountByItemTypeAndMode(iItem As Integer, iMode As Mode, iQty As Integer, iZone As Integer, iIssuedBefore As Integer, sZoneCounts As String, sIssued As String)
        ' Zone and badge 1001 select John in Main Room before the counts are changed directly.
        Dim f = StartWith("Main Room", "1001")
        ' When iIssuedBefore is 0, no issued_items row exists, so UpdateIssuedItems has to insert
        ' one.
        If iIssuedBefore > 0 Then InsertRow(ConnString, "issued_items", "item_id", iItem, "entity_id", USER_JOHN, "entity_type", "user", "quantity", iIssuedBefore)
        ' The zone is overridden so that zone 3 (Main Yard), where gloves have no row, can be the
        ' target.
        SetPrivate(f, "m_iZoneId", iZone)
        Dim db = CType(GetPrivate(f, "m_db"), cDb)
        ' ItemType 1 and 2 match the seeded item_type of gloves and tape; every other item is 0,
        ' unique.
        Dim info As New frmCheckout.ActivityInfo With {.ItemId = iItem, .ItemType = If(iItem = ITEM_GLOVES, 1, If(iItem = ITEM_TAPE, 2, 0)), .ActivityType = iMode, .Quantity = iQty}
        ' Both updates share one connection and transaction, committed only after both have
        ' returned True.
        Using conn As DbConnection = db.CreateDbConnection("")
            conn.Open()
            Using trans As DbTransaction = conn.BeginTransaction()
                Assert.True(CBool(CallPrivate(f, "UpdateItemZone", db, conn, trans, info, "")))
                Assert.True(CBool(CallPrivate(f, "UpdateIssuedItems", db, conn, trans, info, "")))
                trans.Commit()
            End Using
        End Using
        ' Rows read "zone:on_hand/total". Gloves out 3 go from 10/10 to 7/7, tape out 3 from 10/10
        ' to 7/10, and tape in 3 to 13/10. Gloves in at zone 3 add "3:3/3" and leave zone 1 alone.
        ' The saw, seeded in zone 2, reads "1:0/1" after check-out.
        Assert.Equal(sZoneCounts, QueryValue("SELECT group_concat(zone_id || ':' || on_hand || '/' || total_count) FROM items_zones WHERE item_id = " & iItem))
        ' Check-in subtracts: 5 issued gloves less 3 leaves 2. Unique check-in leaves the drill's
        ' 1 as it was.
        Assert.Equal(sIssued, CheckoutFlowTests.Issued(iItem))
        CloseForm(f)
    End Sub

    ''' <summary>In the check-in modes a row outside the zone turns red and is asked about; only selected rows count when asked to.</summary>
    <Theory>
    <InlineData(Mode.CHECK_OUT, DialogResult.No, False, True, 0)>
    <InlineData(Mode.CHECK_IN, DialogResult.Yes, False, True, 1)>
    <InlineData(Mode.CHECK_IN, DialogResult.No, False, False, 2)>
    <InlineData(Mode.CHECK_IN_UNIQUE_ITEMS, DialogResult.No, True, True, 0)>
    Public Sub ValidateItemsCanCheckIN_AsksAboutItemsOutsideTheZone(iMode As Mode, answer As DialogResult, bOnlySelected As Boolean, bValid As Boolean, iMessages As Integer)
        ' The drill is in Main Room. The saw lives only in Annex, so grid row 1 (S-400) is the row
        ' outside the zone.
        Dim f = StartWith("Main Room", "1001", "D-100", "S-400")
        SetPrivate(f, "m_modeCurrent", iMode)
        ' Row 0, the in-zone drill, is selected. With bOnlySelected only the drill is checked, so
        ' unique check-in raises no message.
        f.dgvItems.CurrentCell = f.dgvItems.Rows(0).Cells(1)
        Dim bResult As Boolean
        ' Each box is answered with the given result. In Check In, Yes gives one box and passes;
        ' No gives two boxes and fails. Check Out asks nothing.
        Dim lTexts = AnswerMessageBoxes(answer, Sub() bResult = CBool(CallPrivate(f, "ValidateItemsCanCheckIN", bOnlySelected)))
        Assert.Equal(bValid, bResult)
        Assert.Equal(iMessages, lTexts.Count)
        ' Row 1 is coloured exactly when some message was shown.
        Assert.Equal(iMessages > 0, f.dgvItems.Rows(1).DefaultCellStyle.BackColor = Color.LightCoral)
        Assert.NotEqual(Color.LightCoral, f.dgvItems.Rows(0).DefaultCellStyle.BackColor)
        CloseForm(f)
    End Sub

    <Fact> Public Sub ProcessTransaction_RollsBackAsAWholeWhenQueueingFails()
        ' The two G-200 scans merge into one row of quantity 2.
        Dim f = StartWith("Main Room", "1001", "D-100", "G-200", "G-200")
        ' With the table renamed, queueing the sync request fails inside ProcessTransaction.
        QueryValue("ALTER TABLE sync_queue RENAME TO sync_queue_off")
        Scan(f, "go")
        Assert.StartsWith("ProcessTransaction: Failed to process transaction: Cannot queue the request", f.lblError.Text)
        ' The counts read "item:zone:on_hand/total" and equal the seeded values, so no count
        ' written before the failure survived.
        Assert.Equal("1:1:1/1,2:1:10/10,3:1:10/10,4:2:1/1", CheckoutFlowTests.ZoneCounts())
        Assert.Equal(0L, QueryValue("SELECT COUNT(*) FROM issued_items"))
        ' The renamed queue table is still empty.
        Assert.Equal(0L, QueryValue("SELECT COUNT(*) FROM sync_queue_off"))
        ' The grid is left as scanned.
        Assert.Equal({"1 D-100 Unique", "2 G-200 Commodity"}, GridRows(f))
        CloseForm(f)
    End Sub

End Class
