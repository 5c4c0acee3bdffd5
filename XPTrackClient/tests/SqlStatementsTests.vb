Imports System.Data.Common
Imports Ralvaria.Utilities

' The program's queries (modXPTrackSQLStatements and those in frmCheckout*.vb) through cDb on a database from ClientDatabase.sql.
Public Class SqlStatementsTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so the constructor's rows are inserted before
    ''' every test.
    ''' </summary>
    Private ReadOnly m_db As cDb = NewClientDb()

    Public Sub New()
        Dim s As String = m_db.m_sConnString
        InsertRow(s, "zones", "id", 1, "name", "Main Crib")
        InsertRow(s, "zones", "id", 2, "name", "Tool Room")
        InsertRow(s, "companies", "id", 1, "name", "Acme")
        InsertRow(s, "companies", "id", 2, "name", "Makita")
        InsertRow(s, "users", "id", 5, "first_name", "John", "last_name", "Smith", "company_id", 1)
        InsertRow(s, "users", "id", 6, "first_name", "Jane", "last_name", "Doe")
        InsertRow(s, "users", "id", 7, "first_name", "Zed", "last_name", "Young")
        ' Al has deleted_at set, so user queries that skip deleted rows leave him out.
        InsertRow(s, "users", "id", 8, "first_name", "Al", "last_name", "Gone", "deleted_at", "2020-01-01")
        InsertRow(s, "badges", "user_id", 5, "badge_no", "B-100")
        InsertRow(s, "badges", "user_id", 6, "badge_no", "B-200")
        InsertRow(s, "users_pictures", "user_id", 5, "picture", New Byte() {1, 2})
        InsertRow(s, "catalog_items", "id", 1, "description", "Drill 18V", "manufacturer_id", 2)
        InsertRow(s, "catalog_items_pictures", "catalog_item_id", 1, "picture", New Byte() {3})
        InsertRow(s, "items", "id", 10, "stock_no", "ST-100", "serial_number", "SN-555", "description", "Cordless drill", "item_type", 0, "catalog_item_id", 1)
        InsertRow(s, "items", "id", 11, "stock_no", "ST-200", "description", "Nitrile gloves", "item_type", 1)
        InsertRow(s, "items_pictures", "item_id", 11, "picture", New Byte() {4})
        InsertRow(s, "issued_items", "item_id", 10, "entity_id", 5, "entity_type", "user", "quantity", 1)
        InsertRow(s, "issued_items", "item_id", 11, "entity_id", 5, "entity_type", "user", "quantity", 3)
        ' Jane holds 2 gloves. Her drill row has quantity 0, and the issued-items query below
        ' omits it.
        InsertRow(s, "issued_items", "item_id", 11, "entity_id", 6, "entity_type", "user", "quantity", 2)
        InsertRow(s, "issued_items", "item_id", 10, "entity_id", 6, "entity_type", "user", "quantity", 0)
        ' Only the drill has a zone row: zone 1, none on hand, total 1. Gloves have none.
        InsertRow(s, "items_zones", "item_id", 10, "zone_id", 1, "on_hand", 0, "total_count", 1)
    End Sub

    ''' <summary>
    ''' A null table fails the test with cDb's error text as the message.
    ''' </summary>
    Private Function Query(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As DataTable
        Dim sErr As String = ""
        Dim dt As DataTable = m_db.GetDataTableBySQL(sSQL, conn, trans, sErr)
        Assert.True(dt IsNot Nothing, sErr)
        Return dt
    End Function

    Private Shared Function Column(dt As DataTable, sName As String) As String()
        ' ToString turns every cell, including numbers, into text for array comparison.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) r(sName).ToString()).ToArray()
    End Function

    ' ProcessZone and SetZoneLabel.
    <Theory>
    <InlineData("crib", -1, "Main Crib")>
    <InlineData("", 2, "Tool Room")>
    <InlineData("O'Hare", -1, Nothing)>
    Public Sub FindZones_ByNameOrId(sFilter As String, iID As Integer, sZone As String)
        ' "crib" finds Main Crib regardless of case. An empty filter with id 2 finds Tool Room.
        ' "O'Hare", quote included, must run and return no rows.
        Dim dt As DataTable = Query(SQL_FIND_ZONES(sFilter, iID))
        Assert.Equal(If(sZone Is Nothing, New String() {}, {sZone}), Column(dt, "name"))
        ' GetFieldFromID on the found id must give back the same name.
        If sZone IsNot Nothing Then Assert.Equal(sZone, m_db.GetFieldFromID(CInt(dt.Rows(0)("id")), "zones", "name"))
    End Sub

    ' ProcessEntity: a badge number finds its user by id; anything else is searched by name.
    <Theory>
    <InlineData("B-100")>
    <InlineData("smith")>
    Public Sub FindUsers_ByBadgeOrName(sEntry As String)
        ' The lookup is repeated here: a badge hit clears the text and searches by id; otherwise
        ' the text is searched as a name.
        Dim iID As Integer = -1
        ' Quotes are doubled so the entry stays one SQL string literal.
        Dim dtBadge As DataTable = Query("SELECT user_id FROM badges WHERE badge_no = '" & sEntry.Replace("'", "''") & "'")
        If dtBadge.Rows.Count > 0 Then
            iID = CInt(dtBadge.Rows(0)("user_id"))
            sEntry = ""
        End If
        Dim dt As DataTable = Query(SQL_FIND_USERS(sEntry, iID, 2, ""))
        Assert.Equal({"John Smith B-100"}, Column(dt, "display_name"))
        Assert.Equal(5, CInt(dt.Rows(0)("id")))
        Assert.Equal(New Byte() {1, 2}, CType(dt.Rows(0)("picture"), Byte()))
    End Sub

    <Fact>
    Public Sub FindUsers_TopAfterOrderBy_DeletedLeftOut()
        ' With a limit of 2, Jane and John come first by first name. Without a limit (-1), Zed is
        ' added and the deleted Al is still left out.
        Assert.Equal({"Jane", "John"}, Column(Query(SQL_FIND_USERS("", -1, 2, "")), "first_name"))
        Assert.Equal({"Jane", "John", "Zed"}, Column(Query(SQL_FIND_USERS("", -1, -1, "")), "first_name"))
    End Sub

    ' ProcessItems: the exact stock or serial number first, else the search by words (CreateSqlWhereLike).
    <Theory>
    <InlineData("st-100", True, "ST-100")>
    <InlineData("SN-555", True, "ST-100")>
    <InlineData("gloves", False, "ST-200")>
    <InlineData("makita drill", False, "ST-100")>
    Public Sub FindItems_ByExactNumberOrWords(sEntry As String, bExact As Boolean, sStockNo As String)
        ' The entry is uppercased to compare with UPPER() on both columns, so "st-100" matches
        ' ST-100.
        Dim sUpper As String = sEntry.ToUpper().Replace("'", "''")
        Dim sSQL As String = If(bExact,
            SQL_FIND_ITEMS("", -1, 2, True, "AND ((UPPER(i.stock_no)='" & sUpper & "') or (UPPER(i.serial_number)='" & sUpper & "')) ", True),
            SQL_FIND_ITEMS(sEntry, -1, 2, True, "", True))
        ' "makita drill" finds ST-100 only through joined data: Makita is the catalog item's
        ' manufacturer, and "Drill 18V" is its description.
        Assert.Equal({sStockNo}, Column(Query(sSQL), "Stock #"))
    End Sub

    <Fact>
    Public Sub FindItems_BlankFilter_ListsEveryItem()
        ' A filter of spaces lists both items, like no filter.
        Assert.Equal({"ST-100", "ST-200"}, Column(Query(SQL_FIND_ITEMS("   ", -1, -1, True, "", False)), "Stock #").OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub FindItems_IssuedToNameAndPicture()
        Dim dt As DataTable = Query(SQL_FIND_ITEMS("", -1, -1, True, "", True))
        ' DataTable.Select picks each item's row by ItemID, whatever the row order.
        Dim drill As DataRow = dt.Select("ItemID = 10")(0), gloves As DataRow = dt.Select("ItemID = 11")(0)
        Assert.Equal("John Smith", drill("issued_to_name"))
        Assert.Equal("Makita Drill 18V", drill("catalog_description"))
        Assert.Equal("Drill 18V, Cordless drill(ST-100)", drill("display_name"))
        Assert.Equal("Unique", drill("Item Type"))
        Assert.Equal(New Byte() {3}, CType(drill("picture"), Byte()))   ' the catalog's, as the item has none
        Assert.Equal(2, CInt(gloves("total_issued")))                   ' shown as "Multiple"
        Assert.Equal("Nitrile gloves(ST-200)", gloves("display_name"))
        Assert.Equal(New Byte() {4}, CType(gloves("picture"), Byte()))
    End Sub

    ' LoadCheckedOutItemsIntoDGV; ProcessTransaction's check-in of one item.
    <Fact>
    Public Sub IssuedItems_ForUserAndForOneItem()
        ' John (5) has the drill and the gloves. Passing item 11 narrows the result to his gloves
        ' row, with quantity 3.
        Assert.Equal({"ST-100", "ST-200"}, Column(Query(SQL_ISSUED_ITEMS(5, "user", -1, "")), "stock_no").OrderBy(Function(x) x))
        Assert.Equal({"ST-200"}, Column(Query(SQL_ISSUED_ITEMS(6, "user", -1, "")), "stock_no"))
        Assert.Equal({"3"}, Column(Query(SQL_ISSUED_ITEMS(5, "user", 11, "")), "quantity"))
    End Sub

    ' ValidateItemsCanCheckIN: an item belongs to the zone when ExecuteScalarQuery finds its row.
    <Theory>
    <InlineData(1, True)>
    <InlineData(2, False)>
    Public Sub ZoneCheck_ItemInZone(iZoneId As Integer, bInZone As Boolean)
        Dim sErr As String = ""
        ' Only zone 1 has a drill row with total_count above 0, so zone 2 gives no id.
        Dim sSQL As String = String.Format("SELECT id FROM items_zones WHERE total_count > 0 AND deleted_at IS NULL AND item_id = {0} AND zone_id = {1}", 10, iZoneId)
        Assert.Equal(bInZone, m_db.ExecuteScalarQuery(sSQL, "", Nothing, Nothing, sErr) > 0)
    End Sub

    ' UpdateItemZone and UpdateIssuedItems (frmCheckout.CountsAndGrid.vb): SELECT TOP 1 on the transaction finds the row
    ' that InsertRecord or UpdateRecord then writes.
    <Fact>
    Public Sub CountRows_FoundAndWrittenInTransaction()
        Dim sErr As String = ""
        Using conn As DbConnection = m_db.CreateDbConnection("")
            conn.Open()
            Using trans As DbTransaction = conn.BeginTransaction()
                Dim sZoneSQL As String = String.Format("SELECT TOP 1 * FROM items_zones WHERE deleted_at IS NULL AND item_id={0} AND zone_id={1}", 11, 1)
                ' Gloves have no zone 1 row before the insert, so the first select is empty.
                Assert.Equal(0, Query(sZoneSQL, conn, trans).Rows.Count)
                Dim iSucc, iRecordID As Integer
                ' InsertRecord returns the new row's id in iRecordID. The next select on the same
                ' transaction must find exactly that id.
                Assert.True(m_db.InsertRecord(New List(Of String) From {"on_hand", "total_count", "item_id", "zone_id", "created_locally"},
                                              New List(Of Object) From {-2, -2, 11, 1, 1}, "items_zones", iSucc, conn, trans, sErr, False, iRecordID), sErr)
                Assert.Equal({iRecordID.ToString()}, Column(Query(sZoneSQL, conn, trans), "id"))
                ' A unique item's row is found by the item alone.
                Assert.Equal({"1"}, Column(Query("SELECT TOP 1 * FROM items_zones WHERE deleted_at IS NULL AND  item_id=10", conn, trans), "zone_id"))

                Dim sIssuedSQL As String = String.Format("SELECT TOP 1 * FROM issued_items 
              WHERE deleted_at IS NULL AND item_id={0} 
              AND entity_id={1} AND entity_type='{2}'", 11, 6, "user")
                ' Jane's gloves row is found on the transaction before it is rewritten.
                Dim iIssuedID As Integer = CInt(Query(sIssuedSQL, conn, trans).Rows(0)("id"))
                ' UpdateRecord returns the number of rows changed: 1 for the single id matched.
                Assert.Equal(1, m_db.UpdateRecord(New List(Of String) From {"quantity"}, New List(Of Object) From {7}, "issued_items", "",
                                                  String.Format(" WHERE id={0} ", iIssuedID), 0, conn, trans, sErr, False))
                Assert.Equal({"7"}, Column(Query(sIssuedSQL, conn, trans), "quantity"))
            End Using
        End Using
    End Sub
End Class
