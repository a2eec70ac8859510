''' <summary>
''' A menu form that runs a management operation on the TEF object passed to its constructor,
''' offering the F6 to F10 keys and matching buttons. The constructor relabels or hides buttons
''' according to fOrigem.fTEFTipo. Each action method first checks that its button is visible, then
''' closes the form, then calls the TEF method chosen by that same type. While the shared flag
''' glTEFBloquear is True, the form refuses to close and swallows keystrokes, with Escape noted in
''' glTEFESC. Button colours are set on load and inverted on every focus gain and loss.
''' </summary>
Public Class frmTEFTransacaoGerencial

    ''' <summary>
    ''' Set once in the constructor, and read by every action method to pick the call; it must not
    ''' be Nothing before any action runs.
    ''' </summary>
    Private fOrigem As TEF

    Public Sub New(byOrigem As TEF)

        InitializeComponent()

        fOrigem = byOrigem

        ' These are three separate checks, and a type matching none of them keeps the designer's
        ' labels and visibility. For SiTef, hiding cmdCancelar makes F10 return at Cancelar's
        ' visibility check.
        If fOrigem.fTEFTipo = TEF.TEFTipo.TEFSiTef Then
            cmdRecebimento.Text = "F6 - Recebimento"
            cmdTransacoes.Text = "F7 - Transações Gerenciais"
            cmdBanco.Text = "F8 - Correspondente Bancário"
            cmdRecarga.Text = "F9 - Recarga Celular"
            cmdCancelar.Visible = False
        End If

        ' Cappta hides F9 and F10, so Recarga and Cancelar exit early for this type.
        If fOrigem.fTEFTipo = TEF.TEFTipo.TEFCappta Then
            cmdRecebimento.Text = "F6 - Cancelar"
            cmdTransacoes.Text = "F7 - Reimprimir"
            cmdBanco.Text = "F8 - Configurações"
            cmdRecarga.Visible = False
            cmdCancelar.Visible = False
        End If

        ' Elgin shows all five buttons. F7, F10, F8 and F9 call Administrativo with "0", "1", "2"
        ' and "3" respectively, while F6 calls Recebimento.
        If fOrigem.fTEFTipo = TEF.TEFTipo.TEFElgin Then
            cmdRecebimento.Text = "F6 - Recebimento"
            cmdTransacoes.Text = "F7 - Administrativo"
            cmdBanco.Text = "F8 - Pendências"
            cmdRecarga.Text = "F9 - Reimpressão"
            cmdCancelar.Text = "F10 - Cancelar"
        End If

    End Sub

    Private Sub frmTEFTransacaoGerencial_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling here also stops the Me.Close() calls made by cmdSair, Escape and the action
        ' methods, so the form stays open while the flag is set.
        If glTEFBloquear = True Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub frmTEFTransacaoGerencial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' While a transaction runs, keys are swallowed; Escape is recorded in glTEFESC and
        ' any other key resets it to 0.
        If glTEFBloquear = True Then
            If e.KeyCode = Keys.Escape Then
                glTEFESC = Keys.Escape
            Else
                glTEFESC = 0
            End If
            e.Handled = True
        Else
            ' When not blocked, a key is only routed to its action; each action's visibility check
            ' decides whether anything happens. Escape still goes through FormClosing.
            If e.KeyCode = Keys.F6 Then
                Recebimento()
            End If
            If e.KeyCode = Keys.F7 Then
                Gerencial()
            End If
            If e.KeyCode = Keys.F8 Then
                Bancario()
            End If
            If e.KeyCode = Keys.F9 Then
                Recarga()
            End If
            If e.KeyCode = Keys.F10 Then
                Cancelar()
            End If
            If e.KeyCode = Keys.Escape Then
                Me.Close()
            End If
        End If
    End Sub

    Private Sub frmTEFTransacaoGerencial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPress and KeyUp are also swallowed while blocked, so no part of the keystroke gets
        ' through.
        If glTEFBloquear = True Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub frmTEFTransacaoGerencial_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If glTEFBloquear = True Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub cmdTransacoes_Click(sender As Object, e As System.EventArgs) Handles cmdTransacoes.Click
        Gerencial()
    End Sub

    ''' <summary>
    ''' The visibility test matters because KeyDown calls this on F7 without looking at the button.
    ''' For example, with Cappta, F7 calls Reimprimir, and with SiTef it calls Administrativo with
    ''' an empty string.
    ''' </summary>
    Public Sub Gerencial()

        If cmdTransacoes.Visible = False Then
            Exit Sub
        End If

        ' The form is closed before the TEF call, so the operation runs with this menu already
        ' closed.
        Me.Close()

        Select Case fOrigem.fTEFTipo
            Case TEF.TEFTipo.TEFSiTef
                fOrigem.Administrativo("")
            Case TEF.TEFTipo.TEFCappta
                fOrigem.Reimprimir()
            Case TEF.TEFTipo.TEFElgin
                fOrigem.Administrativo("0")
        End Select

        ' Any error raised by focusing the button after the close is ignored, and normal error
        ' handling is restored right after.
        On Error Resume Next
        cmdTransacoes.Focus()
        On Error GoTo 0
    End Sub

    Private Sub cmdRecebimento_Click(sender As Object, e As System.EventArgs) Handles cmdRecebimento.Click
        Recebimento()
    End Sub

    Sub Recebimento()

        If cmdRecebimento.Visible = False Then
            Exit Sub
        End If

        Me.Close()


        Select Case fOrigem.fTEFTipo
            Case TEF.TEFTipo.TEFSiTef
                fOrigem.Recebimento()
            Case TEF.TEFTipo.TEFCappta
                ' For Cappta, F6 runs a cancellation, passing zero and three empty strings.
                fOrigem.Cancelar(0, "", "", "")
            Case TEF.TEFTipo.TEFElgin
                fOrigem.Recebimento()
        End Select

        On Error Resume Next
        cmdRecebimento.Focus()
        On Error GoTo 0

    End Sub

    Private Sub cmdBanco_Click(sender As Object, e As System.EventArgs) Handles cmdBanco.Click
        Bancario()
    End Sub

    Sub Bancario()

        If cmdBanco.Visible = False Then
            Exit Sub
        End If

        Me.Close()


        ' F8 calls Bancario for SiTef, Configuracoes for Cappta and Administrativo("2") for Elgin.
        Select Case fOrigem.fTEFTipo
            Case TEF.TEFTipo.TEFSiTef
                fOrigem.Bancario()
            Case TEF.TEFTipo.TEFCappta
                fOrigem.Configuracoes()
            Case TEF.TEFTipo.TEFElgin
                fOrigem.Administrativo("2")
        End Select

        On Error Resume Next
        cmdBanco.Focus()
        On Error GoTo 0

    End Sub

    Private Sub cmdRecarga_Click(sender As Object, e As System.EventArgs) Handles cmdRecarga.Click
        Recarga()
    End Sub

    Sub Recarga()

        If cmdRecarga.Visible = False Then
            Exit Sub
        End If

        Me.Close()

        ' There is no Cappta case, because the constructor hides this button for Cappta.
        Select Case fOrigem.fTEFTipo
            Case TEF.TEFTipo.TEFSiTef
                fOrigem.Recarga()
            Case TEF.TEFTipo.TEFElgin
                fOrigem.Administrativo("3")
        End Select

        On Error Resume Next
        cmdRecarga.Focus()
        On Error GoTo 0

    End Sub

    Sub Cancelar()

        If cmdCancelar.Visible = False Then
            Exit Sub
        End If

        Me.Close()

        ' Only Elgin shows this button. The other types return at the visibility check before the
        ' close.
        Select Case fOrigem.fTEFTipo
            Case TEF.TEFTipo.TEFElgin
                fOrigem.Administrativo("1")
        End Select

        On Error Resume Next
        cmdRecebimento.Focus()
        On Error GoTo 0


    End Sub

    Private Sub frmTEFTransacaoGerencial_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Each button gets SetaCorBotao followed by one InverteCorBotao. The focus handlers below
        ' then invert again on every gain and loss, so the two calls must stay paired.
        Me.BackColor = glSmartPDVCor
        Me.lblTitulo.BackColor = glSmartPDVCor
        SetaCorBotao(Me.cmdRecebimento)
        InverteCorBotao(Me.cmdRecebimento)
        SetaCorBotao(Me.cmdTransacoes)
        InverteCorBotao(Me.cmdTransacoes)
        SetaCorBotao(Me.cmdBanco)
        InverteCorBotao(Me.cmdBanco)
        SetaCorBotao(Me.cmdRecarga)
        InverteCorBotao(Me.cmdRecarga)
        SetaCorBotao(Me.cmdSair)
        InverteCorBotao(Me.cmdSair)
        SetaCorBotao(Me.cmdCancelar)
        InverteCorBotao(Me.cmdCancelar)
        Me.Timer1.Start()
    End Sub

    ''' <summary>
    ''' The timer started on load has no shown effect other than stopping on its first tick.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Me.Timer1.Stop()
    End Sub

    Private Sub cmdSair_Click(sender As System.Object, e As System.EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each button inverts on both GotFocus and LostFocus, so the focused button shows the opposite
    ''' colours until focus leaves it. Adding or dropping one handler would leave a button's colours
    ''' inverted.
    ''' </summary>
    Private Sub cmdRecebimento_GotFocus(sender As Object, e As System.EventArgs) Handles cmdRecebimento.GotFocus
        InverteCorBotao(Me.cmdRecebimento)
    End Sub

    Private Sub cmdRecebimento_LostFocus(sender As Object, e As System.EventArgs) Handles cmdRecebimento.LostFocus
        InverteCorBotao(Me.cmdRecebimento)
    End Sub

    Private Sub cmdTransacoes_GotFocus(sender As Object, e As System.EventArgs) Handles cmdTransacoes.GotFocus
        InverteCorBotao(Me.cmdTransacoes)
    End Sub

    Private Sub cmdTransacoes_LostFocus(sender As Object, e As System.EventArgs) Handles cmdTransacoes.LostFocus
        InverteCorBotao(Me.cmdTransacoes)
    End Sub

    Private Sub cmdBanco_GotFocus(sender As Object, e As System.EventArgs) Handles cmdBanco.GotFocus
        InverteCorBotao(Me.cmdBanco)
    End Sub

    Private Sub cmdBanco_LostFocus(sender As Object, e As System.EventArgs) Handles cmdBanco.LostFocus
        InverteCorBotao(Me.cmdBanco)
    End Sub

    Private Sub cmdRecarga_GotFocus(sender As Object, e As System.EventArgs) Handles cmdRecarga.GotFocus
        InverteCorBotao(Me.cmdRecarga)
    End Sub

    Private Sub cmdRecarga_LostFocus(sender As Object, e As System.EventArgs) Handles cmdRecarga.LostFocus
        InverteCorBotao(Me.cmdRecarga)
    End Sub

    Private Sub cmdCancelar_GotFocus(sender As Object, e As System.EventArgs) Handles cmdCancelar.GotFocus
        InverteCorBotao(Me.cmdCancelar)
    End Sub

    Private Sub cmdCancelar_LostFocus(sender As Object, e As System.EventArgs) Handles cmdCancelar.LostFocus
        InverteCorBotao(Me.cmdCancelar)
    End Sub

    Private Sub cmdSair_GotFocus(sender As Object, e As System.EventArgs) Handles cmdSair.GotFocus
        InverteCorBotao(Me.cmdSair)
    End Sub

    Private Sub cmdSair_LostFocus(sender As Object, e As System.EventArgs) Handles cmdSair.LostFocus
        InverteCorBotao(Me.cmdSair)
    End Sub

End Class
