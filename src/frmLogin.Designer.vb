<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtOperador = New TextBox.Net.TextBoxEx()
        Me.lblOperador = New System.Windows.Forms.Label()
        Me.txtSenha = New TextBox.Net.TextBoxEx()
        Me.lblSenha = New System.Windows.Forms.Label()
        Me.cmdConfirmar = New Namtuk.MyCommandButtonNET()
        Me.cmdCancelar = New Namtuk.MyCommandButtonNET()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtOperador
        '
        Me.txtOperador.Aver = "OPERADOR"
        Me.txtOperador.BackColor = System.Drawing.SystemColors.Window
        Me.txtOperador.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOperador.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtOperador.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtOperador.Base = Nothing
        Me.txtOperador.CampoTela = "1"
        Me.txtOperador.CasasDecimais = CType(0, Byte)
        Me.txtOperador.DBCampo = ""
        Me.txtOperador.Existe = False
        Me.txtOperador.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOperador.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.txtOperador.ListaPesquisa = ""
        Me.txtOperador.Location = New System.Drawing.Point(209, 51)
        Me.txtOperador.Mascara = ""
        Me.txtOperador.MinLength = 0
        Me.txtOperador.MaxLength = 9
        Me.txtOperador.Name = "txtOperador"
        Me.txtOperador.Obrigatorio = True
        Me.txtOperador.PermiteNegativo = False
        Me.txtOperador.Service = Nothing
        Me.txtOperador.SimularEnter = True
        Me.txtOperador.Size = New System.Drawing.Size(325, 47)
        Me.txtOperador.Sql = "Select * from T Where Codigo = ?"
        Me.txtOperador.SQLite = False
        Me.txtOperador.Tabela = Nothing
        Me.txtOperador.TabIndex = 0
        Me.txtOperador.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcNumerico
        Me.txtOperador.txtNome = Nothing
        Me.txtOperador.ValorPadrao = ""
        Me.txtOperador.Value = ""
        '
        'lblOperador
        '
        Me.lblOperador.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOperador.BackColor = System.Drawing.Color.White
        Me.lblOperador.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOperador.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblOperador.Location = New System.Drawing.Point(1, 45)
        Me.lblOperador.Name = "lblOperador"
        Me.lblOperador.Size = New System.Drawing.Size(544, 55)
        Me.lblOperador.TabIndex = 7
        Me.lblOperador.Text = "       Operador:"
        Me.lblOperador.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSenha
        '
        Me.txtSenha.Aver = "SENHA"
        Me.txtSenha.BackColor = System.Drawing.SystemColors.Window
        Me.txtSenha.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSenha.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtSenha.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtSenha.Base = Nothing
        Me.txtSenha.CampoTela = "1"
        Me.txtSenha.CasasDecimais = CType(0, Byte)
        Me.txtSenha.DBCampo = ""
        Me.txtSenha.Existe = False
        Me.txtSenha.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSenha.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.txtSenha.ListaPesquisa = ""
        Me.txtSenha.Location = New System.Drawing.Point(209, 106)
        Me.txtSenha.Mascara = ""
        Me.txtSenha.MinLength = 0
        Me.txtSenha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.Obrigatorio = False
        Me.txtSenha.PermiteNegativo = False
        Me.txtSenha.Service = Nothing
        Me.txtSenha.SimularEnter = False
        Me.txtSenha.Size = New System.Drawing.Size(325, 47)
        Me.txtSenha.Sql = "Select * from T Where Codigo = ?"
        Me.txtSenha.SQLite = False
        Me.txtSenha.Tabela = Nothing
        Me.txtSenha.TabIndex = 1
        Me.txtSenha.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcTexto
        Me.txtSenha.txtNome = Nothing
        Me.txtSenha.ValorPadrao = ""
        Me.txtSenha.Value = ""
        '
        'lblSenha
        '
        Me.lblSenha.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSenha.BackColor = System.Drawing.Color.White
        Me.lblSenha.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSenha.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblSenha.Location = New System.Drawing.Point(1, 100)
        Me.lblSenha.Name = "lblSenha"
        Me.lblSenha.Size = New System.Drawing.Size(544, 55)
        Me.lblSenha.TabIndex = 8
        Me.lblSenha.Text = "           Senha:"
        Me.lblSenha.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdConfirmar
        '
        Me.cmdConfirmar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdConfirmar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ecFlat
        Me.cmdConfirmar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdConfirmar.BorderColor = System.Drawing.Color.Red
        Me.cmdConfirmar.Depth = CType(2, Short)
        Me.cmdConfirmar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ecMouse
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
        Me.cmdConfirmar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecimNone
        Me.cmdConfirmar.ImageFocus = Nothing
        Me.cmdConfirmar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdConfirmar.ImageOver = Nothing
        Me.cmdConfirmar.Location = New System.Drawing.Point(92, 157)
        Me.cmdConfirmar.Name = "cmdConfirmar"
        Me.cmdConfirmar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdConfirmar.Size = New System.Drawing.Size(180, 43)
        Me.cmdConfirmar.TabIndex = 2
        Me.cmdConfirmar.Text = "Confirmar"
        Me.cmdConfirmar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecimNone
        Me.cmdConfirmar.TextEffectSize = 1.0!
        Me.cmdConfirmar.TextFadeCycle = CType(-1, Short)
        Me.cmdConfirmar.TextFadeSpeed = CType(10, Short)
        Me.cmdConfirmar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdConfirmar.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancelar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ecFlat
        Me.cmdCancelar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdCancelar.BorderColor = System.Drawing.Color.Red
        Me.cmdCancelar.Depth = CType(2, Short)
        Me.cmdCancelar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ecMouse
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
        Me.cmdCancelar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecimNone
        Me.cmdCancelar.ImageFocus = Nothing
        Me.cmdCancelar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdCancelar.ImageOver = Nothing
        Me.cmdCancelar.Location = New System.Drawing.Point(276, 157)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdCancelar.Size = New System.Drawing.Size(180, 43)
        Me.cmdCancelar.TabIndex = 3
        Me.cmdCancelar.TabStop = False
        Me.cmdCancelar.Text = "Cancelar"
        Me.cmdCancelar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecimNone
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
        Me.Label3.Location = New System.Drawing.Point(1, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(544, 47)
        Me.Label3.TabIndex = 6
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.lblTitulo.TabIndex = 4
        Me.lblTitulo.Text = "Senha"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ClientSize = New System.Drawing.Size(546, 203)
        Me.Controls.Add(Me.txtOperador)
        Me.Controls.Add(Me.txtSenha)
        Me.Controls.Add(Me.cmdConfirmar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.lblOperador)
        Me.Controls.Add(Me.lblSenha)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Senha"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtOperador As TextBox.Net.TextBoxEx
    Friend WithEvents lblOperador As System.Windows.Forms.Label
    Friend WithEvents txtSenha As TextBox.Net.TextBoxEx
    Friend WithEvents lblSenha As System.Windows.Forms.Label
    Friend WithEvents cmdConfirmar As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdCancelar As Namtuk.MyCommandButtonNET
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
End Class
