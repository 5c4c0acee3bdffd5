' Stand-in for Ralvaria.Utilities.cDb, the maker's database class, and for the SQL Server behind it:
' the program's T-SQL is turned into SQLite's and run through Mono.Data.Sqlite.
Imports System.Data.Common
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Ralvaria.Utilities
    Public Class cDb
        Public m_sConnString As String

        ' A string literal (with a "+" after it), a "+" before a literal, a parenthesis, or SELECT TOP n.
        Private Shared ReadOnly s_rxToken As New Regex("'(?:[^']|'')*'(\s*\+)?|\+(?=\s*')|\(|\)|\bSELECT\s+TOP\s+(\d+)\b", RegexOptions.IgnoreCase)

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(cConcat))
        End Sub

        Public Sub New(ByVal sConnString As String)
            m_sConnString = sConnString
        End Sub

        Public Function CreateDbConnection(ByVal sConn As String) As DbConnection
            Return New SqliteConnection(If(String.IsNullOrEmpty(sConn), m_sConnString, sConn))
        End Function

        Public Function GetDataTableBySQL(ByVal sSQL As String, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As DataTable
            Try
                Return RunCommand(sSQL, conn, trans, Nothing,
                    Function(cmd)
                        Dim dt As New DataTable()
                        Using rdr As DbDataReader = cmd.ExecuteReader()
                            ' Columns hold the values as SQLite gives them; a repeated name gets 1, 2, ... as ADO.NET's adapters do.
                            For i As Integer = 0 To rdr.FieldCount - 1
                                Dim sName As String = rdr.GetName(i), n As Integer = 0
                                While dt.Columns.Contains(sName & If(n = 0, "", n.ToString()))
                                    n += 1
                                End While
                                dt.Columns.Add(sName & If(n = 0, "", n.ToString()), GetType(Object))
                            Next
                            While rdr.Read()
                                Dim aValues(rdr.FieldCount - 1) As Object
                                rdr.GetValues(aValues)
                                dt.Rows.Add(aValues)
                            End While
                        End Using
                        Return dt
                    End Function)
            Catch ex As Exception
                sErr = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The first column of the first row as a number: 0 when there is no row or it is NULL, -1 on failure.</summary>
        Public Function ExecuteScalarQuery(ByVal sSQL As String, ByVal s As String, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Integer
            ' s: every caller passes "", and nothing here needs it.
            Try
                Dim oValue As Object = RunCommand(sSQL, conn, trans, Nothing, Function(cmd) cmd.ExecuteScalar())
                Return If(oValue Is Nothing OrElse IsDBNull(oValue), 0, CInt(oValue))
            Catch ex As Exception
                sErr = ex.Message
                Return -1
            End Try
        End Function

        ''' <summary>The field sField of the row of sTable whose id is iID, or "" when there is none or it fails.</summary>
        Public Function GetFieldFromID(ByVal iID As Integer, ByVal sTable As String, ByVal sField As String) As String
            Try
                Return Convert.ToString(RunCommand(String.Format("SELECT [{0}] FROM [{1}] WHERE id = @p0", sField, sTable), Nothing, Nothing,
                                                   New List(Of Object) From {iID}, Function(cmd) cmd.ExecuteScalar()), CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>Inserts lstValues into the columns lstNames of sTable; iSucc gets the rows inserted and iRecordID the new row's id.</summary>
        Public Function InsertRecord(ByVal lstNames As List(Of String), ByVal lstValues As List(Of Object), ByVal sTable As String, ByRef iSucc As Integer, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String, ByVal b As Boolean, ByRef iRecordID As Integer) As Boolean
            ' b: every caller passes False, and nothing here needs it.
            Dim sParams As String = String.Join(", ", lstNames.Select(Function(sName, i) "@p" & i))
            Dim iRows As Integer = 0
            Try
                iRecordID = CInt(RunCommand(String.Format("INSERT INTO [{0}] ([{1}]) VALUES ({2})", sTable, String.Join("], [", lstNames), sParams), conn, trans, lstValues,
                    Function(cmd)
                        iRows = cmd.ExecuteNonQuery()
                        cmd.CommandText = "SELECT last_insert_rowid()"
                        Return cmd.ExecuteScalar()
                    End Function))
                iSucc = iRows
                Return iRows > 0
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Sets the columns lstNames of sTable to lstValues in the rows sWhere (" WHERE ...") picks; the rows changed, -1 on failure.</summary>
        Public Function UpdateRecord(ByVal lstNames As List(Of String), ByVal lstValues As List(Of Object), ByVal sTable As String, ByVal s As String, ByVal sWhere As String, ByVal i As Integer, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String, ByVal b As Boolean) As Integer
            ' s, i and b: every caller passes "", 0 and False, and nothing here needs them.
            Dim sSet As String = String.Join(", ", lstNames.Select(Function(sName, n) "[" & sName & "] = @p" & n))
            Try
                Return CInt(RunCommand(String.Format("UPDATE [{0}] SET {1} {2}", sTable, sSet, sWhere), conn, trans, lstValues, Function(cmd) cmd.ExecuteNonQuery()))
            Catch ex As Exception
                sErr = ex.Message
                Return -1
            End Try
        End Function

        Public Shared Function UtcNowForDBInsert() As Date
            Return Date.UtcNow
        End Function

        ''' <summary>Runs fnRun on a command for the translated sSQL with lstValues as @p0, @p1, ..., on conn and trans, or on a connection of its own when conn is Nothing.</summary>
        Private Function RunCommand(ByVal sSQL As String, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByVal lstValues As List(Of Object), ByVal fnRun As Func(Of DbCommand, Object)) As Object
            Dim connOwn As DbConnection = Nothing
            Try
                If conn Is Nothing Then
                    connOwn = CreateDbConnection("")
                    connOwn.Open()
                    conn = connOwn
                End If
                Using cmd As DbCommand = conn.CreateCommand()
                    cmd.CommandText = TranslateSql(sSQL)
                    cmd.Transaction = trans
                    If lstValues IsNot Nothing Then
                        For i As Integer = 0 To lstValues.Count - 1
                            Dim param As DbParameter = cmd.CreateParameter()
                            param.ParameterName = "@p" & i
                            param.Value = If(lstValues(i), DBNull.Value)
                            cmd.Parameters.Add(param)
                        Next
                    End If
                    Return fnRun(cmd)
                End Using
            Finally
                If connOwn IsNot Nothing Then connOwn.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' T-SQL to SQLite: "SELECT TOP n" loses its TOP and gets " LIMIT n" at the end of its own SELECT
        ''' (before the parenthesis that closes it, or at the very end), and a "+" beside a string literal
        ''' becomes "||". Nothing inside a string literal is touched.
        ''' </summary>
        Private Function TranslateSql(ByVal sSQL As String) As String
            Dim sb As New StringBuilder()
            Dim stkLimits As New Stack(Of String)   ' the LIMIT owed at the end of each open parenthesis
            stkLimits.Push("")
            Dim iPos As Integer = 0
            For Each m As Match In s_rxToken.Matches(sSQL)
                sb.Append(sSQL, iPos, m.Index - iPos)
                iPos = m.Index + m.Length
                Select Case m.Value(0)
                    Case "'"c
                        sb.Append(If(m.Groups(1).Success, m.Value.Substring(0, m.Length - 1) & "||", m.Value))
                    Case "+"c
                        sb.Append("||")
                    Case "("c
                        stkLimits.Push("")
                        sb.Append("(")
                    Case ")"c
                        If stkLimits.Count > 1 Then sb.Append(stkLimits.Pop())
                        sb.Append(")")
                    Case Else
                        sb.Append(m.Value.Substring(0, 6))
                        stkLimits.Pop()
                        stkLimits.Push(" LIMIT " & m.Groups(2).Value & " ")
                End Select
            Next
            sb.Append(sSQL, iPos, sSQL.Length - iPos)
            Return sb.Append(stkLimits.Last()).ToString()
        End Function

        ''' <summary>T-SQL's CONCAT, which SQLite lacks: the arguments as text, NULL as "".</summary>
        <SqliteFunction(Name:="CONCAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Private Class cConcat
            Inherits SqliteFunction

            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Return String.Concat(args.Select(Function(o) Convert.ToString(o, CultureInfo.InvariantCulture)))
            End Function
        End Class
    End Class
End Namespace
