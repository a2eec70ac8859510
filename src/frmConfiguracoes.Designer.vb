<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConfiguracoes
    Inherits System.Windows.Forms.Form

    'Descrição: Método de dispose sobrescrito para limpar a lista de componentes.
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

    'Descrição: Necessário para o Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é necessário para o Windows Form Designer
    'Descrição: Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtIP = New TextBox.Net.TextBoxEx()
        Me.cmdSalvar = New Namtuk.MyCommandButtonNET()
        Me.cmdFechar = New Namtuk.MyCommandButtonNET()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.lblMensagem = New System.Windows.Forms.Label()
        Me.txtCodigoEmpresa = New TextBox.Net.TextBoxEx()
        Me.txtIdentificacaoTerminal = New TextBox.Net.TextBoxEx()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.lblCodigoEmpresa = New System.Windows.Forms.Label()
        Me.lblIdentificacaoTerminal = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtIP
        '
        Me.txtIP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIP.Aver = ""
        Me.txtIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtIP.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtIP.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtIP.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtIP.Base = Nothing
        Me.txtIP.CampoTela = "1"
        Me.txtIP.CasasDecimais = CType(0, Byte)
        Me.txtIP.DBCampo = ""
        Me.txtIP.Existe = False
        Me.txtIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIP.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.txtIP.ListaPesquisa = ""
        Me.txtIP.Location = New System.Drawing.Point(263, 54)
        Me.txtIP.Mascara = ""
        Me.txtIP.MinLength = 0
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Obrigatorio = False
        Me.txtIP.PermiteNegativo = False
        Me.txtIP.Service = Nothing
        Me.txtIP.SimularEnter = True
        Me.txtIP.Size = New System.Drawing.Size(407, 35)
        Me.txtIP.Sql = "Select * from T Where Codigo = ?"
        Me.txtIP.SQLite = False
        Me.txtIP.Tabela = Nothing
        Me.txtIP.TabIndex = 0
        Me.txtIP.Text = "OOOOOXXXX"
        Me.txtIP.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.vbChar
        Me.txtIP.txtNome = Nothing
        Me.txtIP.ValorPadrao = ""
        Me.txtIP.Value = "OOOOOXXXX"
        '
        'cmdSalvar
        '
        Me.cmdSalvar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdSalvar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ec3D
        Me.cmdSalvar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdSalvar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdSalvar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdSalvar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdSalvar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdSalvar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdSalvar.BorderColor = System.Drawing.Color.Red
        Me.cmdSalvar.Depth = CType(2, Short)
        Me.cmdSalvar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ecDepthEventMouseDown
        Me.cmdSalvar.DropDownPicture = Nothing
        Me.cmdSalvar.DropDownWidth = CType(18, Short)
        Me.cmdSalvar.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalvar.ForeColor = System.Drawing.Color.White
        Me.cmdSalvar.ForeColorDisabled = System.Drawing.Color.White
        Me.cmdSalvar.ForeColorDown = System.Drawing.Color.White
        Me.cmdSalvar.ForeColorFocus = System.Drawing.Color.White
        Me.cmdSalvar.ForeColorOver = System.Drawing.Color.White
        Me.cmdSalvar.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdSalvar.Image = Nothing
        Me.cmdSalvar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSalvar.ImageDisabled = Nothing
        Me.cmdSalvar.ImageDown = Nothing
        Me.cmdSalvar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecEffectNone
        Me.cmdSalvar.ImageFocus = Nothing
        Me.cmdSalvar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdSalvar.ImageOver = Nothing
        Me.cmdSalvar.Location = New System.Drawing.Point(162, 190)
        Me.cmdSalvar.Name = "cmdSalvar"
        Me.cmdSalvar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdSalvar.Size = New System.Drawing.Size(180, 43)
        Me.cmdSalvar.TabIndex = 3
        Me.cmdSalvar.Text = "Salvar"
        Me.cmdSalvar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecNone
        Me.cmdSalvar.TextEffectSize = 1.0!
        Me.cmdSalvar.TextFadeCycle = CType(-1, Short)
        Me.cmdSalvar.TextFadeSpeed = CType(10, Short)
        Me.cmdSalvar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdSalvar.UseVisualStyleBackColor = False
        '
        'cmdFechar
        '
        Me.cmdFechar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdFechar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ec3D
        Me.cmdFechar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdFechar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdFechar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdFechar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdFechar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdFechar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdFechar.BorderColor = System.Drawing.Color.Red
        Me.cmdFechar.Depth = CType(2, Short)
        Me.cmdFechar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ecDepthEventMouseDown
        Me.cmdFechar.DropDownPicture = Nothing
        Me.cmdFechar.DropDownWidth = CType(18, Short)
        Me.cmdFechar.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFechar.ForeColor = System.Drawing.Color.White
        Me.cmdFechar.ForeColorDisabled = System.Drawing.Color.White
        Me.cmdFechar.ForeColorDown = System.Drawing.Color.White
        Me.cmdFechar.ForeColorFocus = System.Drawing.Color.White
        Me.cmdFechar.ForeColorOver = System.Drawing.Color.White
        Me.cmdFechar.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdFechar.Image = Nothing
        Me.cmdFechar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFechar.ImageDisabled = Nothing
        Me.cmdFechar.ImageDown = Nothing
        Me.cmdFechar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecEffectNone
        Me.cmdFechar.ImageFocus = Nothing
        Me.cmdFechar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdFechar.ImageOver = Nothing
        Me.cmdFechar.Location = New System.Drawing.Point(346, 190)
        Me.cmdFechar.Name = "cmdFechar"
        Me.cmdFechar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdFechar.Size = New System.Drawing.Size(180, 43)
        Me.cmdFechar.TabIndex = 71
        Me.cmdFechar.TabStop = False
        Me.cmdFechar.Text = "Fechar"
        Me.cmdFechar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecNone
        Me.cmdFechar.TextEffectSize = 1.0!
        Me.cmdFechar.TextFadeCycle = CType(-1, Short)
        Me.cmdFechar.TextFadeSpeed = CType(10, Short)
        Me.cmdFechar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdFechar.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.Label3.Location = New System.Drawing.Point(1, 188)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(684, 47)
        Me.Label3.TabIndex = 72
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
        Me.lblTitulo.Size = New System.Drawing.Size(686, 44)
        Me.lblTitulo.TabIndex = 69
        Me.lblTitulo.Text = "TEF - Configurações"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMensagem
        '
        Me.lblMensagem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMensagem.BackColor = System.Drawing.Color.White
        Me.lblMensagem.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensagem.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblMensagem.Location = New System.Drawing.Point(1, 44)
        Me.lblMensagem.Name = "lblMensagem"
        Me.lblMensagem.Size = New System.Drawing.Size(684, 143)
        Me.lblMensagem.TabIndex = 70
        Me.lblMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCodigoEmpresa
        '
        Me.txtCodigoEmpresa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCodigoEmpresa.Aver = ""
        Me.txtCodigoEmpresa.BackColor = System.Drawing.SystemColors.Window
        Me.txtCodigoEmpresa.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCodigoEmpresa.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtCodigoEmpresa.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtCodigoEmpresa.Base = Nothing
        Me.txtCodigoEmpresa.CampoTela = "1"
        Me.txtCodigoEmpresa.CasasDecimais = CType(0, Byte)
        Me.txtCodigoEmpresa.DBCampo = ""
        Me.txtCodigoEmpresa.Existe = False
        Me.txtCodigoEmpresa.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodigoEmpresa.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.txtCodigoEmpresa.ListaPesquisa = ""
        Me.txtCodigoEmpresa.Location = New System.Drawing.Point(263, 98)
        Me.txtCodigoEmpresa.Mascara = ""
        Me.txtCodigoEmpresa.MinLength = 0
        Me.txtCodigoEmpresa.Name = "txtCodigoEmpresa"
        Me.txtCodigoEmpresa.Obrigatorio = False
        Me.txtCodigoEmpresa.PermiteNegativo = False
        Me.txtCodigoEmpresa.Service = Nothing
        Me.txtCodigoEmpresa.SimularEnter = True
        Me.txtCodigoEmpresa.Size = New System.Drawing.Size(407, 35)
        Me.txtCodigoEmpresa.Sql = "Select * from T Where Codigo = ?"
        Me.txtCodigoEmpresa.SQLite = False
        Me.txtCodigoEmpresa.Tabela = Nothing
        Me.txtCodigoEmpresa.TabIndex = 1
        Me.txtCodigoEmpresa.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.vbChar
        Me.txtCodigoEmpresa.txtNome = Nothing
        Me.txtCodigoEmpresa.ValorPadrao = ""
        Me.txtCodigoEmpresa.Value = ""
        '
        'txtIdentificacaoTerminal
        '
        Me.txtIdentificacaoTerminal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIdentificacaoTerminal.Aver = ""
        Me.txtIdentificacaoTerminal.BackColor = System.Drawing.SystemColors.Window
        Me.txtIdentificacaoTerminal.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtIdentificacaoTerminal.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtIdentificacaoTerminal.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtIdentificacaoTerminal.Base = Nothing
        Me.txtIdentificacaoTerminal.CampoTela = "1"
        Me.txtIdentificacaoTerminal.CasasDecimais = CType(0, Byte)
        Me.txtIdentificacaoTerminal.DBCampo = ""
        Me.txtIdentificacaoTerminal.Existe = False
        Me.txtIdentificacaoTerminal.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIdentificacaoTerminal.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.txtIdentificacaoTerminal.ListaPesquisa = ""
        Me.txtIdentificacaoTerminal.Location = New System.Drawing.Point(263, 142)
        Me.txtIdentificacaoTerminal.Mascara = ""
        Me.txtIdentificacaoTerminal.MinLength = 0
        Me.txtIdentificacaoTerminal.Name = "txtIdentificacaoTerminal"
        Me.txtIdentificacaoTerminal.Obrigatorio = False
        Me.txtIdentificacaoTerminal.PermiteNegativo = False
        Me.txtIdentificacaoTerminal.Service = Nothing
        Me.txtIdentificacaoTerminal.SimularEnter = True
        Me.txtIdentificacaoTerminal.Size = New System.Drawing.Size(407, 35)
        Me.txtIdentificacaoTerminal.Sql = "Select * from T Where Codigo = ?"
        Me.txtIdentificacaoTerminal.SQLite = False
        Me.txtIdentificacaoTerminal.Tabela = Nothing
        Me.txtIdentificacaoTerminal.TabIndex = 2
        Me.txtIdentificacaoTerminal.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.vbChar
        Me.txtIdentificacaoTerminal.txtNome = Nothing
        Me.txtIdentificacaoTerminal.ValorPadrao = ""
        Me.txtIdentificacaoTerminal.Value = ""
        '
        'lblIP
        '
        Me.lblIP.BackColor = System.Drawing.Color.White
        Me.lblIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIP.Location = New System.Drawing.Point(3, 57)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(260, 29)
        Me.lblIP.TabIndex = 75
        Me.lblIP.Text = "IP do Sitef:"
        Me.lblIP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCodigoEmpresa
        '
        Me.lblCodigoEmpresa.BackColor = System.Drawing.Color.White
        Me.lblCodigoEmpresa.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodigoEmpresa.Location = New System.Drawing.Point(3, 101)
        Me.lblCodigoEmpresa.Name = "lblCodigoEmpresa"
        Me.lblCodigoEmpresa.Size = New System.Drawing.Size(260, 29)
        Me.lblCodigoEmpresa.TabIndex = 76
        Me.lblCodigoEmpresa.Text = "Código da Empresa:"
        Me.lblCodigoEmpresa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblIdentificacaoTerminal
        '
        Me.lblIdentificacaoTerminal.BackColor = System.Drawing.Color.White
        Me.lblIdentificacaoTerminal.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdentificacaoTerminal.Location = New System.Drawing.Point(3, 145)
        Me.lblIdentificacaoTerminal.Name = "lblIdentificacaoTerminal"
        Me.lblIdentificacaoTerminal.Size = New System.Drawing.Size(260, 29)
        Me.lblIdentificacaoTerminal.TabIndex = 77
        Me.lblIdentificacaoTerminal.Text = "Identificação do Terminal:"
        Me.lblIdentificacaoTerminal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmConfiguracoes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ClientSize = New System.Drawing.Size(686, 236)
        Me.Controls.Add(Me.lblIdentificacaoTerminal)
        Me.Controls.Add(Me.lblCodigoEmpresa)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.txtIdentificacaoTerminal)
        Me.Controls.Add(Me.txtCodigoEmpresa)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.cmdSalvar)
        Me.Controls.Add(Me.cmdFechar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.lblMensagem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfiguracoes"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TEF - Configurações"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtIP As TextBox.Net.TextBoxEx
    Friend WithEvents cmdSalvar As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdFechar As Namtuk.MyCommandButtonNET
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents lblMensagem As System.Windows.Forms.Label
    Friend WithEvents txtCodigoEmpresa As TextBox.Net.TextBoxEx
    Friend WithEvents txtIdentificacaoTerminal As TextBox.Net.TextBoxEx
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblCodigoEmpresa As System.Windows.Forms.Label
    Friend WithEvents lblIdentificacaoTerminal As System.Windows.Forms.Label

End Class
