<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTEFLeCampoCheque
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
        Me.txtCampo = New TextBox.Net.TextBoxEx
        Me.lblTefDedicado = New System.Windows.Forms.Label
        Me.cmdAnterior = New Namtuk.MyCommandButtonNET
        Me.cmdConfirmar = New Namtuk.MyCommandButtonNET
        Me.cmdCancelar = New Namtuk.MyCommandButtonNET
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblMensagem = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtCampo
        '
        Me.txtCampo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtCampo.Aver = ""
        Me.txtCampo.BackColor = System.Drawing.SystemColors.Window
        Me.txtCampo.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCampo.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtCampo.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtCampo.Base = Nothing
        Me.txtCampo.CampoTela = "1"
        Me.txtCampo.CasasDecimais = CType(0, Byte)
        Me.txtCampo.DBCampo = ""
        Me.txtCampo.Existe = False
        Me.txtCampo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCampo.ListaPesquisa = ""
        Me.txtCampo.Location = New System.Drawing.Point(6, 80)
        Me.txtCampo.Mascara = ""
        Me.txtCampo.MinLength = 0
        Me.txtCampo.Name = "txtCampo"
        Me.txtCampo.Obrigatorio = False
        Me.txtCampo.PermiteNegativo = False
        Me.txtCampo.Service = Nothing
        Me.txtCampo.SimularEnter = False
        Me.txtCampo.Size = New System.Drawing.Size(569, 29)
        Me.txtCampo.Sql = "Select * from T Where Codigo = ?"
        Me.txtCampo.SQLite = False
        Me.txtCampo.Tabela = Nothing
        Me.txtCampo.TabIndex = 0
        Me.txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcTexto
        Me.txtCampo.txtNome = Nothing
        Me.txtCampo.ValorPadrao = ""
        Me.txtCampo.Value = ""
        '
        'lblTefDedicado
        '
        Me.lblTefDedicado.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblTefDedicado.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.lblTefDedicado.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTefDedicado.ForeColor = System.Drawing.Color.White
        Me.lblTefDedicado.Location = New System.Drawing.Point(0, 0)
        Me.lblTefDedicado.Name = "lblTefDedicado"
        Me.lblTefDedicado.Size = New System.Drawing.Size(581, 67)
        Me.lblTefDedicado.TabIndex = 65
        Me.lblTefDedicado.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdAnterior
        '
        Me.cmdAnterior.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAnterior.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ec3D
        Me.cmdAnterior.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAnterior.BorderColor = System.Drawing.Color.Red
        Me.cmdAnterior.Depth = CType(2, Short)
        Me.cmdAnterior.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ec3DDn
        Me.cmdAnterior.DropDownPicture = Nothing
        Me.cmdAnterior.DropDownWidth = CType(18, Short)
        Me.cmdAnterior.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnterior.ForeColor = System.Drawing.Color.White
        Me.cmdAnterior.ForeColorDisabled = System.Drawing.Color.White
        Me.cmdAnterior.ForeColorDown = System.Drawing.Color.White
        Me.cmdAnterior.ForeColorFocus = System.Drawing.Color.White
        Me.cmdAnterior.ForeColorOver = System.Drawing.Color.White
        Me.cmdAnterior.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdAnterior.Image = Nothing
        Me.cmdAnterior.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAnterior.ImageDisabled = Nothing
        Me.cmdAnterior.ImageDown = Nothing
        Me.cmdAnterior.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecNone
        Me.cmdAnterior.ImageFocus = Nothing
        Me.cmdAnterior.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdAnterior.ImageOver = Nothing
        Me.cmdAnterior.Location = New System.Drawing.Point(210, 120)
        Me.cmdAnterior.Name = "cmdAnterior"
        Me.cmdAnterior.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdAnterior.Size = New System.Drawing.Size(163, 43)
        Me.cmdAnterior.TabIndex = 71
        Me.cmdAnterior.Text = "Anterior"
        Me.cmdAnterior.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecNone
        Me.cmdAnterior.TextEffectSize = 1.0!
        Me.cmdAnterior.TextFadeCycle = CType(-1, Short)
        Me.cmdAnterior.TextFadeSpeed = CType(10, Short)
        Me.cmdAnterior.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdAnterior.UseVisualStyleBackColor = False
        '
        'cmdConfirmar
        '
        Me.cmdConfirmar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdConfirmar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ec3D
        Me.cmdConfirmar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdConfirmar.BorderColor = System.Drawing.Color.Red
        Me.cmdConfirmar.Depth = CType(2, Short)
        Me.cmdConfirmar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ec3DDn
        Me.cmdConfirmar.DropDownPicture = Nothing
        Me.cmdConfirmar.DropDownWidth = CType(18, Short)
        Me.cmdConfirmar.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfirmar.ForeColor = System.Drawing.Color.White
        Me.cmdConfirmar.ForeColorDisabled = System.Drawing.Color.White
        Me.cmdConfirmar.ForeColorDown = System.Drawing.Color.White
        Me.cmdConfirmar.ForeColorFocus = System.Drawing.Color.White
        Me.cmdConfirmar.ForeColorOver = System.Drawing.Color.White
        Me.cmdConfirmar.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdConfirmar.Image = Nothing
        Me.cmdConfirmar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdConfirmar.ImageDisabled = Nothing
        Me.cmdConfirmar.ImageDown = Nothing
        Me.cmdConfirmar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecNone
        Me.cmdConfirmar.ImageFocus = Nothing
        Me.cmdConfirmar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdConfirmar.ImageOver = Nothing
        Me.cmdConfirmar.Location = New System.Drawing.Point(44, 120)
        Me.cmdConfirmar.Name = "cmdConfirmar"
        Me.cmdConfirmar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdConfirmar.Size = New System.Drawing.Size(163, 43)
        Me.cmdConfirmar.TabIndex = 70
        Me.cmdConfirmar.Text = "Confirmar"
        Me.cmdConfirmar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecNone
        Me.cmdConfirmar.TextEffectSize = 1.0!
        Me.cmdConfirmar.TextFadeCycle = CType(-1, Short)
        Me.cmdConfirmar.TextFadeSpeed = CType(10, Short)
        Me.cmdConfirmar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdConfirmar.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancelar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ec3D
        Me.cmdCancelar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdCancelar.BorderColor = System.Drawing.Color.Red
        Me.cmdCancelar.Depth = CType(2, Short)
        Me.cmdCancelar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ec3DDn
        Me.cmdCancelar.DropDownPicture = Nothing
        Me.cmdCancelar.DropDownWidth = CType(18, Short)
        Me.cmdCancelar.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelar.ForeColor = System.Drawing.Color.White
        Me.cmdCancelar.ForeColorDisabled = System.Drawing.Color.White
        Me.cmdCancelar.ForeColorDown = System.Drawing.Color.White
        Me.cmdCancelar.ForeColorFocus = System.Drawing.Color.White
        Me.cmdCancelar.ForeColorOver = System.Drawing.Color.White
        Me.cmdCancelar.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdCancelar.Image = Nothing
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancelar.ImageDisabled = Nothing
        Me.cmdCancelar.ImageDown = Nothing
        Me.cmdCancelar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecNone
        Me.cmdCancelar.ImageFocus = Nothing
        Me.cmdCancelar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdCancelar.ImageOver = Nothing
        Me.cmdCancelar.Location = New System.Drawing.Point(375, 120)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdCancelar.Size = New System.Drawing.Size(163, 43)
        Me.cmdCancelar.TabIndex = 72
        Me.cmdCancelar.TabStop = False
        Me.cmdCancelar.Text = "Cancelar"
        Me.cmdCancelar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecNone
        Me.cmdCancelar.TextEffectSize = 1.0!
        Me.cmdCancelar.TextFadeCycle = CType(-1, Short)
        Me.cmdCancelar.TextFadeSpeed = CType(10, Short)
        Me.cmdCancelar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdCancelar.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.Label3.Location = New System.Drawing.Point(1, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(579, 47)
        Me.Label3.TabIndex = 73
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMensagem
        '
        Me.lblMensagem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMensagem.BackColor = System.Drawing.Color.White
        Me.lblMensagem.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensagem.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblMensagem.Location = New System.Drawing.Point(1, 67)
        Me.lblMensagem.Name = "lblMensagem"
        Me.lblMensagem.Size = New System.Drawing.Size(579, 50)
        Me.lblMensagem.TabIndex = 74
        Me.lblMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmTEFLeCampoCheque
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ClientSize = New System.Drawing.Size(581, 166)
        Me.Controls.Add(Me.cmdAnterior)
        Me.Controls.Add(Me.cmdConfirmar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblTefDedicado)
        Me.Controls.Add(Me.txtCampo)
        Me.Controls.Add(Me.lblMensagem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTEFLeCampoCheque"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtCampo As TextBox.Net.TextBoxEx
    Friend WithEvents lblTefDedicado As System.Windows.Forms.Label
    Friend WithEvents cmdAnterior As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdConfirmar As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdCancelar As Namtuk.MyCommandButtonNET
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMensagem As System.Windows.Forms.Label
End Class
