''' <summary>
''' Collects an amount, a payment condition and an optional customer document, and hands them to the
''' rest of the program through three globals. Confirma runs from the confirm button or F3. Cancel
''' and Escape close the form without writing anything. Load applies the shared colours, opens the
''' virtual keyboard, selects the first payment condition and clears the document. FormClosed closes
''' the keyboard again.
''' </summary>
Public Class frmTEFRecebimentoValor

    Private Sub cmdCancelar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub
    Private Sub cmdConfirmar_Click(sender As System.Object, e As System.EventArgs) Handles cmdConfirmar.Click
        Confirma()
    End Sub

    Sub Confirma()

        ' This check keeps CDbl and CDec below from failing on empty or non-numeric text.
        If Not IsNumeric(txtValor.Text) Then
            MsgBox("Informe o valor.", MsgBoxStyle.Information, "Mensagem")
            txtValor.Focus()
            Exit Sub
        End If

        ' A document is required from 10000 upward, and "0" counts as missing. For example, 10000
        ' with "0" is rejected, while 9999.99 with an empty document passes.
        If CDbl(txtValor.Text) >= 10000 And (txtDocumento.Text = "0" Or txtDocumento.Text = "") Then
            MsgBox("Para valores acima de R$10.000,00, obrigatório informar documento.", MsgBoxStyle.Information, "Mensagem")
            txtDocumento.Focus()
            Exit Sub
        End If
        ' The globals are written only for a confirmed amount, so a rejected one never reaches them.
        glTEFValorRecebimentoCondicaoPgto = cmbCondicaoPgto.Text
        glTEFValorRecebimento = CDec(txtValor.Text)
        glTEFValorRecebimentoDocumentoCliente = txtDocumento.Text

        Me.Close()

    End Sub

    Private Sub frmTEFRecebimentoValor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtValor.Focus()
    End Sub

    Private Sub frmTEFRecebimentoValor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F3 Then
            Confirma()
        End If
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.Close()
        End If

        If e.KeyCode = Windows.Forms.Keys.Enter Then
            ' Enter inside a TextBoxEx is left to that control. For any other active control,
            ' setPosDown is called.
            If TypeOf (Me.ActiveControl) Is TextBox.Net.TextBoxEx Then Exit Sub
            setPosDown()
        End If
    End Sub

    Private Sub frmTEFRecebimentoValor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Me.BackColor = Geral.glSmartPDVCor

        lblCondicaoPgto.ForeColor = Geral.glSmartPDVCor
        cmbCondicaoPgto.ForeColor = Geral.glSmartPDVCorItens

        lblTitulo.BackColor = Geral.glSmartPDVCor
        lblMensagem.ForeColor = Geral.glSmartPDVCor
        txtValor.ForeColor = Geral.glSmartPDVCorItens

        lblDocumento.ForeColor = Geral.glSmartPDVCor
        txtDocumento.ForeColor = Geral.glSmartPDVCorItens

        Call SetaCorBotao(cmdConfirmar)
        ' Each button is inverted once here, and its GotFocus and LostFocus handlers invert it
        ' again on each change. The colour a button shows therefore depends on this starting call.
        Call InverteCorBotao(cmdConfirmar)

        Call SetaCorBotao(cmdCancelar)
        Call InverteCorBotao(cmdCancelar)

        AbrirTecladoVirtual()

        ' Index 0 assumes the combo box has at least one item; on an empty list this assignment
        ' throws.
        cmbCondicaoPgto.SelectedIndex = 0
        txtDocumento.Text = ""

        txtValor.Focus()
    End Sub

    Private Sub frmTEFRecebimentoValor_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        FecharTecladoVirtual()
        MyBase.Dispose()
    End Sub

    Private Sub cmdConfirmar_GotFocus(sender As System.Object, e As System.EventArgs) Handles cmdConfirmar.GotFocus
        Geral.InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub cmdConfirmar_LostFocus(sender As System.Object, e As System.EventArgs) Handles cmdConfirmar.LostFocus
        Geral.InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub cmdCancelar_GotFocus(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.GotFocus
        Geral.InverteCorBotao(cmdCancelar)
    End Sub

    Private Sub cmdCancelar_LostFocus(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.LostFocus
        Geral.InverteCorBotao(cmdCancelar)
    End Sub

    Private Sub txtDocumento_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDocumento.KeyDown

        ' The document is reformatted only when Enter is pressed, not while typing.
        If e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If

        ' The text from SoNumeros is reformatted only when it is numeric and exactly 11 or 14
        ' characters long. Any other length leaves the document as typed. Because CLng drops
        ' leading zeros, the zero-padded mask puts them back.
        If IsNumeric(Geral.glCommander.SoNumeros(txtDocumento.Text, "")) Then
            Select Case Len(Geral.glCommander.SoNumeros(txtDocumento.Text, ""))
                ' For example, 12345678901 becomes 123.456.789-01.
                Case 11
                    'Pessoa Física
                    txtDocumento.Text = Format(CLng(Geral.glCommander.SoNumeros(txtDocumento.Text, "")), "000\.000\.000\-00")
                ' For example, 12345678000195 becomes 12.345.678/0001-95.
                Case 14
                    'Pessoa Jurídica
                    txtDocumento.Text = Format(CLng(Geral.glCommander.SoNumeros(txtDocumento.Text, "")), "00\.000\.000\/0000\-00")
            End Select
        End If


    End Sub

    Private Sub txtDocumento_Click(sender As Object, e As EventArgs) Handles txtDocumento.Click
        Geral.AbrirTecladoVirtual()
    End Sub

    ''' <summary>
    ''' Clicking either text box reopens the virtual keyboard, which may already be open from Load.
    ''' </summary>
    Private Sub txtValor_Click(sender As Object, e As EventArgs) Handles txtValor.Click
        Geral.AbrirTecladoVirtual()
    End Sub
End Class
