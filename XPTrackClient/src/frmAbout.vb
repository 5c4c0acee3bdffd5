''' <summary>
''' Dialog that fills its labels from global version and connection values plus the current year on
''' load, and closes on OK.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "Version" & " " & g_sApplicationVersion
        ' The year is read from the clock at each load.
        lblCopyright.Text = Format(Date.Now, "yyyy") & " © Contoso Inc. "
        lblDatabase.Text = "Database: " & g_sConn

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
