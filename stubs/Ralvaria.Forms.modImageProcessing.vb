' Stand-in for the maker's Ralvaria.Forms.modImageProcessing, which can't be had: pictures
' stored as bytes in the client database, shown in a PictureBox fitted to a rectangle.
Imports System.IO

Namespace Ralvaria.Forms

    Public Module modImageProcessing

        ' The stream stays with the image: GDI+ may read it again while the image lives.
        Public Function ConvertByteArrayToImage(bytes As Byte()) As Image
            Return Image.FromStream(New MemoryStream(bytes))
        End Function

        ' Shows img in pic, the box sized to fit rect with the image's aspect ratio and centred
        ' in it.
        Public Sub setImageIntoPicRect(img As Image, pic As PictureBox, rect As Rectangle)
            Dim dScale As Double = Math.Min(rect.Width / img.Width, rect.Height / img.Height)
            Dim iW As Integer = CInt(img.Width * dScale)
            Dim iH As Integer = CInt(img.Height * dScale)
            pic.SizeMode = PictureBoxSizeMode.Zoom
            pic.Image = img
            pic.Bounds = New Rectangle(rect.X + (rect.Width - iW) \ 2, rect.Y + (rect.Height - iH) \ 2, iW, iH)
        End Sub

    End Module

End Namespace
