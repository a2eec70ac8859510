' Stand-in for the outside TextBox.Net control library (TextBoxEx, a typed input box).
' It holds every property the Designer files and forms of src/ set or read. Its work: keys are
' taken only as TipoCampo allows (digits; a number with CasasDecimais decimals written in the
' current culture, pt-BR "1.234,50", formatted when the box is left; digits into a "__/__/__"
' style Mascara, where "_" is a digit place and any other character is written by the box);
' BackColorFocus while focused, BackColorObrigatorio while a required box is empty,
' BackColorNormal otherwise; SimularEnter makes Enter go to the next control; Verifica,
' SetaPadrao, SelecionaTexto and the typed Value.
' The database lookup properties (Base, Service, Sql, SQLite, Tabela, DBCampo, ListaPesquisa,
' Existe, CampoTela, txtNome) are kept only as values: nothing in src/ uses a lookup.
Imports System.Globalization

Namespace TextBox.Net

    Public Class TextBoxEx
        Inherits System.Windows.Forms.TextBox

        Public Enum TipoCampoConstants
            tcTexto
            tcAlfaNumerico
            tcNumerico
            tcValor
            tcMoeda
            vbChar
        End Enum

        Private pbBackColorFocus As Color = Color.FromArgb(255, 255, 192)
        Private pbBackColorNormal As Color = SystemColors.Window
        Private pbBackColorObrigatorio As Color = Color.MistyRose
        Private pbObrigatorio As Boolean

        Public Property Aver As String = ""
        Public Property Base As Object
        Public Property CampoTela As String = ""
        Public Property CasasDecimais As Byte
        Public Property DBCampo As String = ""
        Public Property Existe As Boolean
        Public Property ListaPesquisa As String = ""
        Public Property Mascara As String = ""
        Public Property MinLength As Integer
        Public Property PermiteNegativo As Boolean
        Public Property Service As Object
        Public Property SimularEnter As Boolean
        Public Property Sql As String = ""
        Public Property SQLite As Boolean
        Public Property Tabela As Object
        Public Property TipoCampo As TipoCampoConstants = TipoCampoConstants.tcTexto
        Public Property txtNome As Object
        Public Property ValorPadrao As String = ""

        Public Property BackColorFocus As Color
            Get
                Return pbBackColorFocus
            End Get
            Set(value As Color)
                pbBackColorFocus = value
                AtualizaCor()
            End Set
        End Property
        Public Property BackColorNormal As Color
            Get
                Return pbBackColorNormal
            End Get
            Set(value As Color)
                pbBackColorNormal = value
                AtualizaCor()
            End Set
        End Property
        Public Property BackColorObrigatorio As Color
            Get
                Return pbBackColorObrigatorio
            End Get
            Set(value As Color)
                pbBackColorObrigatorio = value
                AtualizaCor()
            End Set
        End Property
        Public Property Obrigatorio As Boolean
            Get
                Return pbObrigatorio
            End Get
            Set(value As Boolean)
                pbObrigatorio = value
                AtualizaCor()
            End Set
        End Property

        ''' <summary>
        ''' The typed value: Decimal for tcValor/tcMoeda and for tcNumerico with decimals, Long for
        ''' a whole tcNumerico (0 when empty or not a number), the text for the other types and for
        ''' a masked box. Setting it writes the text formatted for the type.
        ''' </summary>
        Public Property Value As Object
            Get
                If Not EhNumero() Then Return Text
                Dim lValor As Decimal = 0
                Decimal.TryParse(Text, NumberStyles.Number, CultureInfo.CurrentCulture, lValor)
                If TipoCampo = TipoCampoConstants.tcNumerico AndAlso CasasDecimais = 0 Then Return CLng(Decimal.Truncate(lValor))
                Return lValor
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    Text = ""
                Else
                    Text = Formata(CStr(value))
                End If
            End Set
        End Property

        Private Function EhNumero() As Boolean
            Return Mascara = "" AndAlso (TipoCampo = TipoCampoConstants.tcNumerico OrElse TipoCampo = TipoCampoConstants.tcValor OrElse TipoCampo = TipoCampoConstants.tcMoeda)
        End Function

        ' A number written for its type: "1.234,50" for money, no thousands for tcNumerico.
        ' Anything that is not a number, or a box that is not numeric, stays as it is.
        Private Function Formata(ByVal byTexto As String) As String
            Dim lValor As Decimal
            If Not EhNumero() OrElse Not Decimal.TryParse(byTexto, NumberStyles.Number, CultureInfo.CurrentCulture, lValor) Then Return byTexto
            If TipoCampo = TipoCampoConstants.tcNumerico Then Return lValor.ToString("F" & CasasDecimais, CultureInfo.CurrentCulture)
            Return lValor.ToString("N" & CasasDecimais, CultureInfo.CurrentCulture)
        End Function

        Private Sub AtualizaCor()
            AtualizaCor(Focused)
        End Sub

        Private Sub AtualizaCor(ByVal byFocado As Boolean)
            If byFocado Then
                BackColor = pbBackColorFocus
            ElseIf pbObrigatorio AndAlso Trim(Text) = "" Then
                BackColor = pbBackColorObrigatorio
            Else
                BackColor = pbBackColorNormal
            End If
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            SelecionaTexto()
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            If Text <> "" Then Text = Formata(Text)
            MyBase.OnLeave(e)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            AtualizaCor(True)
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            AtualizaCor(False)
            MyBase.OnLostFocus(e)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If pbObrigatorio Then AtualizaCor()
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse IsDisposed Then Exit Sub
            If e.KeyCode = Keys.Enter AndAlso SimularEnter AndAlso Parent IsNot Nothing Then
                e.Handled = True
                e.SuppressKeyPress = True
                Parent.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled Then Exit Sub
            If Mascara <> "" Then
                e.Handled = True
                DigitaMascara(e.KeyChar)
                Exit Sub
            End If
            If Char.IsControl(e.KeyChar) Then Exit Sub
            Select Case TipoCampo
                Case TipoCampoConstants.tcAlfaNumerico
                    e.Handled = Not (Char.IsLetterOrDigit(e.KeyChar) OrElse e.KeyChar = " "c)
                Case TipoCampoConstants.tcNumerico, TipoCampoConstants.tcValor, TipoCampoConstants.tcMoeda
                    e.Handled = True
                    DigitaNumero(e.KeyChar)
            End Select
        End Sub

        ' The text as it would be with byNovo in place of the selection.
        Private Function ComTecla(ByVal byNovo As String) As String
            Return Text.Substring(0, SelectionStart) & byNovo & Text.Substring(SelectionStart + SelectionLength)
        End Function

        Private Sub Troca(ByVal byNovo As String)
            Dim lPos As Integer = SelectionStart + byNovo.Length
            SelectedText = byNovo
            SelectionStart = lPos
            SelectionLength = 0
        End Sub

        ' Digits always; a minus at the start when PermiteNegativo; one decimal separator ("," or
        ' "." key) with at most CasasDecimais digits after it.
        Private Sub DigitaNumero(ByVal byTecla As Char)
            Dim lSeparador As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim lNovo As String
            If Char.IsDigit(byTecla) Then
                lNovo = ComTecla(byTecla)
                Dim lPos As Integer = lNovo.IndexOf(lSeparador)
                If lPos >= 0 AndAlso lNovo.Length - lPos - lSeparador.Length > CasasDecimais Then Exit Sub
                If MaxLength > 0 AndAlso lNovo.Length > MaxLength Then Exit Sub
                Troca(byTecla)
            ElseIf byTecla = "-"c Then
                If PermiteNegativo AndAlso SelectionStart = 0 AndAlso Not ComTecla("").Contains("-") Then Troca("-")
            ElseIf byTecla = ","c OrElse byTecla = "."c Then
                lNovo = ComTecla(lSeparador)
                If CasasDecimais > 0 AndAlso Not ComTecla("").Contains(lSeparador) AndAlso lNovo.Length - SelectionStart - lSeparador.Length <= CasasDecimais Then
                    If SelectionStart = 0 OrElse Text.Substring(0, SelectionStart) = "-" Then
                        Troca("0" & lSeparador)
                    Else
                        Troca(lSeparador)
                    End If
                End If
            End If
        End Sub

        ' The digits of byTexto laid into the mask: each "_" takes the next digit, the other mask
        ' characters are written before a digit that follows them; stops when the digits run out.
        Private Function AplicaMascara(ByVal byDigitos As String) As String
            Dim lTexto As New System.Text.StringBuilder
            Dim lUsados As Integer = 0
            For Each lMasc As Char In Mascara
                If lUsados >= byDigitos.Length Then Exit For
                If lMasc = "_"c Then
                    lTexto.Append(byDigitos(lUsados))
                    lUsados += 1
                Else
                    lTexto.Append(lMasc)
                End If
            Next
            Return lTexto.ToString()
        End Function

        Private Shared Function SoDigitos(ByVal byTexto As String) As String
            Return New String(byTexto.Where(Function(c) Char.IsDigit(c)).ToArray())
        End Function

        Private Sub DigitaMascara(ByVal byTecla As Char)
            Dim lAntes As String = SoDigitos(Text.Substring(0, SelectionStart))
            Dim lDepois As String = SoDigitos(Text.Substring(SelectionStart + SelectionLength))
            If byTecla = ChrW(8) Then
                If SelectionLength = 0 AndAlso lAntes.Length > 0 Then lAntes = lAntes.Substring(0, lAntes.Length - 1)
            ElseIf Char.IsDigit(byTecla) Then
                If (lAntes & lDepois).Length >= Mascara.Count(Function(c) c = "_"c) Then Exit Sub
                lAntes &= byTecla
            Else
                Exit Sub
            End If
            Text = AplicaMascara(lAntes & lDepois)
            ' The caret goes after the digits typed so far.
            SelectionStart = AplicaMascara(lAntes).Length
            SelectionLength = 0
        End Sub

        ''' <summary>
        ''' Checks the box: a required box that is empty, a text shorter than MinLength, and for the
        ''' numeric types a text that is not a number or a negative one not allowed. On a fault it says
        ''' what is wrong naming the box by Aver, focuses it and returns False.
        ''' </summary>
        Public Function Verifica() As Boolean
            Dim lNome As String = If(Aver <> "", Aver, Name)
            Dim lMensagem As String = ""
            Dim lValor As Decimal
            If Obrigatorio AndAlso Trim(Text) = "" Then
                lMensagem = "O campo " & lNome & " é obrigatório!"
            ElseIf Text <> "" AndAlso Len(Text) < MinLength Then
                lMensagem = "O campo " & lNome & " deve ter no mínimo " & MinLength & " caracteres!"
            ElseIf EhNumero() AndAlso Trim(Text) <> "" Then
                If Not Decimal.TryParse(Text, NumberStyles.Number, CultureInfo.CurrentCulture, lValor) Then
                    lMensagem = "O campo " & lNome & " deve ser numérico!"
                ElseIf lValor < 0 AndAlso Not PermiteNegativo Then
                    lMensagem = "O campo " & lNome & " não permite valor negativo!"
                End If
            End If
            If lMensagem = "" Then Return True
            MsgBox(lMensagem, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Atenção")
            Focus()
            SelecionaTexto()
            Return False
        End Function

        ''' <summary>Puts ValorPadrao back in the box, formatted for its type.</summary>
        Public Sub SetaPadrao()
            Text = Formata(ValorPadrao)
        End Sub

        Public Sub SelecionaTexto()
            SelectionStart = 0
            SelectionLength = Len(Text)
        End Sub

    End Class

End Namespace
