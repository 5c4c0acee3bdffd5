Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports XPTrackClient
Imports PStep = XPTrackClient.frmCheckout.PROCESS_STEP

''' <summary>Jobs X13-X17 (Sync Setup, sync, About, window layout, Database Setup) through frmCheckout as the program joins it.</summary>
Public Class SyncAndScreensTests

    ''' <summary>Runs the action; a timer fills the text boxes ("Name=value") of the modal dialog named sForm and closes it with the answer.</summary>
    Private Shared Function AnswerDialog(sForm As String, answer As DialogResult, action As Action, ParamArray aValues() As String) As Boolean
        Dim bAnswered As Boolean = False
        ' A Windows Forms timer is used because its Tick is raised by the message loop that the
        ' modal dialog runs, on the thread that owns the dialog. The Using block disposes it once
        ' action returns, so it stops ticking before later tests.
        Using tmr As New System.Windows.Forms.Timer() With {.Interval = 50}
            AddHandler tmr.Tick, Sub()
                                     ' The open forms are copied with ToList, so the loop does not
                                     ' walk the live collection while a form is being closed.
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         ' bAnswered stops a dialog that is still visible on a
                                         ' later tick from being filled and answered a second
                                         ' time.
                                         If frm.Name = sForm AndAlso frm.Visible AndAlso Not bAnswered Then
                                             For Each s In aValues
                                                 ' Each value is split at its first "=", so
                                                 ' "Connection=Data Source=x;Version=3" puts "Data
                                                 ' Source=x;Version=3" into the control named
                                                 ' Connection. Controls(name) searches only the
                                                 ' form's direct children.
                                                 frm.Controls(s.Substring(0, s.IndexOf("="c))).Text = s.Substring(s.IndexOf("="c) + 1)
                                             Next
                                             bAnswered = True
                                             ' Setting DialogResult on a form shown with
                                             ' ShowDialog ends that call with this value, which
                                             ' lets action return.
                                             frm.DialogResult = answer
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            action()
        End Using
        ' The result is False when no form named sForm became visible before action returned.
        Return bAnswered
    End Function

    Private Shared Function SyncFile() As String
        ' The file is read again on each call, so every assertion sees the latest save of the
        ' settings' key=value lines.
        Return File.ReadAllText(Path.Combine(BaseDir, "XPTrackClient.Tests.sync.txt"))
    End Function

    <Fact> Public Sub X13_SyncSetup_AChangeIsKeptAndTheZoneIsAskedForAgain()
        Dim f = StartForm()
        Scan(f, "Main Room")
        Assert.Contains("Zone=1", SyncFile())
        ' The dialog's ReaderName box gets "Counter 9" and is accepted. The test expects this
        ' change to clear the zone and change the window title.
        Assert.True(AnswerDialog("frmSyncSetup", DialogResult.OK, Sub() f.mnuSettings.PerformClick(), "ReaderName=Counter 9"))

        Assert.Contains("ReaderName=Counter 9", SyncFile())
        ' -1 is also what cClientSettings.Zone returns when no zone is stored, so the form is
        ' expected to ask for a zone again.
        Assert.Contains("Zone=-1", SyncFile())
        Assert.Equal("XPTrack Checkout Client - Counter 9", f.Text)
        Assert.Equal("SET ZONE", f.lblCurrentZone.Text)
        Assert.Equal(PStep.SETTING_ZONE, GetPrivate(f, "m_processStep"))
        Scan(f, "Annex")
        Assert.Equal("Annex", f.lblCurrentZone.Text)
        CloseForm(f)
    End Sub

    <Fact> Public Sub SyncSetup_WithoutACredential_SaysSoAndCloses()
        Dim f = StartForm(False)
        ' "Credential=" empties the credential box. Exactly one message box is expected after the
        ' dialog closes, and the form is expected to close itself.
        Dim lTexts = AnswerMessageBoxes(DialogResult.OK, Sub() AnswerDialog("frmSyncSetup", DialogResult.OK, Sub() f.mnuSettings.PerformClick(), "Credential="))
        Assert.Equal("Checkout Client is not connected to a server.  Exiting Application", Assert.Single(lTexts))
        Assert.True(f.IsDisposed)
    End Sub

    ''' <summary>A pass of the queue thread runs on a worker thread as the sync client's does; Sync Now runs one at once.</summary>
    <Fact> Public Sub X14_Sync_TheBadgeCountsWhatWaitsSyncNowDeliversAndTheIconTogglesTheLog()
        Dim f = StartWith("Main Room", "1001", "G-200", "go")
        ' Without the server folder, SyncNow's connected check is False, so the pass delivers
        ' nothing and only counts the one waiting request.
        Directory.Delete(ServerFolder, True)
        ' Clearing the image lets the later NotNull check show that the disconnected event set
        ' one.
        f.pbConnected.Image = Nothing
        ' SyncNow runs on another thread, so its events are raised off the UI thread as they are
        ' from the queue thread. Join waits for the pass, and DoEvents then lets the UI thread
        ' handle any messages that were posted.
        Dim thread As New Thread(Sub() CallByName(GetPrivate(f, "m_RalvariaSync"), "SyncNow", CallType.Method))
        thread.Start()
        thread.Join()
        Application.DoEvents()
        Assert.True(f.numOval.Visible)
        Assert.Equal(1, f.numOval.Number)
        ' Bounds is in the coordinates of numOval's parent, while ClientRectangle starts at (0,0).
        ' The check therefore holds only with numOval placed directly in cpnlMode.
        Assert.True(f.cpnlMode.ClientRectangle.Contains(f.numOval.Bounds), f.numOval.Bounds.ToString())
        Assert.NotNull(f.pbConnected.Image)

        ' With the folder back, the next pass counts as connected, provided the settings still
        ' hold a credential and a reader ID.
        Directory.CreateDirectory(ServerFolder)
        f.SyncNowToolStripMenuItem.PerformClick()
        Assert.False(f.numOval.Visible)
        Assert.Equal(0L, QueryValue("SELECT COUNT(*) FROM sync_queue WHERE sent_at IS NULL"))
        Dim sSent As String = File.ReadAllText(Assert.Single(Directory.GetFiles(ServerFolder)))
        Assert.Contains("type=check_out", sSent)
        ' Deliver writes the request's body after its own header lines. The ids here are the ones
        ' the checkout done by StartWith is expected to queue.
        Assert.Contains("item_ids=2" & vbLf & "quantities=1" & vbLf & "entity_type=user" & vbLf & "entity_id=1", sSent)

        ' OnDoubleClick is protected, so it is invoked through reflection to raise DoubleClick
        ' without a mouse. The first call shows the window named frmSyncLog, and the second hides
        ' it, as ToggleSyncLog's two branches do.
        Dim onDoubleClick As MethodInfo = GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        onDoubleClick.Invoke(f.pbConnected, {EventArgs.Empty})
        Dim frmLog As Form = Application.OpenForms.Cast(Of Form)().Single(Function(frm) frm.Name = "frmSyncLog")
        Assert.True(frmLog.Visible)
        ' The log window holds a single TextBox, so Controls(0) is that TextBox. "Sent " is the
        ' line Deliver logs for each file.
        Assert.Contains("Sent ", frmLog.Controls(0).Text)
        onDoubleClick.Invoke(f.pbConnected, {EventArgs.Empty})
        Assert.False(frmLog.Visible)
        ' Hiding the window leaves it open, so it is closed here to keep it out of
        ' Application.OpenForms for later tests.
        frmLog.Close()
        CloseForm(f)
    End Sub

    <Fact> Public Sub X15_About_ShowsTheVersionTheYearAndTheDatabase()
        Dim f = StartForm(False)
        f.AboutToolStripMenuItem.PerformClick()
        Application.DoEvents()
        Dim frm As frmAbout = Application.OpenForms.OfType(Of frmAbout)().Single()
        Dim v As Version = GetType(frmCheckout).Assembly.GetName().Version
        Assert.Equal(String.Format("Version {0}.{1}.{2}", v.Major, v.Minor, v.Build), frm.lblVersion.Text)
        Assert.StartsWith(Date.Now.Year & " ", frm.lblCopyright.Text)
        ' Only the Data Source part of the connection string is expected, without ";Version=3".
        Assert.Equal("Database: Data Source=" & Path.Combine(BaseDir, "XPTrackClient.Tests.db"), frm.lblDatabase.Text)
        frm.OKButton.PerformClick()
        Application.DoEvents()
        Assert.Empty(Application.OpenForms.OfType(Of frmAbout)())
        CloseForm(f)
    End Sub

    ''' <summary>Xvfb has no window manager to maximize the window, so the maximized state is read back from the settings.</summary>
    <Fact> Public Sub X16_WindowSizeLocationAndState_KeptAcrossARestart()
        Dim f = StartForm(False)
        f.Location = New Point(120, 90)
        f.Size = New Size(900, 700)
        ' Calling OnResizeEnd directly takes the place of the end of a user's drag, which is
        ' expected to store the location and size.
        CallPrivate(f, "OnResizeEnd", EventArgs.Empty)
        ' &H112 is WM_SYSCOMMAND and &HF030 is SC_MAXIMIZE, so the form receives the message the
        ' system menu sends to maximize it.
        CallPrivate(f, "WndProc", Message.Create(f.Handle, &H112, New IntPtr(&HF030), IntPtr.Zero))
        Assert.True(f.tmrMaximize.Enabled)

        ' Reload discards the values held in memory, so the restarted form sees only what was
        ' saved.
        XPTrackClient.My.MySettings.Default.Reload()
        f = RestartForm(f)
        Assert.Equal(New Point(120, 90), f.Location)
        Assert.Equal(New Size(900, 700), f.Size)
        Assert.Equal(FormWindowState.Maximized, CType(XPTrackClient.My.MySettings.Default.FormState, FormWindowState))
        CloseForm(f)
        ' Reset returns the settings to their defaults, so later tests start from the default
        ' window layout.
        XPTrackClient.My.MySettings.Default.Reset()
    End Sub

    <Fact> Public Sub X17_DatabaseSetup_ChangesTheConnectionTheNextStartUses()
        Dim sConfig As String = Path.Combine(BaseDir, "XPTrackClient.Tests.dll.config")
        ' The config is kept here so the Finally block can put it back after the dialog's change.
        Dim sSaved As String = File.ReadAllText(sConfig)
        Dim sOther As String = Path.Combine(BaseDir, "XPTrackClient.Tests.other.db")
        Try
            Dim f = StartForm(False)
            ' The handler is called directly. The Connection box gets the other database file with
            ' ";Version=3".
            Assert.True(AnswerDialog("frmDatabaseSetup", DialogResult.OK, Sub() CallPrivate(f, "miChangeDatabase_Click", f.miChangeDatabase, EventArgs.Empty), "Connection=Data Source=" & sOther & ";Version=3"))
            ' The running form keeps showing the old database; the new one is expected only after
            ' a restart.
            Assert.Equal("Data Source=" & Path.Combine(BaseDir, "XPTrackClient.Tests.db"), f.tslblDatabase.Text)
            f = RestartForm(f)
            Assert.Equal("Data Source=" & sOther, f.tslblDatabase.Text)
            ' Opening an SQLite connection creates a missing file, and Initialize then builds the
            ' tables from the schema.
            Assert.True(File.Exists(sOther))
            CloseForm(f)
        Finally
            ' The config is restored and the other database is deleted even when an assertion
            ' fails, so later tests open the usual database.
            File.WriteAllText(sConfig, sSaved)
            File.Delete(sOther)
        End Try
    End Sub

End Class
