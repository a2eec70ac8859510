''' <summary>
''' Lets the operator pick which card-payment terminal mode handles the current payment condition,
''' and returns that choice as the form's DialogResult. The constructor stores the caller's mode
''' flags, and Load turns them into list items numbered by option. Confirmar reads the digit from
''' the selected item, blocks some modes while a dial-up transaction is open, and closes the form
''' with that digit. The Confirm button, F3 and Enter in the list all go through Confirmar, while
''' Cancel and Escape give No.
''' </summary>
Public Class frmTEFTipo
    'NOVO TEF PADRAO CAPPTA
    Private fTEFDiscadoRealizado As Boolean
    ''' <summary>
    ''' Unlike the other flags, this one picks among three options: 1 adds option 3, 2 adds option 5
    ''' and 3 adds option 6, so at most one of them is offered.
    ''' </summary>
    Private fTEFDedicado As Integer
    Private fTEFDiscado As Integer
    Private fTEFBanrisul As Integer
    Private fTEFSicredi As Integer

    ''' <summary>
    ''' Only stores the arguments; Load builds the list from them later.
    ''' </summary>
    Public Sub New(ByVal byTituloCondicaoPgto As String, ByVal byTEFDedicado As Integer, ByVal byTEFDiscado As Integer, ByVal byTEFBanrisul As Integer, ByVal byTEFSicredi As Integer, ByVal byTEFDiscadoRealizado As Boolean)

        ' Chamada necessária para o Windows Form Designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().

        lblCondicaoPgto.Text = byTituloCondicaoPgto

        fTEFDedicado = byTEFDedicado
        fTEFDiscado = byTEFDiscado

        fTEFBanrisul = byTEFBanrisul
        fTEFSicredi = byTEFSicredi
        fTEFDiscadoRealizado = byTEFDiscadoRealizado

    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        ' Setting DialogResult on a modal form closes it, so no explicit Close is needed here.
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub cmdConfirmar_Click(sender As Object, e As EventArgs) Handles cmdConfirmar.Click
        Confirmar()
    End Sub

    Public Sub Confirmar()

        ' SelectedIndex is -1 when no item is selected; the form then stays open and focus returns
        ' to the list.
        If lstTEF.SelectedIndex < 0 Then
            MsgBox("Selecione um Item.", MsgBoxStyle.Information)
            lstTEF.Focus()
        Else
            'Recupera o integer do tef
            Dim mTEF As Integer

            ' Mid takes the item's first character, which VB converts to Integer, so an item
            ' starting "4-" gives 4. This relies on every item starting with a single digit.
            mTEF = Mid(lstTEF.Items(lstTEF.SelectedIndex), 1, 1)

            ' While a dial-up transaction is open, Banrisul, SiTef and Sicredi cannot be confirmed.
            If fTEFDiscadoRealizado And (mTEF = TEF.TEFTipo.TEFBanrisul Or mTEF = TEF.TEFTipo.TEFSiTef Or mTEF = TEF.TEFTipo.TEFSicredi) Then
                MsgBox("Já existe uma operação no modo (TEF DISCADO) em andamento. Multiplos cartões só no modo (TEF DEDICADO).", MsgBoxStyle.Critical, "TEF")
                lstTEF.Focus()
            Else
                ' The option number becomes the DialogResult, so the caller receives 1 to 6; a
                ' cancel gives No (7), which no option uses.
                Me.DialogResult = mTEF
                Me.Close()
            End If
        End If
    End Sub

    Private Sub frmTEFTipo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then
            Confirmar()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.No
        End If
    End Sub

    Private Sub lstTEF_KeyDown(sender As Object, e As KeyEventArgs) Handles lstTEF.KeyDown
        If e.KeyCode = Keys.Enter Then
            Confirmar()
        End If
    End Sub

    Private Sub frmTEFTipo_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        lstTEF.Focus()
    End Sub

    ''' <summary>
    ''' The form is disposed as soon as it closes, so it cannot be shown again.
    ''' </summary>
    Private Sub frmTEFTipo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub frmTEFTipo_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.BackColor = Geral.glSmartPDVCor
        lblTitulo.BackColor = Geral.glSmartPDVCor
        lstTEF.ForeColor = Geral.glSmartPDVCorItens
        Geral.SetaCorBotao(cmdConfirmar)
        Geral.InverteCorBotao(cmdConfirmar)
        Geral.SetaCorBotao(cmdCancelar)
        Geral.InverteCorBotao(cmdCancelar)

        lstTEF.Items.Clear()

        ' The flags for options 1, 2 and 4 add their item only when they equal 1. Items are added
        ' in digit order, so the list is sorted by option number.
        If fTEFBanrisul = 1 Then
            lstTEF.Items.Add("1-Banrisul")
        End If

        If fTEFDiscado = 1 Then
            lstTEF.Items.Add("2-Discado")
        End If

        If fTEFDedicado = 1 Then
            lstTEF.Items.Add("3-SiTef")
        End If

        If fTEFSicredi = 1 Then
            lstTEF.Items.Add("4-Sicredi")
        End If

        If fTEFDedicado = 2 Then
            lstTEF.Items.Add("5-Cappta")
        End If

        If fTEFDedicado = 3 Then
            lstTEF.Items.Add("6-Elgin")
        End If

        ' Preselects the first item so Enter or F3 can confirm without a click.
        lstTEF.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Focus gain and loss each call InverteCorBotao, pairing with the call made for this button in
    ''' Load.
    ''' </summary>
    Private Sub cmdConfirmar_GotFocus(sender As Object, e As EventArgs) Handles cmdConfirmar.GotFocus
        Geral.InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub cmdConfirmar_LostFocus(sender As Object, e As EventArgs) Handles cmdConfirmar.LostFocus
        Geral.InverteCorBotao(cmdConfirmar)
    End Sub

    Private Sub cmdCancelar_GotFocus(sender As Object, e As EventArgs) Handles cmdCancelar.GotFocus
        Geral.InverteCorBotao(cmdCancelar)
    End Sub

    Private Sub cmdCancelar_LostFocus(sender As Object, e As EventArgs) Handles cmdCancelar.LostFocus
        Geral.InverteCorBotao(cmdCancelar)
    End Sub
End Class
