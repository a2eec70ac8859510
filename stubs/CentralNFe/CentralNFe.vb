' Stand-in for the receipt printer's library (CentralNFe.Net): only what the TEF screen's PIX print
' uses. The printer is a device that isn't here: the text sent to it is decoded (Base64 of IBM860
' bytes, parts split by <CompumateComando>, ESC/POS codes dropped) and its lines and QR code are
' appended to a text file, <printer>.txt, or Visualizacao.txt when no printer is named. Folder:
' env var CENTRALNFE_PASTA, else "Pasta=" in CentralNFe.ini beside the program, else the folder
' "Impressao" beside the program.
Imports System.IO
Imports System.Text

Namespace CentralNFe.Net
    Public Class PDFNFCeNovo
        Private fColunas As Integer

        ''' <summary>Only the last argument is used here: the font size of the line layout (1..3).</summary>
        Public Sub New(byNumero As Integer, bySerie As String, byModelo As Integer, byChave As String, byEmitente As String,
                       byCNPJ As String, byEndereco As String, byCidade As String, byUF As String, byIE As String,
                       byDestinatario As String, byProtocolo As String, byDataHora As String, byTamanhoFonte As Integer)
            fColunas = Choose(Math.Max(1, Math.Min(3, byTamanhoFonte)), 64, 48, 42)
        End Sub

        ''' <summary>
        ''' One printer line: expanded halves the columns, centred pads to the middle, bold wraps the
        ''' text in ESC E 1 / ESC E 0; it ends with CR LF when byQuebraLinha.
        ''' </summary>
        Public Function MontaLinha(byTexto As String, byExpandido As Boolean, byCentralizado As Boolean, byNegrito As Boolean, byQuebraLinha As Boolean) As String
            Dim lColunas As Integer = If(byExpandido, fColunas \ 2, fColunas)
            Dim lTexto As String = byTexto
            If byCentralizado AndAlso lTexto.Length < lColunas Then lTexto = Space((lColunas - lTexto.Length) \ 2) & lTexto
            If byNegrito Then lTexto = Chr(27) & "E" & Chr(1) & lTexto & Chr(27) & "E" & Chr(0)
            Return lTexto & If(byQuebraLinha, vbCrLf, "")
        End Function
    End Class

    Public Class NFCePDF
        Implements IDisposable
        Private Shared fTrava As New Object

        ''' <summary>The lines and QR codes of the last print.</summary>
        Public ReadOnly Property Linhas As New List(Of String)
        ''' <summary>The file the last print went to.</summary>
        Public Property Arquivo As String = ""

        ''' <summary>
        ''' byConteudo: Base64 of IBM860 text. byVisualizar: preview (no printer). byQRCode: the
        ''' text of the QR code printed where the content says &lt;CompumateQRCode&gt;.
        ''' </summary>
        Public Sub MontarPDF(byConteudo As String, byVisualizar As Boolean, byImpressora As String, byArquivoPDF As String, byQRCode As String,
                             byQRCodeTitulo As String, byCorte As Boolean, byDuasVias As Boolean, byParametro1 As String, byParametro2 As String, byParametro3 As String)
            Dim lTexto As String = Encoding.GetEncoding("IBM860").GetString(Convert.FromBase64String(byConteudo))
            Linhas.Clear()
            For Each lParte As String In Split(lTexto, "<CompumateComando>")
                If lParte.StartsWith("<CompumateIniciaImpressora>") Then Continue For
                If lParte.StartsWith("<CompumateQRCode>") Then
                    Linhas.Add("[QRCODE " & Mid(lParte, Len("<CompumateQRCode>") + 1) & "] " & byQRCode)
                ElseIf lParte.StartsWith("<CompumateCorte>") Then
                    If byCorte Then Linhas.Add("[CORTE]")
                ElseIf lParte <> "" Then
                    Dim lLinhasParte As String() = Split(Replace(SemComandos(lParte), vbCrLf, vbLf), vbLf)
                    For i As Integer = 0 To lLinhasParte.Length - If(lParte.EndsWith(vbLf), 2, 1)
                        Linhas.Add(lLinhasParte(i).TrimEnd())
                    Next
                End If
            Next
            Dim lNome As String = If(byVisualizar Or Trim(byImpressora) = "", "Visualizacao", Trim(byImpressora))
            For Each c As Char In Path.GetInvalidFileNameChars()
                lNome = lNome.Replace(c, "_"c)
            Next
            Dim lPasta As String = Pasta()
            Directory.CreateDirectory(lPasta)
            Arquivo = Path.Combine(lPasta, lNome & ".txt")
            SyncLock fTrava
                File.AppendAllText(Arquivo, "=== " & Format(Now, "dd/MM/yyyy HH:mm:ss") & If(byVisualizar, " (visualização)", " " & byImpressora) & vbCrLf &
                                   String.Join(vbCrLf, Linhas) & vbCrLf, New UTF8Encoding(False))
            End SyncLock
        End Sub

        ''' <summary>Drops ESC/POS commands: ESC @ takes one character after ESC, the others two.</summary>
        Private Function SemComandos(byTexto As String) As String
            Dim lSaida As New StringBuilder
            Dim i As Integer = 0
            Do While i < byTexto.Length
                If byTexto(i) = Chr(27) Then
                    i += If(i + 1 < byTexto.Length AndAlso byTexto(i + 1) = "@"c, 2, 3)
                Else
                    lSaida.Append(byTexto(i))
                    i += 1
                End If
            Loop
            Return lSaida.ToString()
        End Function

        Private Shared Function Pasta() As String
            Dim lPasta As String = Environment.GetEnvironmentVariable("CENTRALNFE_PASTA")
            If lPasta <> "" Then Return lPasta
            Dim lIni As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CentralNFe.ini")
            If File.Exists(lIni) Then
                For Each lLinha As String In File.ReadAllLines(lIni)
                    If lLinha.StartsWith("Pasta=", StringComparison.OrdinalIgnoreCase) AndAlso Trim(Mid(lLinha, 7)) <> "" Then Return Trim(Mid(lLinha, 7))
                Next
            End If
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Impressao")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Linhas.Clear()
        End Sub
    End Class
End Namespace
