' Holds shared state and helpers used across the program's forms. TEFSetaMensagem writes shared
' message fields and raises glTEFMudouMensagem, and other code reads those fields. A single theme
' colour, glSmartPDVCor, drives the button styling. Modal dialogs are shown owned by the first
' open form and are marshalled onto its thread when needed. DoEvents pumps the message loop with
' glTecladoBloqueado temporarily set. The on-screen keyboard routines act only when
' glAbrirTecladoVirtual is True.
Imports System.IO


Module Geral
    Public glTEFValorRecebimento As Decimal
    Public glTEFValorRecebimentoDocumentoCliente As String
	Public glTEFValorRecebimentoCondicaoPgto As String
    Public glImpressora As String
    Public glCommander As New CentralCompumate.Net.Commander
    Public glTEFMudouMensagem As Boolean = False
    Public glTEFMensagem As String = ""
    Public glTEFMensagemValor As Decimal = 0.0
    Public glTEFPix As Boolean = False
    Public glTEFPixQRCode As String = ""
    Public glTEFTitulo As String = ""
    Public glTEFESC As Long = 0
    Public glTEFBloquear As Boolean
    Public glTipoImpressao As Integer
    Public glTecladoBloqueado As Boolean
    ''' <summary>
    ''' Every field is assigned before glTEFMudouMensagem is raised, so code that sees the flag also
    ''' finds the matching text, Pix flag, QR code and title. Omitted optional arguments reset the
    ''' earlier Pix and QR values rather than keeping them. Nothing here clears the flag. DoEvents
    ''' then lets queued messages run before returning.
    ''' </summary>
    Sub TEFSetaMensagem(ByVal byMensagem As String, Optional ByVal byPix As Boolean = False, Optional ByVal byPixQRCode As String = "", Optional byTitulo As String = "")
        glTEFMensagem = byMensagem
        glTEFPix = byPix
        glTEFPixQRCode = byPixQRCode
        glTEFTitulo = byTitulo
        glTEFMudouMensagem = True
        DoEvents()
    End Sub
    Public glSmartPDVCor As System.Drawing.Color = System.Drawing.Color.DarkSlateBlue
    Public glSmartPDVCorItens As System.Drawing.Color = System.Drawing.Color.DarkSlateBlue
    Sub SetaCorBotao(ByVal byButton As Namtuk.MyCommandButtonNET)
        byButton.BackColor = Geral.glSmartPDVCor
        byButton.BackColorDisabled = Geral.glSmartPDVCor
        byButton.BackColorDown = Geral.glSmartPDVCor
        byButton.BackColorFocus = Geral.glSmartPDVCor
        byButton.BackColorOver = Geral.glSmartPDVCor
        byButton.BorderColor = Geral.glSmartPDVCor
    End Sub
    Sub InverteCorBotao(ByVal byButton As Namtuk.MyCommandButtonNET)
        ' Which style to apply depends only on whether BackColor equals the current theme colour.
        ' A filled button (theme background, white text) becomes outlined (white background, theme
        ' text and border). Any other background, including an older theme colour, is repainted
        ' filled.
        If byButton.BackColor = Geral.glSmartPDVCor Then
            byButton.BackColor = System.Drawing.Color.White
            byButton.BackColorDisabled = System.Drawing.Color.White
            byButton.BackColorDown = System.Drawing.Color.White
            byButton.BackColorFocus = System.Drawing.Color.White
            byButton.BackColorOver = System.Drawing.Color.White
            byButton.BorderColor = Geral.glSmartPDVCor
            byButton.ForeColor = Geral.glSmartPDVCor
            byButton.ForeColorDisabled = Geral.glSmartPDVCor
            byButton.ForeColorDown = Geral.glSmartPDVCor
            byButton.ForeColorFocus = Geral.glSmartPDVCor
            byButton.ForeColorOver = Geral.glSmartPDVCor
        Else
            byButton.BackColor = Geral.glSmartPDVCor
            byButton.BackColorDisabled = Geral.glSmartPDVCor
            byButton.BackColorDown = Geral.glSmartPDVCor
            byButton.BackColorFocus = Geral.glSmartPDVCor
            byButton.BackColorOver = Geral.glSmartPDVCor
            byButton.BorderColor = Geral.glSmartPDVCor
            byButton.ForeColor = System.Drawing.Color.White
            byButton.ForeColorDisabled = System.Drawing.Color.White
            byButton.ForeColorDown = System.Drawing.Color.White
            byButton.ForeColorFocus = System.Drawing.Color.White
            byButton.ForeColorOver = System.Drawing.Color.White
        End If
    End Sub
    Function MsgBoxNovo(byMensagem As String, byTitulo As String, byTipoMensagem As frmMensagem.TipoMensagem, Optional byDefaultButton As Integer = 1) As DialogResult
        ' The first entry in Application.OpenForms is both the dialog owner and the thread to
        ' marshal onto. With no open forms, the dialog is shown with no owner on the calling
        ' thread.
        Dim forms As IEnumerable(Of Form) = Application.OpenForms.Cast(Of Form)()
        Dim f As Form = forms.FirstOrDefault
        If f IsNot Nothing Then
            If (f.InvokeRequired) Then
                ' Invoke blocks until the dialog closes and returns its DialogResult. The
                ' frmMensagem is created, shown and disposed entirely on the owner's thread.
                Return CType(f.Invoke(New Func(Of DialogResult)(Function() As DialogResult
                                                                    Using frm As New frmMensagem(byMensagem, byTitulo, byTipoMensagem, byDefaultButton)
                                                                        Return frm.ShowDialog(f)
                                                                    End Using
                                                                End Function)), DialogResult)
            Else
                Using frm As New frmMensagem(byMensagem, byTitulo, byTipoMensagem, byDefaultButton)
                    Return frm.ShowDialog(f)
                End Using
            End If
        Else
            Using frm As New frmMensagem(byMensagem, byTitulo, byTipoMensagem, byDefaultButton)
                Return frm.ShowDialog(f)
            End Using
        End If
    End Function
    Public Function ExibirModal(Of TForm As Form)(factory As Func(Of TForm)) As DialogResult
        Dim forms As IEnumerable(Of Form) = Application.OpenForms.Cast(Of Form)()
        Dim f As Form = forms.FirstOrDefault
        ' The lambda sets result, and both Invoke and the direct call run synchronously, so result
        ' is filled before the Return. It stays None only if the action sets nothing.
        Dim result As DialogResult = DialogResult.None

        Dim action As Action = Sub()

                                   ' The factory runs inside the action, so the form is
                                   ' constructed on the same thread that shows it. Using disposes
                                   ' it once ShowDialog returns.
                                   Using frm As TForm = factory.Invoke()
                                       result = frm.ShowDialog(f)
                                   End Using
                               End Sub

        If f IsNot Nothing AndAlso f.InvokeRequired Then
            f.Invoke(action)
        Else
            action()
        End If

        Return result
    End Function
    Public Sub DoEvents()
        ' The previous value is saved and restored rather than set back to False. This keeps a
        ' nested call from unblocking the keyboard while an outer caller still expects it blocked.
        Dim lTecladoBloqueado As Boolean = glTecladoBloqueado
        glTecladoBloqueado = True
        System.Windows.Forms.Application.DoEvents()
        glTecladoBloqueado = lTecladoBloqueado
    End Sub
    Public Sub AbrirTecladoVirtual()
        If glAbrirTecladoVirtual Then

            Dim baseDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "winsxs")
            ' Without a Windows folder (no on-screen keyboard on this system) no directory matches.
            Dim dir = If(Directory.Exists(baseDir), Directory.GetDirectories(baseDir, "amd64_microsoft-windows-osk_*").FirstOrDefault, Nothing)

            ' When no matching winsxs directory exists, the path is empty, File.Exists fails and
            ' nothing is launched.
            Dim path64 = If(dir Is Nothing, "", Path.Combine(dir, "osk.exe"))
            Dim PATH32 = "C:\windows\system32\osk.exe"

            ' On 64-bit Windows the first winsxs osk directory found is used. Otherwise the fixed
            ' system32 path is used.
            Dim caminho As String = IIf(Environment.Is64BitOperatingSystem, path64, PATH32)

            If File.Exists(caminho) Then
                Process.Start(caminho)
            End If
        End If
    End Sub
    Public Sub FecharTecladoVirtual()
        If glAbrirTecladoVirtual Then
            Dim proces() As Process
            ' Kills every process named osk, including instances this program did not start.
            proces = Process.GetProcessesByName("osk")
            For Each p As Process In proces
                p.Kill()
            Next
        End If
    End Sub
    Public glAbrirTecladoVirtual As Boolean = False
    Public Sub setPosUp()
        Const VK_SHIFT As Short = &H10%
        Const VK_TAB As Short = &H9%
        ' Shift is pressed before Tab and released after it, so the system sees Shift+Tab and
        ' focus moves to the previous control. Releasing Shift first would send a plain Tab.
        keybd_event(VK_SHIFT, 0, 0, 0)
        keybd_event(VK_TAB, 0, 0, 0)
        keybd_event(VK_TAB, 0, KEYEVENTF_KEYUP, 0)
        keybd_event(VK_SHIFT, 0, KEYEVENTF_KEYUP, 0)
    End Sub
    Public Sub setPosDown()
        Const VK_TAB As Short = &H9%
        ' A plain Tab press and release moves focus to the next control.
        keybd_event(VK_TAB, 0, 0, 0)
        keybd_event(VK_TAB, 0, KEYEVENTF_KEYUP, 0)
    End Sub
    Public Const KEYEVENTF_EXTENDEDKEY As Integer = &H1
    Public Const KEYEVENTF_KEYUP As Integer = &H2
    Public Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
End Module
