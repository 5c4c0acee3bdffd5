Public Class NumberOval
    Inherits UserControl

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private _number As Integer = 0

    Public Property Number As Integer
        Get
            Return _number
        End Get
        Set(ByVal value As Integer)
            _number = value
            Me.Invalidate() ' Repaint when the number changes
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics

        ' Draw a transparent background
        Dim boundsTransparent As New Rectangle(0, 0, Width - 1, Height - 1)
        Me.BackColor = Color.Transparent
        Dim brushTransparent As New SolidBrush(Color.Transparent)
        g.FillRectangle(brushTransparent, boundsTransparent)
        brushTransparent.Dispose()

        ' Redraw the oval background
        Dim bounds As New Rectangle(0, 0, Width - 1, Height - 1)
        Dim brush As New SolidBrush(Color.Purple)
        g.FillEllipse(brush, bounds)

        ' Draw the small number text in the center
        Dim font As New Font("Arial", 7, FontStyle.Bold)
        Dim textBrush As New SolidBrush(Color.White)
        Dim textSize As SizeF = g.MeasureString(_number.ToString(), font)
        Dim textX As Single = (Width - textSize.Width) / 2
        Dim textY As Single = (Height - textSize.Height) / 2
        g.DrawString(_number.ToString(), font, textBrush, textX, textY)
        brush.Dispose()
        font.Dispose()
        textBrush.Dispose()
    End Sub


End Class
