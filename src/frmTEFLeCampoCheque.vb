Imports System.Windows.Forms

''' <summary>
''' Reads a cheque's CMC7 for SiTef command 31 (and, through frmTEFLeCampoBoleto, a bill's bar
''' code for command 35). The field takes digits only, TamMin to TamMax of them.
''' </summary>
Public Class frmTEFLeCampoCheque

    Public TamMin As Long
    Public TamMax As Long
    Public TipoCampo As Long
    ''' <summary>
    ''' The SiTef dialogue that opened the form; the reply goes to its pbBuffer and pbContinua:
    ''' 0 confirmed, 1 back, -1 cancel.
    ''' </summary>
    Public pbSiTef As TEFSiTef

    ''' <summary>
    ''' Going back sets pbContinua to 1 before Close, so the SiTef dialogue can read the choice once
    ''' the form is gone. No buffer is written, and the dialogue keeps its earlier pbBuffer.
    ''' </summary>
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        pbSiTef.pbContinua = 1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancelling sets pbContinua to -1, the same as Escape in the form's KeyDown handler.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        pbSiTef.pbContinua = -1
        Me.Close()
    End Sub

    Private Sub cmdConfirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirmar.Click
        Confirmar()
    End Sub

    ''' <summary>
    ''' Confirmar is shared by the Confirm button, F3 and Enter in the field. It accepts only when
    ''' txtCampo.Verifica passes and the length reaches TamMin. For example, with TamMin 30 and 28
    ''' digits typed, it shows "Informe no mínimo 30 dígitos." and selects the text again. The form
    ''' stays open and pbContinua is not touched.
    ''' </summary>
    Sub Confirmar()
        If Not txtCampo.Verifica Then Exit Sub
        If Len(txtCampo.Text) < TamMin Then
            MsgBoxNovo("Informe no mínimo " & TamMin & " dígitos.", "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
            txtCampo.SelecionaTexto()
            txtCampo.Focus()
            Exit Sub
        End If
        ' Chr(0) ends the digits as a C-style string. The buffer is set before pbContinua becomes
        ' 0, so both are in place when the form closes.
        pbSiTef.pbBuffer = glCommander.CFixo(txtCampo.Text & Chr(0), 20000, "T")
        pbSiTef.pbContinua = 0
        Me.Close()
    End Sub

    Private Sub frmTEFLeCampoCheque_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then Confirmar()
        If e.KeyCode = Keys.Escape Then
            pbSiTef.pbContinua = -1
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' TamMax must be set before the form loads, because the mask is built from it. A negative
    ''' TamMax makes New String throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub frmTEFLeCampoCheque_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = glSmartPDVCor
        lblTefDedicado.BackColor = glSmartPDVCor
        txtCampo.ForeColor = glSmartPDVCorItens
        ' Each button gets SetaCorBotao and then one InverteCorBotao. The GotFocus and LostFocus
        ' handlers below call InverteCorBotao again each time the button gains or loses focus.
        SetaCorBotao(cmdConfirmar)
        InverteCorBotao(cmdConfirmar)
        SetaCorBotao(cmdAnterior)
        InverteCorBotao(cmdAnterior)
        SetaCorBotao(cmdCancelar)
        InverteCorBotao(cmdCancelar)
        ' One "_" per digit place, so the box takes digits only, up to TamMax.
        txtCampo.Mascara = New String("_"c, CInt(TamMax))

        ' The virtual keyboard opened here is closed in FormClosed. Every way out of the form ends
        ' in Me.Close, so each exit closes it. Clicking the field opens it again.
        AbrirTecladoVirtual()
    End Sub

    Private Sub frmTEFLeCampoCheque_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FecharTecladoVirtual()
    End Sub

    Private Sub txtCampo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCampo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Confirmar()
        End If
    End Sub

    Private Sub cmdConfirmar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConfirmar.GotFocus
        InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub cmdConfirmar_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConfirmar.LostFocus
        InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub cmdCancelar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.GotFocus
        InverteCorBotao(cmdCancelar)
    End Sub

    Private Sub cmdCancelar_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.LostFocus
        InverteCorBotao(cmdCancelar)
    End Sub

    Private Sub cmdAnterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.GotFocus
        InverteCorBotao(cmdAnterior)
    End Sub

    Private Sub cmdAnterior_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.LostFocus
        InverteCorBotao(cmdAnterior)
    End Sub

    ''' <summary>
    ''' Every activation puts focus back in txtCampo, so typing goes to the field and not to a
    ''' button.
    ''' </summary>
    Private Sub frmTEFLeCampoCheque_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtCampo.Focus()
    End Sub

    Private Sub txtCampo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCampo.Click
        AbrirTecladoVirtual()
    End Sub

End Class
