<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_About
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_About))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.RTxtBx_LogoPropSection = New System.Windows.Forms.RichTextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.RTxtBx_ELNEVIK = New System.Windows.Forms.RichTextBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(24, 22)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(158, 65)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 37
        Me.PictureBox1.TabStop = False
        '
        'RTxtBx_LogoPropSection
        '
        Me.RTxtBx_LogoPropSection.BackColor = System.Drawing.Color.White
        Me.RTxtBx_LogoPropSection.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTxtBx_LogoPropSection.Font = New System.Drawing.Font("Blue Highway", 27.7!, System.Drawing.FontStyle.Bold)
        Me.RTxtBx_LogoPropSection.Location = New System.Drawing.Point(112, 177)
        Me.RTxtBx_LogoPropSection.Name = "RTxtBx_LogoPropSection"
        Me.RTxtBx_LogoPropSection.ReadOnly = True
        Me.RTxtBx_LogoPropSection.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RTxtBx_LogoPropSection.Size = New System.Drawing.Size(303, 80)
        Me.RTxtBx_LogoPropSection.TabIndex = 43
        Me.RTxtBx_LogoPropSection.Text = "PropSection"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(24, 180)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(70, 77)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 42
        Me.PictureBox2.TabStop = False
        '
        'RTxtBx_ELNEVIK
        '
        Me.RTxtBx_ELNEVIK.BackColor = System.Drawing.Color.White
        Me.RTxtBx_ELNEVIK.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTxtBx_ELNEVIK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTxtBx_ELNEVIK.Location = New System.Drawing.Point(205, 22)
        Me.RTxtBx_ELNEVIK.Name = "RTxtBx_ELNEVIK"
        Me.RTxtBx_ELNEVIK.ReadOnly = True
        Me.RTxtBx_ELNEVIK.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RTxtBx_ELNEVIK.Size = New System.Drawing.Size(200, 130)
        Me.RTxtBx_ELNEVIK.TabIndex = 44
        Me.RTxtBx_ELNEVIK.Text = ""
        '
        'Frm_About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(411, 283)
        Me.Controls.Add(Me.RTxtBx_ELNEVIK)
        Me.Controls.Add(Me.RTxtBx_LogoPropSection)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_About"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "A propos de..."
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RTxtBx_LogoPropSection As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents RTxtBx_ELNEVIK As System.Windows.Forms.RichTextBox
End Class
