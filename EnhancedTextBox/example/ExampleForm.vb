Imports System.Drawing
Imports System.Windows.Forms
Imports ETB = EnhancedTextBox

''' <summary>A few EnhancedTextBoxes on one form; the last check error shows at the bottom.</summary>
Public Class ExampleForm
    Inherits Form

    ''' <summary>
    ''' Sits at top 250, below the last row of boxes (row 4 starts at 195). Every box's Err handler
    ''' writes here, so it shows only the latest message.
    ''' </summary>
    Private ReadOnly m_lblErr As New Label With {.Left = 10, .Top = 250, .Width = 400, .ForeColor = Color.DarkRed}

    ''' <summary>
    ''' EnableVisualStyles is called before Run creates the form's window. Run returns when the form
    ''' closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New ExampleForm())
    End Sub

    Public Sub New()
        Text = "EnhancedTextBox example"
        ClientSize = New Size(420, 280)
        ' Added before any box, so it can show the first error raised.
        Controls.Add(m_lblErr)

        ' Hint and rings are laid on the parent, so each box joins the form before they are set.
        With AddBox("Quantity (whole number)", 0)
            .FilterType = ETB.FilterTypes.IntegerNumeric
            .SearchText = "Type a quantity"
        End With
        With AddBox("Price (2 decimals)", 1)
            .FilterType = ETB.FilterTypes.DecimalNumeric
            .Precision = ETB.Precisions.TwoDecimal
            .SearchText = "0.00"
            .SearchColor = Color.SteelBlue
        End With
        With AddBox("Serial (hex, upper case)", 2)
            .FilterType = ETB.FilterTypes.HexadecimalWithSpaces
            .EnforceCasing = ETB.Cases.UpperOnly
        End With
        With AddBox("Name (letters, no paste)", 3)
            .FilterType = ETB.FilterTypes.AlphabetsOnly
            .DisablePaste = True
            .SearchText = "Paste is off here"
            ' Derives the hint font from the form's own font, adding italic.
            .SearchFont = New Font(Font, FontStyle.Italic)
        End With
        With AddBox("Badge (regular expression)", 4)
            .FilterType = ETB.FilterTypes.Alphanumeric
            .EnforceCasing = ETB.Cases.UpperOnly
            ' Upper-case enforcement lets typed letters match the [A-Z] part of the pattern.
            .RegularExpression = "^[A-Z]{2}[0-9]{4}$"
            .RegularExpressionErrorMessage = "A badge is two letters and four digits"
            .SearchText = "e.g. AB1234"
        End With
    End Sub

    Private Function AddBox(sCaption As String, iRow As Integer) As ETB.EnhancedTextBox
        ' Rows are 45px apart starting at 15, so row 4 gives 15 + 4 * 45 = 195.
        Dim iTop As Integer = 15 + iRow * 45
        Dim box As New ETB.EnhancedTextBox With {.Left = 200, .Top = iTop, .Width = 200, .HighlightOnFocus = True}
        ' The +3 offset lines the caption text up with the text box beside it.
        Controls.Add(New Label With {.Text = sCaption, .Left = 10, .Top = iTop + 3, .Width = 185})
        Controls.Add(box)
        ' Each call captures its own sCaption, so the message names its row. A new error replaces
        ' the previous text.
        AddHandler box.Err, Sub(sErr) m_lblErr.Text = sCaption & ": " & sErr
        Return box
    End Function
End Class
