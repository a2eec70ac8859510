''' <summary>
''' Lets the user edit three connection settings of the TEF object placed in pbTEFOrigem, which the
''' caller must assign before the form loads, because Load reads its type and current values. Load
''' recolours the controls, relabels the three fields to suit the TEF type and fills them from
''' pbTEFOrigem. Confirma, reached through the Salvar button or F3, writes the edited values back
''' and closes. Escape or the Fechar button close without writing anything.
''' </summary>
Public Class frmConfiguracoes

    Public pbTEFOrigem As TEF

    Private Sub cmdFechar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFechar.Click
        Close()
    End Sub

    Private Sub cmdSalvar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSalvar.Click
        Confirma()
    End Sub
    ''' <summary>
    ''' All three Verifica checks run before anything is written, so if one fails pbTEFOrigem stays
    ''' untouched and the form stays open. Each field is compared on its own, so
    ''' AlterouConfiguracoes is only raised by a real change. For example, if only the terminal
    ''' identification is edited, only IdentificacaoTerminal is assigned and the flag becomes True.
    ''' The flag is never set back to False here.
    ''' </summary>
    Public Sub Confirma()

        If txtIP.Verifica = False Then Exit Sub
        If txtCodigoEmpresa.Verifica = False Then Exit Sub
        If txtIdentificacaoTerminal.Verifica = False Then Exit Sub

        If pbTEFOrigem.IP <> txtIP.Text Then
            pbTEFOrigem.IP = txtIP.Text
            pbTEFOrigem.AlterouConfiguracoes = True
        End If

        If pbTEFOrigem.CodigoEmpresa <> txtCodigoEmpresa.Text Then
            pbTEFOrigem.CodigoEmpresa = txtCodigoEmpresa.Text
            pbTEFOrigem.AlterouConfiguracoes = True
        End If

        If pbTEFOrigem.IdentificacaoTerminal <> txtIdentificacaoTerminal.Text Then
            pbTEFOrigem.IdentificacaoTerminal = txtIdentificacaoTerminal.Text
            pbTEFOrigem.AlterouConfiguracoes = True
        End If

        Close()

    End Sub

    Private Sub frmConfiguracoes_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        txtIP.Focus()
    End Sub

    Private Sub frmConfiguracoes_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F3 Then Confirma()
        ' Escape closes without calling Confirma, so any edits are discarded.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub frmConfiguracoes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BackColor = glSmartPDVCor
        lblTitulo.BackColor = glSmartPDVCor

        lblIP.ForeColor = glSmartPDVCor
        lblCodigoEmpresa.ForeColor = glSmartPDVCor
        lblIdentificacaoTerminal.ForeColor = glSmartPDVCor

        txtIP.ForeColor = glSmartPDVCorItens
        txtCodigoEmpresa.ForeColor = glSmartPDVCorItens
        txtIdentificacaoTerminal.ForeColor = glSmartPDVCorItens

        ' Each button gets its base colours and is then inverted once. The GotFocus and LostFocus
        ' handlers invert it again, so its colours switch back and forth as focus enters and
        ' leaves.
        SetaCorBotao(cmdSalvar)
        InverteCorBotao(cmdSalvar)

        SetaCorBotao(cmdFechar)
        InverteCorBotao(cmdFechar)

        ' TEF types other than these two keep the captions set in the designer.
        Select Case pbTEFOrigem.fTEFTipo
            Case TEF.TEFTipo.TEFSiTef

                lblIP.Text = "IP do Sitef:"
                txtIP.Aver = "IP DO SITEF"

                lblCodigoEmpresa.Text = "Código da Empresa:"
                txtCodigoEmpresa.Aver = "CÓDIGO DA EMPRESA"

                lblIdentificacaoTerminal.Text = "Identificação do Terminal:"
                txtIdentificacaoTerminal.Aver = "IDENTIFICAÇÃO DO TERMINAL"

            Case TEF.TEFTipo.TEFCappta

                lblIP.Text = "Chave Autenticação:"
                txtIP.Aver = "CHAVE AUTENTICAÇÃO"

                lblCodigoEmpresa.Text = "CNPJ:"
                txtCodigoEmpresa.Aver = "CNPJ"

                lblIdentificacaoTerminal.Text = "PDV:"
                txtIdentificacaoTerminal.Aver = "PDV"

        End Select
        ' Fields are filled from the current values, so confirming without edits leaves
        ' AlterouConfiguracoes unchanged.
        txtIP.Text = pbTEFOrigem.IP
        txtCodigoEmpresa.Text = pbTEFOrigem.CodigoEmpresa
        txtIdentificacaoTerminal.Text = pbTEFOrigem.IdentificacaoTerminal
    End Sub

    Private Sub frmConfiguracoes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        MyBase.Dispose()
    End Sub

    Private Sub cmdSalvar_GotFocus(sender As Object, e As EventArgs) Handles cmdSalvar.GotFocus
        InverteCorBotao(cmdSalvar)
    End Sub

    Private Sub cmdSalvar_LostFocus(sender As Object, e As EventArgs) Handles cmdSalvar.LostFocus
        InverteCorBotao(cmdSalvar)
    End Sub
    Private Sub cmdFechar_GotFocus(sender As Object, e As EventArgs) Handles cmdFechar.GotFocus
        InverteCorBotao(cmdFechar)
    End Sub

    Private Sub cmdFechar_LostFocus(sender As Object, e As EventArgs) Handles cmdFechar.LostFocus
        InverteCorBotao(cmdFechar)
    End Sub
End Class
