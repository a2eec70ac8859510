<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTEFmsg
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
        Me.lblTitulo = New System.Windows.Forms.Label
        Me.text1 = New System.Windows.Forms.TextBox
        Me.cmdOK = New Namtuk.MyCommandButtonNET
        Me.SuspendLayout()
        'lblTitulo
        '
        Me.lblTitulo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitulo.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(581, 50)
        Me.lblTitulo.TabIndex = 2
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'text1
        '
        Me.text1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.text1.BackColor = System.Drawing.Color.White
        Me.text1.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.text1.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.text1.Location = New System.Drawing.Point(6, 56)
        Me.text1.Multiline = True
        Me.text1.Name = "text1"
        Me.text1.ReadOnly = True
        Me.text1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.text1.Size = New System.Drawing.Size(569, 308)
        Me.text1.TabIndex = 1
        Me.text1.TabStop = False
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdOK.Appearance = Namtuk.MyCommandButtonNET.ecAppearance.ec3D
        Me.cmdOK.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.cmdOK.BackColorDisabled = System.Drawing.Color.DarkSlateBlue
        Me.cmdOK.BackColorDown = System.Drawing.Color.DarkSlateBlue
        Me.cmdOK.BackColorFocus = System.Drawing.Color.DarkSlateBlue
        Me.cmdOK.BackColorOver = System.Drawing.Color.DarkSlateBlue
        Me.cmdOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdOK.BorderColor = System.Drawing.Color.Red
        Me.cmdOK.Depth = CType(2, Short)
        Me.cmdOK.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ec3DDn
        Me.cmdOK.DropDownPicture = Nothing
        Me.cmdOK.DropDownWidth = CType(18, Short)
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.Color.White
        Me.cmdOK.ForeColorDisabled = System.Drawing.Color.White
        Me.cmdOK.ForeColorDown = System.Drawing.Color.White
        Me.cmdOK.ForeColorFocus = System.Drawing.Color.White
        Me.cmdOK.ForeColorOver = System.Drawing.Color.White
        Me.cmdOK.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdOK.Image = Nothing
        Me.cmdOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdOK.ImageDisabled = Nothing
        Me.cmdOK.ImageDown = Nothing
        Me.cmdOK.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.ecNone
        Me.cmdOK.ImageFocus = Nothing
        Me.cmdOK.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdOK.ImageOver = Nothing
        Me.cmdOK.Location = New System.Drawing.Point(209, 372)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdOK.Size = New System.Drawing.Size(163, 43)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.ecNone
        Me.cmdOK.TextEffectSize = 1.0!
        Me.cmdOK.TextFadeCycle = CType(-1, Short)
        Me.cmdOK.TextFadeSpeed = CType(10, Short)
        Me.cmdOK.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmTEFmsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.ClientSize = New System.Drawing.Size(581, 421)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.text1)
        Me.Controls.Add(Me.lblTitulo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTEFmsg"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents text1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As Namtuk.MyCommandButtonNET
End Class
