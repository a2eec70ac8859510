''' <summary>
''' Asks the operator and password for an operation (Conexao.LogPedirSenha). Confirm (F3, Enter
''' on the password, the button) checks them with Conexao.LogValidarOperador; on success it sets
''' Conexao.glOperadorValidado and glCodigoOperadorValidado and closes. Esc closes with them left
''' as they were.
''' </summary>
Public Class frmLogin
    ''' <summary>
    ''' Passed to LogValidarOperador along with the operator code and the password.
    ''' </summary>
    Public pbOperacao As String = ""
    Public pbModo As Integer
    ''' <summary>
    ''' Also passed to LogValidarOperador with each attempt.
    ''' </summary>
    Public pbOperadorLogado As Integer

    Private Sub cmdCancelar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    Private Sub cmdConfirmar_Click(sender As System.Object, e As System.EventArgs) Handles cmdConfirmar.Click
        Confirma()
    End Sub

    Sub Confirma()
        ' If the operator box rejects its value, nothing is validated and the form stays open.
        If Not txtOperador.Verifica() Then Exit Sub
        ' On success, both Conexao flags are set before the form closes. On failure, the operator
        ' stays and only the password is reset.
        If Conexao.LogValidarOperador(pbOperacao, CLng(txtOperador.Value), txtSenha.Text, pbOperadorLogado) Then
            Conexao.glOperadorValidado = True
            Conexao.glCodigoOperadorValidado = CInt(txtOperador.Value)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            txtSenha.SetaPadrao()
            txtSenha.Focus()
        End If
    End Sub

    Private Sub frmLogin_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        ' Activated runs every time the form regains focus, so focus goes back to the operator
        ' only while that box is enabled and empty.
        If txtOperador.Enabled And txtOperador.Text = "" Then
            txtOperador.Focus()
        Else
            txtSenha.Focus()
        End If
    End Sub

    Private Sub frmLogin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then
            Confirma()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        ' Enter on the operator box is left to the box, which goes on to the password.
        If e.KeyCode = Keys.Enter And Not Me.ActiveControl Is txtOperador Then
            e.Handled = True
            e.SuppressKeyPress = True
            Confirma()
        End If
    End Sub

    Private Sub frmLogin_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Geral.glSmartPDVCor
        lblTitulo.BackColor = Geral.glSmartPDVCor
        lblTitulo.Text = Me.Text
        lblOperador.ForeColor = Geral.glSmartPDVCor
        lblSenha.ForeColor = Geral.glSmartPDVCor
        txtOperador.ForeColor = Geral.glSmartPDVCorItens
        txtSenha.ForeColor = Geral.glSmartPDVCorItens

        ' Each button is coloured and then inverted once. For cmdConfirmar the GotFocus and
        ' LostFocus handlers invert it again, so its colours flip each time it gains or loses
        ' focus.
        Call SetaCorBotao(cmdConfirmar)
        Call InverteCorBotao(cmdConfirmar)
        Call SetaCorBotao(cmdCancelar)
        Call InverteCorBotao(cmdCancelar)

        ' The on-screen keyboard opened here is closed in FormClosed. Clicking either box reopens
        ' it.
        AbrirTecladoVirtual()
    End Sub

    Private Sub frmLogin_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        FecharTecladoVirtual()
    End Sub

    Private Sub cmdConfirmar_GotFocus(sender As System.Object, e As System.EventArgs) Handles cmdConfirmar.GotFocus
        Geral.InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub cmdConfirmar_LostFocus(sender As System.Object, e As System.EventArgs) Handles cmdConfirmar.LostFocus
        Geral.InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub txtOperador_Click(sender As Object, e As EventArgs) Handles txtOperador.Click
        Geral.AbrirTecladoVirtual()
    End Sub

    Private Sub txtSenha_Click(sender As Object, e As EventArgs) Handles txtSenha.Click
        Geral.AbrirTecladoVirtual()
    End Sub
End Class
