' Runs one TEF payment or administrative operation on a worker thread while the form shows its
' progress, taking the text from shared state in Geral. When the form is first activated, Timer1
' and fThread start. Processa calls the fOrigem method chosen by pbAcao and sets DialogResult from
' its outcome, which closes the form when it is shown modally. Each timer tick calls SetMensagem
' on the UI thread. It reads the Geral title, message, value and Pix QR fields whenever
' glTEFMudouMensagem is set, rearranges the layout, shows a QR code or an animated card image, and
' copies the result to the customer monitor form. Key presses and the back button write glTEFESC,
' the Escape request that the TEF side reads.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Threading
Imports CentralNFe
Imports CentralPix.Net
Imports MessagingToolkit.Barcode
Imports Newtonsoft.Json

Public Class frmTEF
    ''' <summary>
    ''' Picks the branch Processa runs; each of the ten values has its own case there.
    ''' </summary>
    Public Enum TEFAcao As Byte
        EfetuarOperacao
        Administrativo
        Recebimento
        Bancario
        Recarga
        PagamentoTitulo
        ConcluirOperacao
        Cancelar
        Reimprimir
        ObtemDadoPinpad
    End Enum
    'criação dos threads
    Private fAtivo As Boolean = False
    ''' <summary>
    ''' Becomes True once a card animation has been chosen; until then StopGif and StartGif do
    ''' nothing, because fAnimatedImage is still Nothing.
    ''' </summary>
    Private fGifAtivo As Boolean = False
    ''' <summary>
    ''' Zero means the non-self-checkout form has not yet grown to hold the QR picture; otherwise it
    ''' is the top where the QR picture sits.
    ''' </summary>
    Private fTopQRCode As Single = 0
    ''' <summary>
    ''' pbImagem geometry captured in the constructor and restored when the self-checkout QR code is
    ''' hidden again.
    ''' </summary>
    Private fGifCartaoLeft As Single
    Private fGifCartaoWidth As Single
    Private fGifCartaoHeight As Single
    ''' <summary>
    ''' Normal message height, and the height used when the message also covers the image panel.
    ''' </summary>
    Private fMensagemHeight As Single
    Private fMensagemTodaTelaHeight As Single
    ''' <summary>
    ''' Base message font, 4 points larger in self-checkout; SetMensagem adds 8 more when the
    ''' message fills the screen.
    ''' </summary>
    Private fFontInicial As Font
    Private fFontTituloInicial As Font
    ''' <summary>
    ''' TEF object that performs the operation and supplies SelfCheckout, its layout top and
    ''' fTEFTipo.
    ''' </summary>
    Private fOrigem As TEF
    ''' <summary>
    ''' Passed unchanged to AdministrativoThread.
    ''' </summary>
    Private fOpcao As String
    ''' <summary>
    ''' Passed to ObtemDadoPinpadThread for the ObtemDadoPinpad action.
    ''' </summary>
    Public pbObtemDadoPinPadTipo As String
    Public pbAcao As frmTEF.TEFAcao
    Public pbPix As Boolean
    ''' <summary>
    ''' A single thread instance. A Thread can be started only once, so frmTEF_Activated guards its
    ''' Start with fAtivo.
    ''' </summary>
    Private fThread As Object = New Threading.Thread(AddressOf Processa)
    ''' <summary>
    ''' Mirror of this form for the customer screen; it is shown in Load and disposed on close only
    ''' when Geral.glAbrirTecladoVirtual is set.
    ''' </summary>
    Private fFrmMonitorCliente As New frmTEFMonitorCliente
    ''' <summary>
    ''' Reused QR picture named "picQRCode" so that Controls.RemoveByKey can find it on this form
    ''' and on the mirror.
    ''' </summary>
    Private fImageQRCode As New PictureBox

    ''' <summary>
    ''' Sizes the form for either a full-width self-checkout layout or a strip that holds only the
    ''' message, then records the geometry that SetMensagem later restores.
    ''' </summary>
    Public Sub New(byOrigem As TEF, Optional byTitulo As String = "", Optional byOpcao As String = "")
        InitializeComponent()
        fOrigem = byOrigem
        fOpcao = byOpcao

        Me.BackColor = Geral.glSmartPDVCor
        lblTitulo.BackColor = Geral.glSmartPDVCor
        lblMensagem.ForeColor = Geral.glSmartPDVCor

        ' The copy keeps the original title size, so AjustaFonteTitulo can shrink it and restore
        ' it repeatedly.
        fFontTituloInicial = New Font(lblTitulo.Font.FontFamily, lblTitulo.Font.Size, lblTitulo.Font.Style)
        If byTitulo <> "" Then
            lblTitulo.Text = byTitulo
            AjustaFonteTitulo()
        End If
        cmdVoltar.BorderColor = Me.BackColor

        fFontInicial = New Font(lblMensagem.Font.FontFamily, lblMensagem.Font.Size, lblMensagem.Font.Style)
        If fOrigem.SelfCheckout Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Top = fOrigem.SelfCheckoutMensagemTop
            Me.Left = 0
            Me.Width = Screen.PrimaryScreen.Bounds.Width
            Me.Height = Screen.PrimaryScreen.Bounds.Height - Me.Top

            fFontInicial = New Font(lblMensagem.Font.FontFamily, lblMensagem.Font.Size + 4, lblMensagem.Font.Style)
            lblMensagem.Height = 75
            lblMensagem.Font = fFontInicial
            ' The panels are shown first: Mono moves an anchored panel to the new bottom only once
            ' it is visible.
            pnRodape.Visible = True
            pnValor.Visible = True
            ' The image panel fills the space between the bottom of the message label and the
            ' value panel.
            pnImagem.Top = lblMensagem.Top + lblMensagem.Height
            pnImagem.Height = pnValor.Top - pnImagem.Top
            pnRodape.BackColor = Geral.glSmartPDVCor
            Panel3.Visible = False
        Else
            ' Outside self-checkout the form ends one pixel below the message label; the QR branch
            ' later adds 420 pixels.
            Me.Height = lblMensagem.Top + lblMensagem.Height + 1
        End If

        ' Taken before any QR code resizes pbImagem, so the card image box can be put back
        ' exactly.
        fGifCartaoLeft = pbImagem.Left
        fGifCartaoWidth = pbImagem.Width
        fGifCartaoHeight = pbImagem.Height

        fMensagemHeight = lblMensagem.Height
        ' The message label plus the image panel, the height the label takes when no image is
        ' shown.
        fMensagemTodaTelaHeight = lblMensagem.Height + pnImagem.Height

        lblMensagem.BringToFront()

        Geral.TEFSetaMensagem("Aguarde...", False, "", "")
    End Sub

    ''' <summary>
    ''' Clears the shared value and Escape request so the next TEF form does not inherit them.
    ''' </summary>
    Private Sub frmTEF_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Geral.glTEFMensagemValor = 0
        Geral.glTEFESC = 0

        If Geral.glAbrirTecladoVirtual Then fFrmMonitorCliente.Dispose()
        ' Not disposed here: under Mono that hangs when the worker thread set DialogResult. The
        ' timer is stopped so the closed form no longer takes the messages meant for the next one.
        Timer1.Stop()

    End Sub

    ''' <summary>
    ''' "I" prints the Pix QR receipt whenever a Pix QR code is present, even while input is locked.
    ''' Under glTEFBloquear, for SiTef and Elgin, Escape is stored in glTEFESC, any other key clears
    ''' it, and the key is swallowed. Other TEF types get no handling.
    ''' </summary>
    Private Sub frmTEF_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.I Then
            If Geral.glTEFPix And Geral.glTEFPixQRCode <> "" Then
                ImprimePix()
            End If
            e.Handled = True
        Else
            If Geral.glTEFBloquear Then
                If fOrigem.fTEFTipo = TEF.TEFTipo.TEFSiTef Then
                    If e.KeyCode = Keys.Escape Then
                        Geral.glTEFESC = Keys.Escape
                    Else
                        Geral.glTEFESC = 0
                    End If
                    e.Handled = True
                    Exit Sub
                ElseIf fOrigem.fTEFTipo = TEF.TEFTipo.TEFElgin Then
                    If e.KeyCode = Keys.Escape Then
                        Geral.glTEFESC = Keys.Escape
                    Else
                        Geral.glTEFESC = 0
                    End If
                    e.Handled = True
                Else

                End If
            Else

            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds a printer command stream: ESC @ initialise and ESC 3 0 line spacing, the Pix value
    ''' line, a QR marker with size 175, two blank lines and a cut. Each part carries a
    ''' CompumateComando tag. The stream is encoded with code page IBM860, converted to Base64 and
    ''' handed to NFCePDF.MontarPDF together with the QR text.
    ''' </summary>
    Public Sub ImprimePix()

        Dim lxLinhaDet As String
        ' Used only for MontaLinha, which formats the printed lines.
        Dim lxCaixa As New CentralNFe.Net.PDFNFCeNovo(0, "", 0, "", "", "", "", "", "", "", "", "", "", 2)
        lxLinhaDet = "<CompumateComando><CompumateIniciaImpressora>" & Chr(27) + "@" + Chr(27) + "3" + Chr(0) + Chr(13) + Chr(10)
        lxLinhaDet = lxLinhaDet & "<CompumateComando>" & lxCaixa.MontaLinha("P I X     R$ " + Format(Geral.glTEFMensagemValor, "###,###,##0.00"), False, True, True, True)
        lxLinhaDet = lxLinhaDet & "<CompumateComando><CompumateQRCode>175"
        lxLinhaDet = lxLinhaDet & "<CompumateComando>" & lxCaixa.MontaLinha(" ", False, True, True, True)
        lxLinhaDet = lxLinhaDet & "<CompumateComando>" & lxCaixa.MontaLinha(" ", False, True, True, True)
        lxLinhaDet = lxLinhaDet & "<CompumateComando><CompumateCorte>"

        lxLinhaDet = Convert.ToBase64String(System.Text.Encoding.GetEncoding("IBM860").GetBytes(lxLinhaDet))

        Dim lxCentralPDF As New CentralNFe.Net.NFCePDF
        ' With a configured printer name the receipt goes to that printer; otherwise MontarPDF is
        ' called with its second argument True and no printer.
        If Geral.glImpressora <> "" Then
            lxCentralPDF.MontarPDF(lxLinhaDet, False,
                                       Geral.glImpressora, "", Geral.glTEFPixQRCode, "", True, False, "", "", "")
        Else
            lxCentralPDF.MontarPDF(lxLinhaDet, True, "", "", Geral.glTEFPixQRCode, "", True, False, "", "", "")
        End If

        lxCentralPDF.Dispose()

    End Sub
    ''' <summary>
    ''' While locked, KeyPress and KeyUp swallow every key, so the worker's screens cannot be typed
    ''' into.
    ''' </summary>
    Private Sub frmTEF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If Geral.glTEFBloquear Then
            e.Handled = True
        Else

        End If
    End Sub

    Private Sub frmTEF_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If Geral.glTEFBloquear Then
            e.Handled = True
        Else

        End If
    End Sub
    ''' <summary>
    ''' Activated fires every time the form regains focus; fAtivo makes the start happen once.
    ''' </summary>
    Private Sub frmTEF_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If fAtivo Then Exit Sub
        fAtivo = True

        ' The timer starts first: a worker that ends at once closes the form, which stops it.
        Timer1.Start()
        fThread.Start()
    End Sub
    ''' <summary>
    ''' A title longer than 25 characters drops 6 points. For example, a 30-character title with a
    ''' 20 pt base font becomes 14 pt. Shorter titles go back to the saved font.
    ''' </summary>
    Public Sub AjustaFonteTitulo()
        'Não realiza ajuste de fonte caso seja maquina de cartão
        If fOrigem.SelfCheckout Then Exit Sub

        If lblTitulo.Text.Length > 25 Then
            lblTitulo.Font = New Font(fFontTituloInicial.FontFamily, fFontTituloInicial.Size - 6, fFontTituloInicial.Style)
        Else
            lblTitulo.Font = fFontTituloInicial
        End If
    End Sub
    ''' <summary>
    ''' Called on every tick and returns at once unless the message changed. There are three paths:
    ''' Pix with an empty message and no QR hides the QR; a Pix QR code shows it; otherwise
    ''' self-checkout chooses a card animation from the exact message text.
    ''' </summary>
    Public Sub SetMensagem()
        If Not Geral.glTEFMudouMensagem Then Exit Sub

        ' Cleared before reading, so a change the worker makes during this run sets the flag again
        ' and shows on the next tick.
        Geral.glTEFMudouMensagem = False
        Dim lxMonitorClienteQRChanged As Boolean = False
        Try
            If Geral.glTEFTitulo <> "" Then
                lblTitulo.Text = Geral.glTEFTitulo
                AjustaFonteTitulo()
            End If
            ' Only positive values are written, so a zero keeps the previous total on screen.
            If Geral.glTEFMensagemValor > 0 Then
                lblValorTotal.Text = "R$ " + Format(Geral.glTEFMensagemValor, "###,###,##0.00")
            End If

            ' Non-self-checkout reverses what the QR branch adds: 420 pixels of height, a
            ' 210-pixel upward shift and the pushed-down message. Resetting fTopQRCode lets the
            ' next QR code grow the form again.
            If Geral.glTEFPix And Geral.glTEFMensagem = "" And Geral.glTEFPixQRCode = "" Then
                'Esconde o QR Code

                If fOrigem.SelfCheckout Then
                    pbImagem.Left = fGifCartaoLeft
                    pbImagem.Width = fGifCartaoWidth
                    pbImagem.Height = fGifCartaoHeight
                    pbImagem.SizeMode = PictureBoxSizeMode.Normal
                Else
                    Me.Height = Me.Height - 420
                    Me.Top = Me.Top + 210
                    lblMensagem.Top = lblMensagem.Top - 420
                    Me.Controls.RemoveByKey("picQRCode")
                    pnImagem.Visible = True
                    fTopQRCode = 0

                    Me.Refresh()
                End If
                lxMonitorClienteQRChanged = True

                SetMensagemMonitorCliente(lxMonitorClienteQRChanged)
                ' Returns before the font adjustment; the message text is empty in this case
                ' anyway.
                Exit Sub
            Else
                lblMensagem.Text = Geral.glTEFMensagem

                'Mostra QR Code
                If Geral.glTEFPix And Geral.glTEFPixQRCode <> "" Then
                    ' Self-checkout draws the QR code into pbImagem and centres it. For example, a
                    ' 1024-pixel panel gives Left = (1024 - 420) / 2 = 302.
                    If fOrigem.SelfCheckout Then
                        Dim lxEncoder = New MessagingToolkit.Barcode.BarcodeEncoder()
                        lxEncoder.CharacterSet = "UTF-8"
                        lxEncoder.ErrorCorrectionLevel = MessagingToolkit.Barcode.QRCode.Decoder.ErrorCorrectionLevel.L
                        lxEncoder.ForeColor = Drawing.Color.Black
                        lxEncoder.BackColor = Drawing.Color.White
                        lxEncoder.QuietZone = 1
                        lxEncoder.Width = 418
                        lxEncoder.Height = 418
                        lxEncoder.MarginSize = 0

                        pbImagem.Image = lxEncoder.Encode(BarcodeFormat.QRCode, Geral.glTEFPixQRCode)
                        pbImagem.SizeMode = PictureBoxSizeMode.CenterImage

                        pbImagem.Width = 420
                        pbImagem.Height = 420
                        pbImagem.Left = (pnImagem.Width - pbImagem.Width) / 2
                        lblMensagem.Height = fMensagemHeight
                    Else
                        fImageQRCode.Name = "picQRCode"
                        ' The form grows only for the first QR code. It gains 420 pixels and moves
                        ' up 210 so its centre stays put, and the QR takes the message's old top
                        ' while the message moves below it. Later QR updates reuse that top.
                        If fTopQRCode = 0 Then
                            Me.Height = Me.Height + 420
                            Me.Top = Me.Top - 210
                            fTopQRCode = lblMensagem.Top
                            lblMensagem.Top = lblMensagem.Top + 420
                        End If
                        fImageQRCode.Top = fTopQRCode

                        Dim lxEncoder = New MessagingToolkit.Barcode.BarcodeEncoder()
                        lxEncoder.CharacterSet = "UTF-8"
                        lxEncoder.ErrorCorrectionLevel = MessagingToolkit.Barcode.QRCode.Decoder.ErrorCorrectionLevel.L
                        lxEncoder.ForeColor = Drawing.Color.Black
                        lxEncoder.BackColor = Drawing.Color.White
                        lxEncoder.QuietZone = 1
                        lxEncoder.Width = 418
                        lxEncoder.Height = 418
                        lxEncoder.MarginSize = 0
                        fImageQRCode.Height = 420
                        fImageQRCode.Width = Me.Width
                        fImageQRCode.SizeMode = PictureBoxSizeMode.CenterImage
                        ' For Elgin, glTEFPixQRCode holds hex text of an image, which is decoded
                        ' and loaded directly; other TEF types encode the text as a QR code.
                        If fOrigem.fTEFTipo = TEF.TEFTipo.TEFElgin Then
                            'passa apenas a imagem
                            Dim lxBytes As Byte() = HexToByteArray(Geral.glTEFPixQRCode)
                            Dim lxstream As IO.Stream = New IO.MemoryStream(lxBytes)
                            fImageQRCode.Image = Image.FromStream(lxstream)
                        Else
                            fImageQRCode.Image = lxEncoder.Encode(BarcodeFormat.QRCode, Geral.glTEFPixQRCode)
                        End If
                        Me.Controls.Add(fImageQRCode)
                        pnImagem.Visible = False
                    End If


                    lxMonitorClienteQRChanged = True
                    lblMensagem.Refresh()
                    Me.Refresh()
                Else
                    ' Each animation case stops the current GIF and removes the Paint handler
                    ' before adding it again, so the handler is attached once. It then swaps the
                    ' bitmap and restarts the animation.
                    If fOrigem.SelfCheckout Then
                        Select Case lblMensagem.Text
                            Case "Insira ou passe o cartao na leitora", "Aproxime, insira ou passe o cartao na leitora",
                            "INSIRA OU PASSE O CARTAO",
                            "Aguarde a passagem/insercao/aproximacao do cartao no PIN-Pad."
                                pbImagem.Image = Nothing
                                StopGif()
                                RemoveHandler pbImagem.Paint, AddressOf pbImagem_Paint
                                lblMensagem.Height = fMensagemHeight
                                pbImagem.Height = 384
                                If Not fOrigem.SelfCheckout Then
                                    If Me.Height <> 566 Then
                                        Me.Top = (Me.Top - ((566 - Me.Height) / 2))
                                        Me.Height = 566
                                        pnImagem.Top = 179
                                    End If
                                End If
                                fAnimatedImage = fMaquinaCartao_Inserindo
                                AddHandler pbImagem.Paint, AddressOf pbImagem_Paint
                                fGifAtivo = True
                                StartGif()
                            Case "Retire o cartao da leitora", "RETIRE O CARTAO", "Transacao aprovada, RETIRE O CARTAO"
                                pbImagem.Image = Nothing
                                StopGif()
                                RemoveHandler pbImagem.Paint, AddressOf pbImagem_Paint
                                lblMensagem.Height = fMensagemHeight
                                pbImagem.Height = 384
                                fAnimatedImage = fMaquinaCartao_Retirando
                                AddHandler pbImagem.Paint, AddressOf pbImagem_Paint
                                fGifAtivo = True
                                StartGif()
                            Case "AGUARDE A SENHA",
                            "SOLICITE A SENHA"
                                pbImagem.Image = Nothing
                                StopGif()
                                RemoveHandler pbImagem.Paint, AddressOf pbImagem_Paint
                                ' Both password prompts are shown as the same fixed text, with a
                                ' shorter image area.
                                lblMensagem.Text = "DIGITE A SENHA"
                                lblMensagem.Height = fMensagemHeight
                                pbImagem.Height = 280
                                fAnimatedImage = fMaquinaCartao_Senha
                                AddHandler pbImagem.Paint, AddressOf pbImagem_Paint
                                fGifAtivo = True
                                StartGif()
                            Case Else
                                'se a imagem nao esta visivel, a mensagem ocupa a tela toda
                                If pbImagem.Visible = False Then
                                    lblMensagem.Height = fMensagemTodaTelaHeight
                                End If
                        End Select

                    End If
                End If

            End If
            ' A full-screen message gets the font 8 points above the base.
            If fOrigem.SelfCheckout Then
                If lblMensagem.Height = fMensagemTodaTelaHeight Then
                    lblMensagem.Font = New Font(fFontInicial.FontFamily, fFontInicial.Size + 8, fFontInicial.Style)
                Else
                    lblMensagem.Font = fFontInicial
                End If
            End If
            SetMensagemMonitorCliente(lxMonitorClienteQRChanged)
        Catch ex As Exception
            'delegate - Trabalha com threads
            Geral.glTEFMudouMensagem = True
            ' The flag is restored so the failed update is retried. The three-argument delegate
            ' can wrap the parameterless SetMensagem through VB relaxed delegate conversion, and
            ' the arguments are ignored.
            Dim d As New DelegateChamadaSegura(AddressOf SetMensagem)
            ' On the form's own thread the next tick tries again; Invoke would call back at once.
            If lblMensagem.InvokeRequired Then lblMensagem.Invoke(d, New Object() {Geral.glTEFMensagem, Geral.glTEFPix, Geral.glTEFPixQRCode})
        End Try

    End Sub
    ''' <summary>
    ''' Copies the title, font, size, position, message and panel visibility to the customer form
    ''' when it is in use. Any exception is swallowed so the mirror cannot disturb the main form.
    ''' </summary>
    Public Sub SetMensagemMonitorCliente(byAlterouQRCode As Boolean)
        If Not Geral.glAbrirTecladoVirtual Then Exit Sub

        Try

            fFrmMonitorCliente.lblTitulo.Text = lblTitulo.Text
            fFrmMonitorCliente.lblTitulo.Font = lblTitulo.Font
            fFrmMonitorCliente.Height = Me.Height
            fFrmMonitorCliente.Top = Me.Top
            'ajusta posição dos componentes em função de quando tem ou nao QRCODe
            fFrmMonitorCliente.lblMensagem.Top = lblMensagem.Top
            If byAlterouQRCode Then
                fFrmMonitorCliente.Controls.RemoveByKey("picQRCode")
            End If
            fFrmMonitorCliente.pnImagem.Visible = pnImagem.Visible
            fFrmMonitorCliente.fTopQRCode = fTopQRCode
            fFrmMonitorCliente.lblMensagem.Text = lblMensagem.Text
            ' The copied PictureBox ends up on the mirror only: a control has one parent, and the
            ' second Add moves it there.
            If Me.Controls.IndexOfKey("picQRCode") > 0 And byAlterouQRCode Then
                Dim lxImageQRCode As New PictureBox
                'Mostra QR Code
                lxImageQRCode.Name = "picQRCode"
                If fTopQRCode = 0 Then
                    Me.Height = Me.Height + 420
                    Me.Top = Me.Top - 210
                    fTopQRCode = lblMensagem.Top
                    lblMensagem.Top = lblMensagem.Top + 420
                End If
                lxImageQRCode.Top = fImageQRCode.Top

                lxImageQRCode.Height = fImageQRCode.Height
                lxImageQRCode.Width = fImageQRCode.Width
                lxImageQRCode.SizeMode = fImageQRCode.SizeMode
                lxImageQRCode.Image = fImageQRCode.Image

                Me.Controls.Add(lxImageQRCode)
                fFrmMonitorCliente.Controls.Add(lxImageQRCode)
            End If
            fFrmMonitorCliente.CentralizaTela()

            fFrmMonitorCliente.lblMensagem.Refresh()
            fFrmMonitorCliente.Refresh()
        Catch Ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Turns each pair of hex digits into one byte. For example, "0AFF" gives {10, 255}. A null or
    ''' odd-length input throws, and Convert.ToByte throws on a non-hex pair.
    ''' </summary>
    Private Function HexToByteArray(ByVal hexString As String) As Byte()
        If hexString Is Nothing Then
            Throw New ArgumentNullException("hexString")

        ElseIf hexString.Length Mod 2 <> 0 Then
            Throw New ArgumentException("hexString must have an even length")

        End If

        Dim array(hexString.Length / 2 - 1) As Byte

        For i As Integer = 0 To hexString.Length - 1 Step 2
            Dim bt As String = hexString.Substring(i, 2)
            ' i is always even, so i / 2 is a whole number even though / yields a Double.
            array(i / 2) = Convert.ToByte(bt, 16)
        Next

        Return array
    End Function
    ''' <summary>
    ''' Polls the shared message state on the UI thread, where the controls can be changed.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        SetMensagem()
    End Sub

    ''' <summary>
    ''' Only SiTef turns the button into an Escape request; for other TEF types it does nothing.
    ''' </summary>
    Private Sub cmdVoltar_Click(sender As Object, e As EventArgs) Handles cmdVoltar.Click
        If fOrigem.fTEFTipo = TEF.TEFTipo.TEFSiTef Then
            'cria comportamento para ESC
            Geral.glTEFESC = Keys.Escape
        End If

    End Sub

#Region "GIF"
    ''' <summary>
    ''' Card animations loaded from resources when the form is built; fAnimatedImage points to one
    ''' of them.
    ''' </summary>
    Private fMaquinaCartao_Inserindo As Bitmap = My.Resources.MaquinaCartao_Inserindo
    Private fMaquinaCartao_Retirando As Bitmap = My.Resources.MaquinaCartao_Retirando
    Private fMaquinaCartao_Senha As Bitmap = My.Resources.MaquinaCartao_Senha

    'Manipula imagem GIF com transparencia para mostrar maquina cartão SiTef com a palavra INSIRA O CARTÃO
    Dim fCurrentlyAnimating As Boolean = False
    Private fAnimatedImage As Bitmap

    ''' <summary>
    ''' Each repaint makes sure the GIF is registered, advances it to the current frame and
    ''' stretches that frame over the box; OnFrameChanged invalidates the box to trigger the next
    ''' repaint.
    ''' </summary>
    Private Sub pbImagem_Paint(sender As Object, e As PaintEventArgs)
        AnimateImage()
        ImageAnimator.UpdateFrames()
        e.Graphics.DrawImage(fAnimatedImage, 0, 0, pbImagem.Width, pbImagem.Height)
    End Sub

    ''' <summary>
    ''' Registers only on the first paint; later image swaps register through StartGif.
    ''' </summary>
    Public Sub AnimateImage()
        If Not fCurrentlyAnimating Then
            ImageAnimator.Animate(fAnimatedImage, AddressOf OnFrameChanged)
            fCurrentlyAnimating = True
        End If
    End Sub

    Private Sub OnFrameChanged(ByVal sender As Object, ByVal e As EventArgs)
        pbImagem.Invalidate()
    End Sub

    Public Sub StopGif()
        If fGifAtivo Then
            ImageAnimator.StopAnimate(fAnimatedImage, AddressOf OnFrameChanged)
        End If
    End Sub

    Public Sub StartGif()
        If fGifAtivo Then
            ImageAnimator.Animate(fAnimatedImage, AddressOf OnFrameChanged)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Runs on fThread. An EfetuarOperacao result that matches none of its four cases leaves
    ''' DialogResult unset, so the form stays open. ConcluirOperacao, Reimprimir and Bancario always
    ''' report OK.
    ''' </summary>
    Private Sub Processa()
        Select Case pbAcao
            Case TEFAcao.EfetuarOperacao
                Select Case fOrigem.EfetuaOperacaoThreadNovo
                    ' Error maps to Cancel and success to OK. The two ImprimirCupomAoSelecionarNao
                    ' outcomes map to Abort and Ignore so the caller can tell them apart.
                    Case TEF.TEFRetornoEfetuarOperacao.Erro
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Case TEF.TEFRetornoEfetuarOperacao.OK
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                    Case TEF.TEFRetornoEfetuarOperacao.Erro_ImprimirCupomAoSelecionarNao
                        Me.DialogResult = Windows.Forms.DialogResult.Abort
                    Case TEF.TEFRetornoEfetuarOperacao.OK_ImprimirCupomAoSelecionarNao
                        Me.DialogResult = Windows.Forms.DialogResult.Ignore
                End Select

            Case TEFAcao.ConcluirOperacao
                fOrigem.ConcluirOperacaoThread()
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case TEFAcao.PagamentoTitulo
                If fOrigem.PagamentoTituloThread(pbPix) = False Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If

            Case TEFAcao.Cancelar
                If fOrigem.CancelarThread() = False Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If

            Case TEFAcao.Reimprimir
                fOrigem.ReimprimirThread()
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case TEFAcao.Administrativo
                If fOrigem.AdministrativoThread(fOpcao) = False Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If

            Case TEFAcao.Recebimento
                If fOrigem.RecebimentoThread = False Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If

            Case TEFAcao.Bancario
                fOrigem.BancarioThread()
                Me.DialogResult = Windows.Forms.DialogResult.OK


            Case TEFAcao.Recarga
                If fOrigem.RecargaThread = False Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If

            Case TEFAcao.ObtemDadoPinpad
                If fOrigem.ObtemDadoPinpadThread(pbObtemDadoPinPadTipo) = False Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Used only by the Invoke retry in SetMensagem.
    ''' </summary>
    Private Delegate Sub DelegateChamadaSegura(ByVal byMensagem As String, ByVal byPix As Boolean, ByVal byPixQRCode As String)

    ''' <summary>
    ''' Paired with the Dispose in FormClosed, both behind glAbrirTecladoVirtual.
    ''' </summary>
    Private Sub frmTEF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Geral.glAbrirTecladoVirtual Then
            fFrmMonitorCliente.Show()
        End If
    End Sub
End Class
