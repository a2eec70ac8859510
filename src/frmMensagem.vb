''' <summary>
''' The library's message box, in the look of the other TEF forms. The kind of message says which
''' buttons show and what ShowDialog answers: OK, Yes, No or Cancel. F3 confirms, Enter presses
''' the focused button and Esc cancels.
''' </summary>
Public Class frmMensagem
    Public Enum TipoMensagem As Byte
        ''' <summary>A text with no buttons, opened with Show() and disposed by the caller.</summary>
        Mensagem
        MensagemOk
        MensagemYesNo
        MensagemYesNoCancel
        ''' <summary>Opens, shows the text for a moment and closes by itself with OK.</summary>
        AbrirFechar
    End Enum
    Private fTipoMensagem As TipoMensagem
    Private fDefaultButton As Integer

    Public Sub New(ByVal byMensagem As String, ByVal byTitulo As String, ByVal byTipoMensagem As TipoMensagem, Optional ByVal byDefaultButton As Integer = 1)
        InitializeComponent()
        lblMensagem.Text = byMensagem
        lblTitulo.Text = byTitulo
        fTipoMensagem = byTipoMensagem
        fDefaultButton = byDefaultButton

        Select Case fTipoMensagem
            Case TipoMensagem.MensagemOk
                cmdSim.Text = "OK (F3)"
                cmdSim.Left = (Me.ClientSize.Width - cmdSim.Width) / 2
                cmdNao.Visible = False
                cmdCancelar.Visible = False
            Case TipoMensagem.MensagemYesNo
                cmdSim.Left = 90
                cmdNao.Left = 262
                cmdNao.Text = "Não (Esc)"
                cmdCancelar.Visible = False
            Case TipoMensagem.MensagemYesNoCancel
            Case Else
                cmdSim.Visible = False
                cmdNao.Visible = False
                cmdCancelar.Visible = False
                Me.ClientSize = New Size(Me.ClientSize.Width, lblMensagem.Top + lblMensagem.Height + 1)
        End Select
    End Sub

    Private Sub frmMensagem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = Geral.glSmartPDVCor
        lblTitulo.BackColor = Geral.glSmartPDVCor
        lblMensagem.ForeColor = Geral.glSmartPDVCor
        For Each lBotao As Namtuk.MyCommandButtonNET In {cmdSim, cmdNao, cmdCancelar}
            Geral.SetaCorBotao(lBotao)
            Geral.InverteCorBotao(lBotao)
            AddHandler lBotao.GotFocus, Sub(s, ev) Geral.InverteCorBotao(s)
            AddHandler lBotao.LostFocus, Sub(s, ev) Geral.InverteCorBotao(s)
        Next
    End Sub

    Private Sub frmMensagem_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If fTipoMensagem = TipoMensagem.AbrirFechar Then
            tmrFechar.Start()
        ElseIf fDefaultButton = 2 And cmdNao.Visible Then
            cmdNao.Focus()
        ElseIf cmdSim.Visible Then
            cmdSim.Focus()
        End If
    End Sub

    Private Sub tmrFechar_Tick(sender As Object, e As EventArgs) Handles tmrFechar.Tick
        tmrFechar.Stop()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdSim_Click(sender As Object, e As EventArgs) Handles cmdSim.Click
        If fTipoMensagem = TipoMensagem.MensagemOk Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Yes
        End If
    End Sub

    Private Sub cmdNao_Click(sender As Object, e As EventArgs) Handles cmdNao.Click
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmMensagem_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F3
                If cmdSim.Visible Then cmdSim.PerformClick()
            Case Keys.Escape
                ' Esc is the last button: Cancel, No, or OK when that is the only one.
                If cmdCancelar.Visible Then
                    cmdCancelar.PerformClick()
                ElseIf cmdNao.Visible Then
                    cmdNao.PerformClick()
                ElseIf cmdSim.Visible Then
                    cmdSim.PerformClick()
                End If
            Case Else
                Exit Sub
        End Select
        e.Handled = True
    End Sub
End Class
