' Drives the checkout form's scan workflow and writes its item transactions to the database.
' ProcessEntry routes each typed or picked entry through a step machine of zone, then employee,
' then items, calling ProcessZone, ProcessEntity and ProcessItems. Those methods fill m_iZoneId,
' m_SelectedEntity and the dgvItems grid. ProcessTransaction later reads that grid and those
' fields and checks zone membership through ValidateItemsCanCheckIN. It then writes each kept
' row's zone, issued-item and activity-queue updates inside one database transaction and rolls all
' of them back on any failure. ProcessCheckInUniqueItem resolves a single unique item by id, stock
' number or serial number and records its check-in in its own transaction with entity id -1.
Imports System.Data.Common
Imports Ralvaria.Forms
Imports Ralvaria.Utilities
Imports Ralvaria.DatabaseSyncClient

Partial Public Class frmCheckout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every kept grid row was written and the transaction committed. With
    ''' bOnlySelected the grid is first trimmed to the highlighted rows, or to m_CurrentRow when
    ''' none are highlighted. Errors are shown to the user here, so callers only need the result.
    ''' </summary>
    Private Function ProcessTransaction(Optional ByVal bOnlySelected As Boolean = False) As Boolean
        Dim sUserName As String = ""

        If dgvItems.RowCount = 0 Then
            ShowError("No Items Selected", Nothing)
            Return False
        End If

        ' The zone check runs on its own connection before the transaction opens. If the operator
        ' overrides its warning, it returns True and processing continues.
        If Not ValidateItemsCanCheckIN(bOnlySelected) Then
            Return False
        End If

        Dim bOK As Boolean = True
        Dim sErr As String = ""
        Dim conn As DbConnection = m_db.CreateDbConnection("")
        Dim trans As DbTransaction = Nothing
        Dim info As New ActivityInfo()

        Try
            conn.Open()
            trans = conn.BeginTransaction()

            ' One ActivityInfo is reused for every row. The date and entity are set once here and
            ' the per-row fields are overwritten on each pass, so all rows share one transaction
            ' timestamp.
            info.TransactionDate = cDb.UtcNowForDBInsert()
            info.EntityId = m_SelectedEntity.Key
            sUserName = m_SelectedEntity.Value

            If bOnlySelected Then
                If dgvItems.SelectedRows.Count > 0 Then
                    ' Rows are removed from the bottom up so a removal does not shift the indexes
                    ' still to be visited. For example, with 4 rows and only row 1 selected,
                    ' indexes 3, 2 and 0 are removed in that order.
                    For x As Integer = dgvItems.Rows.Count - 1 To 0 Step -1
                        If Not dgvItems.SelectedRows.Contains(dgvItems.Rows(x)) Then
                            dgvItems.Rows.RemoveAt(x)
                        End If
                    Next
                ElseIf m_CurrentRow > -1 Then
                    ' When nothing is highlighted, only the grid row at index m_CurrentRow is
                    ' kept.
                    For y As Integer = dgvItems.Rows.Count - 1 To 0 Step -1
                        If y <> m_CurrentRow Then
                            dgvItems.Rows.RemoveAt(y)
                        End If
                    Next
                Else
                    Throw New Exception("No Rows Selected!")
                End If
            End If

            Dim lstItemIds As New List(Of Integer)
            Dim lstQuantities As New List(Of Integer)

            ' This loop relies on the grid's column layout: 0 is quantity, 1 stock number, 2
            ' serial number, 5 item type name and 9 item id. A missing quantity becomes 0 and a
            ' missing item id becomes -1.
            For Each row As DataGridViewRow In dgvItems.Rows
                info.Quantity = modGeneral.NullToInteger(row.Cells(0).Value, 0)
                info.ItemId = modGeneral.NullToInteger(row.Cells(9).Value, -1)
                info.ItemType = GetItemTypeFromName(CStr(row.Cells(5).Value))
                info.StockNo = modGeneral.NullToString(row.Cells(1).Value, "")
                info.SerialNo = modGeneral.NullToString(row.Cells(2).Value, "")
                info.EntityType = "user"
                info.ActivityType = m_modeCurrent

                ' For a check-in of a commodity, the scanned quantity is compared with what the
                ' employee has issued. The operator can confirm a larger or unissued quantity or
                ' skip the row.
                If info.ActivityType = ACTIVITY_TYPES.CHECK_IN And info.ItemType = ITEM_TYPE.COMMODITY Then
                    ' The lookup runs on the open transaction's connection. If it returns no
                    ' table, the row is treated as having no issued record and goes to the second
                    ' prompt.
                    Dim sSQL As String = modXPTrackSQLStatements.SQL_ISSUED_ITEMS(info.EntityId, info.EntityType, info.ItemId, "")
                    Dim dt As DataTable = m_db.GetDataTableBySQL(sSQL, conn, trans, sErr)
                    Dim iIssuedQty As Integer = 0
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        iIssuedQty = CInt(dt.Rows(0)("quantity"))
                        ' Only a scan larger than the issued quantity triggers the prompt: issued
                        ' 3 and scanned 5 asks, while scanned 3 or fewer goes through silently.
                        ' Answering No skips the row before it reaches the lists or the updates.
                        If iIssuedQty < info.Quantity Then
                            If MsgBox("User " & m_SelectedEntity.Value & " only has " & iIssuedQty & " of Stock Number: " & info.StockNo & " checked out. " & vbCrLf & "Would you still like to check in this item?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                Continue For
                            End If
                        End If
                    Else
                        If MsgBox("User " & m_SelectedEntity.Value & " does not have Stock Number: " & info.StockNo & " checked out. " & vbCrLf & "Would you still like to check in " & info.Quantity & " of this item?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            Continue For
                        End If
                    End If
                End If

                ' One entry per row checked in, in both lists, so index i of each list refers to the
                ' same row.
                lstItemIds.Add(info.ItemId)
                lstQuantities.Add(info.Quantity)

                ' The zone update runs before the issued-items update. The first failure leaves
                ' bOK False and stops the loop, and sErr carries its message into the exception
                ' below.
                If bOK Then
                    bOK = UpdateItemZone(m_db, conn, trans, info, sErr)
                End If
                If bOK Then
                    bOK = UpdateIssuedItems(m_db, conn, trans, info, sErr)
                End If
                If Not bOK Then
                    Exit For
                End If
            Next

            If bOK Then
                ' Queue entries are added once for all kept rows, and only after every per-row
                ' update has succeeded.
                bOK = AddToActivityQueue(conn, trans, lstQuantities, lstItemIds, sErr)
            End If

            If Not bOK Then
                Throw New Exception("Failed to process transaction: " & sErr)
            End If

            txtInput.Text = ""
            txtInput.Update()

            ' Commit is the last step in the Try. Anything thrown earlier, including the failure
            ' raised above, lands in the Catch and is rolled back.
            trans.Commit()
        Catch ex As Exception
            bOK = False
            sErr = "ProcessTransaction: " & ex.Message
            If trans IsNot Nothing Then
                trans.Rollback()
            End If
        Finally
            ' Disposal runs on success and failure alike, and the connection is closed only if it
            ' reached the Open state.
            If trans IsNot Nothing Then
                trans.Dispose()
                trans = Nothing
            End If
            If conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If
        End Try

        ' User feedback runs after the connection is released, so it is not part of the Try that
        ' governs rollback.
        If bOK Then
            AfterTransactionSuccess(sUserName, "")
        Else
            ShowError(sErr, Nothing)
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Returns True without querying unless the mode is a check-in mode. Otherwise each checked row
    ''' needs an undeleted items_zones record with total_count above zero in m_iZoneId; rows without
    ''' one are painted light coral and listed, and the operator decides whether to proceed. A
    ''' database error shows its message and returns False.
    ''' </summary>
    Private Function ValidateItemsCanCheckIN(ByVal bonlySelected As Boolean) As Boolean
        Dim bRet As Boolean = True
        Dim sErr As String = ""
        Dim sMsg As String = ""
        Dim conn As DbConnection = m_db.CreateDbConnection(sErr)

        Try
            conn.Open()

            If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN Or m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then
                For iRow As Integer = 0 To dgvItems.Rows.Count - 1
                    ' With bonlySelected set, only rows whose Selected flag is set are checked.
                    If Not bonlySelected OrElse dgvItems.Rows(iRow).Selected Then
                        Dim iItemId As Integer = modGeneral.NullToInteger(dgvItems.Rows(iRow).Cells(9).Value, -1)
                        Dim sStockNo As String = modGeneral.NullToString(dgvItems.Rows(iRow).Cells(1).Value, "")
                        Dim sSQL As String = String.Format("SELECT id FROM items_zones WHERE total_count > 0 AND deleted_at IS NULL AND item_id = {0} AND zone_id = {1}", iItemId, m_iZoneId)
                        ' A scalar result of zero or less counts as the item being absent from the
                        ' zone.
                        If m_db.ExecuteScalarQuery(sSQL, "", conn, Nothing, sErr) <= 0 Then
                            ' For two failing rows this builds "A1, B2, ", so the message reads
                            ' "Item Stock Numbers-A1, B2,  do not belong...".
                            sMsg = sMsg & sStockNo & ", "
                            dgvItems.Rows(iRow).DefaultCellStyle.BackColor = Color.LightCoral
                        End If
                    End If
                Next

                If sMsg.Length > 0 Then
                    bRet = False
                    sMsg = "Item Stock Numbers-" & sMsg & " do not belong to the selected zone.  Are you sure that you want to proceed?"
                    If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        bRet = True
                    Else
                        ' Clearing the selection lets the red row backgrounds show, because
                        ' selected rows display the grid's selection color instead.
                        dgvItems.CurrentCell = Nothing
                        dgvItems.ClearSelection()
                        dgvItems.Update()
                        MsgBox("Please remove the items from the list that do not belong to this zone (in red)", MsgBoxStyle.OkOnly)
                        bRet = False
                    End If
                End If
            End If
        Catch ex As Exception
            bRet = False
            sErr = ex.Message
            ShowError(sErr, Nothing)
        Finally
            If conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
            End If
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Handles one scan or pick. An iID above zero means an entry chosen from the list, and the
    ''' typed text is then ignored. m_processStep decides which handler runs, and only a successful
    ''' entry advances it.
    ''' </summary>
    Private Sub ProcessEntry(Optional ByVal iID As Integer = -1)
        Dim sEntry As String = txtInput.Text.Trim()

        ' Entries of at least six characters that start with XPT in any case are control codes.
        ' For example, "xpt123" is passed on as "XPT123", while "XPT12" is too short and is
        ' processed as normal input.
        If sEntry.Length >= 6 AndAlso sEntry.Substring(0, 3).ToUpper() = "XPT" Then
            XPTCodeActions(sEntry.ToUpper(), "")
            Return
        End If

        Dim sErr As String = ""
        lblError.Visible = False

        If iID > 0 Then
            sEntry = ""
        End If

        Dim bOK As Boolean

        Select Case m_processStep
            Case PROCESS_STEP.SETTING_ZONE
                bOK = ProcessZone(sEntry, iID, sErr)
                dgvList.Rows.Clear()
                If bOK Then
                    m_processStep = PROCESS_STEP.GETTING_USER
                End If

            Case PROCESS_STEP.GETTING_USER
                ' ProcessEntity takes iID by reference and replaces it with the resolved user id.
                ' The checked-out item load below then uses that id.
                bOK = ProcessEntity(sEntry, iID, sErr)
                dgvItems.Rows.Clear()
                If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN Then
                    If bOK Then
                        bOK = LoadCheckedOutItemsIntoDGV(iID, sErr)
                        ' Finish stays disabled while the grid shows the user's existing
                        ' checked-out items; the first item scan re-enables it.
                        btnFinish.Enabled = False
                    End If
                End If
                If bOK Then
                    m_processStep = PROCESS_STEP.GETTING_ITEMS
                Else
                    ' On failure the search results are reset and the step stays at GETTING_USER,
                    ' so the next entry is again treated as an employee.
                    If mnuUseImages.Checked Then
                        imgSearch.ResetControl()
                    Else
                        dgvList.Rows.Clear()
                    End If
                    m_processStep = PROCESS_STEP.GETTING_USER
                End If

            Case PROCESS_STEP.GETTING_ITEMS, PROCESS_STEP.GETTING_UNIQUE_ITEM_FOR_CHECKIN
                btnFinish.Enabled = True
                ' The first item scan replaces the listed checked-out items with the items being
                ' processed; later scans append to the grid.
                If m_bUserCheckedOutItemsDisplayed Then
                    m_bUserCheckedOutItemsDisplayed = False
                    dgvItems.Rows.Clear()
                End If
                bOK = ProcessItems(sEntry, iID, sErr)

            Case Else
                bOK = False
                sErr = "Error! : " & m_processStep.ToString()
        End Select

        ' The display is refreshed for the possibly advanced step. The input is cleared only on
        ' success, and the remaining text is left selected so the next scan overwrites it.
        setDisplayForProcessStep()

        If bOK Then
            txtInput.Clear()
        Else
            ShowError(sErr, Nothing)
        End If

        txtInput.SelectAll()
        txtInput.Focus()
    End Sub

    ''' <summary>
    ''' Accepts the entry only when exactly one zone matches the filter or id. It then stores the
    ''' zone id in m_iZoneId and in the saved settings and shows the zone's name. iID is passed by
    ''' value, so the resolved id stays local to this method.
    ''' </summary>
    Private Function ProcessZone(ByVal sFilter As String, ByVal iID As Integer, ByRef sErr As String) As Boolean
        Dim bRet As Boolean = True
        Dim dt As DataTable = Nothing
        Dim sSQL As String = ""

        Try
            sSQL = modXPTrackSQLStatements.SQL_FIND_ZONES(sFilter, iID)
            dt = m_db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
            If dt Is Nothing Then
                Throw New Exception(sErr)
            End If

            If dt.Rows.Count > 1 Then
                sErr = "Too Many Zones Match" & vbCrLf & sFilter
                Return False
            End If

            If dt.Rows.Count <= 0 Then
                sErr = "No Zones Match" & vbCrLf & sFilter
                Return False
            End If

            Dim row As DataRow = dt.Rows(0)
            iID = CInt(row("id"))
            m_iZoneId = iID
            lblCurrentZone.Text = modGeneral.NullToString(row("name"), "")
            m_settings.Zone = m_iZoneId
        Catch ex As Exception
            sErr = ex.Message
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Resolves one employee, first treating typed text as a badge number and then requiring
    ''' exactly one user match. On success it sets m_SelectedEntity, which ProcessTransaction later
    ''' uses as the entity id and display name. It also writes the id back to iID, shows the name
    ''' and photo, and resets the status colors to white.
    ''' </summary>
    Private Function ProcessEntity(ByVal sFilter As String, ByRef iID As Integer, ByRef sErr As String) As Boolean
        Dim bRet As Boolean = False
        Dim dt As DataTable = Nothing
        Dim sSQL As String = ""
        sErr = ""

        Try
            Dim row As DataRow
            Dim img As Image
            Dim rect As Rectangle
            Dim iWidth, iLeft As Integer

            ' The badge lookup runs only for typed input. A hit clears the filter so the user
            ' search below goes by id alone; a miss leaves the text in place as a user filter.
            If iID <= 0 Then
                sSQL = "SELECT user_id FROM badges WHERE badge_no = '" & sFilter.Replace("'", "''") & "'"
                Dim dtBadge As DataTable = m_db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
                If dtBadge IsNot Nothing AndAlso dtBadge.Rows.Count > 0 Then
                    iID = modGeneral.NullToInteger(dtBadge.Rows(0)("user_id"), -1)
                    sFilter = ""
                End If
            End If

            sSQL = modXPTrackSQLStatements.SQL_FIND_USERS(sFilter, iID, 2, "")
            dt = m_db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
            If dt Is Nothing Then
                Throw New Exception(sErr)
            End If

            If dt.Rows.Count > 1 Then
                sErr = "Too Many Users Match" & vbCrLf & sFilter
                Return False
            End If

            If dt.Rows.Count <= 0 Then
                sErr = "No Users Match" & vbCrLf & sFilter
                Return False
            End If

            sErr = ""
            row = dt.Rows(0)
            iID = CInt(row("id"))
            m_SelectedEntity = New KeyValuePair(Of Integer, String)(CInt(row("id")), CStr(row("display_name")))

            lblNameTitle.Text = "Current Employee: " & modGeneral.NullToString(row("display_name"), "")
            txtStatusWithPic.Visible = True
            picEmpOrItemImage.Visible = True
            txtStatusWithPic.Text = "Current Employee:" & vbCrLf & modGeneral.NullToString(row("display_name"), "")

            img = My.Resources.NO_PIC
            If Not IsDBNull(row("picture")) Then
                img = modImageProcessing.ConvertByteArrayToImage(CType(row("picture"), Byte()))
            End If

            ' The previous picture is disposed before replacement so repeated employee changes do
            ' not keep old images alive.
            If picEmpOrItemImage.Image IsNot Nothing Then
                picEmpOrItemImage.Image.Dispose()
                picEmpOrItemImage.Image = Nothing
            End If

            rect = New Rectangle()
            rect.Location = New Point(picEmpOrItemImage.Location.X, 5)
            rect.Size = New Size(100, 92)
            modImageProcessing.setImageIntoPicRect(img, picEmpOrItemImage, rect)

            iWidth = picEmpOrItemImage.Width
            ' Right-aligns the picture 8 pixels from its parent's edge after sizing: a parent
            ' width of 800 and a picture width of 100 give a left position of 692.
            iLeft = picEmpOrItemImage.Parent.Width - iWidth - 8
            picEmpOrItemImage.Location = New Point(iLeft, picEmpOrItemImage.Location.Y)

            cbTransactionBack.BackColor = Color.White
            txtStatusWithPic.BackColor = Color.White
            txtStatus.BackColor = Color.White
            ShowLastTransaction(False)

            bRet = True
        Catch ex As Exception
            sErr = ex.Message
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Resolves one item from the scan or from iID and merges it into dgvItems. A repeated
    ''' commodity has its quantity incremented, a repeated unique item is rejected, and a new item
    ''' is appended. Uses its own connection, which is closed in Finally.
    ''' </summary>
    Private Function ProcessItems(ByVal sItemEntry As String, ByVal iID As Integer, ByRef sErr As String) As Boolean
        Dim bOK As Boolean = False
        Dim dt As DataTable = Nothing
        Dim sEntry As String = sItemEntry
        Dim sSQL As String = ""
        sErr = ""
        Dim conn As DbConnection = Nothing

        Try
            conn = m_db.CreateDbConnection(modXPTrackClient.g_sConn)
            conn.Open()

            Dim row As DataRow
            Dim iRow As Integer
            Dim bFound As Boolean
            Dim sExtra As String

            ' Typed entry first tries an exact, case-insensitive match on stock number or serial
            ' number; in unique check-in mode only unique items qualify. Exactly one hit is used
            ' directly, and otherwise the broader filter search held in sSQL runs below.
            If iID = -1 Then
                sExtra = ""
                If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then
                    sExtra &= String.Format(" AND i.item_type={0}", CInt(ITEM_TYPE.UNIQUE))
                End If
                sSQL = modXPTrackSQLStatements.SQL_FIND_ITEMS("", -1, 2, True, "AND ((UPPER(i.stock_no)='" & sEntry.ToUpper().Replace("'", "''") & "') or (UPPER(i.serial_number)='" & sEntry.ToUpper().Replace("'", "''") & "')) " & sExtra, True)
                dt = m_db.GetDataTableBySQL(sSQL, conn, Nothing, sErr)
                ' For example, if "ab-12" matches two items exactly, one by stock number and one
                ' by serial number, the count is 2 and the broader search runs instead.
                bOK = dt.Rows.Count = 1
                sSQL = modXPTrackSQLStatements.SQL_FIND_ITEMS(sEntry, -1, 2, True, sExtra, True)
            Else
                sSQL = modXPTrackSQLStatements.SQL_FIND_ITEMS("", iID, 2, True, "", True)
            End If

            If Not bOK Then
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
                dt = m_db.GetDataTableBySQL(sSQL, conn, Nothing, sErr)
                If dt IsNot Nothing Then
                    bOK = True
                End If
            End If

            If Not bOK Then
                Throw New Exception(sErr)
            End If

            ' Whichever search ran, the table must now hold exactly one item.
            If dt.Rows.Count > 1 Then
                sErr = "Too Many Items Match" & vbCrLf & sEntry
                Return False
            End If

            row = Nothing
            If dt.Rows.Count <= 0 Then
                sErr = "No Items Match" & vbCrLf & sEntry
                Return False
            End If

            row = dt.Rows(0)
            iRow = -1
            bFound = False
            ' Grid rows are matched on the item id in column 9, compared as text. After Exit For,
            ' iRow holds the matching row's index.
            For iRow = 0 To dgvItems.Rows.Count - 1
                If row("ItemID") <> -1 AndAlso dgvItems(9, iRow).Value = row("ItemID").ToString() Then
                    bFound = True
                    Exit For
                End If
            Next

            sErr = ""
            ' Item details are displayed before the duplicate check, so a rejected unique item is
            ' still shown.
            DisplayItemInfo(row)

            If bFound Then
                If row("ItemType") = ITEM_TYPE.UNIQUE Then
                    sErr = "Unique Item " & row("Stock #") & " already scanned. Please scan another item"
                    Return False
                End If
                If row("ItemType") = ITEM_TYPE.COMMODITY Then
                    Dim iQty As Integer = -1
                    ' Each repeat scan adds 1 to the quantity, so 3 becomes 4. Any failure reading
                    ' the cell is swallowed, which leaves the row unchanged while the method still
                    ' returns True.
                    Try
                        iQty = CInt(dgvItems.Rows(iRow).Cells(0).Value)
                        dgvItems.Rows(iRow).Cells(0).Value = iQty + 1
                        SelectItemRow(iRow)
                    Catch exQty As Exception
                    End Try
                End If
            Else
                Dim item As New CheckedOutItem(row)
                AddItemToList(item, 1, m_modeCurrent)
                ' The quantity column is shown once any row is not UNIQUE. This method never sets
                ' m_bQtyEnabled back to False, so the column then stays visible.
                For Each dgvRow As DataGridViewRow In dgvItems.Rows
                    If CStr(dgvRow.Cells(5).Value).ToUpper() <> "UNIQUE" Then
                        m_bQtyEnabled = True
                        Exit For
                    End If
                Next
                dgvItems.Columns(0).Visible = m_bQtyEnabled
                BeepOkay()
            End If

            bOK = True
        Catch ex As Exception
            sErr = ex.Message
            bOK = False
        Finally
            If conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
            End If
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' Requires a non-empty grid, then resolves one unique item by iID, falling back to an exact
    ''' stock number and then an exact serial number. It checks that item in with quantity 1 and
    ''' entity id -1 in its own transaction, using the same zone, issued-items and activity-queue
    ''' updates as ProcessTransaction. On success it reports the item as "description (stock
    ''' number)".
    ''' </summary>
    Private Function ProcessCheckInUniqueItem(ByVal db As cDb, ByVal sItemEntry As String, ByVal iID As Integer, ByRef sErr As String) As Boolean
        If dgvItems.RowCount = 0 Then
            ShowError("No Items Selected", Nothing)
            Return False
        End If

        Dim dt As DataTable = Nothing
        Dim sSQL As String = ""
        Dim sWhere As String = ""
        sErr = ""

        If iID <> -1 Then
            sWhere = "AND (item_type=" & ITEM_TYPE.UNIQUE & ") "
            sSQL = modXPTrackSQLStatements.SQL_FIND_ITEMS("", iID, 1, True, sWhere, False)
            dt = db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
            If dt Is Nothing Then
                Return False
            End If
            ' An id that does not resolve to exactly one unique item is dropped, and the text
            ' lookups below take over.
            If dt.Rows.Count <> 1 Then
                iID = -1
            End If
        End If

        If iID = -1 Then
            sWhere = "AND (item_type=" & ITEM_TYPE.UNIQUE & ") AND  (stock_no='" & sItemEntry.Replace("'", "''") & "')"
            sSQL = modXPTrackSQLStatements.SQL_FIND_ITEMS("", -1, 2, True, sWhere, False)
            dt = db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
            If dt Is Nothing Then
                Return False
            End If
            ' A stock-number search with several hits leaves iID at -1, so the serial-number
            ' search still runs.
            If dt.Rows.Count = 1 Then
                iID = CInt(dt.Rows(0)("id"))
            End If
        End If

        If iID = -1 Then
            sWhere = "AND (item_type=" & ITEM_TYPE.UNIQUE & ") AND  (serial_number='" & sItemEntry.Replace("'", "''") & "')"
            sSQL = modXPTrackSQLStatements.SQL_FIND_ITEMS("", -1, 2, True, sWhere, False)
            dt = db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
            If dt Is Nothing Then
                Return False
            End If
            If dt.Rows.Count = 1 Then
                iID = CInt(dt.Rows(0)("id"))
            End If
        End If

        If iID = -1 Then
            sErr = "No Unique Item Matches " & sItemEntry
            Return False
        ElseIf dt.Rows.Count > 1 Then
            sErr = "Too Many Matches For " & sItemEntry
            Return False
        End If

        Dim row As DataRow = dt.Rows(0)
        DisplayItemInfo(row)

        Dim conn As DbConnection = db.CreateDbConnection("")
        Dim trans As DbTransaction = Nothing
        Dim bOK As Boolean = False

        Try
            conn.Open()
            trans = conn.BeginTransaction()

            Dim info As New ActivityInfo()
            info.Quantity = 1
            info.ItemId = iID
            info.ItemType = ITEM_TYPE.UNIQUE
            info.ActivityType = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS
            info.TransactionDate = cDb.UtcNowForDBInsert()
            info.EntityId = -1

            bOK = UpdateItemZone(db, conn, trans, info, sErr)
            If bOK Then
                bOK = UpdateIssuedItems(db, conn, trans, info, sErr)
            End If

            Dim lstItemIds As New List(Of Integer)
            lstItemIds.Add(info.ItemId)
            If bOK Then
                ' No quantity list is passed here; only the single item id is queued.
                bOK = AddToActivityQueue(conn, trans, Nothing, lstItemIds, sErr)
            End If

            If Not bOK Then
                Throw New Exception(sErr)
            End If

            trans.Commit()
        Catch ex As Exception
            bOK = False
            If trans IsNot Nothing Then
                trans.Rollback()
            End If
            sErr = "ProcessUniqueCheckInItem: " & ex.Message
        Finally
            If trans IsNot Nothing Then
                trans.Dispose()
                trans = Nothing
            End If
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            conn.Dispose()
            conn = Nothing
        End Try

        If bOK Then
            Dim sDescription As String = ""
            ' Reruns the last lookup query to build the description for the success message. A
            ' failed or empty lookup leaves the description blank.
            Dim dtItem As DataTable = db.GetDataTableBySQL(sSQL, Nothing, Nothing, "")
            If dtItem IsNot Nothing AndAlso dtItem.Rows.Count > 0 Then
                sDescription = modGeneral.NullToString(dtItem.Rows(0)("description"), "") & " (" & modGeneral.NullToString(dtItem.Rows(0)("stock_no"), "") & ")"
            End If
            AfterTransactionSuccess(sDescription, "")
        Else
            ShowError(sErr, Nothing)
        End If

        Return bOK
    End Function

End Class
