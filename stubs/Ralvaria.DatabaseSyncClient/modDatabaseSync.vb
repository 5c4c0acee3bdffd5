' Stand-in for Ralvaria.DatabaseSyncClient.modDatabaseSync: objDBInfo's Database Setup dialog, which
' changes the client database's connection string (appSettings ClientDatabaseConnection in the program's
' .exe.config) for the next start, and the small value dialog that it and the Sync Setup dialog use.
Imports System.Configuration

Namespace Ralvaria.DatabaseSyncClient

    Public Module modDatabaseSync
        Public objDBInfo As New cDBInfo()

        ''' <summary>A modal dialog with one text box per label (named as the label without spaces);
        ''' on OK the values are copied back and True is returned.</summary>
        Friend Function EditValues(sTitle As String, asLabels() As String, asValues() As String) As Boolean
            Dim iButtonsY As Integer = 30 * asLabels.Length + 15
            Using frm As New Form With {.Text = sTitle, .Name = "frm" & sTitle.Replace(" ", ""), .FormBorderStyle = FormBorderStyle.FixedDialog,
                    .MaximizeBox = False, .MinimizeBox = False, .StartPosition = FormStartPosition.CenterScreen, .ClientSize = New Size(420, iButtonsY + 35)}
                Dim aTxt(asLabels.Length - 1) As TextBox
                For i As Integer = 0 To asLabels.Length - 1
                    frm.Controls.Add(New Label With {.Text = asLabels(i), .Location = New Point(10, 13 + 30 * i), .AutoSize = True})
                    aTxt(i) = New TextBox With {.Name = asLabels(i).Replace(" ", ""), .Text = asValues(i), .Location = New Point(110, 10 + 30 * i), .Width = 300}
                    frm.Controls.Add(aTxt(i))
                Next
                Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(250, iButtonsY)}
                Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(335, iButtonsY)}
                frm.Controls.AddRange({btnOK, btnCancel})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel
                If frm.ShowDialog() <> DialogResult.OK Then Return False
                For i As Integer = 0 To asLabels.Length - 1
                    asValues(i) = aTxt(i).Text
                Next
                Return True
            End Using
        End Function
    End Module

    Public Class cDBInfo
        Private Const KEY As String = "ClientDatabaseConnection"

        ''' <summary>Shows and changes the client database's connection string; the next start uses it.
        ''' sConn and iConnType (only SQLite here) are left as they are.</summary>
        Public Sub ShowSetDialogInfo(ByRef sConn As String, ByRef iConnType As Integer)
            Dim config As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            Dim setting As KeyValueConfigurationElement = config.AppSettings.Settings(KEY)
            Dim asValues() As String = {If(setting Is Nothing, "", setting.Value)}
            If Not EditValues("Database Setup", {"Connection"}, asValues) OrElse asValues(0) = If(setting Is Nothing, "", setting.Value) Then Return
            If setting Is Nothing Then config.AppSettings.Settings.Add(KEY, asValues(0)) Else setting.Value = asValues(0)
            config.Save(ConfigurationSaveMode.Modified)
        End Sub
    End Class

End Namespace
