' Stand-in for Ralvaria.DatabaseSyncClient.cClientDatabase, the sync client's client database:
' its connection string and schema file come from the program's App.config (appSettings
' ClientDatabaseConnection and ClientDatabaseSchema); relative paths are taken from the program's folder.
Imports System.Configuration
Imports System.IO

Namespace Ralvaria.DatabaseSyncClient

    Public Class cClientDatabase
        Friend ReadOnly m_sConnString As String
        Friend ReadOnly m_sSchemaFile As String

        Public Sub New()
            Dim asParts() As String = AppSetting("ClientDatabaseConnection").Split(";"c)
            For i As Integer = 0 To asParts.Length - 1
                Dim iEq As Integer = asParts(i).IndexOf("="c)
                If iEq > 0 AndAlso asParts(i).Substring(0, iEq).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    asParts(i) = "Data Source=" & AppPath(asParts(i).Substring(iEq + 1).Trim())
                End If
            Next
            m_sConnString = String.Join(";", asParts)
            m_sSchemaFile = AppPath(AppSetting("ClientDatabaseSchema"))
        End Sub

        Friend Shared Function AppSetting(sKey As String) As String
            ' Read from the file each time: Mono's ConfigurationManager.RefreshSection does not reload appSettings.
            Dim setting As KeyValueConfigurationElement = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings(sKey)
            Return If(setting Is Nothing, Nothing, setting.Value)
        End Function

        Friend Shared Function AppPath(sPath As String) As String
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sPath)
        End Function
    End Class

End Namespace
