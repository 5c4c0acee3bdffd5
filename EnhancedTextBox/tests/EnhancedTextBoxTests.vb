Imports System.Drawing
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports ETB = EnhancedTextBox

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The box sits on a shown form beside a plain TextBox that takes the focus away. Keys reach the
''' box as window messages through its own PreProcessMessage and WndProc.
''' </summary>
Public Class EnhancedTextBoxTests
    Implements IDisposable

    ''' <summary>
    ''' WndProc is protected on Control, so it is read by reflection. Invoking it on m_box runs the
    ''' box's own override.
    ''' </summary>
    Private Shared ReadOnly s_wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
    Private ReadOnly m_frm As New Form
    Private ReadOnly m_box As New ETB.EnhancedTextBox With {.Left = 20, .Top = 20, .Width = 100}
    Private ReadOnly m_other As New TextBox With {.Left = 20, .Top = 60}
    ''' <summary>
    ''' Every Err message is appended here, so an empty string means no error was raised since the
    ''' last reset.
    ''' </summary>
    Private m_sErr As String = ""

    Public Sub New()
        ' The invariant culture makes "." the decimal point for the decimal filter and rounding
        ' tests.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        m_frm.Controls.Add(m_box)
        m_frm.Controls.Add(m_other)
        AddHandler m_box.Err, Sub(s) m_sErr &= s
        ' Showing the form creates the handles. Focusing m_other makes every test start with the
        ' box unfocused.
        m_frm.Show()
        m_other.Focus()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releases Ctrl in case a paste test left it held. The key table is shared static state,
        ' so a held key would carry into the next test.
        HoldModifier(Keys.ControlKey, False)
        m_frm.Close()
        m_frm.Dispose()
    End Sub

    Private Sub Send(iMsg As Integer, iWParam As Integer)
        ' A True result from PreProcessMessage means the box consumed the key. Otherwise the
        ' message goes to WndProc, the way a normal dispatch would.
        Dim msg = Message.Create(m_box.Handle, iMsg, New IntPtr(iWParam), IntPtr.Zero)
        If Not m_box.PreProcessMessage(msg) Then s_wndProc.Invoke(m_box, New Object() {msg})
    End Sub

    Private Sub TypeKeys(sKeys As String)
        m_box.Focus()
        For Each c In sKeys
            ' Only WM_CHAR is sent, with the character's UTF-16 code as wParam, so only character
            ' handling runs.
            Send(&H102, AscW(c)) ' WM_CHAR
        Next
    End Sub

    ''' <summary>Mono's X11 driver keeps the held modifiers in a key state table.</summary>
    Private Shared Sub HoldModifier(kKey As Keys, bDown As Boolean)
        ' Reaches private driver members by name, so this works only while that X11 driver is in
        ' use.
        Dim tX11 = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        Dim kbd = tX11.GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim table = DirectCast(kbd.GetType().GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(kbd), Byte())
        ' The key code is the index into the table. &H80 marks the key as held and 0 releases it.
        table(kKey) = If(bDown, CByte(&H80), CByte(0))
    End Sub

    Private Sub LeaveBox()
        ' Focusing the box first ensures a real focus loss even when it was not focused. DoEvents
        ' flushes the resulting focus messages.
        m_box.Focus()
        m_other.Focus()
        Application.DoEvents()
    End Sub

    Private Function Hint() As Label
        ' Returns the label on the form whose text equals SearchText as read back, or Nothing when
        ' there is none.
        Return m_frm.Controls.OfType(Of Label).FirstOrDefault(Function(l) l.Text = m_box.SearchText)
    End Function

    ' E1
    <Theory>
    <InlineData(ETB.FilterTypes.None, ETB.Cases.UpperOnly, "aB1.2 -f,")>
    <InlineData(ETB.FilterTypes.IntegerNumeric, ETB.Cases.Mixed, "12")>
    <InlineData(ETB.FilterTypes.DecimalNumeric, ETB.Cases.Mixed, "1.2")>
    <InlineData(ETB.FilterTypes.Hexadecimal, ETB.Cases.Mixed, "aB12f")>
    <InlineData(ETB.FilterTypes.HexadecimalWithSpaces, ETB.Cases.Mixed, "aB12 f")>
    <InlineData(ETB.FilterTypes.AlphabetsOnly, ETB.Cases.UpperOnly, "AB F")>
    <InlineData(ETB.FilterTypes.Alphanumeric, ETB.Cases.LowerOnly, "ab12 f")>
    Public Sub Typing_KeepsOnlyWhatTheFilterAllows_InTheEnforcedCase(eFilter As ETB.FilterTypes, eCase As ETB.Cases, sExpected As String)
        m_box.FilterType = eFilter
        m_box.EnforceCasing = eCase
        ' Every row types the same input. IntegerNumeric, for example, keeps only "12": the
        ' letters, the point, the space, the minus and the comma are all dropped.
        TypeKeys("aB1.2 -f,")
        Assert.Equal(sExpected, m_box.Text)
    End Sub

    <Fact>
    Public Sub DecimalNumeric_RefusesALeadingAndASecondPoint()
        m_box.FilterType = ETB.FilterTypes.DecimalNumeric
        ' ".5.5." becomes "5.5": the leading point and the second point are both refused.
        TypeKeys(".5.5.")
        Assert.Equal("5.5", m_box.Text)
    End Sub

    ' E2
    <Fact>
    Public Sub FocusLoss_RaisesTheRegularExpressionMessage()
        m_box.RegularExpression = "^\d{3}$"
        m_box.RegularExpressionErrorMessage = "Three digits expected"
        TypeKeys("12")
        LeaveBox()
        Assert.Equal("Three digits expected", m_sErr)
        m_sErr = ""
        ' "3" is appended to "12", giving "123", which matches the pattern. So no new message may
        ' appear after the reset.
        TypeKeys("3")
        LeaveBox()
        Assert.Equal("", m_sErr)
    End Sub

    <Theory>
    <InlineData(ETB.FilterTypes.IntegerNumeric, "-12", "", "-12")>
    <InlineData(ETB.FilterTypes.IntegerNumeric, "+12", "Integers expected", "+12")>
    <InlineData(ETB.FilterTypes.IntegerNumeric, "", "Integers expected", "")>
    <InlineData(ETB.FilterTypes.DecimalNumeric, "", "Numeric value expected", "")>
    <InlineData(ETB.FilterTypes.Hexadecimal, "", "", "")>
    <InlineData(ETB.FilterTypes.Hexadecimal, "0fg", "Hexadecimal expected", "0fg")>
    <InlineData(ETB.FilterTypes.HexadecimalWithSpaces, "0a 1F", "", "0a 1F")>
    <InlineData(ETB.FilterTypes.AlphabetsOnly, "ab c", "", "AB C")>
    <InlineData(ETB.FilterTypes.AlphabetsOnly, "é", "Alphabets expected", "é")>
    <InlineData(ETB.FilterTypes.Alphanumeric, "a_1", "Alpha-numeric expected", "a_1")>
    Public Sub FocusLoss_ChecksTheValueByFilter_ThenEnforcesCaseOnLetters(eFilter As ETB.FilterTypes, sText As String, sErr As String, sTextAfter As String)
        m_box.FilterType = eFilter
        m_box.EnforceCasing = ETB.Cases.UpperOnly
        ' Text is set directly, so keystroke filtering is bypassed and only the focus-loss check
        ' applies. For example, "-12" passes as an integer while "+12" and "" do not, and "ab c"
        ' is upper-cased to "AB C".
        m_box.Text = sText
        LeaveBox()
        Assert.Equal(sErr, m_sErr)
        Assert.Equal(sTextAfter, m_box.Text)
    End Sub

    ' E3
    <Theory>
    <InlineData(ETB.Precisions.OneDecimal, "3.1")>
    <InlineData(ETB.Precisions.TwoDecimal, "3.14")>
    <InlineData(ETB.Precisions.ThreeDecimal, "3.142")>
    Public Sub FocusLoss_RoundsADecimalToThePrecision(ePrecision As ETB.Precisions, sExpected As String)
        m_box.FilterType = ETB.FilterTypes.DecimalNumeric
        m_box.Precision = ePrecision
        ' 3.14159 becomes 3.142 at three decimals, which shows that the value is rounded, not
        ' truncated.
        TypeKeys("3.14159")
        LeaveBox()
        Assert.Equal(sExpected, m_box.Text)
    End Sub

    ' E4
    <Fact>
    Public Sub SearchText_ShowsOverTheEmptyBoxOnly()
        Dim fnt As New Font(FontFamily.GenericSansSerif, 7)
        m_box.SearchColor = Color.Gray
        m_box.SearchFont = fnt
        ' The padded text is expected back trimmed. The hint must keep this exact Font object and
        ' lie inside the box's bounds.
        m_box.SearchText = " Find item "
        Dim lbl = Hint()
        Assert.True(lbl.Visible)
        Assert.Equal("Find item", lbl.Text)
        Assert.Equal(Color.Gray, lbl.ForeColor)
        Assert.Same(fnt, lbl.Font)
        Assert.True(m_box.Bounds.Contains(lbl.Bounds))
        TypeKeys("x")
        Assert.False(lbl.Visible)
        ' Clearing Text from code, with no typing, must bring the hint back.
        m_box.Text = ""
        Assert.True(lbl.Visible)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub SearchTextShowAlwaysIfEmpty_KeepsTheHintWhileFocused(bAlways As Boolean)
        m_box.SearchText = "Find item"
        m_box.SearchTextShowAlwaysIfEmpty = bAlways
        m_box.Focus()
        ' With the option off the hint hides while the box is focused. Once focus leaves the empty
        ' box, it shows in both cases.
        Assert.Equal(bAlways, Hint().Visible)
        m_other.Focus()
        Assert.True(Hint().Visible)
    End Sub

    ' E5
    <Fact>
    Public Sub HighlightOnFocus_DrawsThreeRingsWhileFocused()
        m_box.HighlightOnFocus = True
        m_box.HighlightColor3 = Color.Red
        m_box.Focus()
        ' The rings are read directly as box members. Ring i is inflated by i + 1 on each side, so
        ' ring 3 extends 3px beyond the box.
        Dim rings = {m_box.m_lblHighLight1, m_box.m_lblHighLight2, m_box.m_lblHighLight3}
        Dim colors = {m_box.HighlightColor, m_box.HighlightColor2, Color.Red}
        For i = 0 To 2
            Dim rExpected = m_box.Bounds
            rExpected.Inflate(i + 1, i + 1)
            Assert.True(rings(i).Visible)
            Assert.Equal(colors(i), rings(i).BackColor)
            Assert.Equal(rExpected, rings(i).Bounds)
        Next
        ' Child index 0 puts the box in front of its rings.
        Assert.Equal(0, m_frm.Controls.GetChildIndex(m_box))
        m_other.Focus()
        Assert.All(rings, Sub(r) Assert.False(r.Visible))
        m_box.Width = 120
        ' Resizing an unfocused box must not bring the rings back.
        Assert.All(rings, Sub(r) Assert.False(r.Visible))
    End Sub

    <Fact>
    Public Sub VisibleFalse_HidesTheBoxItsHintAndItsRings()
        ' A box added while invisible must stay hidden after joining the form.
        Dim boxWithoutParent As New ETB.EnhancedTextBox With {.Visible = False}
        m_frm.Controls.Add(boxWithoutParent)
        Assert.False(boxWithoutParent.Visible)
        m_box.SearchText = "Find item"
        m_box.HighlightOnFocus = True
        m_box.Focus()
        m_box.Visible = False
        Assert.False(m_box.Visible)
        Assert.False(Hint().Visible)
        Assert.False(m_box.m_lblHighLight1.Visible)
        m_box.Visible = True
        ' Showing the box again must restore its hint.
        Assert.True(Hint().Visible)
    End Sub

    ' E6
    <Theory>
    <InlineData(False, "xyz")>
    <InlineData(True, "")>
    Public Sub CtrlV_PastesNothingOnlyWithDisablePaste(bDisable As Boolean, sExpected As String)
        m_box.DisablePaste = bDisable
        Clipboard.SetText("xyz")
        m_box.Focus()
        HoldModifier(Keys.ControlKey, True)
        ' WM_KEYDOWN for V is sent while the Ctrl entry in the table is held, which makes it
        ' Ctrl+V.
        Send(&H100, Keys.V) ' WM_KEYDOWN
        Assert.Equal(sExpected, m_box.Text)
        ' With paste disabled the box must carry an empty context menu. Otherwise it must have
        ' either no context menu or one that has items.
        Assert.Equal(bDisable, m_box.ContextMenu IsNot Nothing AndAlso m_box.ContextMenu.MenuItems.Count = 0)
    End Sub
End Class
