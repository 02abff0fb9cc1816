<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TypeSection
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TypeSection))
    Me.Img_SectionMince = New System.Windows.Forms.PictureBox()
    Me.Img_SectionMassive = New System.Windows.Forms.PictureBox()
    Me.Lbl_SectionMince = New System.Windows.Forms.Label()
    Me.Lbl_SectionMassive = New System.Windows.Forms.Label()
    Me.Lbl_ChoixTypeSection = New System.Windows.Forms.Label()
    Me.Btn_SectionMassive = New System.Windows.Forms.Button()
    Me.Btn_SectionMince = New System.Windows.Forms.Button()
    CType(Me.Img_SectionMince, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Img_SectionMassive, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Img_SectionMince
    '
    Me.Img_SectionMince.Image = CType(resources.GetObject("Img_SectionMince.Image"), System.Drawing.Image)
    Me.Img_SectionMince.Location = New System.Drawing.Point(268, 37)
    Me.Img_SectionMince.Name = "Img_SectionMince"
    Me.Img_SectionMince.Size = New System.Drawing.Size(183, 165)
    Me.Img_SectionMince.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.Img_SectionMince.TabIndex = 0
    Me.Img_SectionMince.TabStop = False
    '
    'Img_SectionMassive
    '
    Me.Img_SectionMassive.Image = CType(resources.GetObject("Img_SectionMassive.Image"), System.Drawing.Image)
    Me.Img_SectionMassive.Location = New System.Drawing.Point(30, 37)
    Me.Img_SectionMassive.Name = "Img_SectionMassive"
    Me.Img_SectionMassive.Size = New System.Drawing.Size(183, 165)
    Me.Img_SectionMassive.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.Img_SectionMassive.TabIndex = 1
    Me.Img_SectionMassive.TabStop = False
    '
    'Lbl_SectionMince
    '
    Me.Lbl_SectionMince.AutoSize = True
    Me.Lbl_SectionMince.Location = New System.Drawing.Point(276, 218)
    Me.Lbl_SectionMince.Name = "Lbl_SectionMince"
    Me.Lbl_SectionMince.Size = New System.Drawing.Size(148, 13)
    Me.Lbl_SectionMince.TabIndex = 2
    Me.Lbl_SectionMince.Text = "Définition de la ligne moyenne"
    Me.Lbl_SectionMince.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Lbl_SectionMassive
    '
    Me.Lbl_SectionMassive.AutoSize = True
    Me.Lbl_SectionMassive.Location = New System.Drawing.Point(28, 218)
    Me.Lbl_SectionMassive.Name = "Lbl_SectionMassive"
    Me.Lbl_SectionMassive.Size = New System.Drawing.Size(200, 13)
    Me.Lbl_SectionMassive.TabIndex = 3
    Me.Lbl_SectionMassive.Text = "Définition contours extérieurs et intérieurs"
    Me.Lbl_SectionMassive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Lbl_ChoixTypeSection
    '
    Me.Lbl_ChoixTypeSection.AutoSize = True
    Me.Lbl_ChoixTypeSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Lbl_ChoixTypeSection.Location = New System.Drawing.Point(123, 8)
    Me.Lbl_ChoixTypeSection.Name = "Lbl_ChoixTypeSection"
    Me.Lbl_ChoixTypeSection.Size = New System.Drawing.Size(205, 20)
    Me.Lbl_ChoixTypeSection.TabIndex = 4
    Me.Lbl_ChoixTypeSection.Text = "Choix du type de section"
    '
    'Btn_SectionMassive
    '
    Me.Btn_SectionMassive.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn_SectionMassive.Location = New System.Drawing.Point(30, 266)
    Me.Btn_SectionMassive.Name = "Btn_SectionMassive"
    Me.Btn_SectionMassive.Size = New System.Drawing.Size(183, 34)
    Me.Btn_SectionMassive.TabIndex = 5
    Me.Btn_SectionMassive.Text = "Type ""Section Contours"""
    Me.Btn_SectionMassive.UseVisualStyleBackColor = True
    '
    'Btn_SectionMince
    '
    Me.Btn_SectionMince.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn_SectionMince.Location = New System.Drawing.Point(268, 266)
    Me.Btn_SectionMince.Name = "Btn_SectionMince"
    Me.Btn_SectionMince.Size = New System.Drawing.Size(183, 34)
    Me.Btn_SectionMince.TabIndex = 6
    Me.Btn_SectionMince.Text = "Type ""Section mince"""
    Me.Btn_SectionMince.UseVisualStyleBackColor = True
    '
    'Frm_TypeSection
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(484, 317)
    Me.Controls.Add(Me.Btn_SectionMince)
    Me.Controls.Add(Me.Btn_SectionMassive)
    Me.Controls.Add(Me.Lbl_ChoixTypeSection)
    Me.Controls.Add(Me.Lbl_SectionMassive)
    Me.Controls.Add(Me.Lbl_SectionMince)
    Me.Controls.Add(Me.Img_SectionMassive)
    Me.Controls.Add(Me.Img_SectionMince)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Frm_TypeSection"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Contour Chemin"
    Me.TopMost = True
    CType(Me.Img_SectionMince, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Img_SectionMassive, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Img_SectionMince As System.Windows.Forms.PictureBox
  Friend WithEvents Img_SectionMassive As System.Windows.Forms.PictureBox
  Friend WithEvents Lbl_SectionMince As System.Windows.Forms.Label
  Friend WithEvents Lbl_SectionMassive As System.Windows.Forms.Label
  Friend WithEvents Lbl_ChoixTypeSection As System.Windows.Forms.Label
  Friend WithEvents Btn_SectionMassive As System.Windows.Forms.Button
  Friend WithEvents Btn_SectionMince As System.Windows.Forms.Button
End Class
