Imports System.Reflection
Imports System.Threading
Imports System.Threading.Tasks

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the operator in the tests: waits for an open form of a type (and, optionally, a
''' condition on it) and acts on it on the form's own thread, as a person at the keyboard would.
''' Every call that opens forms runs on one window thread (NaTela); the operator acts from another:
'''   Dim lOperador = Operador.Roteiro(Sub()
'''                                       Operador.Agir(Of frmMensagem)(Sub(f) Operador.Tecla(f, Keys.F3))
'''                                   End Sub)
'''   Dim lSaida As String = Operador.Exemplo("venda", "8/12,50/2", "TEFDedicado=1")
'''   (or Operador.NaTela(Function() lTEF.EfetuaOperacao(...)) for a direct call)
'''   Operador.Fim(lOperador)
''' </summary>
Public Module Operador
    Public Const SegundosPadrao As Integer = 60

    ''' <summary>Runs the steps on a background thread; Fim waits for them and rethrows their failure.</summary>
    Public Function Roteiro(ByVal byPassos As Action) As Task
        Return Task.Run(byPassos)
    End Function

    Public Sub Fim(ByVal byRoteiro As Task, Optional ByVal bySegundos As Integer = SegundosPadrao)
        If Not byRoteiro.Wait(bySegundos * 1000) Then Throw New TimeoutException("O roteiro do operador não terminou.")
    End Sub

    ''' <summary>Waits until a visible form of type T (meeting the condition) is open, and returns it.</summary>
    Public Function Esperar(Of T As Form)(Optional ByVal byCondicao As Func(Of T, Boolean) = Nothing, Optional ByVal bySegundos As Integer = SegundosPadrao) As T
        Dim lFim As DateTime = Now.AddSeconds(bySegundos)
        Do While Now < lFim
            Dim lForm As T = Nothing
            Try
                lForm = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible AndAlso Not f.IsDisposed)
            Catch ex As InvalidOperationException
                ' The list changed while it was read: look again.
            End Try
            If lForm IsNot Nothing Then
                If byCondicao Is Nothing OrElse CBool(lForm.Invoke(Function() byCondicao(lForm))) Then
                    ' Lets Load, Shown and Activated finish before acting.
                    Thread.Sleep(400)
                    Return lForm
                End If
            End If
            Thread.Sleep(100)
        Loop
        Throw New TimeoutException("Nenhuma tela " & GetType(T).Name & " apareceu.")
    End Function

    ''' <summary>Waits for the newest visible form, of any type, that meets the condition.</summary>
    Public Function Tela(byCondicao As Func(Of Form, Boolean)) As Form
        Dim lFim As DateTime = Now.AddSeconds(SegundosPadrao)
        Do While Now < lFim
            Try
                Dim lForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible AndAlso byCondicao(f))
                If lForm IsNot Nothing Then
                    Thread.Sleep(400)
                    Return lForm
                End If
            Catch ex As InvalidOperationException
                ' The list changed while it was read: look again.
            End Try
            Thread.Sleep(100)
        Loop
        Throw New TimeoutException("A tela esperada não apareceu.")
    End Function

    ''' <summary>Waits for a MsgBox, closes it and gives its text.</summary>
    Public Function Caixa() As String
        Dim lCaixa As Form = Tela(Function(f) f.GetType.Name = "MessageBoxForm")
        Dim lTexto As String = CStr(lCaixa.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lCaixa))
        lCaixa.Invoke(Sub() lCaixa.Close())
        Fechou(lCaixa)
        Return lTexto
    End Function

    ''' <summary>Waits for the form and runs the action on its thread.</summary>
    Public Function Agir(Of T As Form)(ByVal byAcao As Action(Of T), Optional ByVal byCondicao As Func(Of T, Boolean) = Nothing, Optional ByVal bySegundos As Integer = SegundosPadrao) As T
        Dim lForm As T = Esperar(Of T)(byCondicao, bySegundos)
        lForm.Invoke(Sub() byAcao(lForm))
        Return lForm
    End Function

    ''' <summary>
    ''' Like Agir, but does not wait for the action to end: for a key that starts a whole operation
    ''' (the management menu's F6 to F10), whose screens the next steps then answer.
    ''' </summary>
    Public Function Disparar(Of T As Form)(ByVal byAcao As Action(Of T), Optional ByVal byCondicao As Func(Of T, Boolean) = Nothing, Optional ByVal bySegundos As Integer = SegundosPadrao) As T
        Dim lForm As T = Esperar(Of T)(byCondicao, bySegundos)
        lForm.BeginInvoke(Sub() byAcao(lForm))
        Return lForm
    End Function

    ''' <summary>A key pressed on a control (or a form): its KeyDown runs, and KeyPress for a character.</summary>
    Public Sub Tecla(ByVal byControle As Control, ByVal byTecla As Keys)
        Dim lTipo As Type = GetType(Control)
        Dim lArgs As New KeyEventArgs(byTecla)
        Dim lForm As Form = byControle.FindForm()
        If lForm IsNot Nothing AndAlso lForm IsNot byControle AndAlso lForm.KeyPreview Then
            lTipo.GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lForm, {lArgs})
            If lArgs.Handled Then Exit Sub
        End If
        lTipo.GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(byControle, {lArgs})
    End Sub

    ''' <summary>
    ''' pt-BR on the calling thread and as the default of every new thread: a Brazilian point of
    ''' sale runs under it, the TEF's worker threads too.
    ''' </summary>
    Public Sub Cultura()
        Dim lCultura As New Globalization.CultureInfo("pt-BR")
        Globalization.CultureInfo.DefaultThreadCurrentCulture = lCultura
        Globalization.CultureInfo.DefaultThreadCurrentUICulture = lCultura
        Thread.CurrentThread.CurrentCulture = lCultura
        Thread.CurrentThread.CurrentUICulture = lCultura
    End Sub

    ''' <summary>A printed field of DadosTransacaoRetorna: "Transacao[i].campo = valor".</summary>
    Public Function Dado(ByVal bySaida As String, ByVal byIndice As Integer, ByVal byCampo As String) As String
        Return Text.RegularExpressions.Regex.Match(bySaida, "Transacao\[" & byIndice & "\]\." & byCampo & " = (.*)").Groups(1).Value.TrimEnd()
    End Function

    ''' <summary>Answers the message that holds the text with the key.</summary>
    Public Sub Mensagem(ByVal byTexto As String, ByVal byTecla As Keys)
        Agir(Of frmMensagem)(Sub(f) Tecla(f, byTecla), Function(f) f.lblMensagem.Text.Contains(byTexto))
    End Sub

    ''' <summary>After a failed entry: no retry, no link to an earlier transaction.</summary>
    Public Sub NaoTentaNemVincula()
        Mensagem("tentar novamente", Keys.Escape)
        Mensagem("vincular", Keys.Escape)
    End Sub

    ''' <summary>
    ''' An F key on the management menu, not waited for: the key runs the whole operation, whose
    ''' screens the operator answers next.
    ''' </summary>
    Public Sub MenuGerencial(ByVal byTecla As Keys)
        Disparar(Of frmTEFTransacaoGerencial)(Sub(f) Tecla(f, byTecla))
    End Sub

    ''' <summary>Waits until the form is closed.</summary>
    Public Sub Fechou(ByVal byForm As Form, Optional ByVal bySegundos As Integer = SegundosPadrao)
        Dim lFim As DateTime = Now.AddSeconds(bySegundos)
        Do While Now < lFim
            If byForm.IsDisposed OrElse Not byForm.Visible Then Exit Sub
            Thread.Sleep(100)
        Loop
        Throw New TimeoutException("A tela " & byForm.Name & " não fechou.")
    End Sub

    ''' <summary>
    ''' Runs the example's job in this process with the arguments, and returns what it printed. The
    ''' example's own main window is left out: the TEF's screens open on their own here.
    ''' </summary>
    Public Function Exemplo(ParamArray args() As String) As String
        Dim lSaida As New StringWriter()
        NaTela(Function()
                   Global.Exemplo.Programa.ExecutarTrabalho(args, lSaida)
                   Return True
               End Function)
        Return lSaida.ToString()
    End Function

    ' Mono's Windows Forms wants every window of the process on one thread, so the calls that open
    ' forms (the TEF's and the example's) all run on this one, one after another.
    Private ReadOnly fFila As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private fThreadTela As Thread

    ''' <summary>Runs the call on the tests' window thread and returns its result (or rethrows).</summary>
    Public Function NaTela(Of T)(ByVal byChamada As Func(Of T)) As T
        SyncLock fFila
            If fThreadTela Is Nothing Then
                Cultura()
                fThreadTela = New Thread(Sub()
                                             Cultura()
                                             For Each lAcao As Action In fFila.GetConsumingEnumerable()
                                                 lAcao()
                                             Next
                                         End Sub) With {.IsBackground = True}
                fThreadTela.SetApartmentState(ApartmentState.STA)
                fThreadTela.Start()
            End If
        End SyncLock
        Dim lResultado As T = Nothing
        Dim lErro As Exception = Nothing
        Using lPronto As New ManualResetEventSlim(False)
            fFila.Add(Sub()
                          Try
                              lResultado = byChamada()
                          Catch ex As Exception
                              lErro = ex
                          End Try
                          lPronto.Set()
                      End Sub)
            lPronto.Wait()
        End Using
        If lErro IsNot Nothing Then Throw New Exception(lErro.Message, lErro)
        Return lResultado
    End Function
End Module
