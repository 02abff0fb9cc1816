Partial Class Frm_ContourChemin
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ContourChemin))
        Me.Btn_OK = New System.Windows.Forms.Button
        Me.Grid_ContourChemin = New System.Windows.Forms.DataGridView
        Me.Col_Etape = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Figure = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Parametre1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Valeur1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Unite1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Parametre2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Valeur2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Unite2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Parametre3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Valeur3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Unite3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_CodeAction = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Lst_Actions = New System.Windows.Forms.ComboBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.Menu_Fichier = New System.Windows.Forms.ToolStripMenuItem
        Me.NouveauContourCheminToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Ouvrir = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Enregistrer = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Edition = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_AnnulerModifications = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_EffacerLeChemin = New System.Windows.Forms.ToolStripMenuItem
        Me.AideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AideToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.AProposDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Dialog_SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.Dialog_OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.Btn_Quitter = New System.Windows.Forms.Button
        Me.Chk_DisplayPointers = New System.Windows.Forms.CheckBox
        Me.Cdr_PointeurCourant = New System.Windows.Forms.GroupBox
        Me.Lbl_Alphacurpoint = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Lbl_Ycurpoint = New System.Windows.Forms.Label
        Me.Lbl_Xcurpoint = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Lbl_Titre = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Grp_SectionMince = New System.Windows.Forms.GroupBox
        Me.Btn_EpaisseurUnique = New System.Windows.Forms.Button
        Me.Txt_Epaisseur = New System.Windows.Forms.TextBox
        Me.Lbl_Epaisseur = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Chk_DisplayRepere = New System.Windows.Forms.CheckBox
        Me.Btn_Help_Section = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Img_Chemin = New System.Windows.Forms.PictureBox
        Me.Chk_DesactiverTraitement = New System.Windows.Forms.CheckBox
        Me.Lbl_SectionMince = New System.Windows.Forms.Label
        CType(Me.Grid_ContourChemin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.Cdr_PointeurCourant.SuspendLayout()
        Me.Grp_SectionMince.SuspendLayout()
        CType(Me.Img_Chemin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_OK
        '
        Me.Btn_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_OK.Location = New System.Drawing.Point(819, 568)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(196, 39)
        Me.Btn_OK.TabIndex = 0
        Me.Btn_OK.Text = "Transférer la Section"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Grid_ContourChemin
        '
        Me.Grid_ContourChemin.AllowUserToResizeColumns = False
        Me.Grid_ContourChemin.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_ContourChemin.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid_ContourChemin.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.Grid_ContourChemin.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Etape, Me.Col_Figure, Me.Col_Parametre1, Me.Col_Valeur1, Me.Col_Unite1, Me.Col_Parametre2, Me.Col_Valeur2, Me.Col_Unite2, Me.Col_Parametre3, Me.Col_Valeur3, Me.Col_Unite3, Me.Col_CodeAction})
        Me.Grid_ContourChemin.Location = New System.Drawing.Point(15, 61)
        Me.Grid_ContourChemin.Name = "Grid_ContourChemin"
        Me.Grid_ContourChemin.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.Grid_ContourChemin.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid_ContourChemin.Size = New System.Drawing.Size(790, 486)
        Me.Grid_ContourChemin.TabIndex = 2
        '
        'Col_Etape
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Etape.DefaultCellStyle = DataGridViewCellStyle5
        Me.Col_Etape.HeaderText = "Pointeur"
        Me.Col_Etape.Name = "Col_Etape"
        Me.Col_Etape.ReadOnly = True
        Me.Col_Etape.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Etape.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Etape.Width = 45
        '
        'Col_Figure
        '
        Me.Col_Figure.HeaderText = "Action"
        Me.Col_Figure.Name = "Col_Figure"
        Me.Col_Figure.ReadOnly = True
        Me.Col_Figure.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Figure.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Figure.Width = 125
        '
        'Col_Parametre1
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Parametre1.DefaultCellStyle = DataGridViewCellStyle2
        Me.Col_Parametre1.HeaderText = "Paramètre 1"
        Me.Col_Parametre1.Name = "Col_Parametre1"
        Me.Col_Parametre1.ReadOnly = True
        Me.Col_Parametre1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Parametre1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Parametre1.Width = 85
        '
        'Col_Valeur1
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Valeur1.DefaultCellStyle = DataGridViewCellStyle3
        Me.Col_Valeur1.HeaderText = "Valeur"
        Me.Col_Valeur1.Name = "Col_Valeur1"
        Me.Col_Valeur1.ReadOnly = True
        Me.Col_Valeur1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Valeur1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Valeur1.Width = 70
        '
        'Col_Unite1
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Unite1.DefaultCellStyle = DataGridViewCellStyle4
        Me.Col_Unite1.HeaderText = "Unité"
        Me.Col_Unite1.Name = "Col_Unite1"
        Me.Col_Unite1.ReadOnly = True
        Me.Col_Unite1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Unite1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Unite1.Width = 40
        '
        'Col_Parametre2
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Parametre2.DefaultCellStyle = DataGridViewCellStyle6
        Me.Col_Parametre2.HeaderText = "Paramètre 2"
        Me.Col_Parametre2.Name = "Col_Parametre2"
        Me.Col_Parametre2.ReadOnly = True
        Me.Col_Parametre2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Parametre2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Parametre2.Width = 85
        '
        'Col_Valeur2
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Valeur2.DefaultCellStyle = DataGridViewCellStyle7
        Me.Col_Valeur2.HeaderText = "Valeur"
        Me.Col_Valeur2.Name = "Col_Valeur2"
        Me.Col_Valeur2.ReadOnly = True
        Me.Col_Valeur2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Valeur2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Valeur2.Width = 70
        '
        'Col_Unite2
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Unite2.DefaultCellStyle = DataGridViewCellStyle8
        Me.Col_Unite2.HeaderText = "Unité"
        Me.Col_Unite2.Name = "Col_Unite2"
        Me.Col_Unite2.ReadOnly = True
        Me.Col_Unite2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Unite2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Unite2.Width = 40
        '
        'Col_Parametre3
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Parametre3.DefaultCellStyle = DataGridViewCellStyle10
        Me.Col_Parametre3.HeaderText = "Paramètre 3"
        Me.Col_Parametre3.Name = "Col_Parametre3"
        Me.Col_Parametre3.ReadOnly = True
        Me.Col_Parametre3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Parametre3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Parametre3.Width = 75
        '
        'Col_Valeur3
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Valeur3.DefaultCellStyle = DataGridViewCellStyle9
        Me.Col_Valeur3.HeaderText = "Valeur"
        Me.Col_Valeur3.Name = "Col_Valeur3"
        Me.Col_Valeur3.ReadOnly = True
        Me.Col_Valeur3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Valeur3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Valeur3.Width = 60
        '
        'Col_Unite3
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Col_Unite3.DefaultCellStyle = DataGridViewCellStyle12
        Me.Col_Unite3.HeaderText = "Unité       "
        Me.Col_Unite3.Name = "Col_Unite3"
        Me.Col_Unite3.ReadOnly = True
        Me.Col_Unite3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Unite3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Unite3.Width = 52
        '
        'Col_CodeAction
        '
        Me.Col_CodeAction.HeaderText = "Code Action"
        Me.Col_CodeAction.Name = "Col_CodeAction"
        Me.Col_CodeAction.ReadOnly = True
        Me.Col_CodeAction.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_CodeAction.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_CodeAction.Visible = False
        '
        'Lst_Actions
        '
        Me.Lst_Actions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Lst_Actions.FormattingEnabled = True
        Me.Lst_Actions.Items.AddRange(New Object() {"Point départ", "Segment droit", "Segment droit vers point", "Segment droit relatif", "Rotation", "Arc de cercle", "Branchement départ", "Branchement arrivée", "Fermer Chemin", "Fin Chemin"})
        Me.Lst_Actions.Location = New System.Drawing.Point(0, 49)
        Me.Lst_Actions.Name = "Lst_Actions"
        Me.Lst_Actions.Size = New System.Drawing.Size(98, 21)
        Me.Lst_Actions.TabIndex = 3
        Me.Lst_Actions.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Fichier, Me.Menu_Edition, Me.AideToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1237, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Menu_Fichier
        '
        Me.Menu_Fichier.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NouveauContourCheminToolStripMenuItem, Me.Menu_Ouvrir, Me.Menu_Enregistrer})
        Me.Menu_Fichier.Name = "Menu_Fichier"
        Me.Menu_Fichier.Size = New System.Drawing.Size(54, 20)
        Me.Menu_Fichier.Text = "Fichier"
        '
        'NouveauContourCheminToolStripMenuItem
        '
        Me.NouveauContourCheminToolStripMenuItem.Name = "NouveauContourCheminToolStripMenuItem"
        Me.NouveauContourCheminToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.NouveauContourCheminToolStripMenuItem.Text = "Nouveau Contour Chemin"
        '
        'Menu_Ouvrir
        '
        Me.Menu_Ouvrir.Name = "Menu_Ouvrir"
        Me.Menu_Ouvrir.Size = New System.Drawing.Size(222, 22)
        Me.Menu_Ouvrir.Text = "Ouvrir Contour Chemin"
        '
        'Menu_Enregistrer
        '
        Me.Menu_Enregistrer.Name = "Menu_Enregistrer"
        Me.Menu_Enregistrer.Size = New System.Drawing.Size(222, 22)
        Me.Menu_Enregistrer.Text = "Enregistrer Contour Chemin"
        '
        'Menu_Edition
        '
        Me.Menu_Edition.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_AnnulerModifications, Me.Menu_EffacerLeChemin})
        Me.Menu_Edition.Name = "Menu_Edition"
        Me.Menu_Edition.Size = New System.Drawing.Size(56, 20)
        Me.Menu_Edition.Text = "Edition"
        '
        'Menu_AnnulerModifications
        '
        Me.Menu_AnnulerModifications.Name = "Menu_AnnulerModifications"
        Me.Menu_AnnulerModifications.Size = New System.Drawing.Size(192, 22)
        Me.Menu_AnnulerModifications.Text = "Annuler modifications"
        '
        'Menu_EffacerLeChemin
        '
        Me.Menu_EffacerLeChemin.Name = "Menu_EffacerLeChemin"
        Me.Menu_EffacerLeChemin.Size = New System.Drawing.Size(192, 22)
        Me.Menu_EffacerLeChemin.Text = "Effacer le chemin"
        '
        'AideToolStripMenuItem
        '
        Me.AideToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AideToolStripMenuItem1, Me.ToolStripMenuItem1, Me.AProposDeToolStripMenuItem})
        Me.AideToolStripMenuItem.Name = "AideToolStripMenuItem"
        Me.AideToolStripMenuItem.Size = New System.Drawing.Size(24, 20)
        Me.AideToolStripMenuItem.Text = "?"
        '
        'AideToolStripMenuItem1
        '
        Me.AideToolStripMenuItem1.Name = "AideToolStripMenuItem1"
        Me.AideToolStripMenuItem1.Size = New System.Drawing.Size(147, 22)
        Me.AideToolStripMenuItem1.Text = "Aide"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(144, 6)
        '
        'AProposDeToolStripMenuItem
        '
        Me.AProposDeToolStripMenuItem.Name = "AProposDeToolStripMenuItem"
        Me.AProposDeToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.AProposDeToolStripMenuItem.Text = "A propos de..."
        '
        'Btn_Quitter
        '
        Me.Btn_Quitter.Location = New System.Drawing.Point(1101, 568)
        Me.Btn_Quitter.Name = "Btn_Quitter"
        Me.Btn_Quitter.Size = New System.Drawing.Size(123, 39)
        Me.Btn_Quitter.TabIndex = 6
        Me.Btn_Quitter.Text = "Retour sans transfert"
        Me.Btn_Quitter.UseVisualStyleBackColor = True
        '
        'Chk_DisplayPointers
        '
        Me.Chk_DisplayPointers.AutoSize = True
        Me.Chk_DisplayPointers.Checked = True
        Me.Chk_DisplayPointers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_DisplayPointers.Location = New System.Drawing.Point(1047, 41)
        Me.Chk_DisplayPointers.Name = "Chk_DisplayPointers"
        Me.Chk_DisplayPointers.Size = New System.Drawing.Size(125, 17)
        Me.Chk_DisplayPointers.TabIndex = 7
        Me.Chk_DisplayPointers.Text = "Afficher les Pointeurs"
        Me.Chk_DisplayPointers.UseVisualStyleBackColor = True
        '
        'Cdr_PointeurCourant
        '
        Me.Cdr_PointeurCourant.Controls.Add(Me.Lbl_Alphacurpoint)
        Me.Cdr_PointeurCourant.Controls.Add(Me.Label5)
        Me.Cdr_PointeurCourant.Controls.Add(Me.Lbl_Ycurpoint)
        Me.Cdr_PointeurCourant.Controls.Add(Me.Lbl_Xcurpoint)
        Me.Cdr_PointeurCourant.Controls.Add(Me.Label2)
        Me.Cdr_PointeurCourant.Controls.Add(Me.Label1)
        Me.Cdr_PointeurCourant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cdr_PointeurCourant.Location = New System.Drawing.Point(503, 558)
        Me.Cdr_PointeurCourant.Name = "Cdr_PointeurCourant"
        Me.Cdr_PointeurCourant.Size = New System.Drawing.Size(303, 60)
        Me.Cdr_PointeurCourant.TabIndex = 13
        Me.Cdr_PointeurCourant.TabStop = False
        Me.Cdr_PointeurCourant.Text = "Pointeur courant"
        '
        'Lbl_Alphacurpoint
        '
        Me.Lbl_Alphacurpoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Alphacurpoint.Location = New System.Drawing.Point(236, 18)
        Me.Lbl_Alphacurpoint.Name = "Lbl_Alphacurpoint"
        Me.Lbl_Alphacurpoint.Size = New System.Drawing.Size(50, 19)
        Me.Lbl_Alphacurpoint.TabIndex = 18
        Me.Lbl_Alphacurpoint.Text = "0.00"
        Me.Lbl_Alphacurpoint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(154, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(142, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Direction/OY =                    °"
        '
        'Lbl_Ycurpoint
        '
        Me.Lbl_Ycurpoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Ycurpoint.Location = New System.Drawing.Point(30, 39)
        Me.Lbl_Ycurpoint.Name = "Lbl_Ycurpoint"
        Me.Lbl_Ycurpoint.Size = New System.Drawing.Size(56, 16)
        Me.Lbl_Ycurpoint.TabIndex = 16
        Me.Lbl_Ycurpoint.Text = "0.00"
        Me.Lbl_Ycurpoint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lbl_Xcurpoint
        '
        Me.Lbl_Xcurpoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Xcurpoint.Location = New System.Drawing.Point(30, 19)
        Me.Lbl_Xcurpoint.Name = "Lbl_Xcurpoint"
        Me.Lbl_Xcurpoint.Size = New System.Drawing.Size(56, 16)
        Me.Lbl_Xcurpoint.TabIndex = 15
        Me.Lbl_Xcurpoint.Text = "0.00"
        Me.Lbl_Xcurpoint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Z =                     mm"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Y =                     mm"
        '
        'Lbl_Titre
        '
        Me.Lbl_Titre.AutoSize = True
        Me.Lbl_Titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Titre.Location = New System.Drawing.Point(17, 33)
        Me.Lbl_Titre.Name = "Lbl_Titre"
        Me.Lbl_Titre.Size = New System.Drawing.Size(220, 16)
        Me.Lbl_Titre.TabIndex = 14
        Me.Lbl_Titre.Text = "Description du Contour Chemin"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(191, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "mm"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Grp_SectionMince
        '
        Me.Grp_SectionMince.Controls.Add(Me.Btn_EpaisseurUnique)
        Me.Grp_SectionMince.Controls.Add(Me.Txt_Epaisseur)
        Me.Grp_SectionMince.Controls.Add(Me.Lbl_Epaisseur)
        Me.Grp_SectionMince.Controls.Add(Me.Label4)
        Me.Grp_SectionMince.Enabled = False
        Me.Grp_SectionMince.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grp_SectionMince.Location = New System.Drawing.Point(20, 557)
        Me.Grp_SectionMince.Name = "Grp_SectionMince"
        Me.Grp_SectionMince.Size = New System.Drawing.Size(376, 61)
        Me.Grp_SectionMince.TabIndex = 19
        Me.Grp_SectionMince.TabStop = False
        Me.Grp_SectionMince.Text = "Section Mince"
        '
        'Btn_EpaisseurUnique
        '
        Me.Btn_EpaisseurUnique.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_EpaisseurUnique.Location = New System.Drawing.Point(243, 26)
        Me.Btn_EpaisseurUnique.Name = "Btn_EpaisseurUnique"
        Me.Btn_EpaisseurUnique.Size = New System.Drawing.Size(110, 25)
        Me.Btn_EpaisseurUnique.TabIndex = 31
        Me.Btn_EpaisseurUnique.Text = "Appliquer partout"
        Me.Btn_EpaisseurUnique.UseVisualStyleBackColor = True
        '
        'Txt_Epaisseur
        '
        Me.Txt_Epaisseur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Epaisseur.Location = New System.Drawing.Point(134, 30)
        Me.Txt_Epaisseur.Name = "Txt_Epaisseur"
        Me.Txt_Epaisseur.Size = New System.Drawing.Size(57, 20)
        Me.Txt_Epaisseur.TabIndex = 21
        Me.Txt_Epaisseur.Text = "5"
        Me.Txt_Epaisseur.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lbl_Epaisseur
        '
        Me.Lbl_Epaisseur.AutoSize = True
        Me.Lbl_Epaisseur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Epaisseur.Location = New System.Drawing.Point(15, 32)
        Me.Lbl_Epaisseur.Name = "Lbl_Epaisseur"
        Me.Lbl_Epaisseur.Size = New System.Drawing.Size(110, 13)
        Me.Lbl_Epaisseur.TabIndex = 20
        Me.Lbl_Epaisseur.Text = "Epaisseur par défaut :"
        Me.Lbl_Epaisseur.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(367, 556)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(20, 19)
        Me.Button1.TabIndex = 30
        Me.Button1.Text = "?"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Chk_DisplayRepere
        '
        Me.Chk_DisplayRepere.AutoSize = True
        Me.Chk_DisplayRepere.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Chk_DisplayRepere.Checked = True
        Me.Chk_DisplayRepere.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_DisplayRepere.Location = New System.Drawing.Point(866, 41)
        Me.Chk_DisplayRepere.Name = "Chk_DisplayRepere"
        Me.Chk_DisplayRepere.Size = New System.Drawing.Size(136, 17)
        Me.Chk_DisplayRepere.TabIndex = 20
        Me.Chk_DisplayRepere.Text = "Afficher le Repère YOZ"
        Me.Chk_DisplayRepere.UseVisualStyleBackColor = True
        '
        'Btn_Help_Section
        '
        Me.Btn_Help_Section.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help_Section.Location = New System.Drawing.Point(785, 38)
        Me.Btn_Help_Section.Name = "Btn_Help_Section"
        Me.Btn_Help_Section.Size = New System.Drawing.Size(20, 19)
        Me.Btn_Help_Section.TabIndex = 29
        Me.Btn_Help_Section.Text = "?"
        Me.Btn_Help_Section.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(1205, 38)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(20, 19)
        Me.Button2.TabIndex = 30
        Me.Button2.Text = "?"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Img_Chemin
        '
        Me.Img_Chemin.BackColor = System.Drawing.Color.White
        Me.Img_Chemin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Img_Chemin.Location = New System.Drawing.Point(817, 61)
        Me.Img_Chemin.Name = "Img_Chemin"
        Me.Img_Chemin.Size = New System.Drawing.Size(408, 486)
        Me.Img_Chemin.TabIndex = 4
        Me.Img_Chemin.TabStop = False
        '
        'Chk_DesactiverTraitement
        '
        Me.Chk_DesactiverTraitement.AutoSize = True
        Me.Chk_DesactiverTraitement.Location = New System.Drawing.Point(515, 40)
        Me.Chk_DesactiverTraitement.Name = "Chk_DesactiverTraitement"
        Me.Chk_DesactiverTraitement.Size = New System.Drawing.Size(217, 17)
        Me.Chk_DesactiverTraitement.TabIndex = 31
        Me.Chk_DesactiverTraitement.Text = "Suspendre le traitement de la description"
        Me.Chk_DesactiverTraitement.UseVisualStyleBackColor = True
        '
        'Lbl_SectionMince
        '
        Me.Lbl_SectionMince.AutoSize = True
        Me.Lbl_SectionMince.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_SectionMince.Location = New System.Drawing.Point(243, 33)
        Me.Lbl_SectionMince.Name = "Lbl_SectionMince"
        Me.Lbl_SectionMince.Size = New System.Drawing.Size(126, 16)
        Me.Lbl_SectionMince.TabIndex = 32
        Me.Lbl_SectionMince.Text = "-   Section mince "
        Me.Lbl_SectionMince.Visible = False
        '
        'Frm_ContourChemin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1237, 626)
        Me.Controls.Add(Me.Lbl_SectionMince)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Chk_DesactiverTraitement)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Btn_Help_Section)
        Me.Controls.Add(Me.Chk_DisplayRepere)
        Me.Controls.Add(Me.Grp_SectionMince)
        Me.Controls.Add(Me.Lbl_Titre)
        Me.Controls.Add(Me.Cdr_PointeurCourant)
        Me.Controls.Add(Me.Chk_DisplayPointers)
        Me.Controls.Add(Me.Btn_Quitter)
        Me.Controls.Add(Me.Img_Chemin)
        Me.Controls.Add(Me.Lst_Actions)
        Me.Controls.Add(Me.Grid_ContourChemin)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ContourChemin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Contour Chemin"
        CType(Me.Grid_ContourChemin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Cdr_PointeurCourant.ResumeLayout(False)
        Me.Cdr_PointeurCourant.PerformLayout()
        Me.Grp_SectionMince.ResumeLayout(False)
        Me.Grp_SectionMince.PerformLayout()
        CType(Me.Img_Chemin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
