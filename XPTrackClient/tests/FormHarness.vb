Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports XPTrackClient

''' <summary>
''' frmCheckout as the program joins it (sync client stand-in, client database from the test's
''' App.config), started fresh for each test, with a small stock room in its database.
''' </summary>
Public Module FormHarness

    Public ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly ConnString As String = "Data Source=" & Path.Combine(BaseDir, "XPTrackClient.Tests.db") & ";Version=3"
    Public ReadOnly ServerFolder As String = Path.Combine(BaseDir, "SyncServer")

    ' Zones, the employees and the items of the stock room that Seed writes.
    Public Const ZONE_MAIN As Integer = 1, ZONE_ANNEX As Integer = 2
    Public Const USER_JOHN As Integer = 1, USER_JANE As Integer = 2
    Public Const ITEM_DRILL As Integer = 1, ITEM_GLOVES As Integer = 2, ITEM_TAPE As Integer = 3, ITEM_SAW As Integer = 4

    ''' <summary>A fresh database, settings and sync folder, then the form shown as the program shows it.</summary>
    Public Function StartForm(Optional bSeed As Boolean = True) As frmCheckout
        File.Delete(Path.Combine(BaseDir, "XPTrackClient.Tests.db"))
        File.Delete(Path.Combine(BaseDir, "XPTrackClient.Tests.sync.txt"))
        If Directory.Exists(ServerFolder) Then Directory.Delete(ServerFolder, True)
        ' Mono's Reset resets My.Settings only once they have been read.
        Dim szRead As Drawing.Size = XPTrackClient.My.MySettings.Default.FormSize
        XPTrackClient.My.MySettings.Default.Reset()
        Dim f As New frmCheckout()
        f.Show()
        Application.DoEvents()
        If bSeed Then Seed()
        Return f
    End Function

    Public Sub Seed()
        Dim bPic As Byte() = PngBytes(Color.Red)
        InsertRow(ConnString, "zones", "id", ZONE_MAIN, "name", "Main Room")
        InsertRow(ConnString, "zones", "id", ZONE_ANNEX, "name", "Annex")
        InsertRow(ConnString, "zones", "id", 3, "name", "Main Yard")
        InsertRow(ConnString, "users", "id", USER_JOHN, "first_name", "John", "last_name", "Smith")
        InsertRow(ConnString, "users", "id", USER_JANE, "first_name", "Jane", "last_name", "Smithers")
        InsertRow(ConnString, "badges", "user_id", USER_JOHN, "badge_no", "1001")
        InsertRow(ConnString, "badges", "user_id", USER_JANE, "badge_no", "1002")
        InsertRow(ConnString, "users_pictures", "user_id", USER_JOHN, "picture", bPic)
        InsertRow(ConnString, "catalog_items", "id", 1, "description", "Cordless Drill")
        InsertRow(ConnString, "items", "id", ITEM_DRILL, "stock_no", "D-100", "serial_number", "SN-555", "description", "Drill", "item_type", 0, "catalog_item_id", 1)
        InsertRow(ConnString, "items", "id", ITEM_GLOVES, "stock_no", "G-200", "description", "Gloves", "item_type", 1)
        InsertRow(ConnString, "items", "id", ITEM_TAPE, "stock_no", "T-300", "description", "Tape", "item_type", 2)
        InsertRow(ConnString, "items", "id", ITEM_SAW, "stock_no", "S-400", "serial_number", "SN-777", "description", "Saw", "item_type", 0)
        InsertRow(ConnString, "items_pictures", "item_id", ITEM_DRILL, "picture", bPic)
        InsertRow(ConnString, "items_zones", "item_id", ITEM_DRILL, "zone_id", ZONE_MAIN, "on_hand", 1, "total_count", 1)
        InsertRow(ConnString, "items_zones", "item_id", ITEM_GLOVES, "zone_id", ZONE_MAIN, "on_hand", 10, "total_count", 10)
        InsertRow(ConnString, "items_zones", "item_id", ITEM_TAPE, "zone_id", ZONE_MAIN, "on_hand", 10, "total_count", 10)
        InsertRow(ConnString, "items_zones", "item_id", ITEM_SAW, "zone_id", ZONE_ANNEX, "on_hand", 1, "total_count", 1)
    End Sub

    Public Function PngBytes(cColor As Color) As Byte()
        Using bmp As New Bitmap(40, 30), g As Graphics = Graphics.FromImage(bmp), ms As New MemoryStream()
            g.Clear(cColor)
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>Pumps the message loop until the condition holds (the live search runs on a timer).</summary>
    Public Sub WaitFor(cond As Func(Of Boolean))
        Dim dtEnd As Date = Date.Now.AddSeconds(5)
        Do Until cond() OrElse Date.Now > dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(cond(), "timed out")
    End Sub

    ''' <summary>StartForm, then the texts scanned one by one.</summary>
    Public Function StartWith(ParamArray aScans() As String) As frmCheckout
        Dim f = StartForm()
        For Each s In aScans
            Scan(f, s)
        Next
        Return f
    End Function

    ''' <summary>Types the text into txtInput and presses Enter, as a scanner does.</summary>
    Public Sub Scan(f As frmCheckout, sText As String)
        f.txtInput.Text = sText
        PressKey(f, Keys.Enter)
    End Sub

    Public Sub PressKey(f As frmCheckout, key As Keys)
        CallPrivate(f, "txtInput_KeyDown", f.txtInput, New KeyEventArgs(key))
        Application.DoEvents()
    End Sub

    Public Function CallPrivate(o As Object, sName As String, ParamArray aArgs() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(o, aArgs)
    End Function

    Public Function GetPrivate(o As Object, sName As String) As Object
        Return o.GetType().GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Public Sub SetPrivate(o As Object, sName As String, oValue As Object)
        o.GetType().GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o, oValue)
    End Sub

    ''' <summary>Runs the action and answers each message box it opens; returns the boxes' texts.</summary>
    Public Function AnswerMessageBoxes(answer As DialogResult, action As Action) As List(Of String)
        Dim lTexts As New List(Of String)
        Dim tmr As New Timer() With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If frm.GetType().Name = "MessageBoxForm" AndAlso frm.Visible Then
                                         lTexts.Add(CStr(GetPrivate(frm, "msgbox_text")))
                                         frm.DialogResult = answer
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            action()
        Finally
            tmr.Dispose()
        End Try
        Return lTexts
    End Function

    ''' <summary>The first value of the query on the test's client database.</summary>
    Public Function QueryValue(sSQL As String) As Object
        Using conn As New Mono.Data.Sqlite.SqliteConnection(ConnString), cmd As New Mono.Data.Sqlite.SqliteCommand(sSQL, conn)
            conn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The grid's rows as "qty stock type" lines.</summary>
    Public Function GridRows(f As frmCheckout) As String()
        Return f.dgvItems.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Format("{0} {1} {2}", r.Cells(0).Value, r.Cells(1).Value, r.Cells(5).Value)).ToArray()
    End Function

    ''' <summary>Closes the form and starts the program again on the same database and settings.</summary>
    Public Function RestartForm(f As frmCheckout) As frmCheckout
        CloseForm(f)
        Dim f2 As New frmCheckout()
        f2.Show()
        Application.DoEvents()
        Return f2
    End Function

    Public Sub CloseForm(f As frmCheckout)
        f.Close()
        f.Dispose()
        Application.DoEvents()
    End Sub

End Module
