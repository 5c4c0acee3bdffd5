Imports System.IO
Imports Mono.Data.Sqlite
Imports Ralvaria.Utilities

''' <summary>A client database for the tests: a temp SQLite file made from the program's ClientDatabase.sql.</summary>
Public Module TestDatabase

    ''' <summary>A cDb on a new database file with the program's tables; its connection string is in m_sConnString.</summary>
    Public Function NewClientDb() As cDb
        Dim sConnString As String = "Data Source=" & Path.Combine(Path.GetTempPath(), "xptrack-test-" & Guid.NewGuid().ToString("N") & ".db") & ";Version=3"
        Using conn As New SqliteConnection(sConnString), cmd As SqliteCommand = conn.CreateCommand()
            conn.Open()
            cmd.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ClientDatabase.sql"))
            cmd.ExecuteNonQuery()
        End Using
        Return New cDb(sConnString)
    End Function

    ''' <summary>Inserts a row given as column, value, column, value, ... with parameters; returns its id.</summary>
    Public Function InsertRow(ByVal sConnString As String, ByVal sTable As String, ParamArray aColumnsAndValues() As Object) As Integer
        Using conn As New SqliteConnection(sConnString), cmd As SqliteCommand = conn.CreateCommand()
            conn.Open()
            Dim lstColumns As New List(Of String)
            For i As Integer = 0 To aColumnsAndValues.Length - 1 Step 2
                lstColumns.Add(CStr(aColumnsAndValues(i)))
                cmd.Parameters.AddWithValue("@" & lstColumns.Last(), aColumnsAndValues(i + 1))
            Next
            cmd.CommandText = String.Format("INSERT INTO {0} ({1}) VALUES (@{2}); SELECT last_insert_rowid()", sTable, String.Join(", ", lstColumns), String.Join(", @", lstColumns))
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

End Module
