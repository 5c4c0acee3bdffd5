Imports XPTrack.DAL
Imports XPTrack.BL
Imports Ralvaria.DatabaseSyncClient
Imports Ralvaria.Utilities


Imports System.Collections.Generic 'For Lists(M)
Imports System.Drawing.Printing 'For Printing PLabels
Imports Ralvaria.Utilities.cLog

Imports System.IO.Ports
Imports System.Data.Common

Partial Public Class frmCheckout
    Inherits System.Windows.Forms.Form

    Private Function UpdateItemZone(ByVal db As cDb, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByVal actInfo As ActivityInfo, ByRef sErr As String) As Boolean
        Dim bRes As Boolean = False
        Dim sSQL = ""
        If actInfo.ItemType = ITEM_TYPE.UNIQUE Then
            ' For unique items the row is found by item_id alone, whatever its zone, so an
            ' existing row is updated in place and moved to the current zone.
            sSQL = "SELECT TOP 1 * FROM items_zones WHERE deleted_at IS NULL AND  item_id={0}"
        Else
            sSQL = "SELECT TOP 1 * FROM items_zones WHERE deleted_at IS NULL AND item_id={0} AND zone_id={1}"
        End If
        sSQL = String.Format(sSQL, actInfo.ItemId, m_iZoneId)
        Dim dt As DataTable = db.GetDataTableBySQL(sSQL, conn, trans, sErr)
        If dt IsNot Nothing Then
            'Does the item_zone record exist?
            Dim iItemZoneID As Integer = -1
            Dim iOnHandCount As Integer = 0
            Dim iTotalCount As Integer = 0

            ' With no matching row the counts start at 0 and the id stays -1, which selects the
            ' insert branch below.
            If dt.Rows.Count > 0 Then
                iItemZoneID = dt.Rows.Item(0)("id")
                iOnHandCount = NullToInteger(dt.Rows.Item(0)("on_hand"), 0)
                iTotalCount = NullToInteger(dt.Rows.Item(0)("total_count"), 0)
            End If

            If actInfo.ActivityType = ACTIVITY_TYPES.CHECK_OUT Then
                'Item being checked out
                If actInfo.ItemType = ITEM_TYPE.UNIQUE Then
                    iOnHandCount = 0 'Not on hand anymore
                    iTotalCount = 1 'Always added as 1
                Else
                    'Consumable or Commodity
                    iOnHandCount = iOnHandCount - actInfo.Quantity
                    ' Commodity changes both counts and consumable changes only on_hand. For
                    ' example, with on_hand 10 and total_count 10, checking out 3 gives 7/7 for a
                    ' commodity and 7/10 for a consumable.
                    If actInfo.ItemType = ITEM_TYPE.COMMODITY Then
                        iTotalCount = iTotalCount - actInfo.Quantity
                    End If
                End If
            ElseIf actInfo.ActivityType = ACTIVITY_TYPES.CHECK_IN Then
                'Item being checked in
                If actInfo.ItemType = ITEM_TYPE.UNIQUE Then
                    iOnHandCount = 1 'Add to on hand
                    iTotalCount = 1 'Always added as 1
                Else
                    'Consumable or Commodity
                    iOnHandCount = iOnHandCount + actInfo.Quantity
                    If actInfo.ItemType = ITEM_TYPE.COMMODITY Then
                        iTotalCount = iTotalCount + actInfo.Quantity
                    End If
                End If
            End If

            Dim col_names As New List(Of String)
            Dim col_values As New List(Of Object)
            col_names.Add("on_hand") : col_values.Add(iOnHandCount)
            col_names.Add("total_count") : col_values.Add(iTotalCount)

            col_names.Add("zone_id") : col_values.Add(m_iZoneId)

            Dim dbSucc As Integer = 0
            Dim RecordID As Integer = -1
            If iItemZoneID = -1 Then
                col_names.Add("item_id") : col_values.Add(actInfo.ItemId)
                col_names.Add("created_locally") : col_values.Add(1) 'Created locally
                bRes = db.InsertRecord(col_names, col_values, "items_zones", dbSucc, conn, trans, sErr, False, RecordID)
            Else
                ' Any non-zero result from UpdateRecord counts as success here.
                bRes = db.UpdateRecord(col_names, col_values, "items_zones", "", String.Format(" WHERE id={0}", iItemZoneID), 0, conn, trans, sErr, False) <> 0
            End If
        Else
            bRes = False
        End If
        Return bRes
    End Function


    Private Function UpdateIssuedItems(ByVal db As cDb, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByVal actinfo As ActivityInfo, ByRef sErr As String) As Boolean
        Dim bRes As Boolean = False

        Dim sSQL = ""
        If actinfo.ItemType = ITEM_TYPE.UNIQUE Then
            ' For unique items the lookup ignores entity_id, so the issued row is matched
            ' whichever person holds it.
            sSQL = "SELECT TOP 1 * FROM issued_items 
              WHERE deleted_at IS NULL AND item_id={0}"
        Else
            sSQL = "SELECT TOP 1 * FROM issued_items 
              WHERE deleted_at IS NULL AND item_id={0} 
              AND entity_id={1} AND entity_type='{2}'"
        End If
        ' String.Format ignores the unused entity arguments when the unique query has no {1} or
        ' {2}.
        sSQL = String.Format(sSQL, actinfo.ItemId, m_SelectedEntity.Key, "user")
        Dim dt As DataTable = db.GetDataTableBySQL(sSQL, conn, trans, sErr)
        If dt IsNot Nothing Then
            'Does the issued items record for this user/item exist? 

            Dim iIssuedItemID As Integer = -1
            Dim iIssuedQty As Integer = 0

            If dt.Rows.Count > 0 Then
                iIssuedItemID = dt.Rows.Item(0)("id")
                iIssuedQty = NullToInteger(dt.Rows.Item(0)("quantity"), 0)
            End If

            ' No floor is applied, so a check-in with no existing row inserts a negative quantity.
            If actinfo.ActivityType = ACTIVITY_TYPES.CHECK_OUT Then
                'Item being checked out
                iIssuedQty = iIssuedQty + actinfo.Quantity
            ElseIf actinfo.ActivityType = ACTIVITY_TYPES.CHECK_IN Then
                'Item being checked in
                iIssuedQty = iIssuedQty - actinfo.Quantity
            End If

            Dim col_names As New List(Of String)
            Dim col_values As New List(Of Object)
            col_names.Add("quantity") : col_values.Add(iIssuedQty)

            Dim dbSucc As Integer = 0
            Dim RecordID As Integer = -1
            If iIssuedItemID = -1 Then
                'Need to add
                col_names.Add("item_id") : col_values.Add(actinfo.ItemId)
                col_names.Add("entity_id") : col_values.Add(m_SelectedEntity.Key)
                col_names.Add("entity_type") : col_values.Add("user")
                col_names.Add("created_locally") : col_values.Add(1) 'Created locally
                bRes = db.InsertRecord(col_names, col_values, "issued_items", dbSucc, conn, trans, sErr, False, RecordID)
            Else
                'Need to update
                ' A check-out issues the row to the selected person, whoever held a unique item
                ' before.
                If actinfo.ActivityType = ACTIVITY_TYPES.CHECK_OUT Then
                    col_names.Add("entity_id") : col_values.Add(m_SelectedEntity.Key)
                    col_names.Add("entity_type") : col_values.Add("user")
                End If
                dbSucc = db.UpdateRecord(col_names, col_values, "issued_items", "", String.Format(" WHERE id={0} ", iIssuedItemID), 0, conn, trans, sErr, False)
                ' Here 0 counts as success, unlike UpdateItemZone, which needs a non-zero result.
                If dbSucc > -1 Then
                    bRes = True
                End If
            End If
        Else
            bRes = False
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Takes the caller's connection and transaction, the same ones the count updates receive. The
    ''' request type follows m_modeCurrent, not each item's own activity.
    ''' </summary>
    Private Function AddToActivityQueue(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByVal lQuantities As List(Of Integer), ByVal lItemIds As List(Of Integer), ByRef sErr As String) As Boolean
        'Enqueue the request to add items/serialnumbers/stocknumbers to the database
        Dim req As cBaseRequest = Nothing
        If m_modeCurrent = ACTIVITY_TYPES.CHECK_OUT Then
            req = New cCheckOutRequest(lQuantities, lItemIds, m_iZoneId, "user", m_SelectedEntity.Key)
        ElseIf m_modeCurrent = ACTIVITY_TYPES.CHECK_IN Then
            req = New cCheckInRequest(lQuantities, lItemIds, m_iZoneId, "user", m_SelectedEntity.Key)
        ElseIf m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then
            ' The unique check-in request carries neither quantities nor the selected person.
            req = New cCheckInUniqueRequest(lItemIds, m_iZoneId)
        End If
        ' Any other mode leaves req as Nothing when it is enqueued.
        Return m_RalvariaSync.EnqueueRequest(m_db, req, conn, trans, sErr, cDb.UtcNowForDBInsert)
    End Function


    Private Sub ShowError(ByVal sMsg As String, Optional ByVal TextColor As Color = Nothing)
        ' Color is a structure, so the omitted argument arrives as Color.Empty. An explicit
        ' Color.Empty also gives red.
        If TextColor = Nothing Then TextColor = Color.Red
        lblError.ForeColor = TextColor
        lblError.Text = sMsg
        lblError.BringToFront()
        lblError.Visible = True
    End Sub

    Private Sub PrepareForGrid(ByVal bGridShowing As Boolean)
        'Hide/Show things needed to show the grid
        btnRemoveItem.Enabled = Not (bGridShowing)
        btnCheckInAllItems.Enabled = Not (bGridShowing)
        btnCheckInSelectedItems.Enabled = Not (bGridShowing)
        btnTryPrint.Enabled = Not (bGridShowing)
    End Sub

    Private Function LoadCheckedOutItemsIntoDGV(ByVal iUserId As Integer, ByRef sErr As String) As Boolean

        Dim bRes As Boolean = False
        Try
            Dim sSQL As String = SQL_ISSUED_ITEMS(iUserId, "user", -1, "")
            Dim dt As DataTable = m_db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)

            If dt Is Nothing Then Return False

            ' Instead of adding them directly to the grid. Make them a list.
            ' Consolidate the list?
            Dim checkedOutItems = New List(Of CheckedOutItem)
            For Each dr As DataRow In dt.Rows
                checkedOutItems.Add(New CheckedOutItem(dr))
            Next

            Dim consolidatedList = New List(Of CheckedOutItem)

            ' Rows are merged by stock number. The first row's serial, descriptions and ids are
            ' kept, and later quantities are added to that same object, so stock A with 2 and 3
            ' becomes one row of 5. Unique items keep a row each, with their own serial and id.
            For Each itm As CheckedOutItem In checkedOutItems
                Dim foundItemInConsList = False
                For Each consCOI As CheckedOutItem In consolidatedList
                    If consCOI.sStockNo = itm.sStockNo AndAlso itm.iItemType <> ITEM_TYPE.UNIQUE Then
                        foundItemInConsList = True
                        consCOI.iQuantity += itm.iQuantity
                        Exit For
                    End If
                Next

                If Not foundItemInConsList Then
                    ' Not in consolidated list yet add it.
                    consolidatedList.Add(itm)
                End If
            Next

            ' Rows are appended. The grid is not cleared first.
            For Each itm As CheckedOutItem In consolidatedList
                AddItemToList(itm, itm.iQuantity, ACTIVITY_TYPES.CHECK_IN)
            Next

            ' The flag is also set when earlier rows were already in the grid.
            If dgvItems.Rows.Count > 0 Then
                m_bUserCheckedOutItemsDisplayed = True
            End If

            setDisplayForProcessStep()

            bRes = True
        Catch ex As Exception
            bRes = False
            sErr = ex.Message.ToString
        End Try
        Return bRes
    End Function

    Private Sub AddItemToList(ByVal coi As CheckedOutItem, ByVal iQty As Integer, ByVal mode As ACTIVITY_TYPES)
        Try
            'coi contains the item info to be added to teh object grid
            Dim i As Integer = dgvItems.Rows.Add(New String() {iQty, coi.sStockNo, coi.sSerialNumber, coi.sItemDescription, coi.sCatalogDescription, getItemTypeName(coi.iItemType), "", coi.sIssuedTo, -1, coi.iItemID, coi.iCatalogItemID})

            'hide unwanted columns
            dgvItems.Columns("StatusName").Visible = False
            dgvItems.Columns("CatalogItemID").Visible = False
            dgvItems.Columns("StatusID").Visible = False
            dgvItems.Columns("colItemId").Visible = False

            ' An error is shown in a message box, and sizing still runs afterwards.
            SelectItemRow(i)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        AdjustColumnWidths()
        AdjustRowHeights()

    End Sub

    Private Sub SelectItemRow(i As Integer)
        'Selects the row
        dgvItems.CurrentCell = Nothing
        ' A hidden cell cannot become the current cell, so column 1 is used when the quantity
        ' column is hidden.
        If dgvItems.Columns(0).Visible Then 'If main quantity column is visible
            dgvItems.CurrentCell = dgvItems.Rows(i).Cells(0)
        Else
            dgvItems.CurrentCell = dgvItems.Rows(i).Cells(1)
        End If
        ' Raises the selection handler directly so that it runs for this row.
        dgvItems_SelectionChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Every column, hidden ones included, is resized over all rows on each added item. For
    ''' example, a 40px header with a 72px value gives max(50, 82) = 82.
    ''' </summary>
    Private Sub AdjustColumnWidths()
        ' Loop through each column in the DataGridView
        For Each col As DataGridViewColumn In dgvItems.Columns
            ' Get the header size
            Dim headerWidth As Integer = TextRenderer.MeasureText(col.HeaderText, dgvItems.DefaultCellStyle.Font).Width
            col.Width = Math.Max(headerWidth + 10, col.MinimumWidth) ' Add some padding, no less than the column's minimum
            ' Loop through each row in the DataGridView
            For Each row As DataGridViewRow In dgvItems.Rows
                ' Get the value size
                If row.Cells(col.Index).Value IsNot Nothing Then
                    Dim currentWidth As Integer
                    currentWidth = TextRenderer.MeasureText(row.Cells(col.Index).Value.ToString(), dgvItems.DefaultCellStyle.Font).Width + 10 ' Add some padding
                    col.Width = Math.Max(col.Width, currentWidth)
                Else
                    ' An empty cell keeps the column at least 35px wide.
                    col.Width = Math.Max(col.Width, 35)
                End If


            Next
        Next

    End Sub

    Private Sub AdjustRowHeights()
        ' Loop through each row in the DataGridView
        For Each row As DataGridViewRow In dgvItems.Rows
            Dim maxHeight As Integer = 0

            ' Loop through each cell in the row
            For Each cell As DataGridViewCell In row.Cells
                ' Get the value size
                If cell.Value IsNot Nothing Then
                    ' Heights are measured with the grid's default font, not each cell's inherited
                    ' style. The row becomes the tallest value plus 4.
                    Dim cellHeight As Integer = TextRenderer.MeasureText(cell.Value.ToString(), dgvItems.DefaultCellStyle.Font).Height
                    If cellHeight > maxHeight Then
                        maxHeight = cellHeight
                    End If
                End If
            Next

            ' Set the row height
            row.Height = maxHeight + 4 ' Add some padding
        Next
    End Sub

    Private Function GetItemTypeFromName(itemTypeName As String) As ITEM_TYPE
        ' Matching ignores case and surrounding spaces. A null argument throws on ToLower.
        Dim val = itemTypeName.ToLower().Trim()
        Select Case val
            Case "commodity item", "commodity"
                Return ITEM_TYPE.COMMODITY
            Case "consumable", "consumable item"
                Return ITEM_TYPE.CONSUMABLE
            Case Else
                ' Any unrecognized name, including "Unique", maps to UNIQUE.
                Return ITEM_TYPE.UNIQUE
        End Select
    End Function

    Function getItemTypeName(itemTypeCode As ITEM_TYPE) As String
        Dim val As String = ""

        Select Case itemTypeCode
            Case ITEM_TYPE.UNIQUE
                val = "Unique"
            Case ITEM_TYPE.CONSUMABLE
                val = "Consumable"
            Case ITEM_TYPE.COMMODITY
                val = "Commodity"
            ' Unknown codes display as "Unique", the same text GetItemTypeFromName reads back as
            ' UNIQUE.
            Case Else
                val = "Unique"
        End Select

        Return val
    End Function

End Class
