<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTEF
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.lblMensagem = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnImagem = New System.Windows.Forms.Panel()
        Me.pbImagem = New System.Windows.Forms.PictureBox()
        Me.pnRodape = New System.Windows.Forms.Panel()
        Me.cmdVoltar = New Namtuk.MyCommandButtonNET()
        Me.pnValor = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnTotalAPagar = New System.Windows.Forms.Panel()
        Me.lblValorTotal = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.pnImagem.SuspendLayout()
        CType(Me.pbImagem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnRodape.SuspendLayout()
        Me.pnValor.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnTotalAPagar.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitulo.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(546, 44)
        Me.lblTitulo.TabIndex = 51
        Me.lblTitulo.Text = "TEF"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMensagem
        '
        Me.lblMensagem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMensagem.BackColor = System.Drawing.Color.White
        Me.lblMensagem.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensagem.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblMensagem.Location = New System.Drawing.Point(1, 44)
        Me.lblMensagem.Name = "lblMensagem"
        Me.lblMensagem.Size = New System.Drawing.Size(544, 135)
        Me.lblMensagem.TabIndex = 52
        Me.lblMensagem.Text = "Aguarde..."
        Me.lblMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'pnImagem
        '
        Me.pnImagem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnImagem.BackColor = System.Drawing.Color.White
        Me.pnImagem.Controls.Add(Me.pbImagem)
        Me.pnImagem.Location = New System.Drawing.Point(1, 180)
        Me.pnImagem.Name = "pnImagem"
        Me.pnImagem.Size = New System.Drawing.Size(544, 0)
        Me.pnImagem.TabIndex = 55
        '
        'pbImagem
        '
        Me.pbImagem.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.pbImagem.Location = New System.Drawing.Point(178, 1)
        Me.pbImagem.Name = "pbImagem"
        Me.pbImagem.Size = New System.Drawing.Size(188, 384)
        Me.pbImagem.TabIndex = 54
        Me.pbImagem.TabStop = False
        '
        'pnRodape
        '
        Me.pnRodape.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnRodape.BackColor = System.Drawing.Color.White
        Me.pnRodape.Controls.Add(Me.cmdVoltar)
        Me.pnRodape.Location = New System.Drawing.Point(1, 95)
        Me.pnRodape.Name = "pnRodape"
        Me.pnRodape.Size = New System.Drawing.Size(544, 83)
        Me.pnRodape.TabIndex = 99
        Me.pnRodape.Visible = False
        '
        'cmdVoltar
        '
        Me.cmdVoltar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdVoltar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.XPe
        Me.cmdVoltar.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdVoltar.BackColorDisabled = System.Drawing.Color.OrangeRed
        Me.cmdVoltar.BackColorDown = System.Drawing.Color.OrangeRed
        Me.cmdVoltar.BackColorFocus = System.Drawing.Color.OrangeRed
        Me.cmdVoltar.BackColorOver = System.Drawing.Color.OrangeRed
        Me.cmdVoltar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdVoltar.BorderColor = System.Drawing.Color.White
        Me.cmdVoltar.Depth = CType(2, Short)
        Me.cmdVoltar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.edpMouseDown
        Me.cmdVoltar.DropDownPicture = Nothing
        Me.cmdVoltar.DropDownWidth = CType(18, Short)
        Me.cmdVoltar.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdVoltar.ForeColor = System.Drawing.Color.White
        Me.cmdVoltar.ForeColorDisabled = System.Drawing.Color.White
        Me.cmdVoltar.ForeColorDown = System.Drawing.Color.White
        Me.cmdVoltar.ForeColorFocus = System.Drawing.Color.White
        Me.cmdVoltar.ForeColorOver = System.Drawing.Color.White
        Me.cmdVoltar.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdVoltar.Image = Nothing
        Me.cmdVoltar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdVoltar.ImageDisabled = Nothing
        Me.cmdVoltar.ImageDown = Nothing
        Me.cmdVoltar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eieNone
        Me.cmdVoltar.ImageFocus = Nothing
        Me.cmdVoltar.ImageOffset = New System.Drawing.Point(20, 0)
        Me.cmdVoltar.ImageOver = Nothing
        Me.cmdVoltar.Location = New System.Drawing.Point(14, 10)
        Me.cmdVoltar.Name = "cmdVoltar"
        Me.cmdVoltar.ShowFocus = False
        Me.cmdVoltar.Size = New System.Drawing.Size(239, 61)
        Me.cmdVoltar.TabIndex = 95
        Me.cmdVoltar.TabStop = False
        Me.cmdVoltar.Text = "Cancelar"
        Me.cmdVoltar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.etePlain
        Me.cmdVoltar.TextEffectSize = 1.0!
        Me.cmdVoltar.TextFadeCycle = CType(0, Short)
        Me.cmdVoltar.TextFadeSpeed = CType(10, Short)
        Me.cmdVoltar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdVoltar.UseVisualStyleBackColor = False
        '
        'pnValor
        '
        Me.pnValor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnValor.BackColor = System.Drawing.Color.White
        Me.pnValor.Controls.Add(Me.Panel3)
        Me.pnValor.Location = New System.Drawing.Point(1, 18)
        Me.pnValor.Name = "pnValor"
        Me.pnValor.Size = New System.Drawing.Size(544, 77)
        Me.pnValor.TabIndex = 119
        Me.pnValor.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.Panel3.Controls.Add(Me.pnTotalAPagar)
        Me.Panel3.Location = New System.Drawing.Point(3, -1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(538, 76)
        Me.Panel3.TabIndex = 117
        '
        'pnTotalAPagar
        '
        Me.pnTotalAPagar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnTotalAPagar.BackColor = System.Drawing.Color.White
        Me.pnTotalAPagar.Controls.Add(Me.lblValorTotal)
        Me.pnTotalAPagar.Controls.Add(Me.lblTotal)
        Me.pnTotalAPagar.Location = New System.Drawing.Point(2, 3)
        Me.pnTotalAPagar.Name = "pnTotalAPagar"
        Me.pnTotalAPagar.Size = New System.Drawing.Size(534, 71)
        Me.pnTotalAPagar.TabIndex = 112
        '
        'lblValorTotal
        '
        Me.lblValorTotal.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblValorTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorTotal.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblValorTotal.Location = New System.Drawing.Point(271, 9)
        Me.lblValorTotal.Name = "lblValorTotal"
        Me.lblValorTotal.Size = New System.Drawing.Size(326, 53)
        Me.lblValorTotal.TabIndex = 99
        Me.lblValorTotal.Text = "R$ 0,00"
        Me.lblValorTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotal.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblTotal.Location = New System.Drawing.Point(-117, 8)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(382, 56)
        Me.lblTotal.TabIndex = 98
        Me.lblTotal.Text = "Total a pagar:"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmTEF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ClientSize = New System.Drawing.Size(546, 179)
        Me.Controls.Add(Me.pnValor)
        Me.Controls.Add(Me.pnRodape)
        Me.Controls.Add(Me.pnImagem)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.lblMensagem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmTEF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TEF"
        Me.pnImagem.ResumeLayout(False)
        CType(Me.pbImagem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnRodape.ResumeLayout(False)
        Me.pnValor.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnTotalAPagar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitulo As Label
    Friend WithEvents lblMensagem As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents pnImagem As Panel
    Friend WithEvents pbImagem As PictureBox
    Friend WithEvents pnRodape As Panel
    Friend WithEvents cmdVoltar As Namtuk.MyCommandButtonNET
    Friend WithEvents pnValor As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents pnTotalAPagar As Panel
    Friend WithEvents lblValorTotal As Label
    Friend WithEvents lblTotal As Label
End Class
