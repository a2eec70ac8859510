' Collects one value for a caller held in pbOrigem and reports the outcome by setting its
' pbContinua: "0" on confirm, "1" for previous and "-1" for cancel or Escape. The caller sets
' TamMin, TipoCampo and Mascara before showing the form. Load then grows the form for long titles
' and sets up the input box from Mascara. Confirmar runs from the button, Enter or F3; it checks
' the value, pads it, writes it to pbOrigem.pbBuffer and closes. Closing also closes the on-screen
' keyboard that opens at load or on a click in the field.
Imports System.Windows.Forms

Public Class frmTEFLeCampo

    Public TamMin As Long
    Public TamMax As Long
    Public TipoCampo As Long
    Public Mascara As String
    ''' <summary>
    ''' Untyped, so it is Object and every pbContinua and pbBuffer access is late-bound and resolved
    ''' at run time.
    ''' </summary>
    Public pbOrigem

    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        pbOrigem.pbContinua = "1"
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        pbOrigem.pbContinua = "-1"
        Me.Close()
    End Sub

    Private Sub cmdConfirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirmar.Click
        Confirmar()
    End Sub

    Sub Confirmar()
        Dim l_valor As String


        If Not txtCampo.Verifica Then Exit Sub

        If Mascara = "dd/MM/yy" Or Mascara = "dd/MM/yyyy" Then
            If Not IsDate(txtCampo.Text) Then
                MsgBoxNovo("Data inválida!", "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)

                txtCampo.Focus()
                Exit Sub
            End If
        End If


        ' Whole numbers with no mask are zero-padded to TamMin digits; for example, TamMin 4 and
        ' text "42" give "0042".
        If txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcNumerico And txtCampo.CasasDecimais = 0 And txtCampo.Mascara = "" Then
            l_valor = Format(CDbl(txtCampo.Text), New String("0", TamMin))
        Else
            l_valor = txtCampo.Text
        End If
        ' A value still shorter than TamMin jumps into the reset steps of the supervisor-code
        ' check below. The field is reset, selected and refocused without any message.
        If Len(l_valor) < TamMin Then GoTo SetaPadrao

        ' Field type 500 also requires numeric text; a failure shows the message, then falls
        ' through to the same reset steps.
        If TipoCampo = 500 Then
            If Not IsNumeric(txtCampo.Text) Then
                MsgBox("Código do Supervisor Inválido!", vbInformation + vbOKOnly, "TEF")
SetaPadrao:
                txtCampo.SetaPadrao()
                txtCampo.SelecionaTexto()
                txtCampo.Focus()
                Exit Sub
            End If
        End If

        ' TEFSiTef callers get the value with a trailing null character, passed through
        ' glCommander.CFixo with 20000 and "T". Other callers get the plain string.
        If TypeOf pbOrigem Is TEFSiTef Then
            pbOrigem.pbBuffer = glCommander.CFixo(l_valor & vbNullChar, 20000, "T")
        Else
            pbOrigem.pbBuffer = l_valor
        End If
        ' Set after pbBuffer, so a caller that sees "0" already has the value in place.
        pbOrigem.pbContinua = "0"
        Me.Close()
    End Sub

    Private Sub frmTEFLeCampo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then Confirmar()
        If e.KeyCode = Keys.Escape Then
            pbOrigem.pbContinua = "-1"
            Me.Close()
        End If
    End Sub

    Private Sub frmTEFLeCampo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = glSmartPDVCor
        lblTitulo.BackColor = glSmartPDVCor
        txtCampo.ForeColor = glSmartPDVCorItens
        SetaCorBotao(cmdConfirmar)
        InverteCorBotao(cmdConfirmar)
        SetaCorBotao(cmdAnterior)
        InverteCorBotao(cmdAnterior)
        SetaCorBotao(cmdCancelar)
        InverteCorBotao(cmdCancelar)
        VerificaTexto()
        AplicaMascara()

        AbrirTecladoVirtual()
    End Sub

    ''' <summary>
    ''' Counts title lines and counts each line over 40 characters twice. Each count above two adds
    ''' 40 to the height; for example, three lines with one of 50 characters count 4, adding 80.
    ''' </summary>
    Sub VerificaTexto()


        Dim x, nLinhasADD As Integer

        nLinhasADD = 0
        Dim linhas() As String = Split(lblTitulo.Text, vbNewLine)

        For x = 0 To UBound(linhas)
            nLinhasADD += 1
            If Len(linhas(x)) > 40 Then
                nLinhasADD += 1

            End If
        Next
        If nLinhasADD > 2 Then
            Me.Height += 40 * (nLinhasADD - 2)

        End If
    End Sub

    ''' <summary>
    ''' Date masks switch the box to numeric entry with a slot pattern and prefill today's date.
    ''' ".##" allows two decimals, which keeps Confirmar from zero-padding the value. Any other mask
    ''' gives free text.
    ''' </summary>
    Sub AplicaMascara()
        Select Case Mascara
            Case "dd/MM/yy"
                txtCampo.Mascara = "__/__/__"
                txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcNumerico
                txtCampo.Text = Format(Today(), "dd/MM/yy")
            Case "dd/MM/yyyy"
                txtCampo.Mascara = "__/__/____"
                txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcNumerico
                txtCampo.Text = Format(Today(), "dd/MM/yyyy")
            Case Is = ".##"
                txtCampo.CasasDecimais = 2
                txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcNumerico
            Case Else
                txtCampo.Mascara = ""
                txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcTexto

        End Select
    End Sub

    Private Sub frmTEFLeCampo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FecharTecladoVirtual()

        MyBase.Dispose()
    End Sub

    Private Sub txtCampo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCampo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Confirmar()
        End If
    End Sub

    ''' <summary>
    ''' Load sets each button's colour and then inverts it. Each focus gain or loss inverts it
    ''' again, so a focused button shows the opposite colours from an unfocused one.
    ''' </summary>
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
    ''' Returns focus to the input whenever the form is activated again.
    ''' </summary>
    Private Sub frmTEFLeCampo_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtCampo.Focus()
    End Sub

    Private Sub txtCampo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCampo.Click
        AbrirTecladoVirtual()
    End Sub

End Class
