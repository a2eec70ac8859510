' Stand-in for CentralCompumate.Net's Commander (the point of sale's data and utility library,
' also named CentralDranolix.Net): settings file, connection, log and the text helpers the TEF
' library calls. Written from its callers in src/.
Imports System.IO

Namespace CentralCompumate.Net

    Public Class Commander
        ''' <summary>Address of the data service; "" = straight to the database. Set by CarregarConexao.</summary>
        Public Property URL As String = ""
        ''' <summary>The program's folder, without a trailing separator.</summary>
        Public Property Path As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
        ''' <summary>The SQLite file that stands in for the database (BancoDados in conexao.ini).</summary>
        Public Property BancoDados As String = ""

        Private Shared fTrava As New Object

        ''' <summary>
        ''' Reads the settings file beside the program (byArquivo, "" = conexao.ini): Chave=Valor lines,
        ''' BancoDados (database file, default tef.db beside the program) and URL (service, default "").
        ''' </summary>
        Public Function CarregarConexao(ByVal byArquivo As String) As Boolean
            Dim lArquivo As String = IIf(byArquivo = "", System.IO.Path.Combine(Path, "conexao.ini"), byArquivo)
            BancoDados = System.IO.Path.Combine(Path, "tef.db")
            URL = ""
            Try
                If File.Exists(lArquivo) Then
                    For Each lLinha As String In File.ReadAllLines(lArquivo)
                        Dim lPos As Integer = lLinha.IndexOf("="c)
                        If lPos <= 0 Or lLinha.TrimStart.StartsWith(";") Or lLinha.TrimStart.StartsWith("#") Then Continue For
                        Dim lValor As String = lLinha.Substring(lPos + 1).Trim
                        Select Case UCase(lLinha.Substring(0, lPos).Trim)
                            Case "BANCODADOS"
                                If lValor <> "" Then BancoDados = System.IO.Path.Combine(Path, lValor)
                            Case "URL"
                                URL = lValor.TrimEnd("/"c)
                        End Select
                    Next
                End If
                Return True
            Catch ex As Exception
                GravarLog("CarregarConexao: " & ex.Message, True, "", "")
                Return False
            End Try
        End Function

        ''' <summary>Opens byConexao on the database file (BancoDados); a new file gets the schema.</summary>
        Public Function ConectarBase(ByVal byConexao As Connection, ByVal byBase As String, ByVal byServidor As String, ByVal byTimeOut As Integer, ByVal byMensagem As Boolean) As Boolean
            Try
                If BancoDados = "" Then BancoDados = System.IO.Path.Combine(Path, "tef.db")
                byConexao.Abrir(BancoDados)
                Return True
            Catch ex As Exception
                GravarLog("ConectarBase " & byBase & ": " & ex.Message, True, "", "")
                If byMensagem Then MsgBox(ex.Message, MsgBoxStyle.Information, "Mensagem para admin")
                Return False
            End Try
        End Function

        ''' <summary>True when the database answers on byConexao.</summary>
        Public Function ValidarUsuario(ByVal byConexao As Connection) As Boolean
            Try
                Dim lTbl As New Recordset
                lTbl.Open(byConexao, "SELECT 1 AS Ok")
                Return Not lTbl.EOF
            Catch ex As Exception
                GravarLog("ValidarUsuario: " & ex.Message, True, "", "")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Appends byMensagem to the log file beside the program (byArquivo, "" = tef.log).
        ''' byDataHora True prefixes the line with date and time; byComplemento is appended after it.
        ''' </summary>
        Public Sub GravarLog(ByVal byMensagem As String, ByVal byDataHora As Boolean, ByVal byArquivo As String, ByVal byComplemento As String)
            Dim lLinha As String = byMensagem & byComplemento
            If byDataHora Then lLinha = Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & lLinha
            Try
                SyncLock fTrava
                    File.AppendAllText(System.IO.Path.Combine(Path, IIf(byArquivo = "", "tef.log", byArquivo)), lLinha & Environment.NewLine)
                End SyncLock
            Catch
            End Try
        End Sub

        ''' <summary>byDefault when byValor is Nothing, DBNull or ""; the default "**" stands for 0.</summary>
        Public Function ValNull(ByVal byValor As Object, ByVal byDefault As Object) As Object
            If byValor Is Nothing OrElse IsDBNull(byValor) OrElse (TypeOf byValor Is String AndAlso CStr(byValor) = "") Then
                If TypeOf byDefault Is String AndAlso CStr(byDefault) = "**" Then Return 0
                Return byDefault
            End If
            Return byValor
        End Function

        ''' <summary>
        ''' byValor at exactly byTamanho characters: byTipo "T" (text) pads with spaces on the right,
        ''' any other type pads with zeros on the left; longer values are cut.
        ''' </summary>
        Public Function CFixo(ByVal byValor As Object, ByVal byTamanho As Integer, ByVal byTipo As String) As String
            Dim lTexto As String = CStr(ValNull(byValor, ""))
            If lTexto.Length > byTamanho Then Return lTexto.Substring(0, byTamanho)
            If UCase(byTipo) = "T" Then Return lTexto.PadRight(byTamanho)
            Return lTexto.PadLeft(byTamanho, "0"c)
        End Function

        ''' <summary>The digits of byTexto, plus any character listed in byPermitidos.</summary>
        Public Function SoNumeros(ByVal byTexto As Object, ByVal byPermitidos As String) As String
            Dim lRetorno As New System.Text.StringBuilder
            For Each lC As Char In CStr(ValNull(byTexto, ""))
                If Char.IsDigit(lC) Or (byPermitidos <> "" AndAlso byPermitidos.IndexOf(lC) >= 0) Then lRetorno.Append(lC)
            Next
            Return lRetorno.ToString
        End Function
    End Class

End Namespace
