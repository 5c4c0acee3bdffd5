' Ranks and shows item search results for the checkout form, then hands the item the user picks to
' ProcessEntry. filterItems is the entry point: an empty filter clears the active view; otherwise
' it calls FindBestItems and fills the image list or the text grid, whichever mnuUseImages.Checked
' selects. The grid and image-list handlers read the chosen row's "id" and pass it to
' ProcessEntry, and Escape returns focus to txtInput. The file also holds a Levenshtein-based
' ranking of DataTable rows, a recursive recolouring of tagged controls, a helper that centres a
' picture in a panel, and sounds for feedback.
Imports System.ComponentModel
Imports Ralvaria.Controls
Imports EnhancedTextBox
Imports ImageListControl
Imports System.IO
Imports Ralvaria.Utilities
Imports System.Data.SqlClient
Imports XPTrackClient.modDatabaseAPI
Imports XPTrackClient.modGeneral
Imports Ralvaria.Forms
Imports Ralvaria.DatabaseSyncClient
Imports XPTrackClient.modDatabaseConstants
Imports XPTrackClient.modSQLAPI
Imports XPTrackClient.modDatabaseDevice

Partial Public Class frmCheckout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses which colour ChangeControlColor assigns to each matching control.
    ''' </summary>
    Public Enum CONTROL_COLOR_PROPERTY
        BACKCOLOR = 1
        FORECOLOR = 2
    End Enum
    ''' <summary>
    ''' filterItems compares m_modeCurrent with these values, and only CHECK_IN_UNIQUE_ITEMS changes
    ''' the search.
    ''' </summary>
    Public Enum ACTIVITY_TYPES
        CHECK_OUT = 0
        CHECK_IN = 1
        CHECK_IN_UNIQUE_ITEMS = 2
    End Enum

    ''' <summary>
    ''' Each field is filled only when its column exists in the row's table, so one class can read
    ''' rows from queries with different column sets. An absent column leaves Nothing in string
    ''' fields and 0 in integer fields.
    ''' </summary>
    Private Class CheckedOutItem
        Public sStockNo As String
        Public sSerialNumber As String
        Public sItemDescription As String
        Public sCatalogDescription As String
        Public iQuantity As Integer
        Public iItemType As Integer
        Public iStatus As Integer
        Public sStatusName As String
        Public iItemID As Integer
        Public iCatalogItemID As Integer
        Public iIssuedTo As Integer
        Public sIssuedTo As String
        Public sIssuedType As String
        Public Sub New(dr As DataRow)
            If dr.Table.Columns.Contains("stock_no") Then sStockNo = NullToString(dr("stock_no"))
            If dr.Table.Columns.Contains("serial_number") Then sSerialNumber = NullToString(dr("serial_number"))
            If dr.Table.Columns.Contains("item_description") Then sItemDescription = NullToString(dr("item_description"))
            If dr.Table.Columns.Contains("catalog_description") Then sCatalogDescription = NullToString(dr("catalog_description"))
            ' When there is no quantity column, the row counts as a single item. A column that
            ' exists but holds null goes through NullToInteger instead.
            If dr.Table.Columns.Contains("quantity") Then iQuantity = NullToInteger(dr("quantity")) Else iQuantity = 1
            If dr.Table.Columns.Contains("item_type") Then iItemType = NullToInteger(dr("item_type"))
            If dr.Table.Columns.Contains("status") Then iStatus = NullToInteger(dr("status"))
            If dr.Table.Columns.Contains("item_id") Then iItemID = NullToInteger(dr("item_id"))
            If dr.Table.Columns.Contains("status_name") Then sStatusName = NullToString(dr("status_name"))
            If dr.Table.Columns.Contains("issued_to_id") Then iIssuedTo = NullToInteger(dr("issued_to_id"))
            ' The issued-to text is set only when issued_to_name exists. If total_issued is also
            ' present and above 1 (for example 3), the text reads "Multiple"; at 1 or 0 it is the
            ' stored name.
            If dr.Table.Columns.Contains("issued_to_name") Then
                If dr.Table.Columns.Contains("total_issued") Then
                    If NullToInteger(dr("total_issued")) > 1 Then
                        sIssuedTo = "Multiple"
                    Else
                        sIssuedTo = NullToString(dr("issued_to_name"))
                    End If
                Else
                    sIssuedTo = NullToString(dr("issued_to_name"))
                End If
            End If
            If dr.Table.Columns.Contains("issued_type") Then sIssuedType = NullToString(dr("issued_type"))
            If dr.Table.Columns.Contains("catalog_item_id") Then iCatalogItemID = NullToInteger(dr("catalog_item_id"))
        End Sub

    End Class
    ''' <summary>
    ''' Holds the details of one activity. The ids, OperatorId and TransactionNo start at -1,
    ''' Quantity and ItemType at 0, strings at "", and TransactionDate at the Date default until
    ''' assigned.
    ''' </summary>
    Public Class ActivityInfo
        Private _ActivityType As ACTIVITY_TYPES
        Public Property ActivityType() As ACTIVITY_TYPES
            Get
                Return _ActivityType
            End Get
            Set(ByVal value As ACTIVITY_TYPES)
                _ActivityType = value
            End Set
        End Property
        Private _ItemId As Integer = -1
        Public Property ItemId() As Integer
            Get
                Return _ItemId
            End Get
            Set(ByVal value As Integer)
                _ItemId = value
            End Set
        End Property

        Private _EntityId As Integer = -1
        Public Property EntityId() As Integer
            Get
                Return _EntityId
            End Get
            Set(ByVal value As Integer)
                _EntityId = value
            End Set
        End Property

        Private _EntityType As String = ""
        Public Property EntityType() As String
            Get
                Return _EntityType
            End Get
            Set(ByVal value As String)
                _EntityType = value
            End Set
        End Property

        Private _Quantity As Integer = 0
        Public Property Quantity() As Integer
            Get
                Return _Quantity
            End Get
            Set(ByVal value As Integer)
                _Quantity = value
            End Set
        End Property

        Private _OperatorId As Integer = -1
        Public Property OperatorId() As Integer
            Get
                Return _OperatorId
            End Get
            Set(ByVal value As Integer)
                _OperatorId = value
            End Set
        End Property

        Private _ItemType As Integer = 0
        Public Property ItemType() As Integer
            Get
                Return _ItemType
            End Get
            Set(ByVal value As Integer)
                _ItemType = value
            End Set
        End Property

        Private _StockNo As String = ""
        Public Property StockNo() As String
            Get
                Return _StockNo
            End Get
            Set(ByVal value As String)
                _StockNo = value
            End Set
        End Property

        Private _SerialNo As String = ""
        Public Property SerialNo() As String
            Get
                Return _SerialNo
            End Get
            Set(ByVal value As String)
                _SerialNo = value
            End Set
        End Property

        Private _TransactionNo As Integer = -1
        Public Property TransactionNo() As Integer
            Get
                Return _TransactionNo
            End Get
            Set(ByVal value As Integer)
                _TransactionNo = value
            End Set
        End Property

        Private _TransactionDate As Date
        Public Property TransactionDate() As Date
            Get
                Return _TransactionDate
            End Get
            Set(ByVal value As Date)
                _TransactionDate = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Scores every row twice. The first score is the smallest edit distance between sFilter and
    ''' any non-empty field named in lFields. The second is the distance between sFilter and
    ''' sDisplayField. Rows are ordered by the first score, with the second breaking ties, and the
    ''' best iLimit rows are copied into a new table with the same columns.
    ''' </summary>
    Private Function GetBestResults(dt As DataTable, sFilter As String, lFields As List(Of String), sDisplayField As String, iLimit As Integer, ByRef sErr As String) As DataTable
        Dim lFlagCrossReference As New List(Of KeyValuePair(Of Integer, KeyValuePair(Of Integer, Integer)))

        'Keydimension is row index, value dimension is the Lev result (optimal result) for that row
        For r As Integer = 0 To dt.Rows.Count - 1
            ' Both scores start at Integer.MaxValue, so a row whose searched fields are all empty
            ' sorts after every row that had something to compare.
            Dim iLevResultOldRow As Integer = Integer.MaxValue
            Dim iLevResultCur As Integer = Integer.MaxValue
            Dim sDisplayVal As String = NullToString(dt.Rows(r)(sDisplayField), "")
            For Each sField As String In lFields
                Dim sFieldVal As String = NullToString(dt.Rows(r)(sField), "")
                If Not String.IsNullOrEmpty(sFieldVal) Then

                    ' Example: with the filter "drill", a field "drills" scores 1 and "hammer
                    ' drill" scores 7, so the row keeps 1.
                    Dim iLev As Integer = LevenshteinDistance(sFieldVal, sFilter)

                    If (iLev < iLevResultCur) Then
                        iLevResultCur = iLev
                    End If

                End If
            Next

            ' Only one display value is compared, so the second score is simply its distance, or
            ' MaxValue when the display field is empty.
            If Not (String.IsNullOrEmpty(sDisplayVal)) Then
                Dim iLevDisplay As Integer = LevenshteinDistance(sDisplayVal, sFilter)

                If (iLevDisplay < iLevResultOldRow) Then
                    iLevResultOldRow = iLevDisplay
                End If

            End If

            ' The original row index is stored with both scores so the row can still be found in
            ' dt after the list is reordered. The OrderBy that follows is a stable sort, so rows
            ' with equal scores keep their table order.
            lFlagCrossReference.Add(New KeyValuePair(Of Integer, KeyValuePair(Of Integer, Integer))(r, New KeyValuePair(Of Integer, Integer)(iLevResultCur, iLevResultOldRow)))
        Next

        'sort the cross reference list by our best result for every row in the original DT

        lFlagCrossReference = lFlagCrossReference.OrderBy(Function(x) x.Value.Key).ThenBy(Function(x) x.Value.Value).ToList()

        Dim iMatchCount As Integer = 0
        For Each kvpEach As KeyValuePair(Of Integer, KeyValuePair(Of Integer, Integer)) In lFlagCrossReference
            Dim kvpCurrent As KeyValuePair(Of Integer, Integer) = kvpEach.Value

            If kvpCurrent.Key > 0 Then
                iMatchCount += 1
            End If

            If iMatchCount > iLimit Then
                Exit For
            End If
        Next

        ' The list is sorted ascending, so truncating it keeps the iLimit closest rows. For
        ' example, 25 rows with iLimit 10 remove 15 entries starting at index 10. An iLimit of 0
        ' leaves a table that has columns but no rows.
        If lFlagCrossReference.Count > iLimit Then
            lFlagCrossReference.RemoveRange(iLimit, lFlagCrossReference.Count - iLimit)
        End If

        Dim dtresponse As New DataTable

        ' Only column names and data types are copied, so the result is a separate table without
        ' dt's keys or constraints.
        For Each eCol As DataColumn In dt.Columns
            dtresponse.Columns.Add(New DataColumn(eCol.ColumnName, eCol.DataType))
        Next

        For Each kvpEach As KeyValuePair(Of Integer, KeyValuePair(Of Integer, Integer)) In lFlagCrossReference
            Dim eNewRow As DataRow = dtresponse.NewRow()
            ' ItemArray assigns values by position, which lines up because the columns were added
            ' in dt's order.
            eNewRow.ItemArray = dt.Rows(kvpEach.Key).ItemArray
            dtresponse.Rows.Add(eNewRow)
        Next

        Return dtresponse
    End Function

    Private Sub filterItems(sFilter As String)
        Dim sErr As String = ""

        Dim sAddendum As String = ""


        ' An empty filter clears only the view that is currently selected and leaves the
        ' ready-to-scan pictures as they are.
        If sFilter = "" Then
            If mnuUseImages.Checked Then
                imgSearch.ResetControl()
            Else
                dgvList.Rows.Clear()
            End If
            Exit Sub
        End If

        ' Only unique-item check-in narrows the search, to unique items.
        If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then sAddendum = " AND item_type=" & ITEM_TYPE.UNIQUE

        ' A Nothing result is treated as a failure and sErr is shown. An empty table is treated as
        ' "no matches".
        Dim dtItems As DataTable = FindBestItems(sFilter, sAddendum, sErr)
        If mnuUseImages.Checked Then
            imgSearch.Visible = True
            imgSearch.BringToFront()
        Else
            dgvList.Visible = True
            dgvList.BringToFront()
        End If

        ' The ready-to-scan placeholders are hidden so they do not cover the results view.
        picReadyToScanUsers.Visible = False
        picReadyToScanItems.Visible = False
        picReadyToSetZone.Visible = False
        pnlReadyToScanItems.Visible = False
        If dtItems IsNot Nothing Then
            If dtItems.Rows.Count > 0 Then
                If mnuUseImages.Checked Then
                    FillImageSearch(imgSearch, dtItems)
                Else
                    ' The grid hides any column whose name appears in this list, so only the
                    ' columns not named here are visible. Repeated names do no harm because the
                    ' check is a Contains test.
                    Dim sHideColumns As String = "ID,badge_no,search_string,user_id,company_id,display_name,picture,picture_id,ItemType,ItemId,item_id,id,external_id,parent_id,catalog_item_id,ItemType,stock_no,alternate_stock_no,serial_number,issued_to_user_id,issued_to_company_id,shortcut_no,location,location_id,gps_latitude,gps_longitude,gps_altitude,job,job_id,purchase_date,installed_on,warranty_exp,depreciation_years,requested_reorder_at,reordered_qty,vendor_id,vendor_part_no,next_inspection_date,rented,hourly_rate,daily_rate,weekly_rate,monthly_rate,billable,record_weight,last_purchase_price,last_counted_at,notes,created_at,updated_at,deleted_at,status,status_note,item_type,verification_required,total_count,on_hand,consignment_count,low_level,target_level,high_level,id1,external_id1,description1,mfg_part_url,vendor_part_url,recommended_stock_no,unit_of_measure,manufacturer_id,manufacturer_model,manufacturer_name,category,msrp,upc,catalog_item_picture_id,inspection_interval,default_item_type,created_at1,updated_at1,deleted_at1,picture_id,search_string,picture,mfg_name,display_name,updated_at2"
                    FillTextSearch(dgvList, dtItems, , , sHideColumns)
                End If
            Else
                ' With no matches, both views are hidden and the item scan picture is fitted back
                ' into its panel before the message appears.
                imgSearch.Visible = False
                dgvList.Visible = False
                picReadyToScanItems.Show()
                fitPicToPanel(pnlReadyToScanItems, picReadyToScanItems, SIZE_PIC_ITEM)
                ShowError("No Matches Found For" & vbNewLine & sFilter)
            End If

        Else
            ShowError(sErr)
        End If
    End Sub

    ''' <summary>
    ''' Encodes the bitmap as JPEG bytes and then disposes it, so the caller must not use the bitmap
    ''' afterwards. Each access to My.Resources.NO_PIC builds a new Bitmap, so disposing it here
    ''' does not affect later rows.
    ''' </summary>
    Private Function BmpToBytes_MemStream(ByVal bmp As Bitmap) As Byte()
        Dim ms As New MemoryStream()
        ' Save to memory using the Jpeg format
        bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
        ' read to end
        Dim bmpBytes As Byte() = ms.ToArray()
        bmp.Dispose()
        ms.Close()
        Return bmpBytes
    End Function

    ''' <summary>
    ''' Builds one grid column per table column and adds each row as strings. sHideColumns is split
    ''' on commas with no trimming, so a name is hidden only on an exact, case-sensitive match. The
    ''' default hides "id" and "ID".
    ''' </summary>
    Private Sub FillTextSearch(dgv As DataGridView, dt As DataTable, Optional bClearRows As Boolean = True, Optional bClearCols As Boolean = True, Optional sHideColumns As String = "id,ID")
        Dim rowsSearchResult As DataRowCollection = dt.Rows
        Dim iRowCount As Integer
        Dim iRowIndex As Integer
        Dim iColIndex As Integer
        Dim iColCount As Integer
        Dim lHiddenCols As New List(Of String)(sHideColumns.Split(","))
        'clear existing content
        If bClearRows Then dgv.Rows.Clear()
        ' Setting ColumnCount below resizes the column set even when bClearCols is False, so
        ' existing columns are reused and renamed.
        If bClearCols Then dgv.Columns.Clear()

        dgv.BringToFront()
        dgv.Show()

        ' These exits come after the clear and Show, so an empty table leaves an empty grid on
        ' screen.
        If rowsSearchResult Is Nothing Then Exit Sub

        iRowCount = rowsSearchResult.Count
        If iRowCount = 0 Then Exit Sub

        iColCount = rowsSearchResult(0).Table.Columns.Count
        If iColCount < 1 Then Exit Sub

        'create columns
        dgv.ColumnCount = iColCount
        dgv.ColumnHeadersVisible = True
        dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

        For iColIndex = 0 To iColCount - 1
            Dim sColumnName As String = rowsSearchResult(0).Table.Columns(iColIndex).ColumnName
            dgv.Columns(iColIndex).Name = sColumnName
            ' With equal FillWeight on every column, the width is shared evenly among the visible
            ' columns.
            dgv.Columns(iColIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgv.Columns(iColIndex).FillWeight = 100
            If lHiddenCols.Contains(sColumnName) Then
                dgv.Columns(iColIndex).Visible = False
            End If
        Next

        'Fill Rows
        For iRowIndex = 0 To iRowCount - 1
            ' Each row has its own Try, so one bad row shows a message and the remaining rows
            ' still load.
            Try
                Dim dataStringArray(iColCount - 1) As String
                For iColIndex = 0 To iColCount - 1
                    ' The grid stores only text, so the handlers convert the "id" cell string back
                    ' to Integer when they assign it.
                    dataStringArray(iColIndex) = NullToString(rowsSearchResult(iRowIndex)(iColIndex), "")
                Next
                dgv.Rows.Add(dataStringArray)
            Catch ex As Exception
                MsgBox("FillDataGridView Error:" & ex.Message)
            End Try
        Next

    End Sub
    ''' <summary>
    ''' The loop reads the fixed columns "id", "search_string", "display_name" and "picture". Five
    ''' or more rows give a 2×4 layout; fewer rows give one row with one column per result, with at
    ''' least one column. For example, 3 rows give 1×3.
    ''' </summary>
    Private Sub FillImageSearch(ByRef ilc As ctlImageList, ByRef dt As DataTable, Optional sDisplay As String = "display_name", Optional sPicture As String = "picture", Optional sID As String = "id", Optional sSearch As String = "search_string")
        Try
            ilc.ResetControl()
            Dim iRowCount As Integer

            iRowCount = dt.Rows.Count
            If iRowCount >= 5 Then
                ilc.Rows = 2
                ilc.Columns = 4
            Else
                ilc.Rows = 1
                ilc.Columns = Math.Max(iRowCount, 1)
            End If

            For iRowIndex = 0 To iRowCount - 1
                Dim dr As DataRow = dt.Rows(iRowIndex)
                ' Rows without a picture get the NO_PIC resource encoded as JPEG, so every item
                ' has image bytes.
                If Not IsDBNull(dr("picture")) Then
                    ilc.AddItem(NullToInteger(dr("id")), NullToString(dr("search_string")), NullToString(dr("display_name")), dr("picture"))
                Else
                    ilc.AddItem(NullToInteger(dr("id")), NullToString(dr("search_string")), NullToString(dr("display_name")), BmpToBytes_MemStream(My.Resources.NO_PIC))
                End If
            Next

            ' Clearing Filter and refreshing shows every added item. Styling is applied only when
            ' there are items; otherwise the control is reset again.
            If iRowCount > 0 Then
                ilc.Filter = ""
                ilc.UpdateFilteredImages()
                ilc.BorderColor = Color.Black
                ilc.BorderThickness = 4
                ilc.BackColor = Color.Gray
                ilc.TextHeight = 45
            Else
                ilc.ResetControl()
            End If


        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

#Region "Query Results Events"
    Private Sub dgvList_DoubleClick(sender As Object, e As EventArgs) Handles dgvList.DoubleClick

        If dgvList.RowCount < 1 Then Exit Sub
        Dim iCurrentRow As Integer = dgvList.CurrentRow.Index
        ' This relies on an "id" column existing. FillTextSearch creates a column for every table
        ' column and only hides it, so the column is still there.
        Dim iCurrentID As Integer = dgvList.Rows(iCurrentRow).Cells("id").Value

        ProcessEntry(iCurrentID)
    End Sub
    ''' <summary>
    ''' Enter uses the first fully selected row. If no row is selected, it uses the row of a single
    ''' selected cell. Several selected cells bring up a message, and with nothing usable the key
    ''' beeps.
    ''' </summary>
    Private Sub dgvList_KeyUp(sender As Object, e As KeyEventArgs) Handles dgvList.KeyUp
        Select Case e.KeyValue
            Case Keys.Enter
                Dim iCurrentID As Integer = -1

                If (dgvList.SelectedRows IsNot Nothing AndAlso dgvList.SelectedRows.Count > 0) Then
                    iCurrentID = dgvList.SelectedRows(0).Cells("id").Value
                End If

                If (iCurrentID = -1 AndAlso dgvList.SelectedCells IsNot Nothing) Then
                    If dgvList.SelectedCells.Count > 1 Then
                        MsgBox("Please Select One Item")
                    ElseIf dgvList.SelectedCells.Count = 1 Then
                        iCurrentID = dgvList.Rows(dgvList.SelectedCells(0).RowIndex).Cells("id").Value
                    End If
                End If

                If iCurrentID <> -1 Then
                    ProcessEntry(iCurrentID)
                    e.Handled = True
                Else
                    Beep()
                End If

            Case Keys.Escape
                txtInput.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Enter processes only the first selected id even when several are selected, while a
    ''' double-click requires exactly one.
    ''' </summary>
    Private Sub imgSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles imgSearch.KeyUp
        Select Case e.KeyValue
            Case Keys.Enter
                If imgSearch.SelectedIDs.Length > 0 Then
                    ProcessEntry(imgSearch.SelectedIDs(0))
                    e.Handled = True
                End If
            Case Keys.Escape
                txtInput.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub imgSearch_DoubleClick(sender As Object, e As EventArgs) Handles imgSearch.DoubleClick
        If imgSearch.SelectedIDs.Length <> 1 Then
            MsgBox("Only One Selection Allowed!")
        Else
            ProcessEntry(imgSearch.SelectedIDs(0))
        End If
    End Sub
    ''' <summary>
    ''' Pressing Left while only the first image is selected clears the selection and moves focus
    ''' back to txtInput. Invalidate repaints the list so the highlight disappears.
    ''' </summary>
    Private Sub imgSearch_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles imgSearch.PreviewKeyDown
        If e.KeyCode = Keys.Left Then
            Dim aiImgs() As Integer
            aiImgs = imgSearch.SelectedIndices
            If aiImgs.Length = 1 AndAlso aiImgs(0) = 0 Then
                imgSearch.ClearSelection()
                txtInput.Focus()
                imgSearch.Invalidate()
            End If
        End If
    End Sub
#End Region

#Region "Helper Functions"
    ''' <summary>
    ''' Walks the control tree depth-first, recolouring children before checking the control itself,
    ''' and changes every control whose Tag equals sTagString. obj is Object, so its Controls
    ''' property is bound late.
    ''' </summary>
    Public Sub ChangeControlColor(obj As Object, sTagString As String, CtlColorProperty As CONTROL_COLOR_PROPERTY, cColor As Color)

        For Each ctl As Control In obj.Controls

            If ctl.Controls.Count > 0 Then
                ChangeControlColor(ctl, sTagString, CtlColorProperty, cColor)
            End If

            If ctl.Tag = sTagString Then
                ' A CustomPanel is set through a typed reference, so the BackColor and ForeColor
                ' members bound are the ones visible on CustomPanel.
                If TypeOf ctl Is CustomPanel Then
                    Dim pnlControl As CustomPanel = ctl
                    Select Case CtlColorProperty
                        Case CONTROL_COLOR_PROPERTY.BACKCOLOR
                            pnlControl.BackColor = cColor
                        Case CONTROL_COLOR_PROPERTY.FORECOLOR
                            pnlControl.ForeColor = cColor
                    End Select
                Else
                    Select Case CtlColorProperty
                        Case CONTROL_COLOR_PROPERTY.BACKCOLOR
                            ctl.BackColor = cColor
                        Case CONTROL_COLOR_PROPERTY.FORECOLOR
                            ctl.ForeColor = cColor
                    End Select

                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Example: a 400×200 panel (aspect 2) with a 100×100 base (aspect 1) has a ratio of at least
    ''' 1, so the picture is fitted by height: 180×180 at top 10, left 110. A 100×300 panel instead
    ''' fits by width: 90×90 at top 105, left 5.
    ''' </summary>
    Public Sub fitPicToPanel(pnl As Panel, pic As PictureBox, sizeBase As Size, Optional fitPercentage As Integer = 90)
        'Properly fits the image to the panel, respecting aspect ratio
        'Use the sizeBase to get aspect ratio

        Dim wPnl As Integer = pnl.Width
        Dim hPnl As Integer = pnl.Height
        Dim wPic As Integer
        Dim hPic As Integer
        ' Using / on Integers gives a Double, so the aspect ratios are not truncated. Assigning
        ' the results to Integer rounds them.
        Dim aspectPnl As Double = wPnl / hPnl
        Dim aspectPic As Double = sizeBase.Width / sizeBase.Height

        If pnl.Visible = False Then pnl.Visible = True
        If pic.Visible = False Then pic.Visible = True

        If aspectPnl / aspectPic < 1 Then
            'fit by width
            wPic = (fitPercentage / 100) * wPnl
            hPic = wPic / aspectPic
        Else
            'fit by height
            hPic = (fitPercentage / 100) * hPnl
            wPic = hPic * aspectPic
        End If
        Dim top As Integer = (hPnl - hPic) / 2
        Dim left As Integer = (wPnl - wPic) / 2

        ' Parenting the picture to the panel makes its Top and Left relative to the panel.
        pic.Parent = pnl
        pic.BringToFront()
        pic.Top = top
        pic.Left = left
        pic.Height = hPic
        pic.Width = wPic
    End Sub

    ''' <summary>
    ''' Each call plays a stock Windows sound file from a fixed path. Audio.Play defaults to
    ''' background mode, so it returns at once.
    ''' </summary>
    Public Sub BeepOkay()
        My.Computer.Audio.Play("c:\Windows\Media\ding.wav")
    End Sub
    Public Sub BeepError()
        My.Computer.Audio.Play("c:\Windows\Media\chord.wav")
    End Sub
    Public Sub BeepChange()
        My.Computer.Audio.Play("c:\Windows\Media\notify.wav")
    End Sub
    ''' <summary>
    ''' Standard dynamic-programming edit distance, case-sensitive, so "Drill" against "drill"
    ''' scores 1. For example, "kitten" against "sitting" gives 3. If either string is empty, the
    ''' result is the other string's length.
    ''' </summary>
    Private Function LevenshteinDistance(ByVal s As String, ByVal t As String) As Integer

        Dim n As Integer = s.Length
        Dim m As Integer = t.Length
        ' VB array bounds are upper indices, so d has one spare row and column. Only indices 0..n
        ' and 0..m are used.
        Dim d(n + 1, m + 1) As Integer

        ' Step 1
        If n = 0 Then Return m
        If m = 0 Then Return n

        ' Step 2
        For i As Integer = 0 To n
            ' The first column holds the cost of deleting the first i characters of s, and the
            ' first row holds the cost of inserting the first j characters of t.
            d(i, 0) = i
        Next
        For j As Integer = 0 To m
            d(0, j) = j
        Next

        ' Step 3
        For i As Integer = 1 To n

            ' Step 4
            For j As Integer = 1 To m

                ' Step 5
                Dim cost As Integer = If((t.Chars(j - 1) = s.Chars(i - 1)), 0, 1)

                ' Step 6
                d(i, j) = Math.Min(Math.Min(d(i - 1, j) + 1, d(i, j - 1) + 1), d(i - 1, j - 1) + cost)
            Next j
        Next i

        ' Step 7

        Return d(n, m)
    End Function
#End Region

End Class
