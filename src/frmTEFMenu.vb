' A menu form that lets the user pick an option from Combo1 and hands the outcome back to the form
' stored in pbFormOrigem, then closes itself. The result goes through pbFormOrigem.pbContinua: "0"
' means confirm, "1" means previous and "-1" means cancel. On confirm, pbBuffer also gets the text
' before the first colon of the chosen entry. pbFormOrigem must be set before the form loads,
' because Load checks its type to decide whether the Previous button is shown.
Imports System.Windows.Forms

Public Class frmTEFMenu

    ''' <summary>
    ''' Declared without a type, so pbContinua and pbBuffer are reached by late binding and are only
    ''' resolved when the form runs.
    ''' </summary>
    Public pbFormOrigem

    Private Sub cmdAnterior_Click(sender As System.Object, e As System.EventArgs) Handles cmdAnterior.Click
        pbFormOrigem.pbContinua = "1"
        Me.Close
    End Sub

    Private Sub cmdCancelar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.Click
        pbFormOrigem.pbContinua = "-1"
        Me.Close
    End Sub

    Private Sub cmdConfirmar_Click(sender As System.Object, e As System.EventArgs) Handles cmdConfirmar.Click
        Confirmar()
    End Sub

    Sub Confirmar()
        ' Splitting "3:Credit" gives "3" as element 0. An empty combo text still yields a single
        ' empty element, so index 0 always exists.
        Dim lsBuffer() As String = Split(Combo1.Text, ":")
        If TypeOf pbFormOrigem Is TEFSiTef Then
            ' For a TEFSiTef caller, the option code gets a Chr(0) terminator and goes through
            ' Geral.glCommander.CFixo before it is stored. Other callers receive the raw code.
            pbFormOrigem.pbBuffer = Geral.glCommander.CFixo(lsBuffer(0) & Chr(0), 20000, "T")
        Else
            pbFormOrigem.pbBuffer = lsBuffer(0)
        End If
        ' pbContinua is set last, after pbBuffer, so the caller sees both values once the form has
        ' closed.
        pbFormOrigem.pbContinua = "0"
        Me.Close
    End Sub


    Private Sub frmTEFMenu_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then
            Confirmar()
        End If
        If e.KeyCode = Keys.Escape Then
            pbFormOrigem.pbContinua = "-1"
            Me.Close
        End If
    End Sub

    Private Sub Combo1_KeyDown(sender As Object, e As KeyEventArgs) Handles Combo1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Confirmar()
        End If
    End Sub

    Private Sub frmTEFMenu_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            ' Combo1 is given focus every time the form is activated, so Enter and typing go to
            ' the list. Any failure to take focus is ignored.
            Combo1.Focus()
        Catch exx As Exception
        End Try
    End Sub

    Private Sub frmTEFMenu_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The form is disposed as soon as it closes, so each instance can be shown only once.
        MyBase.Dispose()
    End Sub

    Private Sub frmTEFMenu_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Me.BackColor = Geral.glSmartPDVCor
        lblTitulo.BackColor = Geral.glSmartPDVCor
        Combo1.ForeColor = Geral.glSmartPDVCorItens

        Geral.SetaCorBotao(cmdConfirmar)
        ' Each button is colored and then inverted once. The GotFocus and LostFocus handlers below
        ' invert it again, so its colors toggle as focus enters and leaves.
        Geral.InverteCorBotao(cmdConfirmar)
        Geral.SetaCorBotao(cmdAnterior)
        Geral.InverteCorBotao(cmdAnterior)
        Geral.SetaCorBotao(cmdCancelar)
        Geral.InverteCorBotao(cmdCancelar)

        If TypeOf pbFormOrigem Is TEFSiTef = False Then
            cmdAnterior.Visible = False
        End If

        VerificaTexto()
    End Sub
    ''' <summary>
    ''' Lines over 40 characters count as two. Each counted line past two adds 40 to the designed
    ''' height; for example, three lines with one of 50 characters count as 4 and add 40 × 2 = 80.
    ''' </summary>
    Sub VerificaTexto()
        Dim li, li_conta_linhas As Integer
        li_conta_linhas = 0
        Dim lsLinhas() As String = Split(lblTitulo.Text, vbCrLf)
        For li = 0 To UBound(lsLinhas)
            li_conta_linhas = li_conta_linhas + 1
            If Len(lsLinhas(li)) > 40 Then
                li_conta_linhas = li_conta_linhas + 1
            End If
        Next
        If li_conta_linhas > 2 Then
            Dim li_t_fonte As Integer = 40
            If li_conta_linhas > 5 Then
                ' With more than five counted lines, the font is halved and each extra line adds
                ' the new font height plus 8, instead of 40.
                lblTitulo.Font = New Font(lblTitulo.Font.FontFamily, (lblTitulo.Font.Size / 2), lblTitulo.Font.Style)
                li_t_fonte = lblTitulo.Font.Height + 8
            End If
            Dim li_aux As Integer = Me.Height
            Me.Height = Me.Height + li_t_fonte * (li_conta_linhas - 2)
            li_aux = li_aux - Me.Height
            li_aux = li_aux * -1
            ' li_aux now holds the growth. Moving Top up by half of it keeps the form centred; for
            ' example, growing by 80 moves it up 40.
            Me.Top = (Me.Top - (li_aux / 2))
        End If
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

    Private Sub cmdAnterior_GotFocus(sender As System.Object, e As System.EventArgs) Handles cmdAnterior.GotFocus
        Geral.InverteCorBotao(cmdAnterior)
    End Sub

    Private Sub cmdAnterior_LostFocus(sender As System.Object, e As System.EventArgs) Handles cmdAnterior.LostFocus
        Geral.InverteCorBotao(cmdAnterior)
    End Sub

End Class
