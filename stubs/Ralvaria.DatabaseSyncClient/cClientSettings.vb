' Stand-in for Ralvaria.DatabaseSyncClient.cClientSettings, the sync client's settings: zone, credential,
' reader and the folder that stands in for the sync server, kept as key=value lines in the file that
' appSettings ClientSettingsFile names (defaults from the Default* appSettings), saved on each change.
Imports System.IO
Imports System.Linq

Namespace Ralvaria.DatabaseSyncClient

    Public Class cClientSettings
        Private ReadOnly m_sFile As String
        Private ReadOnly m_dictValues As New Dictionary(Of String, String)

        Public Sub New()
            m_sFile = cClientDatabase.AppPath(cClientDatabase.AppSetting("ClientSettingsFile"))
            If File.Exists(m_sFile) Then
                For Each sLine As String In File.ReadAllLines(m_sFile)
                    Dim iEq As Integer = sLine.IndexOf("="c)
                    If iEq > 0 Then m_dictValues(sLine.Substring(0, iEq)) = sLine.Substring(iEq + 1)
                Next
            Else
                For Each sKey As String In {"Credential", "ReaderID", "ReaderName", "ServerFolder"}
                    m_dictValues(sKey) = cClientDatabase.AppSetting("Default" & sKey)
                Next
                Directory.CreateDirectory(ServerPath)
            End If
        End Sub

        Friend Function GetValue(sKey As String) As String
            Dim sValue As String = Nothing
            m_dictValues.TryGetValue(sKey, sValue)
            Return sValue
        End Function

        ''' <summary>Sets and saves a value; True when it changed.</summary>
        Friend Function SetValue(sKey As String, sValue As String) As Boolean
            If GetValue(sKey) = sValue Then Return False
            m_dictValues(sKey) = sValue
            File.WriteAllLines(m_sFile, m_dictValues.Select(Function(kv) kv.Key & "=" & kv.Value))
            Return True
        End Function

        Public Property Zone As Integer
            Get
                Dim iZone As Integer
                Return If(Integer.TryParse(GetValue("Zone"), iZone), iZone, -1)
            End Get
            Set(value As Integer)
                SetValue("Zone", value.ToString())
            End Set
        End Property

        Public ReadOnly Property Credential As String
            Get
                Return GetValue("Credential")
            End Get
        End Property

        Public ReadOnly Property ReaderID As String
            Get
                Return GetValue("ReaderID")
            End Get
        End Property

        Public ReadOnly Property ReaderName As String
            Get
                Return GetValue("ReaderName")
            End Get
        End Property

        ''' <summary>The folder that stands in for the sync server (relative to the program's folder).</summary>
        Public ReadOnly Property ServerFolder As String
            Get
                Return GetValue("ServerFolder")
            End Get
        End Property

        Friend ReadOnly Property ServerPath As String
            Get
                Return cClientDatabase.AppPath(ServerFolder)
            End Get
        End Property
    End Class

End Namespace
