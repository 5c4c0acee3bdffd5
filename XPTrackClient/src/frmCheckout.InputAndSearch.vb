' Handles the checkout form's search bar: typed text, Enter-key commands and XPRESS scan codes.
' Each keystroke sets m_bKeyPressedInSearchBox and starts tmrFilterItems. The tick handler waits
' until a whole tick passes with no new keystroke, then filters users, zones or items depending on
' m_processStep. User and item searches query the database through the SQL_FIND_* builders and
' narrow the rows with GetBestResults before filling either the image view or the grid, chosen by
' mnuUseImages. XPRESS codes change the quantity box or the operation mode, or finish the
' transaction, and m_boolXPTQTYAppendNext carries over between calls so that successive digit
' codes build multi-digit quantities.
Option Explicit On
Imports System.Threading
Imports Ralvaria.Utilities
Imports Ralvaria.Controls
Imports System.Data.SqlClient

Partial Public Class frmCheckout
    Inherits System.Windows.Forms.Form

#Region "Event Functions"
    ''' <summary>
    ''' Process XPress code detection for XPRESS Codes while in Check In/Out operational mode
    ''' </summary>
    ''' <param name="strInput">String entered into the search bar</param>
    ''' <param name="sSignatureTimeStamp">Timestamp of the signature if any to validate </param>
    ''' <remarks>
    ''' If user enters an Invalid XPRESS Code an error is shown and the current mode is not altered. else for valid XPress Codes:
    ''' <list type="bullet">
    ''' <term>XPTQTY0 - XPTQTY9 : Sets the quantity, or appends the digit if the previous code was a quantity code.</term>
    ''' <term>XPTCQTY : Resets the quantity to 1.</term>
    ''' <term>XPTPROC : Will process the current transaction if it can be finished.</term>
    ''' <term>XPTCQUE, XPTMOIN, XPTMOUT, XPTMUNQ : Clear the queue or switch the operation mode.</term>
    ''' </list>
    ''' </remarks>
    Private Sub XPTCodeActions(ByVal strInput As String, Optional ByVal sSignatureTimeStamp As String = "")
        ' Holds the text this call adds to or puts in the quantity box; codes that set no digit
        ' leave it empty.
        Dim sQty As String = ""

        ' Unique check-in mode accepts only the clear and mode-switch codes. Any other code is
        ' reported and also stops digit appending.
        If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS Then
            Select Case UCase(strInput)
                Case "XPTCQUE" : resetFormToStart(False)
                Case "XPTMOIN"
                    If m_modeCurrent = ACTIVITY_TYPES.CHECK_IN Then
                        m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS
                    Else
                        m_modeCurrent = ACTIVITY_TYPES.CHECK_IN
                    End If
                    SetDisplayForOperationMode()
                Case "XPTMOUT" : m_modeCurrent = ACTIVITY_TYPES.CHECK_OUT : SetDisplayForOperationMode()
                Case "XPTMUNQ" : m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS : SetDisplayForOperationMode()
                Case Else
                    ShowError("UNIQUE CHECK IN MODE DOES NOT SUPPORT THIS XPRESS CODE", Nothing)
                    m_boolXPTQTYAppendNext = False
            End Select
        ElseIf m_modeCurrent = ACTIVITY_TYPES.CHECK_IN Or m_modeCurrent = ACTIVITY_TYPES.CHECK_OUT Then
            ' Cleared by the codes that must leave the quantity box alone: finish, wrong-mode
            ' codes and unrecognized codes.
            Dim bUpdateQuantity As Boolean = True

            Select Case UCase(strInput)
                ' A zero that starts a quantity becomes 1, so the quantity never starts at zero;
                ' after another digit it is appended. Example: XPTQTY2 then XPTQTY0 gives "20",
                ' while XPTQTY0 on its own gives "1".
                Case "XPTQTY0"
                    If m_boolXPTQTYAppendNext Then
                        sQty = "0"
                    Else
                        sQty = "1"
                    End If
                Case "XPTQTY1" : sQty = "1"
                Case "XPTQTY2" : sQty = "2"
                Case "XPTQTY3" : sQty = "3"
                Case "XPTQTY4" : sQty = "4"
                Case "XPTQTY5" : sQty = "5"
                Case "XPTQTY6" : sQty = "6"
                Case "XPTQTY7" : sQty = "7"
                Case "XPTQTY8" : sQty = "8"
                Case "XPTQTY9" : sQty = "9"
                Case "XPTCQTY"
                    sQty = "1"
                    m_boolXPTQTYAppendNext = False
                ' The transaction is processed only while the Finish button is enabled, so the
                ' code is held to the same condition as the button.
                Case "XPTPROC"
                    m_boolXPTQTYAppendNext = False
                    If btnFinish.Enabled Then ProcessTransaction(False)
                    bUpdateQuantity = False
                Case "XPTCQUE" : resetFormToStart(True)
                Case "XPTMOIN" : m_modeCurrent = ACTIVITY_TYPES.CHECK_IN : SetDisplayForOperationMode()
                Case "XPTMOUT" : m_modeCurrent = ACTIVITY_TYPES.CHECK_OUT : SetDisplayForOperationMode()
                Case "XPTMUNQ" : m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS : SetDisplayForOperationMode()
                ' These quantity families are not accepted in check in/out mode; they are reported
                ' and change nothing.
                Case "XPTCQT0", "XPTPQT0", "XPTCQT1", "XPTPQT1", "XPTCQT2", "XPTPQT2", "XPTCQT3", "XPTPQT3", "XPTCQT4", "XPTPQT4",
                     "XPTCQT5", "XPTPQT5", "XPTCQT6", "XPTPQT6", "XPTCQT7", "XPTPQT7", "XPTCQT8", "XPTPQT8", "XPTCQT9", "XPTPQT9",
                     "XPTCCQT", "XPTCPQT"
                    ShowError("PLEASE USE ONLY THE CHECK IN/OUT CODES IN THIS MODE ", Nothing)
                    m_boolXPTQTYAppendNext = False
                    bUpdateQuantity = False
                Case Else
                    ShowError("THIS IS NOT A RECOGNIZED XPRESS CODE", Nothing)
                    m_boolXPTQTYAppendNext = False
                    bUpdateQuantity = False
            End Select

            ' When appending is on, the digit is concatenated; otherwise it replaces the box text.
            ' Example: XPTQTY1 followed by XPTQTY2 gives "1", then "12".
            If bUpdateQuantity Then
                If m_boolXPTQTYAppendNext Then
                    txtQuantity.Text = txtQuantity.Text & sQty
                Else
                    txtQuantity.Text = sQty
                End If

                ' Decides whether the next digit code appends. Digit codes turn appending on. A
                ' leading XPTQTY0 that produced "1" leaves it off, so the next digit replaces that
                ' 1 instead of turning it into "13".
                Select Case UCase(strInput)
                    Case "XPTCQUE", "XPTPROC", "XPTCQTY", "XPTMOUT", "XPTMOIN", "XPTMUNQ"
                        m_boolXPTQTYAppendNext = False
                    Case "XPTQTY0"
                        If txtQuantity.Text = "1" Then
                            m_boolXPTQTYAppendNext = False
                        Else
                            m_boolXPTQTYAppendNext = True
                        End If
                    Case Else
                        m_boolXPTQTYAppendNext = True
                End Select
            End If
        End If

        ' Runs for every code and mode. Emptying the box also runs the blank-text path of
        ' txtInput_TextChanged, which brings back the ready picture for the current step.
        txtInput.Text = ""
        txtInput.Focus()
    End Sub
    ''' <summary>
    ''' Debounces typing. The first tick after typing only sets bFilterTurn and clears the keystroke
    ''' flag. Each later tick filters only if no key arrived since the previous tick; otherwise it
    ''' clears the flag and waits again. A search therefore never runs on the first tick and only
    ''' runs after a whole interval without typing.
    ''' </summary>
    Private Sub tmrFilterItems_Tick(sender As Object, e As EventArgs) Handles tmrFilterItems.Tick
        ' Static, so its value survives between ticks; it is reset to False after each search.
        Static bFilterTurn As Boolean = False 'Used to stop the filtering when typing super fast
        Dim sFilter As String = txtInput.Text

        If bFilterTurn Then
            ' Empty text filters at once, so filterUsers can clear its view without waiting for
            ' typing to stop.
            If (m_bKeyPressedInSearchBox = False) Or (sFilter.Equals("")) Then
                m_bKeyPressedInSearchBox = False
                tmrFilterItems.Enabled = False
                bFilterTurn = False
                ' Any step other than getting a user or setting a zone searches items.
                If m_processStep = PROCESS_STEP.GETTING_USER Then
                    filterUsers(sFilter)
                ElseIf m_processStep = PROCESS_STEP.SETTING_ZONE Then
                    filterZones(sFilter)
                Else
                    filterItems(sFilter)
                End If
            Else
                m_bKeyPressedInSearchBox = False
            End If
        Else
            m_bKeyPressedInSearchBox = False
            bFilterTurn = True
        End If
    End Sub
    Private Sub txtInput_TextChanged(sender As Object, e As EventArgs) Handles txtInput.TextChanged
        ' Because of the Trim, text made only of spaces is treated as blank and starts no search.
        If txtInput.Text.Trim().Length > 0 Then
            m_bKeyPressedInSearchBox = True
            tmrFilterItems.Enabled = True
        Else
            ' Blank input hides whichever result view is in use. A ready picture is shown again
            ' only for the user and item steps; other steps show none.
            If mnuUseImages.Checked Then
                imgSearch.Hide()
            Else
                dgvList.Hide()
            End If
            picReadyToScanUsers.Hide()
            picReadyToScanItems.Hide()
            pnlReadyToScanItems.Hide()
            Select Case (m_processStep)
                Case PROCESS_STEP.GETTING_USER
                    picReadyToScanUsers.Show()
                    fitPicToPanel(cpnlDBView, picReadyToScanUsers, Me.SIZE_PIC_USER, 90)
                Case PROCESS_STEP.GETTING_ITEMS
                    picReadyToScanItems.Show()
                    pnlReadyToScanItems.Show()
                    fitPicToPanel(pnlReadyToScanItems, picReadyToScanItems, Me.SIZE_PIC_ITEM, 90)
            End Select

        End If
    End Sub
    Private Sub txtInput_KeyDown(sender As Object, e As KeyEventArgs) Handles txtInput.KeyDown
        ' Any key pressed in the box clears an error that is being shown.
        lblError.Hide()

        Select Case e.KeyValue
            Case Keys.Escape
                resetFormToStart(False)
                e.Handled = True
            Case Keys.Down
                If mnuUseImages.Checked Then
                    imgSearch.Focus()
                Else
                    dgvList.Focus()
                End If
                e.Handled = True
            Case Keys.Right
                ' Right leaves the box only when the caret is at the end of the text, so inside
                ' the text it still moves the caret.
                If txtInput.SelectionStart = txtInput.TextLength Then
                    If mnuUseImages.Checked Then
                        imgSearch.SelectFirstImage()
                        imgSearch.Focus()
                        imgSearch.Invalidate()
                    Else
                        dgvList.Focus()
                    End If

                    e.Handled = True
                End If
            Case Keys.Enter
                ' Commands are compared trimmed and in lower case, so " GO " matches "go". Any
                ' other text goes to ProcessEntry(-1).
                Dim sInput As String = txtInput.Text.Trim()

                If sInput <> "" Then
                    Select Case sInput.ToLower
                        Case "go"
                            ' Beeps when ProcessTransaction returns False.
                            If ProcessTransaction(False) = False Then BeepError()
                        Case "cl", "clear" : resetFormToStart(False)
                        Case "ci", "in" : m_modeCurrent = ACTIVITY_TYPES.CHECK_IN : SetDisplayForOperationMode()
                        Case "co", "out" : m_modeCurrent = ACTIVITY_TYPES.CHECK_OUT : SetDisplayForOperationMode()
                        Case "un", "unique" : m_modeCurrent = ACTIVITY_TYPES.CHECK_IN_UNIQUE_ITEMS : SetDisplayForOperationMode()
                        Case Else : ProcessEntry(-1)
                    End Select
                Else
                    BeepError()
                End If
                ' Enter is marked handled whether the input was blank or not.
                e.Handled = True

        End Select
    End Sub
#End Region
#Region "Subroutines and Functions"
    ''' <summary>
    ''' Zones are always shown in the grid, even when the image view is selected.
    ''' </summary>
    Private Sub filterZones(sFilter As String)
        Dim sErr As String = ""
        Dim sSQL As String = SQL_FIND_ZONES(sFilter, -1)
        Dim oDT As DataTable = m_db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
        ' The grid is shown and the ready pictures hidden before the result is checked, so a
        ' failed query leaves the grid visible beside the error.
        dgvList.Visible = True
        dgvList.BringToFront()
        picReadyToScanUsers.Visible = False
        picReadyToScanItems.Visible = False
        picReadyToSetZone.Visible = False
        pnlReadyToScanItems.Visible = False

        ' The id columns are hidden from the grid. A failed query shows its error instead.
        If oDT Is Nothing Then
            ShowError(sErr)
            Return
        End If
        FillTextSearch(dgvList, oDT, True, True, "id,ID")
    End Sub
    ''' <summary>
    ''' Find best users based on user input
    ''' </summary>
    ''' <param name="sFilter">Filter string from search bar</param>
    ''' <param name="sErr">Error message if any</param>
    ''' <returns>DataTable containing the best Users found from the search results</returns>
    Private Function FindBestUsers(ByVal sFilter As String, ByRef sErr As String) As DataTable
        ' Runs the full user query, then ranks the rows on first name, last name and badge number.
        ' sErr is passed by reference to both steps, so an error from either one reaches the
        ' caller.
        Dim sSQL As String = SQL_FIND_USERS(sFilter, -1, -1, "")
        Dim OriginalResults As DataTable = m_db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
        Dim lFields As New List(Of String) From {"first_name", "last_name", "badge_no_top"}

        Return GetBestResults(OriginalResults, sFilter, lFields, "display_name", 8, sErr)
    End Function
    ''' <summary>
    ''' Find best items based on user input
    ''' </summary>
    ''' <param name="sFilter">Filter string from search bar</param>
    ''' <param name="sErr">Error message if any</param>
    ''' <returns>DataTable containing the best Items found from the search results</returns>
    Private Function FindBestItems(ByVal sFilter As String, ByVal sWhere As String, ByRef sErr As String) As DataTable
        ' sWhere is passed through to the item SQL builder. The rows are then ranked on stock
        ' number, serial number and both descriptions.
        Dim sSQL As String = SQL_FIND_ITEMS(sFilter, -1, -1, True, sWhere, False)
        Dim OriginalResults As DataTable = m_db.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
        Dim lFields As New List(Of String) From {"stock_no", "serial_number", "item_description", "catalog_description"}

        Return GetBestResults(OriginalResults, sFilter, lFields, "display_name", 8, sErr)
    End Function

    ''' <summary>
    ''' Filter users and display user results based on search results
    ''' </summary>
    ''' <param name="sFilter">Filter text entered into search bar</param>
    Private Sub filterUsers(ByVal sFilter As String)
        Dim sErr As String = ""

        ' An empty filter clears the current view instead of querying. The timer reaches this case
        ' when the search text is emptied.
        If sFilter = "" Then
            If mnuUseImages.Checked Then
                imgSearch.ResetControl()
            Else
                dgvList.Rows.Clear()
            End If
        Else
            Dim oDT As DataTable = FindBestUsers(sFilter, sErr)

            If mnuUseImages.Checked Then
                imgSearch.Visible = True
            Else
                dgvList.Visible = True
            End If
            picReadyToScanUsers.Visible = False
            picReadyToScanItems.Visible = False
            pnlReadyToScanItems.Visible = False

            If oDT IsNot Nothing Then
                If oDT.Rows.Count > 0 Then
                    If mnuUseImages.Checked Then
                        ' The image view uses display_name, picture, id and search_string; the
                        ' grid hides those same columns along with the other id columns.
                        FillImageSearch(imgSearch, oDT, "display_name", "picture", "id", "search_string")
                    Else
                        Dim sFieldsToIgnore As String = "id,ID,userid,company_id,search_string,picture,picture_id,display_name"
                        FillTextSearch(dgvList, oDT, True, True, sFieldsToIgnore)
                    End If
                Else
                    ' No rows: both views are hidden, the user ready picture is shown again, and
                    ' the message repeats the text that found nothing.
                    imgSearch.Visible = False
                    dgvList.Visible = False
                    picReadyToScanUsers.Show()
                    fitPicToPanel(cpnlDBView, picReadyToScanUsers, Me.SIZE_PIC_USER, 90)
                    ShowError("No Matches Found For" & vbCrLf & sFilter, Nothing)
                End If
            Else
                ' A null table means the query or the ranking failed. Its message is shown while
                ' the result view stays visible.
                ShowError(sErr, Nothing)
            End If
        End If
    End Sub

#End Region
End Class
