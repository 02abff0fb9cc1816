<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ParamProjet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ParamProjet))
        Me.Btn_OK = New System.Windows.Forms.Button
        Me.Btn_Annuler = New System.Windows.Forms.Button
        Me.Txt_Comment = New System.Windows.Forms.TextBox
        Me.Txt_ProjectName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txt_SectionName = New System.Windows.Forms.TextBox
        Me.Txt_SocietyName = New System.Windows.Forms.TextBox
        Me.Txt_UserName = New System.Windows.Forms.TextBox
        Me.img_Expert = New System.Windows.Forms.PictureBox
        CType(Me.img_Expert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(308, 300)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(80, 34)
        Me.Btn_OK.TabIndex = 0
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Annuler
        '
        Me.Btn_Annuler.Location = New System.Drawing.Point(417, 301)
        Me.Btn_Annuler.Name = "Btn_Annuler"
        Me.Btn_Annuler.Size = New System.Drawing.Size(89, 32)
        Me.Btn_Annuler.TabIndex = 1
        Me.Btn_Annuler.Text = "Annuler"
        Me.Btn_Annuler.UseVisualStyleBackColor = True
        '
        'Txt_Comment
        '
        Me.Txt_Comment.Location = New System.Drawing.Point(33, 31)
        Me.Txt_Comment.Name = "Txt_Comment"
        Me.Txt_Comment.Size = New System.Drawing.Size(476, 20)
        Me.Txt_Comment.TabIndex = 2
        '
        'Txt_ProjectName
        '
        Me.Txt_ProjectName.Location = New System.Drawing.Point(33, 78)
        Me.Txt_ProjectName.Name = "Txt_ProjectName"
        Me.Txt_ProjectName.Size = New System.Drawing.Size(474, 20)
        Me.Txt_ProjectName.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Commentaire :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Nom du projet :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(32, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Nom de la section :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(32, 171)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Société :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(32, 228)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Utilisateur :"
        '
        'txt_SectionName
        '
        Me.txt_SectionName.Location = New System.Drawing.Point(35, 132)
        Me.txt_SectionName.Name = "txt_SectionName"
        Me.txt_SectionName.Size = New System.Drawing.Size(471, 20)
        Me.txt_SectionName.TabIndex = 9
        '
        'Txt_SocietyName
        '
        Me.Txt_SocietyName.Location = New System.Drawing.Point(35, 187)
        Me.Txt_SocietyName.Name = "Txt_SocietyName"
        Me.Txt_SocietyName.Size = New System.Drawing.Size(471, 20)
        Me.Txt_SocietyName.TabIndex = 10
        '
        'Txt_UserName
        '
        Me.Txt_UserName.Location = New System.Drawing.Point(35, 244)
        Me.Txt_UserName.Name = "Txt_UserName"
        Me.Txt_UserName.Size = New System.Drawing.Size(471, 20)
        Me.Txt_UserName.TabIndex = 11
        '
        'img_Expert
        '
        Me.img_Expert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.img_Expert.Image = CType(resources.GetObject("img_Expert.Image"), System.Drawing.Image)
        Me.img_Expert.Location = New System.Drawing.Point(35, 307)
        Me.img_Expert.Name = "img_Expert"
        Me.img_Expert.Size = New System.Drawing.Size(25, 26)
        Me.img_Expert.TabIndex = 61
        Me.img_Expert.TabStop = False
        '
        'Frm_ParamProjet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(548, 354)
        Me.Controls.Add(Me.img_Expert)
        Me.Controls.Add(Me.Txt_UserName)
        Me.Controls.Add(Me.Txt_SocietyName)
        Me.Controls.Add(Me.txt_SectionName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Txt_ProjectName)
        Me.Controls.Add(Me.Txt_Comment)
        Me.Controls.Add(Me.Btn_Annuler)
        Me.Controls.Add(Me.Btn_OK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Frm_ParamProjet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Paramètres du projet"
        CType(Me.img_Expert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Annuler As System.Windows.Forms.Button
    Friend WithEvents Txt_Comment As System.Windows.Forms.TextBox
    Friend WithEvents Txt_ProjectName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_SectionName As System.Windows.Forms.TextBox
    Friend WithEvents Txt_SocietyName As System.Windows.Forms.TextBox
    Friend WithEvents Txt_UserName As System.Windows.Forms.TextBox
    Friend WithEvents img_Expert As System.Windows.Forms.PictureBox
End Class
