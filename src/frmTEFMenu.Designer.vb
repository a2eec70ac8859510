<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTEFMenu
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
        Me.Combo1 = New System.Windows.Forms.ListBox()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.cmdConfirmar = New Namtuk.MyCommandButtonNET()
        Me.cmdCancelar = New Namtuk.MyCommandButtonNET()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdAnterior = New Namtuk.MyCommandButtonNET()
        Me.SuspendLayout()
        '
        'Combo1
        '
        Me.Combo1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo1.FormattingEnabled = True
        Me.Combo1.ItemHeight = 16
        Me.Combo1.Location = New System.Drawing.Point(1, 70)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(500, 212)
        Me.Combo1.TabIndex = 0
        '
        'lblTitulo
        '
        Me.lblTitulo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitulo.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(502, 67)
        Me.lblTitulo.TabIndex = 64
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdConfirmar
        '
        Me.cmdConfirmar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdConfirmar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ThreeD
        Me.cmdConfirmar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdConfirmar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdConfirmar.BorderColor = System.Drawing.Color.Red
        Me.cmdConfirmar.Depth = CType(2, Short)
        Me.cmdConfirmar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.DepthOnClick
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
        Me.cmdConfirmar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ImageEffectNone
        Me.cmdConfirmar.ImageFocus = Nothing
        Me.cmdConfirmar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdConfirmar.ImageOver = Nothing
        Me.cmdConfirmar.Location = New System.Drawing.Point(4, 284)
        Me.cmdConfirmar.Name = "cmdConfirmar"
        Me.cmdConfirmar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdConfirmar.Size = New System.Drawing.Size(163, 43)
        Me.cmdConfirmar.TabIndex = 1
        Me.cmdConfirmar.Text = "Confirmar"
        Me.cmdConfirmar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.TextEffectNone
        Me.cmdConfirmar.TextEffectSize = 1.0!
        Me.cmdConfirmar.TextFadeCycle = CType(-1, Short)
        Me.cmdConfirmar.TextFadeSpeed = CType(10, Short)
        Me.cmdConfirmar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdConfirmar.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancelar.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ThreeD
        Me.cmdCancelar.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdCancelar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdCancelar.BorderColor = System.Drawing.Color.Red
        Me.cmdCancelar.Depth = CType(2, Short)
        Me.cmdCancelar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.DepthOnClick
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
        Me.cmdCancelar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ImageEffectNone
        Me.cmdCancelar.ImageFocus = Nothing
        Me.cmdCancelar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdCancelar.ImageOver = Nothing
        Me.cmdCancelar.Location = New System.Drawing.Point(335, 284)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdCancelar.Size = New System.Drawing.Size(163, 43)
        Me.cmdCancelar.TabIndex = 58
        Me.cmdCancelar.TabStop = False
        Me.cmdCancelar.Text = "Cancelar"
        Me.cmdCancelar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.TextEffectNone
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
        Me.Label3.Location = New System.Drawing.Point(2, 282)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(499, 47)
        Me.Label3.TabIndex = 69
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdAnterior
        '
        Me.cmdAnterior.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAnterior.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ThreeD
        Me.cmdAnterior.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdAnterior.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAnterior.BorderColor = System.Drawing.Color.Red
        Me.cmdAnterior.Depth = CType(2, Short)
        Me.cmdAnterior.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.DepthOnClick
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
        Me.cmdAnterior.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ImageEffectNone
        Me.cmdAnterior.ImageFocus = Nothing
        Me.cmdAnterior.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdAnterior.ImageOver = Nothing
        Me.cmdAnterior.Location = New System.Drawing.Point(170, 284)
        Me.cmdAnterior.Name = "cmdAnterior"
        Me.cmdAnterior.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdAnterior.Size = New System.Drawing.Size(163, 43)
        Me.cmdAnterior.TabIndex = 2
        Me.cmdAnterior.Text = "Anterior"
        Me.cmdAnterior.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.TextEffectNone
        Me.cmdAnterior.TextEffectSize = 1.0!
        Me.cmdAnterior.TextFadeCycle = CType(-1, Short)
        Me.cmdAnterior.TextFadeSpeed = CType(10, Short)
        Me.cmdAnterior.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdAnterior.UseVisualStyleBackColor = False
        '
        'frmTEFMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ClientSize = New System.Drawing.Size(502, 330)
        Me.Controls.Add(Me.cmdAnterior)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.cmdConfirmar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTEFMenu"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Combo1 As System.Windows.Forms.ListBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents cmdConfirmar As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdCancelar As Namtuk.MyCommandButtonNET
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdAnterior As Namtuk.MyCommandButtonNET
End Class
