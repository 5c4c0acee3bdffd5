' A TextBox subclass that filters keystrokes by a chosen character class and checks and reformats
' its text when it loses focus. It also shows a hint over itself while empty and draws a
' three-ring coloured border while focused. The hint and the rings are separate Labels placed on
' the box's parent at positions computed from the box's bounds, so moves, resizes, focus changes
' and text changes recompute them. KeyPress enforces FilterType and EnforceCasing as keys arrive.
' LostFocus checks the whole text, then applies casing and either the custom regular expression or
' Precision. A failed check shows a balloon and raises Err with the same message.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Drawing

<DesignerCategory(""), DefaultEvent("Err")> Public Class EnhancedTextBox
    Inherits TextBox
    Private _filterType As FilterTypes = FilterTypes.None
    Private _casing As Cases = Cases.Mixed
    Private _precision As Precisions = Precisions.None
    Private _highlightOnFocus As Boolean = False
    ''' <summary>
    ''' The three ring colours run from innermost (1) to outermost (3), each one pixel wide.
    ''' </summary>
    Private _highlightColor1 As Color = Color.FromArgb(111, 161, 217)
    Private _highlightColor2 As Color = Color.FromArgb(159, 192, 230)
    Private _highlightColor3 As Color = Color.FromArgb(207, 224, 242)
    Private _searchText As String = ""
    ''' <summary>
    ''' Captured from the base font and colour when the box is created, so later changes to Font or
    ''' ForeColor do not reach the hint.
    ''' </summary>
    Private _searchFont As Font = MyBase.Font
    Private _searchColor As Color = MyBase.ForeColor
    Private _DisablePaste As Boolean = False
    Private _SearchTextShowAlwaysIfEmpty As Boolean = True

    ''' <summary>
    ''' WithEvents lets the Handles clause below wire the hint's clicks.
    ''' </summary>
    Private WithEvents _lblSearch As New Label

    ''' <summary>
    ''' An empty menu. Assigning it in place of the default menu removes the right-click Paste
    ''' entry.
    ''' </summary>
    Private _mnuContext As New ContextMenu()

    ''' <summary>
    ''' The hint label covers the box, so clicks on it would otherwise miss the box. Forwarding
    ''' focus lets the user click straight into it.
    ''' </summary>
    Private sub lblSearch_click() handles _lblSearch.Click,_lblSearch.DoubleClick
        Me.Focus()
    End Sub
    ''' <summary>
    ''' With no hint text the label is simply hidden. Otherwise both branches below leave it visible
    ''' exactly when Text is empty.
    ''' </summary>
    Private Sub updateSearchLabel()
        If SearchText = "" Then
            SearchLabelVisible = False
            Exit Sub
        End If
        If _SearchTextShowAlwaysIfEmpty AndAlso Text = "" Then
            SearchLabelVisible = True
        Else
            SearchLabelVisible = (Text = "")
        End If

        ' Layout runs only while the box is empty, placing the label in the parent's coordinates,
        ' 5 px in from the left and 2 px down from the top. For a box at (100, 50) sized 200 x 24
        ' the label lands at (105, 52) sized 190 x 20.
        If _searchText.Trim <> "" And Text.Length <= 0 Then
            _lblSearch.Font = _searchFont
            _lblSearch.ForeColor = _searchColor

            _lblSearch.Text = _searchText
            _lblSearch.AutoSize = False
            _lblSearch.Width = Me.Width - 10
            _lblSearch.Height = Me.Height - 4
            _lblSearch.Top = Me.Top + 2
            _lblSearch.Left = Me.Left + 5
            ' The label becomes a sibling on the parent, not a child of the box, so Top and Left
            ' above are parent coordinates.
            _lblSearch.Parent = Me.Parent
            _lblSearch.BackColor = Me.BackColor
            _lblSearch.TextAlign = ContentAlignment.MiddleCenter

            _lblSearch.BringToFront()
            _lblSearch.Anchor = Me.Anchor
        End If
    End Sub

    ''' <summary>
    ''' SearchText is still empty here, so this only leaves the hint hidden.
    ''' </summary>
    Public Sub New()
        updateSearchLabel()
    End Sub
    Private Property SearchLabelVisible() As Boolean
        Get
            Return _lblSearch.Visible
        End Get
        Set(ByVal value As Boolean)
            _lblSearch.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Raised with the same message shown in the error balloon, after any failed check on leaving
    ''' the box.
    ''' </summary>
    <Category("Custom Properties"), Description("Error event handler.")> _
    Public Event Err(ByVal str As String)

    <Category("Custom Properties"), Description("Hide Search Text On Focus Only When Something is in Textbox.")> _
    Public Property SearchTextShowAlwaysIfEmpty() As Boolean
        Get
            Return _SearchTextShowAlwaysIfEmpty
        End Get
        Set(ByVal Value As Boolean)
            _SearchTextShowAlwaysIfEmpty = Value
            updateSearchLabel()
        End Set
    End Property
    ''' <summary>
    ''' Besides swapping the context menu, ProcessCmdKey reads this flag to swallow paste
    ''' keystrokes.
    ''' </summary>
    <Category("Custom Properties"), Description("Disable Paste.")> _
    Public Property DisablePaste() As Boolean
        Get
            Return _DisablePaste
        End Get
        Set(ByVal Value As Boolean)
            _DisablePaste = Value
            If Value = True Then
                MyBase.ContextMenu = _mnuContext
            Else
                MyBase.ContextMenu = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Used only on leaving the box, only with FilterType DecimalNumeric and only when
    ''' RegularExpression is empty.
    ''' </summary>
    <Category("Custom Properties"), Description("Number of decimal places.")> _
Public Property Precision() As Precisions
        Get
            Return _precision
        End Get
        Set(ByVal value As Precisions)
            _precision = value
        End Set
    End Property

    ''' <summary>
    ''' Applied per keystroke only when FilterType is not None. It is applied to the whole text on
    ''' leaving only for AlphabetsOnly and Alphanumeric.
    ''' </summary>
    <Category("Custom Properties"), Description("Specifies if the characters typed need to be converted to the specified case.")> _
    Public Property EnforceCasing() As Cases
        Get
            Return _casing
        End Get
        Set(ByVal value As Cases)
            _casing = value
        End Set
    End Property

    ''' <summary>
    ''' The ring colours below take effect the next time the rings are redrawn, on focus, move or
    ''' resize.
    ''' </summary>
    <Category("Custom Properties"), Description("Specifies whether the control will highlight when it has focus.")> _
    Public Property HighlightOnFocus() As Boolean
        Get
            Return _highlightOnFocus
        End Get
        Set(ByVal value As Boolean)
            _highlightOnFocus = value
            updateSearchLabel()
        End Set
    End Property

    <Category("Custom Properties"), Description("Specifies the highlight color ")> _
    Public Property HighlightColor() As Color
        Get
            Return _highlightColor1
        End Get
        Set(ByVal value As Color)
            _highlightColor1 = value
            updateSearchLabel()
        End Set
    End Property

    <Category("Custom Properties"), Description("Specifies the highlight color ")> _
    Public Property HighlightColor2() As Color
        Get
            Return _highlightColor2
        End Get
        Set(ByVal value As Color)
            _highlightColor2 = value
            updateSearchLabel()
        End Set
    End Property

    <Category("Custom Properties"), Description("Specifies the highlight color ")> _
    Public Property HighlightColor3() As Color
        Get
            Return _highlightColor3
        End Get
        Set(ByVal value As Color)
            _highlightColor3 = value
            updateSearchLabel()
        End Set
    End Property
    ''' <summary>
    ''' The value is trimmed before storing, so a hint of only spaces counts as no hint.
    ''' </summary>
    <Category("Custom Properties"), Description("Text to show when empty ")> _
    Public Property SearchText() As String
        Get
            Return _searchText
        End Get
        Set(ByVal value As String)
            _searchText = value.trim
            updateSearchLabel()
        End Set
    End Property
    <Category("Custom Properties"), Description("Search text color ")> _
    Public Property SearchColor() As Color
        Get
            Return _searchColor
        End Get
        Set(ByVal value As Color)
            _searchColor = value
            updateSearchLabel()
        End Set
    End Property
    <Category("Custom Properties"), Description("Search text font ")> _
    Public Property SearchFont() As Font
        Get
            Return _searchFont
        End Get
        Set(ByVal value As Font)
            _searchFont = value
            updateSearchLabel()
        End Set
    End Property
    <Category("Custom Properties"), Description("Specifies the type of filter to apply.")> _
    Public Property FilterType() As FilterTypes
        Get
            Return _filterType
        End Get
        Set(ByVal value As FilterTypes)
            _filterType = value
        End Set
    End Property

    ''' <summary>
    ''' The match is not anchored, so the pattern must carry its own ^ and $ to test the whole text.
    ''' When it is set, Precision is not applied.
    ''' </summary>
    <Category("Custom Properties"), Description("Regular expression for custom validation.")> _
Public Property RegularExpression() As String
        Get
            Return _regex
        End Get
        Set(ByVal Value As String)
            _regex = Value
        End Set
    End Property
    ''' <summary>
    ''' Shown and raised as the message when RegularExpression does not match.
    ''' </summary>
    <Category("Custom Properties"), Description("Error message for regular expression validation.")> _
Public Property RegularExpressionErrorMessage() As String
        Get
            Return _regexErrMsg
        End Get
        Set(ByVal Value As String)
            _regexErrMsg = Value
        End Set
    End Property

    Private _regex As String
    Private _regexErrMsg As String

    ''' <summary>
    ''' Shadows means only calls made through an EnhancedTextBox reference reach this code; a
    ''' Control reference sets the base Visible and leaves the hint and rings as they were.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                updateSearchLabel()
            Else
                ' The hint and the rings are siblings on the parent, so they must be hidden with
                ' the box. A box with no parent yet has no rings to hide.
                _lblSearch.Visible = False
                If Me.Parent IsNot Nothing Then updateHighlightGradient(False)
            End If
            MyBase.Visible = Value
        End Set
    End Property
    ''' <summary>
    ''' Runs before KeyPress. Swallowing the chord here stops the paste before any filter sees it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        If _DisablePaste = True Then
            If keyData = (Keys.Control Or Keys.V) Or keyData = (Keys.Shift Or Keys.Insert) Then
                ' Returning True marks the key as handled, so the base never pastes. Only the
                ' exact Ctrl+V and Shift+Insert chords are caught.
                Return True
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    'Event raise when a Key Press event occurs i.e. when the User pessed the key.
    Private Sub EnhancedTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        ' With no filter, casing is not enforced per keystroke either.
        If _filterType = FilterTypes.None Then Exit Sub

        ' Casing is converted first so the filters below test the converted character; with
        ' UpperOnly and Hexadecimal, typed a becomes A before the test.
        If _casing = Cases.UpperOnly Then
            e.KeyChar = Char.ToUpper(e.KeyChar)
        ElseIf _casing = Cases.LowerOnly Then
            e.KeyChar = Char.ToLower(e.KeyChar)
        End If

        If _filterType = FilterTypes.DecimalNumeric Then

            ' The rules check the whole Text, not the selection, so with "1.5" fully selected a
            ' typed dot is still rejected. A minus sign is rejected by the key filters.
            If CType(sender, TextBox).Text = String.Empty And e.KeyChar = "."c Then
                e.Handled = True
                Exit Sub
            End If

            If CType(sender, TextBox).Text.Contains(".") And e.KeyChar = "."c Then
                e.Handled = True
                Exit Sub
            End If

            ' Control characters such as Backspace and Ctrl+C stay allowed.
            If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "."c) Then
                e.Handled = True
                Exit Sub
            End If
        ElseIf _filterType = FilterTypes.IntegerNumeric Then
            If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
                e.Handled = True
                Exit Sub
            End If

        ElseIf _filterType = FilterTypes.AlphabetsOnly Then

            If Not (Char.IsLetter(e.KeyChar) Or e.KeyChar = " "c Or Char.IsControl(e.KeyChar)) Then
                e.Handled = True
                Exit Sub
            End If

        ElseIf _filterType = FilterTypes.Alphanumeric Then

            If Not (Char.IsLetter(e.KeyChar) Or Char.IsDigit(e.KeyChar) Or e.KeyChar = " "c Or Char.IsControl(e.KeyChar)) Then
                e.Handled = True
                Exit Sub
            End If
        ElseIf _filterType = FilterTypes.Hexadecimal Then
            ' Lowercase a-f passes here, and only Backspace of the control characters.
            RestrictCharacters(e, "[0-9A-Fa-f]")

        ElseIf _filterType = FilterTypes.HexadecimalWithSpaces Then

            RestrictCharacters(e, "[0-9A-Fa-f ]")

        End If
    End Sub

    ''' <summary>
    ''' Rejects the key by blanking it and marking it handled. sRange is a Like pattern matched
    ''' against the single typed character.
    ''' </summary>
    Sub RestrictCharacters(kp as KeyPressEventArgs,byval sRange as String)

        If Not (kp.KeyChar Like sRange Or kp.KeyChar = vbBack) Then
            kp.KeyChar = Nothing
            kp.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rings are shown only if HighlightOnFocus is set. The hint stays only while the box is empty.
    ''' </summary>
    Private Sub EnhancedTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.GotFocus
        setHighlightGradientVisible(_highlightOnFocus)

        If _SearchTextShowAlwaysIfEmpty AndAlso Text = "" Then
            updateSearchLabel()
        Else
            SearchLabelVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Hides the rings, validates the text by filter type, then applies casing, and finally either
    ''' the custom pattern or Precision.
    ''' </summary>
    Private Sub EnhancedTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        Dim reg As Regex
        Dim dblVal As [Double]
        Dim ex As Exception
        Dim tBox As TextBox = DirectCast(sender, TextBox)

        setHighlightGradientVisible(False)
        updateSearchLabel()

        ' Each failing case shows the balloon, raises Err and exits, so casing, the custom pattern
        ' and Precision are skipped.
        Select Case _filterType
            Case FilterTypes.IntegerNumeric
                ' A leading minus is allowed, and at least one digit is required, so empty text
                ' fails with "Integers expected".
                reg = New Regex("^-[0-9]+$|^[0-9]+$")
                If Not reg.IsMatch(tBox.Text) Then : ShowErrorBalloon("Integers expected") : RaiseEvent Err("Integers expected") : Exit Sub : End If
            Case FilterTypes.Hexadecimal
                ' These patterns look for any disallowed character, so empty text passes.
                reg = New Regex("[^a-fA-F0-9]")
                If reg.IsMatch(tBox.Text) Then : ShowErrorBalloon("Hexadecimal expected") : RaiseEvent Err("Hexadecimal expected") : Exit Sub : End If
            Case FilterTypes.HexadecimalWithSpaces
                reg = New Regex("[^a-fA-F0-9 ]")
                If reg.IsMatch(tBox.Text) Then : ShowErrorBalloon("Hexadecimal expected") : RaiseEvent Err("Hexadecimal expected") : Exit Sub : End If
            Case FilterTypes.DecimalNumeric
                ' IsNumeric("") is False, so an empty DecimalNumeric box fails here.
                If Not (IsNumeric(tBox.Text)) Then : ShowErrorBalloon("Numeric value expected") : RaiseEvent Err("Numeric value expected") : Exit Sub : End If
            Case FilterTypes.AlphabetsOnly
                ' Only ASCII letters pass here, while the key filter accepts any Char.IsLetter
                ' letter, so a typed é passes the keystroke and fails on leaving.
                reg = New Regex("[^a-zA-Z ]")
                If reg.IsMatch(tBox.Text) Then : ShowErrorBalloon("Alphabets expected") : RaiseEvent Err("Alphabets expected") : Exit Sub : End If
            Case FilterTypes.Alphanumeric
                reg = New Regex("[^a-zA-Z0-9 ]")
                If reg.IsMatch(tBox.Text) Then : ShowErrorBalloon("Alpha-numeric expected") : RaiseEvent Err("Alpha-numeric expected") : Exit Sub : End If
        End Select

        ' Casing the whole text catches pasted text that skipped the KeyPress conversion.
        If _filterType = FilterTypes.AlphabetsOnly Or _filterType = FilterTypes.Alphanumeric Then
            If _casing = Cases.LowerOnly Then
                tBox.Text = LCase(tBox.Text)
            ElseIf _casing = Cases.UpperOnly Then
                tBox.Text = UCase(tBox.Text)
            End If
        End If


        ' In Visual Basic Nothing equals String.Empty, so an unset pattern takes the Else branch.
        If _regex <> String.Empty Then
            reg = New Regex(_regex)
            If Not reg.IsMatch(tBox.Text) Then
                ShowErrorBalloon(_regexErrMsg)
                RaiseEvent Err(_regexErrMsg)
            End If
        Else
            ' apply precision 
            If _precision = Precisions.None Or _filterType <> FilterTypes.DecimalNumeric Then
                Exit Sub
            End If
            Try
                ' The conversion follows the current culture; text it cannot parse goes to the
                ' Catch with the runtime's message.
                dblVal = CType(tBox.Text, [Double])
            Catch ex
                ShowErrorBalloon(ex.Message)
                RaiseEvent Err(ex.Message)
                Exit Sub
            End Try

            ' The "#0.00" formats keep at least one integer digit and round to the set decimals,
            ' so 3.14159 becomes "3.14", 7 becomes "7.00" and .5 becomes "0.50".
            Select Case _precision
                Case Precisions.OneDecimal
                    tBox.Text = dblVal.ToString("#0.0")
                Case Precisions.TwoDecimal
                    tBox.Text = dblVal.ToString("#0.00")
                Case Precisions.ThreeDecimal
                    tBox.Text = dblVal.ToString("#0.000")
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Public so code outside the box can show its own messages in the same balloon.
    ''' </summary>
    Public Sub ShowErrorBalloon(ByVal str As String)
        ' One tooltip serves every call. It shows 10 px right of and 40 px above the box for
        ' 2000 ms.
        With _tipError
            .IsBalloon = True
            .Show(str, Me, 10, -40, 2000)
        End With

    End Sub

    ''' <summary>
    ''' Sizes the label iBorder pixels larger than the box on every side. For a box at (100, 50)
    ''' sized 200 x 24 with iBorder 3 it sits at (97, 47) sized 206 x 30. Me.Parent must not be
    ''' Nothing.
    ''' </summary>
    Private Sub updateHighlight(ByRef lbl As Label, ByVal iBorder As Integer, ByVal cColor As Color, ByVal bVisible As Boolean)
        lbl.Width = Me.Width + (iBorder * 2)
        lbl.Height = Me.Height + (iBorder * 2)
        lbl.Top = Me.Top - iBorder
        lbl.Left = Me.Left - iBorder
        lbl.Anchor = Me.Anchor
        lbl.BackColor = cColor
        ' The label joins the parent's controls so it can sit around the box; BringToFront then
        ' stacks it above earlier rings.
        Me.Parent.Controls.Add(lbl)
        lbl.Visible = bVisible
        lbl.BringToFront()
    End Sub

    ''' <summary>
    ''' Widest ring first, each brought to the front, so each narrower ring covers the middle of the
    ''' wider one and leaves a 1 px band of each colour. The box is brought to the front last so it
    ''' stays on top.
    ''' </summary>
    Public Sub updateHighlightGradient(ByVal bVisible As Boolean)
        updateHighlight(m_lblHighLight3, 3, _highlightColor3, bVisible)
        updateHighlight(m_lblHighLight2, 2, _highlightColor2, bVisible)
        updateHighlight(m_lblHighLight1, 1, _highlightColor1, bVisible)
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Hiding all three rings before the update keeps the old rings from showing while new
    ''' positions are set.
    ''' </summary>
    Public Sub setHighlightGradientVisible(ByVal bVisible As Boolean)
        m_lblHighLight3.Visible = False
        m_lblHighLight2.Visible = False
        m_lblHighLight1.Visible = False

        updateHighlightGradient(bVisible)
    End Sub

    ''' <summary>
    ''' Created once and reused on every redraw; updateHighlight only moves and recolours them.
    ''' </summary>
    Public m_lblHighLight3 As New Label
    Public m_lblHighLight2 As New Label
    Public m_lblHighLight1 As New Label
    ''' <summary>
    ''' One tooltip serves every error balloon.
    ''' </summary>
    Private _tipError As New ToolTip()

    ''' <summary>
    ''' The hint follows the box on every move.
    ''' </summary>
    Private Sub EnhancedTextBox_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move
        updateSearchLabel()
        ' Rings that are showing move with the box.
        If _highlightOnFocus AndAlso Me.Focused Then updateHighlightGradient(True)
    End Sub

    ''' <summary>
    ''' Typing hides the hint at once. Clearing the box shows it again only while
    ''' SearchTextShowAlwaysIfEmpty is set.
    ''' </summary>
    Private Sub EnhancedTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.TextChanged
        If _SearchTextShowAlwaysIfEmpty AndAlso Text = "" Then
            updateSearchLabel()
        Else
            SearchLabelVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Rings and hint are laid out again to the new size.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        Try
            ' Resize can happen before the box has a parent, which updateHighlight needs, so
            ' errors are ignored. The rings show only while the box has the focus.
            updateHighlightGradient(_highlightOnFocus AndAlso Me.Focused)
        Catch ex As Exception
            ' Do Nothing
        End Try

        Try
            updateSearchLabel()
        Catch ex As Exception
            ' do nothing
        End Try

        ' The base call comes last, so Resize handlers run after the rings and hint are laid out.
        MyBase.OnResize(e)
    End Sub

End Class
