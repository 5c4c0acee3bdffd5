' Stand-in for the maker's AutoScaleButton library, which can't be had: a Button whose
' AutoScaleImage is drawn scaled to the button, inset by AutoScaleBorder pixels, keeping its
' aspect ratio.
Imports System.Drawing.Drawing2D

Namespace AutoScaleButton

    Public Class AutoScaleButton
        Inherits Button

        Private m_img As Image
        Private m_iBorder As Integer

        Public Property AutoScaleImage As Image
            Get
                Return m_img
            End Get
            Set(value As Image)
                m_img = value
                Invalidate()
            End Set
        End Property

        Public Property AutoScaleBorder As Integer
            Get
                Return m_iBorder
            End Get
            Set(value As Integer)
                m_iBorder = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_img Is Nothing Then Return
            Dim rc As Rectangle = ClientRectangle
            rc.Inflate(-m_iBorder, -m_iBorder)
            If rc.Width <= 0 OrElse rc.Height <= 0 Then Return
            Dim dScale As Double = Math.Min(rc.Width / m_img.Width, rc.Height / m_img.Height)
            Dim iW As Integer = CInt(m_img.Width * dScale)
            Dim iH As Integer = CInt(m_img.Height * dScale)
            e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            e.Graphics.DrawImage(m_img, rc.X + (rc.Width - iW) \ 2, rc.Y + (rc.Height - iH) \ 2, iW, iH)
        End Sub
    End Class

End Namespace
