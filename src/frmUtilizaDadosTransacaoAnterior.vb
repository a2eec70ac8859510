''' <summary>
''' Lists up to 50 recent TEF transactions that have no cancellation marks and whose value equals
''' the payment condition's value, and lets the operator link one of them to that payment condition.
''' Callers must set pbCondicaoPgto and pbTefOrigem before showing the form, because Load reads the
''' payment condition and Confirma reads both. Load colors the controls, connects, builds the grid
''' columns and then fills them. Enter on the grid, a double-click, F3 or the confirm button all
''' lead to Confirma, which may ask for a password, updates the chosen TEFTransacao row and closes
''' with Yes. Cancel and Escape close with No.
''' </summary>
Public Class frmUtilizaDadosTransacaoAnterior
    ''' <summary>
    ''' Payment condition being settled: its Valor filters the grid and its Controle is written into
    ''' the chosen transaction's ControleOrigem.
    ''' </summary>
    Public pbCondicaoPgto As TEFCondicaoPgto
    ''' <summary>
    ''' Supplies the cupom, terminal and operator code used by the password log and the OperadorAlt
    ''' field.
    ''' </summary>
    Public pbTefOrigem As TEF

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        ' No tells the caller that nothing was linked.
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub cmdConfirmar_Click(sender As Object, e As EventArgs) Handles cmdConfirmar.Click
        Confirma()
    End Sub

    Private Sub grdGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles grdGrid.KeyDown
        If e.KeyCode = Keys.Enter Then
            Confirma()
            ' Marking the key handled stops the grid from also moving the selection to the next
            ' row on Enter.
            e.Handled = True
        End If
    End Sub

    Private Sub grdGrid_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles grdGrid.MouseDoubleClick
        Confirma()
    End Sub

    Sub Confirma()
        ' With no rows there is no selected row, so SelectedRows(0) below would fail.
        If grdGrid.RowCount <= 0 Then
            Exit Sub
        End If

        ' Controle is the hidden key column; a row with a blank key has nothing to update.
        If grdGrid.SelectedRows(0).Cells("Controle").Value.ToString() = "" Then
            Exit Sub
        End If

        Dim lrfTefTransacao As New CentralCompumate.Net.Recordset
        ' The password check runs only when this entry is configured with a non-empty value; if
        ' the check returns False, nothing is written and the form stays open.
        If Conexao.BuscaEntradaPadrao("TerminalPDVOperadoresQuePodemVincularTransacaoAnterior") <> "" Then
            If Conexao.LogPedirSenha("SMARTPDV VINCULAR OPERAÇÃO ANTERIOR TEF", "Vincular operação anterior do TEF", pbTefOrigem.Cupom, pbTefOrigem.Terminal, "", "", "", Nothing, Nothing, False, "", "", pbTefOrigem) = False Then Exit Sub
        End If

        lrfTefTransacao.Clear()
        lrfTefTransacao.Add("ControleOrigem", pbCondicaoPgto.Controle, CentralCompumate.Net.Recordset.TP.tpTEXTO)
        ' "getdate()" is passed as tpFUNCAO rather than text, so the database evaluates it instead
        ' of storing the literal.
        lrfTefTransacao.Add("DataAlt", "getdate()", CentralCompumate.Net.Recordset.TP.tpFUNCAO)
        lrfTefTransacao.Add("DataTransmissao", "getdate()", CentralCompumate.Net.Recordset.TP.tpFUNCAO)
        lrfTefTransacao.Add("OperadorAlt", pbTefOrigem.OperadorCodigo, CentralCompumate.Net.Recordset.TP.tpFUNCAO)
        ' Update(False) produces the SET part from the fields above. Single quotes in the key are
        ' doubled, so a key of O'1 becomes 'O''1' and stays one literal.
        Conexao.Execute("UPDATE TEFTransacao " & lrfTefTransacao.Update(False) & " WHERE Controle = '" & Replace(grdGrid.SelectedRows(0).Cells("Controle").Value.ToString, "'", "''") & "'", "GERAL")

        ' Yes tells the caller that the link was stored.
        Me.DialogResult = DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub frmUtilizaDadosTransacaoAnterior_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Focusing the grid on activation lets Enter and the arrow keys act on rows at once.
        grdGrid.Focus()

    End Sub

    Private Sub frmUtilizaDadosTransacaoAnterior_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then
            Confirma()
        End If

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.No
            Me.Close()
        End If

    End Sub

    Private Sub frmUtilizaDadosTransacaoAnterior_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = Geral.glSmartPDVCor
        lblTitulo.BackColor = Geral.glSmartPDVCor

        lblMensagem.ForeColor = Geral.glSmartPDVCor

        lblCondicaoPgto.ForeColor = Geral.glSmartPDVCorItens

        ' The colors are set and then inverted once here; the GotFocus and LostFocus handlers
        ' invert them again, so entering and leaving focus toggles them back and forth.
        Geral.SetaCorBotao(cmdConfirmar)
        Geral.InverteCorBotao(cmdConfirmar)
        Geral.SetaCorBotao(cmdCancelar)
        Geral.InverteCorBotao(cmdCancelar)

        ' The connection must be open before AtualizaGrid queries through Conexao.Open.
        Conexao.Conecta()

        ' Columns must exist before binding, because AutoGenerateColumns is False and data reaches
        ' the columns only through DataPropertyName.
        MontaGrid()
        AtualizaGrid()

        ' Under a culture with comma grouping and a dot decimal point, a Valor of 1234.5 shows as
        ' "1,234.50".
        lblCondicaoPgto.Text = pbCondicaoPgto.Nome & " R$ " & Format(pbCondicaoPgto.Valor, "###,##0.00")

    End Sub

    Private Sub frmUtilizaDadosTransacaoAnterior_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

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

    Private Sub MontaGrid()
        ' The row text takes the form's BackColor, which Load has already set, so MontaGrid must
        ' run after the coloring.
        grdGrid.RowsDefaultCellStyle.ForeColor = Me.BackColor
        grdGrid.RowsDefaultCellStyle.BackColor = Color.White

        grdGrid.AlternatingRowsDefaultCellStyle.BackColor = Color.White

        grdGrid.AutoGenerateColumns = False
        grdGrid.AllowUserToAddRows = False
        grdGrid.AllowUserToDeleteRows = True
        grdGrid.TopLeftHeaderCell.Style.ForeColor = Color.Transparent
        grdGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdGrid.RowHeadersVisible = False
        grdGrid.MultiSelect = False

        ' Clearing first keeps columns from being duplicated if the grid is rebuilt.
        grdGrid.Columns.Clear()

        grdGrid.RowHeadersDefaultCellStyle.ForeColor = Me.BackColor

        ' Hidden, but Confirma reads it by name to find the row to update.
        grdGrid.Columns.Add("Controle", "Controle")
        With grdGrid.Columns("Controle")
            .ReadOnly = True
            .DataPropertyName = "Controle"
            .Width = .MinimumWidth
            .Visible = False
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End With

        grdGrid.Columns.Add("DataHoraTransacao", "Data\Hora")
        With grdGrid.Columns("DataHoraTransacao")
            .ReadOnly = True
            .DataPropertyName = "DataHoraTransacao"
            .Width = 200
            .Visible = True
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End With

        grdGrid.Columns.Add("NomeModalidade", "Modalidade")
        With grdGrid.Columns("NomeModalidade")
            .ReadOnly = True
            .DataPropertyName = "NomeModalidade"
            .Width = 258
            .Visible = True
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End With

        grdGrid.Columns.Add("NSU", "NSU")
        With grdGrid.Columns("NSU")
            .ReadOnly = True
            .DataPropertyName = "NSU"
            .Width = 200
            .Visible = True
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End With

        grdGrid.Columns.Add("NSUAutorizador", "Autorização")
        With grdGrid.Columns("NSUAutorizador")
            .ReadOnly = True
            .DataPropertyName = "NSUAutorizador"
            .Width = 200
            .Visible = True
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End With

        grdGrid.Columns.Add("Nota", "Nota")
        With grdGrid.Columns("Nota")
            .ReadOnly = True
            .DataPropertyName = "Nota"
            .Width = 110
            .Visible = True
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End With

    End Sub

    Private Sub AtualizaGrid()
        Dim lrfMovimento As New CentralCompumate.Net.Recordset
        Dim lsSQL As String

        lsSQL = ""

        ' Keeps the 50 newest rows, by the ORDER BY below. Converting NSU to NUMERIC drops leading
        ' zeros, so '000123' shows as 123.
        lsSQL = "SELECT TOP 50 TEFTransacao.Controle, TEFTransacao.DataHoraTransacao, TEFTransacao.NomeModalidade, Movimento.Nota, CONVERT(NUMERIC, TEFTransacao.NSU) AS NSU, TEFTransacao.NSUAutorizador"
        lsSQL &= " FROM TEFTransacao"
        ' LEFT JOINs keep transactions that have no linked payment or movement; Nota is then null.
        lsSQL &= " LEFT JOIN MovimentoCondicaoPgto ON MovimentoCondicaoPgto.Controle = TEFTransacao.ControleOrigem"
        lsSQL &= " LEFT JOIN Movimento ON Movimento.Controle = MovimentoCondicaoPgto.ItemControle"

        ' Together these three conditions exclude any transaction with a cancellation NSU, an
        ' authorizer cancellation other than empty or '0', or a cancellation control number.
        lsSQL &= " WHERE ISNULL(TEFTransacao.NSUCancelamento,0) = 0"
        lsSQL &= " AND (ISNULL(TEFTransacao.NSUAutorizadorCancelamento,'') = '' OR ISNULL(TEFTransacao.NSUAutorizadorCancelamento,'') = '0' )"
        lsSQL &= " AND ISNULL(TEFTransacao.NumeroControleCancelamento,'') = ''"

        ' Str always writes a period as the decimal point and a leading space for non-negative
        ' values, so 150.5 becomes " 150.5", which is valid SQL syntax.
        lsSQL &= " AND TEFTransacao.Valor = " & Str(pbCondicaoPgto.Valor)

        lsSQL &= " ORDER BY TEFTransacao.DataHoraTransacao DESC"

        Conexao.Open(lsSQL, lrfMovimento, "TEFTransacao")

        ' The grid binds to the view of a copied table, so the grid is not tied to the recordset's
        ' own DataTable.
        grdGrid.DataSource = lrfMovimento.DataTable.Copy.DefaultView
    End Sub
End Class
