Imports System.Windows.Forms

''' <summary>
''' Shows a long SiTef text (command 22 over 150 characters) in a scrolling box; OK, Enter or
''' Escape closes it.
''' </summary>
Public Class frmTEFmsg

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting e.Handled to True stops Enter or Escape from being processed further before the form
    ''' closes.
    ''' </summary>
    Private Sub frmTEFmsg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            e.Handled = True
            Me.Close()
        End If
    End Sub

    Private Sub frmTEFmsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = glSmartPDVCor
        lblTitulo.BackColor = glSmartPDVCor
        text1.ForeColor = glSmartPDVCorItens
        SetaCorBotao(cmdOK)
        InverteCorBotao(cmdOK)
        ' A start and length of 0 place the caret at the start of the text with nothing selected,
        ' so the long text does not open highlighted.
        text1.SelectionStart = 0
        text1.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Focus goes to OK, not to the text box, so a key press acts on the button straight away.
    ''' </summary>
    Private Sub frmTEFmsg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        cmdOK.Focus()
    End Sub

    Private Sub cmdOK_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.GotFocus
        InverteCorBotao(cmdOK)
    End Sub

    Private Sub cmdOK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.LostFocus
        InverteCorBotao(cmdOK)
    End Sub

End Class
