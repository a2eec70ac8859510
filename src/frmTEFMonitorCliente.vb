''' <summary>
''' The customer's copy of the TEF screen. frmTEF copies its title, message and QR code here; the
''' form stands on the second monitor when there is one.
''' </summary>
Public Class frmTEFMonitorCliente
    Public fTopQRCode As Single = 0

    Private Sub frmTEFMonitorCliente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = Geral.glSmartPDVCor
        lblTitulo.BackColor = Geral.glSmartPDVCor
        lblMensagem.ForeColor = Geral.glSmartPDVCor
        Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
        CentralizaTela()
    End Sub

    Public Sub CentralizaTela()
        Dim lTela As Screen = Screen.PrimaryScreen
        If Screen.AllScreens.Length > 1 Then lTela = Screen.AllScreens(1)
        ' frmTEF gives the height and top; the width is centred on the customer's screen.
        Me.Left = lTela.Bounds.Left + (lTela.Bounds.Width - Me.Width) / 2
    End Sub
End Class
