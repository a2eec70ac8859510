' Stand-in for the outside Namtuk control library (MyCommandButtonNET, a styled command button).
' It holds every property the Designer files of src/ set on the button, and paints itself with
' the colours of its state (normal, mouse over, pressed, focused, disabled), its border colour,
' a raised/sunken edge of Depth pixels for the 3D appearances, its image and its text.
' The effect properties (text fade, text/image effects other than grayscale, drop-down) are kept
' only as values.
Imports System.Drawing.Drawing2D

Namespace Namtuk

    Public Class MyCommandButtonNET
        Inherits System.Windows.Forms.Button

        Public Enum ecAppearance
            ec2D
            ec3D
            ecFlat
            ecOffice
            ThreeD
            XPe
        End Enum

        Public Enum ecEvents
            ecAllEvents
            ecMouse
            ecDepthEventMouseDown
            edpMouseDown
            DepthOnClick
            ec3DDn
            ecRaised
            ecUserDefined
        End Enum

        Public Enum ecImageEffect
            ecNone
            ecEffectNone
            ecImageEffectNone
            ImageEffectNone
            ecimNone
            ecionone
            eieNone
            ecGrayscale
        End Enum

        Public Enum ecTextEffect
            ecNone
            ecNoTextEffect
            ecTextEffectNone
            TextEffectNone
            ecimNone
            ecteNone
            etePlain
        End Enum

        Private pbOver As Boolean
        Private pbDown As Boolean
        Private pbAppearance As ecAppearance = ecAppearance.ec3D
        Private pbDepth As Short = 2
        Private pbBackColorDisabled As Color = SystemColors.Control
        Private pbBackColorDown As Color = SystemColors.Control
        Private pbBackColorFocus As Color = SystemColors.Control
        Private pbBackColorOver As Color = SystemColors.Control
        Private pbBorderColor As Color = SystemColors.ControlDark
        Private pbForeColorDisabled As Color = SystemColors.GrayText
        Private pbForeColorDown As Color = SystemColors.ControlText
        Private pbForeColorFocus As Color = SystemColors.ControlText
        Private pbForeColorOver As Color = SystemColors.ControlText
        Private pbImageDisabled, pbImageDown, pbImageFocus, pbImageOver As Image
        Private pbImageEffect As ecImageEffect
        Private pbImageOffset As Point
        Private pbShowFocus As Boolean = True
        Private pbTextOffset As Point

        Public Property DepthEvent As ecEvents
        Public Property DropDownPicture As Image
        Public Property DropDownWidth As Short = 18
        Public Property GradientMode As LinearGradientMode = LinearGradientMode.Vertical
        Public Property TextEffect As ecTextEffect
        Public Property TextEffectSize As Single = 1.0!
        Public Property TextFadeCycle As Short = -1
        Public Property TextFadeSpeed As Short = 10

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        ' Every painted property repaints the button when it changes.
        Private Sub Muda(Of T)(ByRef byCampo As T, ByVal byValor As T)
            byCampo = byValor
            Invalidate()
        End Sub

        Public Property Appearance As ecAppearance
            Get
                Return pbAppearance
            End Get
            Set(value As ecAppearance)
                Muda(pbAppearance, value)
            End Set
        End Property
        Public Property Depth As Short
            Get
                Return pbDepth
            End Get
            Set(value As Short)
                Muda(pbDepth, value)
            End Set
        End Property
        Public Property BackColorDisabled As Color
            Get
                Return pbBackColorDisabled
            End Get
            Set(value As Color)
                Muda(pbBackColorDisabled, value)
            End Set
        End Property
        Public Property BackColorDown As Color
            Get
                Return pbBackColorDown
            End Get
            Set(value As Color)
                Muda(pbBackColorDown, value)
            End Set
        End Property
        Public Property BackColorFocus As Color
            Get
                Return pbBackColorFocus
            End Get
            Set(value As Color)
                Muda(pbBackColorFocus, value)
            End Set
        End Property
        Public Property BackColorOver As Color
            Get
                Return pbBackColorOver
            End Get
            Set(value As Color)
                Muda(pbBackColorOver, value)
            End Set
        End Property
        Public Property BorderColor As Color
            Get
                Return pbBorderColor
            End Get
            Set(value As Color)
                Muda(pbBorderColor, value)
            End Set
        End Property
        Public Property ForeColorDisabled As Color
            Get
                Return pbForeColorDisabled
            End Get
            Set(value As Color)
                Muda(pbForeColorDisabled, value)
            End Set
        End Property
        Public Property ForeColorDown As Color
            Get
                Return pbForeColorDown
            End Get
            Set(value As Color)
                Muda(pbForeColorDown, value)
            End Set
        End Property
        Public Property ForeColorFocus As Color
            Get
                Return pbForeColorFocus
            End Get
            Set(value As Color)
                Muda(pbForeColorFocus, value)
            End Set
        End Property
        Public Property ForeColorOver As Color
            Get
                Return pbForeColorOver
            End Get
            Set(value As Color)
                Muda(pbForeColorOver, value)
            End Set
        End Property
        Public Property ImageDisabled As Image
            Get
                Return pbImageDisabled
            End Get
            Set(value As Image)
                Muda(pbImageDisabled, value)
            End Set
        End Property
        Public Property ImageDown As Image
            Get
                Return pbImageDown
            End Get
            Set(value As Image)
                Muda(pbImageDown, value)
            End Set
        End Property
        Public Property ImageFocus As Image
            Get
                Return pbImageFocus
            End Get
            Set(value As Image)
                Muda(pbImageFocus, value)
            End Set
        End Property
        Public Property ImageOver As Image
            Get
                Return pbImageOver
            End Get
            Set(value As Image)
                Muda(pbImageOver, value)
            End Set
        End Property
        Public Property ImageEffect As ecImageEffect
            Get
                Return pbImageEffect
            End Get
            Set(value As ecImageEffect)
                Muda(pbImageEffect, value)
            End Set
        End Property
        Public Property ImageOffset As Point
            Get
                Return pbImageOffset
            End Get
            Set(value As Point)
                Muda(pbImageOffset, value)
            End Set
        End Property
        Public Property ShowFocus As Boolean
            Get
                Return pbShowFocus
            End Get
            Set(value As Boolean)
                Muda(pbShowFocus, value)
            End Set
        End Property
        Public Property TextOffset As Point
            Get
                Return pbTextOffset
            End Get
            Set(value As Point)
                Muda(pbTextOffset, value)
            End Set
        End Property

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            pbOver = True
            Invalidate()
            MyBase.OnMouseEnter(e)
        End Sub
        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            pbOver = False
            pbDown = False
            Invalidate()
            MyBase.OnMouseLeave(e)
        End Sub
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then pbDown = True : Invalidate()
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            pbDown = False
            Invalidate()
            MyBase.OnMouseUp(e)
        End Sub
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            Invalidate()
            MyBase.OnGotFocus(e)
        End Sub
        Protected Overrides Sub OnLostFocus(e As EventArgs)
            Invalidate()
            MyBase.OnLostFocus(e)
        End Sub
        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            Invalidate()
            MyBase.OnEnabledChanged(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim lFundo, lFrente As Color
            Dim lImagem As Image = Nothing
            ' The state picks the colours: disabled, then pressed, mouse over, focused, normal.
            If Not Enabled Then
                lFundo = pbBackColorDisabled : lFrente = pbForeColorDisabled : lImagem = pbImageDisabled
            ElseIf pbDown AndAlso pbOver Then
                lFundo = pbBackColorDown : lFrente = pbForeColorDown : lImagem = pbImageDown
            ElseIf pbOver Then
                lFundo = pbBackColorOver : lFrente = pbForeColorOver : lImagem = pbImageOver
            ElseIf Focused Then
                lFundo = pbBackColorFocus : lFrente = pbForeColorFocus : lImagem = pbImageFocus
            Else
                lFundo = BackColor : lFrente = ForeColor
            End If
            If lImagem Is Nothing Then lImagem = Image

            Dim g As Graphics = e.Graphics
            Dim lRet As New Rectangle(0, 0, Width, Height)
            If lRet.Width <= 0 OrElse lRet.Height <= 0 Then Exit Sub
            If pbAppearance = ecAppearance.ecOffice OrElse pbAppearance = ecAppearance.XPe Then
                Using lPincel As New LinearGradientBrush(lRet, ControlPaint.LightLight(lFundo), lFundo, GradientMode)
                    g.FillRectangle(lPincel, lRet)
                End Using
            Else
                Using lPincel As New SolidBrush(lFundo)
                    g.FillRectangle(lPincel, lRet)
                End Using
            End If

            ' 3D appearances get an edge of Depth pixels: raised, or sunken while pressed.
            Dim lDesloca As Integer = 0
            If (pbAppearance = ecAppearance.ec3D OrElse pbAppearance = ecAppearance.ThreeD) AndAlso pbDepth > 0 Then
                Dim lClaro As Color = ControlPaint.Light(lFundo)
                Dim lEscuro As Color = ControlPaint.Dark(lFundo)
                If pbDown AndAlso pbOver Then
                    Dim lTroca As Color = lClaro : lClaro = lEscuro : lEscuro = lTroca
                    lDesloca = 1
                End If
                For i As Integer = 0 To pbDepth - 1
                    Using lCaneta As New Pen(lClaro)
                        g.DrawLine(lCaneta, i, i, Width - 1 - i, i)
                        g.DrawLine(lCaneta, i, i, i, Height - 1 - i)
                    End Using
                    Using lCaneta As New Pen(lEscuro)
                        g.DrawLine(lCaneta, i, Height - 1 - i, Width - 1 - i, Height - 1 - i)
                        g.DrawLine(lCaneta, Width - 1 - i, i, Width - 1 - i, Height - 1 - i)
                    End Using
                Next
            End If
            Using lCaneta As New Pen(pbBorderColor)
                g.DrawRectangle(lCaneta, 0, 0, Width - 1, Height - 1)
            End Using

            If lImagem IsNot Nothing Then
                Dim lPos As Point = Alinha(lImagem.Size, ImageAlign)
                lPos.Offset(pbImageOffset.X + lDesloca, pbImageOffset.Y + lDesloca)
                If Not Enabled OrElse pbImageEffect = ecImageEffect.ecGrayscale Then
                    ControlPaint.DrawImageDisabled(g, lImagem, lPos.X, lPos.Y, lFundo)
                Else
                    g.DrawImage(lImagem, lPos.X, lPos.Y, lImagem.Width, lImagem.Height)
                End If
            End If

            Dim lTexto As New Rectangle(pbTextOffset.X + lDesloca, pbTextOffset.Y + lDesloca, Width, Height)
            TextRenderer.DrawText(g, Text, Font, lTexto, lFrente, Flags(TextAlign))

            If pbShowFocus AndAlso Focused AndAlso ShowFocusCues Then
                ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(lRet, -3 - pbDepth, -3 - pbDepth), lFrente, lFundo)
            End If
        End Sub

        Private Function Alinha(ByVal byTamanho As Size, ByVal byAlinhamento As ContentAlignment) As Point
            Dim lX As Integer = (Width - byTamanho.Width) \ 2
            Dim lY As Integer = (Height - byTamanho.Height) \ 2
            Select Case byAlinhamento
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    lX = 0
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    lX = Width - byTamanho.Width
            End Select
            Select Case byAlinhamento
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    lY = 0
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    lY = Height - byTamanho.Height
            End Select
            Return New Point(lX, lY)
        End Function

        Private Shared Function Flags(ByVal byAlinhamento As ContentAlignment) As TextFormatFlags
            Dim lFlags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis
            Select Case byAlinhamento
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    lFlags = lFlags Or TextFormatFlags.Left
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    lFlags = lFlags Or TextFormatFlags.Right
                Case Else
                    lFlags = lFlags Or TextFormatFlags.HorizontalCenter
            End Select
            Select Case byAlinhamento
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    lFlags = lFlags Or TextFormatFlags.Top
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    lFlags = lFlags Or TextFormatFlags.Bottom
                Case Else
                    lFlags = lFlags Or TextFormatFlags.VerticalCenter
            End Select
            Return lFlags
        End Function

    End Class

End Namespace
