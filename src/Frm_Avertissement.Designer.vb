<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Avertissement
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Avertissement))
    Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
    Me.Btn_Accepter = New System.Windows.Forms.Button
    Me.Btn_Quitter = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'RichTextBox1
    '
    Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.RichTextBox1.Location = New System.Drawing.Point(24, 11)
    Me.RichTextBox1.Name = "RichTextBox1"
    Me.RichTextBox1.ReadOnly = True
    Me.RichTextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.RichTextBox1.Size = New System.Drawing.Size(414, 284)
    Me.RichTextBox1.TabIndex = 2
    Me.RichTextBox1.TabStop = False
    Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
    '
    'Btn_Accepter
    '
    Me.Btn_Accepter.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Btn_Accepter.Location = New System.Drawing.Point(64, 295)
    Me.Btn_Accepter.Name = "Btn_Accepter"
    Me.Btn_Accepter.Size = New System.Drawing.Size(116, 31)
    Me.Btn_Accepter.TabIndex = 0
    Me.Btn_Accepter.Text = "Accepter"
    Me.Btn_Accepter.UseVisualStyleBackColor = True
    '
    'Btn_Quitter
    '
    Me.Btn_Quitter.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Btn_Quitter.Location = New System.Drawing.Point(246, 295)
    Me.Btn_Quitter.Name = "Btn_Quitter"
    Me.Btn_Quitter.Size = New System.Drawing.Size(146, 31)
    Me.Btn_Quitter.TabIndex = 1
    Me.Btn_Quitter.Text = "Quitter PropSection"
    Me.Btn_Quitter.UseVisualStyleBackColor = True
    '
    'Frm_Avertissement
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(463, 348)
    Me.Controls.Add(Me.Btn_Quitter)
    Me.Controls.Add(Me.Btn_Accepter)
    Me.Controls.Add(Me.RichTextBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Frm_Avertissement"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "PropSection - Avertissement"
    Me.TopMost = True
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
  Friend WithEvents Btn_Accepter As System.Windows.Forms.Button
  Friend WithEvents Btn_Quitter As System.Windows.Forms.Button
End Class
