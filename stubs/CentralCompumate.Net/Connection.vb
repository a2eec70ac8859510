' Stand-in for CentralCompumate.Net's Connection (the point of sale's SQL Server connection).
' Here it holds a SQLite database (Mono.Data.Sqlite) and turns the T-SQL it is given into
' SQLite in one place, TraduzSQL.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace CentralCompumate.Net

    Public Class Connection
        Friend fConexao As SqliteConnection
        Friend ReadOnly fTrava As New Object

        ''' <summary>Opens the database file; a new file gets the schema (src/TEF.sql, embedded).</summary>
        Friend Sub Abrir(ByVal byArquivo As String)
            SyncLock fTrava
                If fConexao IsNot Nothing Then fConexao.Dispose()
                Dim lNovo As Boolean = Not File.Exists(byArquivo)
                fConexao = New SqliteConnection("Data Source=" & byArquivo)
                fConexao.Open()
                If lNovo Then
                    Using lLeitor As New StreamReader(GetType(Connection).Assembly.GetManifestResourceStream("TEF.sql"))
                        Using lCmd As New SqliteCommand(lLeitor.ReadToEnd, fConexao)
                            lCmd.ExecuteNonQuery()
                        End Using
                    End Using
                End If
            End SyncLock
        End Sub

        ''' <summary>Runs bySql (T-SQL) and gives the rows it changed; byParametros binds @names.</summary>
        Public Function Execute(ByVal bySql As String, Optional ByVal byParametros As Dictionary(Of String, Object) = Nothing) As Integer
            SyncLock fTrava
                Using lCmd As SqliteCommand = Comando(bySql, byParametros)
                    Return lCmd.ExecuteNonQuery()
                End Using
            End SyncLock
        End Function

        Friend Function Comando(ByVal bySql As String, ByVal byParametros As Dictionary(Of String, Object)) As SqliteCommand
            If fConexao Is Nothing Then Throw New InvalidOperationException("Conexão com o banco de dados não foi aberta.")
            Dim lCmd As New SqliteCommand(TraduzSQL(bySql), fConexao)
            If byParametros IsNot Nothing Then
                For Each lPar In byParametros
                    lCmd.Parameters.AddWithValue(IIf(lPar.Key.StartsWith("@"), lPar.Key, "@" & lPar.Key), IIf(lPar.Value Is Nothing, DBNull.Value, lPar.Value))
                Next
            End If
            Return lCmd
        End Function

        ''' <summary>The T-SQL the library sends, as SQLite: TOP n, ISNULL, getdate(), CONVERT(NUMERIC, x), GERAL..</summary>
        Friend Shared Function TraduzSQL(ByVal bySql As String) As String
            Dim lSql As String = Regex.Replace(bySql, "\bGERAL\.\.", "", RegexOptions.IgnoreCase)
            lSql = Regex.Replace(lSql, "\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase)
            lSql = Regex.Replace(lSql, "\bgetdate\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
            lSql = Regex.Replace(lSql, "\bCONVERT\s*\(\s*NUMERIC\s*,\s*([^()]+?)\s*\)", "CAST($1 AS NUMERIC)", RegexOptions.IgnoreCase)
            Dim lTop As Match = Regex.Match(lSql, "^\s*SELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If lTop.Success Then lSql = "SELECT " & lSql.Substring(lTop.Length).TrimEnd(" "c, ";"c) & " LIMIT " & lTop.Groups(1).Value
            Return lSql
        End Function
    End Class

End Namespace
