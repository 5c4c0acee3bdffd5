' Stand-in for the maker's Ralvaria.Controls library (CustomPanel, NonFlickerPanel and their
' enums), which can't be had: only the members the program's forms use.
Imports System.Drawing.Drawing2D

Namespace Ralvaria.Controls

    ' Same order as System.Drawing.Drawing2D.LinearGradientMode, so one casts to the other.
    Public Enum LinearGradientMode
        Horizontal
        Vertical
        ForwardDiagonal
        BackwardDiagonal
    End Enum

    ' Which corners are rounded. Corners are numbered 1 top left, 2 top right, 3 bottom left,
    ' 4 bottom right; Curve1 rounds all four.
    Public Enum CornerCurveMode
        Curve1
        Curve1_2
        Curve2_4
        Curve3_4
    End Enum

    ' A panel painted as a gradient from BackColor to BackColor2, inside a border BorderWidth
    ' wide (a darker BackColor), with the corners of CurveMode rounded by Curvature.
    Public Class CustomPanel
        Inherits Panel

        Private m_cBackColor2 As Color = Color.White
        Private m_eGradientMode As LinearGradientMode = LinearGradientMode.Vertical
        Private m_iBorderWidth As Integer = 1
        Private m_iCurvature As Integer
        Private m_eCurveMode As CornerCurveMode = CornerCurveMode.Curve1

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Public Property BackColor2 As Color
            Get
                Return m_cBackColor2
            End Get
            Set(value As Color)
                m_cBackColor2 = value
                Invalidate(True)
            End Set
        End Property

        Public Property GradientMode As LinearGradientMode
            Get
                Return m_eGradientMode
            End Get
            Set(value As LinearGradientMode)
                m_eGradientMode = value
                Invalidate(True)
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return m_iBorderWidth
            End Get
            Set(value As Integer)
                m_iBorderWidth = Math.Max(0, value)
                Invalidate(True)
            End Set
        End Property

        Public Property Curvature As Integer
            Get
                Return m_iCurvature
            End Get
            Set(value As Integer)
                m_iCurvature = Math.Max(0, value)
                Invalidate(True)
            End Set
        End Property

        Public Property CurveMode As CornerCurveMode
            Get
                Return m_eCurveMode
            End Get
            Set(value As CornerCurveMode)
                m_eCurveMode = value
                Invalidate(True)
            End Set
        End Property

        ' The panel draws its own rounded border: the square frame of Panel would box the
        ' corners in, so a BorderStyle set on it is ignored.
        Public Shadows Property BorderStyle As System.Windows.Forms.BorderStyle
            Get
                Return System.Windows.Forms.BorderStyle.None
            End Get
            Set(value As System.Windows.Forms.BorderStyle)
            End Set
        End Property

        ' Children with a transparent back colour show the gradient, so they repaint with it.
        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            Invalidate(True)
        End Sub

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            ' The parent shows through the rounded corners and a transparent gradient.
            If Parent IsNot Nothing Then
                Dim st As GraphicsState = g.Save()
                g.TranslateTransform(-Left, -Top)
                InvokePaintBackground(Parent, New PaintEventArgs(g, Bounds))
                g.Restore(st)
            End If
            If Width <= m_iBorderWidth OrElse Height <= m_iBorderWidth Then Return

            Dim fHalf As Single = m_iBorderWidth / 2.0F
            Dim rc As New RectangleF(fHalf, fHalf, ClientSize.Width - m_iBorderWidth, ClientSize.Height - m_iBorderWidth)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using path As GraphicsPath = MakePath(rc), _
                  br As New LinearGradientBrush(ClientRectangle, BackColor, m_cBackColor2, CType(m_eGradientMode, System.Drawing.Drawing2D.LinearGradientMode))
                g.FillPath(br, path)
                If m_iBorderWidth > 0 Then
                    Using pen As New Pen(ControlPaint.Dark(BackColor), m_iBorderWidth)
                        g.DrawPath(pen, path)
                    End Using
                End If
            End Using
        End Sub

        ' The outline clockwise from the top left; a corner of CurveMode is an arc.
        Private Function MakePath(rc As RectangleF) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim sRound As String = Choose(m_eCurveMode + 1, "1234", "12", "24", "34")
            Dim d As Single = Math.Min(m_iCurvature * 2, Math.Min(rc.Width, rc.Height))
            Dim asCorner() As String = {"1", "2", "4", "3"}
            Dim afX() As Single = {rc.Left, rc.Right, rc.Right, rc.Left}
            Dim afY() As Single = {rc.Top, rc.Top, rc.Bottom, rc.Bottom}
            For i As Integer = 0 To 3
                If d > 0 AndAlso sRound.Contains(asCorner(i)) Then
                    path.AddArc(Math.Min(afX(i), rc.Right - d), Math.Min(afY(i), rc.Bottom - d), d, d, 180 + 90 * i, 90)
                Else
                    path.AddLine(afX(i), afY(i), afX(i), afY(i))
                End If
            Next
            path.CloseFigure()
            Return path
        End Function
    End Class

    ' A double-buffered panel, so that it and its children draw without flicker.
    Public Class NonFlickerPanel
        Inherits Panel

        Public Sub New()
            DoubleBuffered = True
        End Sub
    End Class

End Namespace
