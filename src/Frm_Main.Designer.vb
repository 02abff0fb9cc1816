Partial Class Frm_Main
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Main))
        Dim DataGridViewCellStyle47 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle51 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle52 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle53 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle54 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle55 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle48 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle45 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle46 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Btn_CalculateProperties = New System.Windows.Forms.Button
        Me.Btn_InitProperties = New System.Windows.Forms.Button
        Me.Grid_Properties = New System.Windows.Forms.DataGridView
        Me.Col_PropDef = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_PropName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_PropVal = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_PropUnit = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label1 = New System.Windows.Forms.Label
        Me.Lst_NbTriUser = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Lbl4 = New System.Windows.Forms.Label
        Me.Lst_DataUnits = New System.Windows.Forms.ComboBox
        Me.CHk_DrawTriangles = New System.Windows.Forms.CheckBox
        Me.Dialog_OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.Grid_Dimensions = New System.Windows.Forms.DataGridView
        Me.Col_Dimensions = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Valeur = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Units = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Grid_Sections = New System.Windows.Forms.DataGridView
        Me.Btn_OKDimensions = New System.Windows.Forms.Button
        Me.BarreDeMenus = New System.Windows.Forms.MenuStrip
        Me.Menu_File = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_OpenContour = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_SaveContour = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.Menu_Quitter = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Tools = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_ImportGEO = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_ExportGEO = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_PrintResults = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_ExportInfosContour = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_ExportProprietes = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Options = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_ParamCalcul = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Elem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Elem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_RedBandWidth = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Language = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_LangF = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_LangUK = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_ParametresProjet = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_DiscrétisationDesArcs = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Densité1 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Densité2 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Densité3 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Densité4 = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Quid = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Help = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_NewVersion = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_NewVersionAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_NewVersionNow = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_About = New System.Windows.Forms.ToolStripMenuItem
        Me.Chk_DessinAvecCotation = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Dialog_SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Txt_yU = New System.Windows.Forms.TextBox
        Me.Txt_zU = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Txt_AlphaU = New System.Windows.Forms.TextBox
        Me.Grp_Infos = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Chk_CentresGS = New System.Windows.Forms.CheckBox
        Me.Chk_ReperePrincipal = New System.Windows.Forms.CheckBox
        Me.Chk_ANP = New System.Windows.Forms.CheckBox
        Me.Chk_RepereUtilisateur = New System.Windows.Forms.CheckBox
        Me.Chk_RepereInitial = New System.Windows.Forms.CheckBox
        Me.Grp_ParamCalcul = New System.Windows.Forms.GroupBox
        Me.Button7 = New System.Windows.Forms.Button
        Me.Lbl_ReduceBand = New System.Windows.Forms.Label
        Me.Lbl_NbNoeudsElem = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Lbl_UnitzU = New System.Windows.Forms.Label
        Me.Lbl_UnityU = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.img_Expert = New System.Windows.Forms.PictureBox
        Me.Cdr_SectionParametree = New System.Windows.Forms.GroupBox
        Me.Btn_Help_Section = New System.Windows.Forms.Button
        Me.Img_ParamSection = New System.Windows.Forms.PictureBox
        Me.Frame_DessinSection = New System.Windows.Forms.GroupBox
        Me.Btn_Help_Dessin = New System.Windows.Forms.Button
        Me.Img_Plot = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Btn_Help_Contour = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Btn_FichierContour = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Btn_Help_Chemin = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Btn_ContourChemin = New System.Windows.Forms.Label
        Me.Btn_Help_Properties = New System.Windows.Forms.Button
        Me.Lbl_ForFrmMainAutoSize = New System.Windows.Forms.Label
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Lbl_InfoTri = New System.Windows.Forms.Label
        CType(Me.Grid_Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grid_Dimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grid_Sections, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BarreDeMenus.SuspendLayout()
        Me.Grp_Infos.SuspendLayout()
        Me.Grp_ParamCalcul.SuspendLayout()
        CType(Me.img_Expert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Cdr_SectionParametree.SuspendLayout()
        CType(Me.Img_ParamSection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame_DessinSection.SuspendLayout()
        CType(Me.Img_Plot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_CalculateProperties
        '
        Me.Btn_CalculateProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_CalculateProperties.Location = New System.Drawing.Point(81, 618)
        Me.Btn_CalculateProperties.Name = "Btn_CalculateProperties"
        Me.Btn_CalculateProperties.Size = New System.Drawing.Size(216, 56)
        Me.Btn_CalculateProperties.TabIndex = 0
        Me.Btn_CalculateProperties.Text = "Calculer Propriétés"
        Me.Btn_CalculateProperties.UseVisualStyleBackColor = True
        '
        'Btn_InitProperties
        '
        Me.Btn_InitProperties.Location = New System.Drawing.Point(1105, 30)
        Me.Btn_InitProperties.Name = "Btn_InitProperties"
        Me.Btn_InitProperties.Size = New System.Drawing.Size(87, 21)
        Me.Btn_InitProperties.TabIndex = 2
        Me.Btn_InitProperties.Text = "Réinitialiser"
        Me.Btn_InitProperties.UseVisualStyleBackColor = True
        '
        'Grid_Properties
        '
        Me.Grid_Properties.AllowUserToAddRows = False
        Me.Grid_Properties.AllowUserToDeleteRows = False
        Me.Grid_Properties.AllowUserToResizeColumns = False
        Me.Grid_Properties.AllowUserToResizeRows = False
        Me.Grid_Properties.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle47.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle47.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle47.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle47.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle47.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle47.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle47.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_Properties.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle47
        Me.Grid_Properties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.Grid_Properties.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_PropDef, Me.Col_PropName, Me.Col_PropVal, Me.Col_PropUnit})
        DataGridViewCellStyle51.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle51.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle51.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle51.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle51.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle51.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Grid_Properties.DefaultCellStyle = DataGridViewCellStyle51
        Me.Grid_Properties.Location = New System.Drawing.Point(808, 55)
        Me.Grid_Properties.Name = "Grid_Properties"
        Me.Grid_Properties.RightToLeft = System.Windows.Forms.RightToLeft.No
        DataGridViewCellStyle52.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle52.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle52.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle52.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle52.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle52.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle52.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_Properties.RowHeadersDefaultCellStyle = DataGridViewCellStyle52
        Me.Grid_Properties.RowHeadersVisible = False
        Me.Grid_Properties.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid_Properties.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Grid_Properties.Size = New System.Drawing.Size(468, 586)
        Me.Grid_Properties.TabIndex = 5
        '
        'Col_PropDef
        '
        Me.Col_PropDef.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle53.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle53.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle53.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Col_PropDef.DefaultCellStyle = DataGridViewCellStyle53
        Me.Col_PropDef.FillWeight = 50.0!
        Me.Col_PropDef.HeaderText = "Définition"
        Me.Col_PropDef.Name = "Col_PropDef"
        Me.Col_PropDef.ReadOnly = True
        Me.Col_PropDef.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_PropDef.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_PropName
        '
        Me.Col_PropName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle54.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle54.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle54.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.Col_PropName.DefaultCellStyle = DataGridViewCellStyle54
        Me.Col_PropName.FillWeight = 13.0!
        Me.Col_PropName.HeaderText = "Notation"
        Me.Col_PropName.Name = "Col_PropName"
        Me.Col_PropName.ReadOnly = True
        Me.Col_PropName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_PropName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_PropVal
        '
        Me.Col_PropVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle55.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle55.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.Col_PropVal.DefaultCellStyle = DataGridViewCellStyle55
        Me.Col_PropVal.FillWeight = 27.0!
        Me.Col_PropVal.HeaderText = "Valeur"
        Me.Col_PropVal.Name = "Col_PropVal"
        Me.Col_PropVal.ReadOnly = True
        Me.Col_PropVal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_PropVal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_PropUnit
        '
        Me.Col_PropUnit.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle49.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Col_PropUnit.DefaultCellStyle = DataGridViewCellStyle49
        Me.Col_PropUnit.FillWeight = 10.0!
        Me.Col_PropUnit.HeaderText = "Unité"
        Me.Col_PropUnit.Name = "Col_PropUnit"
        Me.Col_PropUnit.ReadOnly = True
        Me.Col_PropUnit.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_PropUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Maillage :  #"
        '
        'Lst_NbTriUser
        '
        Me.Lst_NbTriUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lst_NbTriUser.FormattingEnabled = True
        Me.Lst_NbTriUser.Items.AddRange(New Object() {"100", "200", "500", "1000", "1500", "2000", "3000", "4000"})
        Me.Lst_NbTriUser.Location = New System.Drawing.Point(70, 27)
        Me.Lst_NbTriUser.Name = "Lst_NbTriUser"
        Me.Lst_NbTriUser.Size = New System.Drawing.Size(51, 21)
        Me.Lst_NbTriUser.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(122, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "éléments"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(808, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(221, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Propriétés de la Section  (unités cm) :"
        '
        'Lbl4
        '
        Me.Lbl4.Location = New System.Drawing.Point(805, 654)
        Me.Lbl4.Name = "Lbl4"
        Me.Lbl4.Size = New System.Drawing.Size(428, 20)
        Me.Lbl4.TabIndex = 11
        Me.Lbl4.Text = "* légèrement sensible au maillage       ** sensible au maillage (section ouverte)"
        '
        'Lst_DataUnits
        '
        Me.Lst_DataUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lst_DataUnits.FormattingEnabled = True
        Me.Lst_DataUnits.Items.AddRange(New Object() {"mm", "cm"})
        Me.Lst_DataUnits.Location = New System.Drawing.Point(136, 395)
        Me.Lst_DataUnits.Name = "Lst_DataUnits"
        Me.Lst_DataUnits.Size = New System.Drawing.Size(61, 21)
        Me.Lst_DataUnits.TabIndex = 15
        '
        'CHk_DrawTriangles
        '
        Me.CHk_DrawTriangles.AutoSize = True
        Me.CHk_DrawTriangles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CHk_DrawTriangles.Location = New System.Drawing.Point(15, 94)
        Me.CHk_DrawTriangles.Name = "CHk_DrawTriangles"
        Me.CHk_DrawTriangles.Size = New System.Drawing.Size(65, 17)
        Me.CHk_DrawTriangles.TabIndex = 20
        Me.CHk_DrawTriangles.Text = "Maillage"
        Me.CHk_DrawTriangles.UseVisualStyleBackColor = True
        '
        'Dialog_OpenFile
        '
        Me.Dialog_OpenFile.FileName = "OpenFileDialog1"
        '
        'Grid_Dimensions
        '
        Me.Grid_Dimensions.AllowUserToAddRows = False
        Me.Grid_Dimensions.AllowUserToDeleteRows = False
        Me.Grid_Dimensions.AllowUserToResizeColumns = False
        Me.Grid_Dimensions.AllowUserToResizeRows = False
        Me.Grid_Dimensions.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle48.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle48.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle48.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle48.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle48.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle48.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle48.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_Dimensions.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle48
        Me.Grid_Dimensions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.Grid_Dimensions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Dimensions, Me.Col_Valeur, Me.Col_Units})
        DataGridViewCellStyle44.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle44.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle44.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle44.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle44.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle44.SelectionForeColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle44.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Grid_Dimensions.DefaultCellStyle = DataGridViewCellStyle44
        Me.Grid_Dimensions.Location = New System.Drawing.Point(203, 152)
        Me.Grid_Dimensions.MultiSelect = False
        Me.Grid_Dimensions.Name = "Grid_Dimensions"
        Me.Grid_Dimensions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Grid_Dimensions.RowHeadersVisible = False
        Me.Grid_Dimensions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid_Dimensions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Grid_Dimensions.Size = New System.Drawing.Size(161, 230)
        Me.Grid_Dimensions.TabIndex = 23
        '
        'Col_Dimensions
        '
        Me.Col_Dimensions.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle45.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle45.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle45.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle45.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Col_Dimensions.DefaultCellStyle = DataGridViewCellStyle45
        Me.Col_Dimensions.FillWeight = 30.0!
        Me.Col_Dimensions.HeaderText = "Param"
        Me.Col_Dimensions.Name = "Col_Dimensions"
        Me.Col_Dimensions.ReadOnly = True
        Me.Col_Dimensions.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Dimensions.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Valeur
        '
        Me.Col_Valeur.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle46.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle46.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle46.Format = "N3"
        DataGridViewCellStyle46.NullValue = "-"
        DataGridViewCellStyle46.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.Col_Valeur.DefaultCellStyle = DataGridViewCellStyle46
        Me.Col_Valeur.FillWeight = 45.0!
        Me.Col_Valeur.HeaderText = "Valeur"
        Me.Col_Valeur.Name = "Col_Valeur"
        Me.Col_Valeur.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Valeur.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Units
        '
        Me.Col_Units.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle42.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle42.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Col_Units.DefaultCellStyle = DataGridViewCellStyle42
        Me.Col_Units.FillWeight = 25.0!
        Me.Col_Units.HeaderText = "Unité"
        Me.Col_Units.Name = "Col_Units"
        Me.Col_Units.ReadOnly = True
        Me.Col_Units.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Units.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Section1.jpg")
        Me.ImageList1.Images.SetKeyName(1, "Section15.jpg")
        Me.ImageList1.Images.SetKeyName(2, "Section11.jpg")
        Me.ImageList1.Images.SetKeyName(3, "section11.jpg")
        Me.ImageList1.Images.SetKeyName(4, "Section2.jpg")
        Me.ImageList1.Images.SetKeyName(5, "Section3.jpg")
        Me.ImageList1.Images.SetKeyName(6, "Section6.jpg")
        Me.ImageList1.Images.SetKeyName(7, "Section7.jpg")
        Me.ImageList1.Images.SetKeyName(8, "Section9.jpg")
        Me.ImageList1.Images.SetKeyName(9, "Section8.jpg")
        Me.ImageList1.Images.SetKeyName(10, "Section10.jpg")
        Me.ImageList1.Images.SetKeyName(11, "Section16.jpg")
        Me.ImageList1.Images.SetKeyName(12, "Section12.jpg")
        Me.ImageList1.Images.SetKeyName(13, "Section4.jpg")
        Me.ImageList1.Images.SetKeyName(14, "Section5.jpg")
        Me.ImageList1.Images.SetKeyName(15, "Section17.jpg")
        Me.ImageList1.Images.SetKeyName(16, "Section18.jpg")
        Me.ImageList1.Images.SetKeyName(17, "sigma.jpg")
        Me.ImageList1.Images.SetKeyName(18, "Section19.jpg")
        '
        'Grid_Sections
        '
        Me.Grid_Sections.AllowUserToAddRows = False
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle50.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle50.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle50.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle50.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle50.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle50.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_Sections.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle50
        Me.Grid_Sections.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle43.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle43.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle43.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle43.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle43.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Grid_Sections.DefaultCellStyle = DataGridViewCellStyle43
        Me.Grid_Sections.Location = New System.Drawing.Point(13, 19)
        Me.Grid_Sections.MultiSelect = False
        Me.Grid_Sections.Name = "Grid_Sections"
        Me.Grid_Sections.RowHeadersVisible = False
        Me.Grid_Sections.RowTemplate.Height = 24
        Me.Grid_Sections.Size = New System.Drawing.Size(351, 112)
        Me.Grid_Sections.TabIndex = 25
        '
        'Btn_OKDimensions
        '
        Me.Btn_OKDimensions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_OKDimensions.Location = New System.Drawing.Point(203, 388)
        Me.Btn_OKDimensions.Name = "Btn_OKDimensions"
        Me.Btn_OKDimensions.Size = New System.Drawing.Size(162, 32)
        Me.Btn_OKDimensions.TabIndex = 27
        Me.Btn_OKDimensions.Text = "Valider et dessiner la Section"
        Me.Btn_OKDimensions.UseVisualStyleBackColor = True
        '
        'BarreDeMenus
        '
        Me.BarreDeMenus.BackColor = System.Drawing.SystemColors.ControlLight
        Me.BarreDeMenus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File, Me.Menu_Tools, Me.Menu_Options, Me.Menu_Quid})
        Me.BarreDeMenus.Location = New System.Drawing.Point(0, 0)
        Me.BarreDeMenus.Name = "BarreDeMenus"
        Me.BarreDeMenus.Size = New System.Drawing.Size(1287, 24)
        Me.BarreDeMenus.TabIndex = 31
        Me.BarreDeMenus.Text = "MenuStrip1"
        '
        'Menu_File
        '
        Me.Menu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_OpenContour, Me.Menu_SaveContour, Me.ToolStripMenuItem2, Me.Menu_Quitter})
        Me.Menu_File.Name = "Menu_File"
        Me.Menu_File.Size = New System.Drawing.Size(54, 20)
        Me.Menu_File.Text = "Fichier"
        '
        'Menu_OpenContour
        '
        Me.Menu_OpenContour.Name = "Menu_OpenContour"
        Me.Menu_OpenContour.Size = New System.Drawing.Size(186, 22)
        Me.Menu_OpenContour.Text = "Ouvrir Contour..."
        '
        'Menu_SaveContour
        '
        Me.Menu_SaveContour.Name = "Menu_SaveContour"
        Me.Menu_SaveContour.Size = New System.Drawing.Size(186, 22)
        Me.Menu_SaveContour.Text = "Enregistrer Contour..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(183, 6)
        '
        'Menu_Quitter
        '
        Me.Menu_Quitter.Name = "Menu_Quitter"
        Me.Menu_Quitter.Size = New System.Drawing.Size(186, 22)
        Me.Menu_Quitter.Text = "Quitter"
        '
        'Menu_Tools
        '
        Me.Menu_Tools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_ImportGEO, Me.Menu_ExportGEO, Me.Menu_PrintResults, Me.Menu_ExportInfosContour, Me.Menu_ExportProprietes})
        Me.Menu_Tools.Name = "Menu_Tools"
        Me.Menu_Tools.Size = New System.Drawing.Size(50, 20)
        Me.Menu_Tools.Text = "Outils"
        '
        'Menu_ImportGEO
        '
        Me.Menu_ImportGEO.Name = "Menu_ImportGEO"
        Me.Menu_ImportGEO.Size = New System.Drawing.Size(246, 22)
        Me.Menu_ImportGEO.Text = "Importer Fichier *.GEO/RDM6"
        '
        'Menu_ExportGEO
        '
        Me.Menu_ExportGEO.Name = "Menu_ExportGEO"
        Me.Menu_ExportGEO.Size = New System.Drawing.Size(246, 22)
        Me.Menu_ExportGEO.Text = "Exporter Fichier *.GEO/RDM6"
        '
        'Menu_PrintResults
        '
        Me.Menu_PrintResults.Name = "Menu_PrintResults"
        Me.Menu_PrintResults.Size = New System.Drawing.Size(246, 22)
        Me.Menu_PrintResults.Text = "Editer Note de Calcul"
        '
        'Menu_ExportInfosContour
        '
        Me.Menu_ExportInfosContour.Name = "Menu_ExportInfosContour"
        Me.Menu_ExportInfosContour.Size = New System.Drawing.Size(246, 22)
        Me.Menu_ExportInfosContour.Text = "Exporter Infos Contour vers Excel"
        '
        'Menu_ExportProprietes
        '
        Me.Menu_ExportProprietes.Name = "Menu_ExportProprietes"
        Me.Menu_ExportProprietes.Size = New System.Drawing.Size(246, 22)
        Me.Menu_ExportProprietes.Text = "Exporter Propriétés vers Excel"
        '
        'Menu_Options
        '
        Me.Menu_Options.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_ParamCalcul, Me.Menu_Language, Me.Menu_ParametresProjet, Me.Menu_DiscrétisationDesArcs})
        Me.Menu_Options.Name = "Menu_Options"
        Me.Menu_Options.Size = New System.Drawing.Size(61, 20)
        Me.Menu_Options.Text = "Options"
        '
        'Menu_ParamCalcul
        '
        Me.Menu_ParamCalcul.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Elem3, Me.Menu_Elem6, Me.Menu_RedBandWidth})
        Me.Menu_ParamCalcul.Name = "Menu_ParamCalcul"
        Me.Menu_ParamCalcul.Size = New System.Drawing.Size(190, 22)
        Me.Menu_ParamCalcul.Text = "Paramètres de calcul"
        '
        'Menu_Elem3
        '
        Me.Menu_Elem3.Name = "Menu_Elem3"
        Me.Menu_Elem3.Size = New System.Drawing.Size(236, 22)
        Me.Menu_Elem3.Text = "Eléments triangles à 3 noeuds"
        '
        'Menu_Elem6
        '
        Me.Menu_Elem6.Checked = True
        Me.Menu_Elem6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Menu_Elem6.Name = "Menu_Elem6"
        Me.Menu_Elem6.Size = New System.Drawing.Size(236, 22)
        Me.Menu_Elem6.Text = "Eléments triangles à 6 noeuds"
        '
        'Menu_RedBandWidth
        '
        Me.Menu_RedBandWidth.Checked = True
        Me.Menu_RedBandWidth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Menu_RedBandWidth.Name = "Menu_RedBandWidth"
        Me.Menu_RedBandWidth.Size = New System.Drawing.Size(236, 22)
        Me.Menu_RedBandWidth.Text = "Réduction de largeur de bande"
        '
        'Menu_Language
        '
        Me.Menu_Language.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_LangF, Me.Menu_LangUK})
        Me.Menu_Language.Name = "Menu_Language"
        Me.Menu_Language.Size = New System.Drawing.Size(190, 22)
        Me.Menu_Language.Text = "Langue"
        '
        'Menu_LangF
        '
        Me.Menu_LangF.Checked = True
        Me.Menu_LangF.CheckOnClick = True
        Me.Menu_LangF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Menu_LangF.Name = "Menu_LangF"
        Me.Menu_LangF.Size = New System.Drawing.Size(89, 22)
        Me.Menu_LangF.Text = "F"
        '
        'Menu_LangUK
        '
        Me.Menu_LangUK.CheckOnClick = True
        Me.Menu_LangUK.Enabled = False
        Me.Menu_LangUK.Name = "Menu_LangUK"
        Me.Menu_LangUK.Size = New System.Drawing.Size(89, 22)
        Me.Menu_LangUK.Text = "UK"
        '
        'Menu_ParametresProjet
        '
        Me.Menu_ParametresProjet.Name = "Menu_ParametresProjet"
        Me.Menu_ParametresProjet.Size = New System.Drawing.Size(190, 22)
        Me.Menu_ParametresProjet.Text = "Paramètres du Projet"
        '
        'Menu_DiscrétisationDesArcs
        '
        Me.Menu_DiscrétisationDesArcs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Densité1, Me.Menu_Densité2, Me.Menu_Densité3, Me.Menu_Densité4})
        Me.Menu_DiscrétisationDesArcs.Name = "Menu_DiscrétisationDesArcs"
        Me.Menu_DiscrétisationDesArcs.Size = New System.Drawing.Size(190, 22)
        Me.Menu_DiscrétisationDesArcs.Text = "Discrétisation des arcs"
        '
        'Menu_Densité1
        '
        Me.Menu_Densité1.Name = "Menu_Densité1"
        Me.Menu_Densité1.Size = New System.Drawing.Size(122, 22)
        Me.Menu_Densité1.Text = "Densité 1"
        '
        'Menu_Densité2
        '
        Me.Menu_Densité2.Checked = True
        Me.Menu_Densité2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Menu_Densité2.Name = "Menu_Densité2"
        Me.Menu_Densité2.Size = New System.Drawing.Size(122, 22)
        Me.Menu_Densité2.Text = "Densité 2"
        '
        'Menu_Densité3
        '
        Me.Menu_Densité3.Name = "Menu_Densité3"
        Me.Menu_Densité3.Size = New System.Drawing.Size(122, 22)
        Me.Menu_Densité3.Text = "Densité 3"
        '
        'Menu_Densité4
        '
        Me.Menu_Densité4.Name = "Menu_Densité4"
        Me.Menu_Densité4.Size = New System.Drawing.Size(122, 22)
        Me.Menu_Densité4.Text = "Densité 4"
        '
        'Menu_Quid
        '
        Me.Menu_Quid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Help, Me.Menu_NewVersion, Me.Menu_About})
        Me.Menu_Quid.Name = "Menu_Quid"
        Me.Menu_Quid.Size = New System.Drawing.Size(24, 20)
        Me.Menu_Quid.Text = "?"
        '
        'Menu_Help
        '
        Me.Menu_Help.Name = "Menu_Help"
        Me.Menu_Help.Size = New System.Drawing.Size(225, 22)
        Me.Menu_Help.Text = "Aide"
        '
        'Menu_NewVersion
        '
        Me.Menu_NewVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_NewVersionAuto, Me.Menu_NewVersionNow})
        Me.Menu_NewVersion.Name = "Menu_NewVersion"
        Me.Menu_NewVersion.Size = New System.Drawing.Size(225, 22)
        Me.Menu_NewVersion.Text = "Contrôle de nouvelle version"
        '
        'Menu_NewVersionAuto
        '
        Me.Menu_NewVersionAuto.Name = "Menu_NewVersionAuto"
        Me.Menu_NewVersionAuto.Size = New System.Drawing.Size(213, 22)
        Me.Menu_NewVersionAuto.Text = "Automatique à l'ouverture"
        '
        'Menu_NewVersionNow
        '
        Me.Menu_NewVersionNow.Name = "Menu_NewVersionNow"
        Me.Menu_NewVersionNow.Size = New System.Drawing.Size(213, 22)
        Me.Menu_NewVersionNow.Text = "Vérifier maintenant"
        '
        'Menu_About
        '
        Me.Menu_About.Name = "Menu_About"
        Me.Menu_About.Size = New System.Drawing.Size(225, 22)
        Me.Menu_About.Text = "A propos de..."
        '
        'Chk_DessinAvecCotation
        '
        Me.Chk_DessinAvecCotation.AutoSize = True
        Me.Chk_DessinAvecCotation.Checked = True
        Me.Chk_DessinAvecCotation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_DessinAvecCotation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_DessinAvecCotation.Location = New System.Drawing.Point(15, 23)
        Me.Chk_DessinAvecCotation.Name = "Chk_DessinAvecCotation"
        Me.Chk_DessinAvecCotation.Size = New System.Drawing.Size(65, 17)
        Me.Chk_DessinAvecCotation.TabIndex = 32
        Me.Chk_DessinAvecCotation.Text = "Cotation"
        Me.Chk_DessinAvecCotation.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(10, 398)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Unités Dimensions :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(57, 79)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 13)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "yO :"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(57, 102)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 13)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "zO :"
        '
        'Txt_yU
        '
        Me.Txt_yU.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_yU.Location = New System.Drawing.Point(89, 76)
        Me.Txt_yU.Name = "Txt_yU"
        Me.Txt_yU.Size = New System.Drawing.Size(51, 20)
        Me.Txt_yU.TabIndex = 39
        Me.Txt_yU.Text = "0"
        Me.Txt_yU.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Txt_zU
        '
        Me.Txt_zU.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_zU.Location = New System.Drawing.Point(89, 99)
        Me.Txt_zU.Name = "Txt_zU"
        Me.Txt_zU.Size = New System.Drawing.Size(51, 20)
        Me.Txt_zU.TabIndex = 40
        Me.Txt_zU.TabStop = False
        Me.Txt_zU.Text = "0"
        Me.Txt_zU.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(57, 125)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(26, 13)
        Me.Label13.TabIndex = 41
        Me.Label13.Text = "a   :"
        '
        'Txt_AlphaU
        '
        Me.Txt_AlphaU.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_AlphaU.Location = New System.Drawing.Point(89, 122)
        Me.Txt_AlphaU.Name = "Txt_AlphaU"
        Me.Txt_AlphaU.Size = New System.Drawing.Size(51, 20)
        Me.Txt_AlphaU.TabIndex = 42
        Me.Txt_AlphaU.Text = "0"
        Me.Txt_AlphaU.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Grp_Infos
        '
        Me.Grp_Infos.Controls.Add(Me.CheckBox1)
        Me.Grp_Infos.Controls.Add(Me.Button6)
        Me.Grp_Infos.Controls.Add(Me.Button8)
        Me.Grp_Infos.Controls.Add(Me.Chk_CentresGS)
        Me.Grp_Infos.Controls.Add(Me.Chk_ReperePrincipal)
        Me.Grp_Infos.Controls.Add(Me.Chk_ANP)
        Me.Grp_Infos.Controls.Add(Me.Chk_RepereUtilisateur)
        Me.Grp_Infos.Controls.Add(Me.Chk_RepereInitial)
        Me.Grp_Infos.Controls.Add(Me.Chk_DessinAvecCotation)
        Me.Grp_Infos.Controls.Add(Me.CHk_DrawTriangles)
        Me.Grp_Infos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grp_Infos.Location = New System.Drawing.Point(404, 477)
        Me.Grp_Infos.Name = "Grp_Infos"
        Me.Grp_Infos.Size = New System.Drawing.Size(193, 197)
        Me.Grp_Infos.TabIndex = 43
        Me.Grp_Infos.TabStop = False
        Me.Grp_Infos.Text = "Affichage"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(15, 111)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(136, 17)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Afficher l'aire sectorielle"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.Location = New System.Drawing.Point(173, -1)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(20, 19)
        Me.Button6.TabIndex = 35
        Me.Button6.Text = "?"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(153, -1)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(20, 19)
        Me.Button8.TabIndex = 36
        Me.Button8.Text = "?"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Chk_CentresGS
        '
        Me.Chk_CentresGS.AutoSize = True
        Me.Chk_CentresGS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_CentresGS.Location = New System.Drawing.Point(15, 147)
        Me.Chk_CentresGS.Name = "Chk_CentresGS"
        Me.Chk_CentresGS.Size = New System.Drawing.Size(139, 17)
        Me.Chk_CentresGS.TabIndex = 34
        Me.Chk_CentresGS.Text = "Centre de cisaillement S"
        Me.Chk_CentresGS.UseVisualStyleBackColor = True
        '
        'Chk_ReperePrincipal
        '
        Me.Chk_ReperePrincipal.AutoSize = True
        Me.Chk_ReperePrincipal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_ReperePrincipal.Location = New System.Drawing.Point(15, 126)
        Me.Chk_ReperePrincipal.Name = "Chk_ReperePrincipal"
        Me.Chk_ReperePrincipal.Size = New System.Drawing.Size(134, 17)
        Me.Chk_ReperePrincipal.TabIndex = 33
        Me.Chk_ReperePrincipal.Text = "Repère principal (YGZ)"
        Me.Chk_ReperePrincipal.UseVisualStyleBackColor = True
        '
        'Chk_ANP
        '
        Me.Chk_ANP.AutoSize = True
        Me.Chk_ANP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_ANP.Location = New System.Drawing.Point(15, 168)
        Me.Chk_ANP.Name = "Chk_ANP"
        Me.Chk_ANP.Size = New System.Drawing.Size(168, 17)
        Me.Chk_ANP.TabIndex = 2
        Me.Chk_ANP.Text = "Axes neutres plastiques (ANP)"
        Me.Chk_ANP.UseVisualStyleBackColor = True
        '
        'Chk_RepereUtilisateur
        '
        Me.Chk_RepereUtilisateur.AutoSize = True
        Me.Chk_RepereUtilisateur.Checked = True
        Me.Chk_RepereUtilisateur.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_RepereUtilisateur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_RepereUtilisateur.Location = New System.Drawing.Point(15, 65)
        Me.Chk_RepereUtilisateur.Name = "Chk_RepereUtilisateur"
        Me.Chk_RepereUtilisateur.Size = New System.Drawing.Size(137, 17)
        Me.Chk_RepereUtilisateur.TabIndex = 1
        Me.Chk_RepereUtilisateur.Text = "Repère Utilisateur (yOz)"
        Me.Chk_RepereUtilisateur.UseVisualStyleBackColor = True
        '
        'Chk_RepereInitial
        '
        Me.Chk_RepereInitial.AutoSize = True
        Me.Chk_RepereInitial.Checked = True
        Me.Chk_RepereInitial.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_RepereInitial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_RepereInitial.Location = New System.Drawing.Point(15, 44)
        Me.Chk_RepereInitial.Name = "Chk_RepereInitial"
        Me.Chk_RepereInitial.Size = New System.Drawing.Size(113, 17)
        Me.Chk_RepereInitial.TabIndex = 0
        Me.Chk_RepereInitial.Text = "Repère initial (yiIzi)"
        Me.Chk_RepereInitial.UseVisualStyleBackColor = True
        '
        'Grp_ParamCalcul
        '
        Me.Grp_ParamCalcul.Controls.Add(Me.Button7)
        Me.Grp_ParamCalcul.Controls.Add(Me.Lbl_ReduceBand)
        Me.Grp_ParamCalcul.Controls.Add(Me.Lbl_NbNoeudsElem)
        Me.Grp_ParamCalcul.Controls.Add(Me.Label17)
        Me.Grp_ParamCalcul.Controls.Add(Me.Lbl_UnitzU)
        Me.Grp_ParamCalcul.Controls.Add(Me.Lbl_UnityU)
        Me.Grp_ParamCalcul.Controls.Add(Me.Label14)
        Me.Grp_ParamCalcul.Controls.Add(Me.Lst_NbTriUser)
        Me.Grp_ParamCalcul.Controls.Add(Me.Label2)
        Me.Grp_ParamCalcul.Controls.Add(Me.Label1)
        Me.Grp_ParamCalcul.Controls.Add(Me.Label11)
        Me.Grp_ParamCalcul.Controls.Add(Me.Txt_AlphaU)
        Me.Grp_ParamCalcul.Controls.Add(Me.Txt_yU)
        Me.Grp_ParamCalcul.Controls.Add(Me.Label13)
        Me.Grp_ParamCalcul.Controls.Add(Me.Label12)
        Me.Grp_ParamCalcul.Controls.Add(Me.Txt_zU)
        Me.Grp_ParamCalcul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grp_ParamCalcul.Location = New System.Drawing.Point(601, 477)
        Me.Grp_ParamCalcul.Name = "Grp_ParamCalcul"
        Me.Grp_ParamCalcul.Size = New System.Drawing.Size(193, 197)
        Me.Grp_ParamCalcul.TabIndex = 44
        Me.Grp_ParamCalcul.TabStop = False
        Me.Grp_ParamCalcul.Text = "Paramètres de calcul"
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(173, -1)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(20, 19)
        Me.Button7.TabIndex = 49
        Me.Button7.Text = "?"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Lbl_ReduceBand
        '
        Me.Lbl_ReduceBand.AutoSize = True
        Me.Lbl_ReduceBand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_ReduceBand.Location = New System.Drawing.Point(8, 170)
        Me.Lbl_ReduceBand.Name = "Lbl_ReduceBand"
        Me.Lbl_ReduceBand.Size = New System.Drawing.Size(154, 13)
        Me.Lbl_ReduceBand.TabIndex = 48
        Me.Lbl_ReduceBand.Text = "Réduction de largeur de bande"
        '
        'Lbl_NbNoeudsElem
        '
        Me.Lbl_NbNoeudsElem.AutoSize = True
        Me.Lbl_NbNoeudsElem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_NbNoeudsElem.Location = New System.Drawing.Point(8, 151)
        Me.Lbl_NbNoeudsElem.Name = "Lbl_NbNoeudsElem"
        Me.Lbl_NbNoeudsElem.Size = New System.Drawing.Size(148, 13)
        Me.Lbl_NbNoeudsElem.TabIndex = 47
        Me.Lbl_NbNoeudsElem.Text = "Eléments triangles à 6 noeuds"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(143, 125)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(11, 13)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "°"
        '
        'Lbl_UnitzU
        '
        Me.Lbl_UnitzU.AutoSize = True
        Me.Lbl_UnitzU.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_UnitzU.Location = New System.Drawing.Point(143, 102)
        Me.Lbl_UnitzU.Name = "Lbl_UnitzU"
        Me.Lbl_UnitzU.Size = New System.Drawing.Size(21, 13)
        Me.Lbl_UnitzU.TabIndex = 45
        Me.Lbl_UnitzU.Text = "cm"
        '
        'Lbl_UnityU
        '
        Me.Lbl_UnityU.AutoSize = True
        Me.Lbl_UnityU.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_UnityU.Location = New System.Drawing.Point(143, 79)
        Me.Lbl_UnityU.Name = "Lbl_UnityU"
        Me.Lbl_UnityU.Size = New System.Drawing.Size(21, 13)
        Me.Lbl_UnityU.TabIndex = 44
        Me.Lbl_UnityU.Text = "cm"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(6, 58)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(167, 13)
        Me.Label14.TabIndex = 43
        Me.Label14.Text = "Repère Utilisateur (yOz)  /  (yiIzi)  :"
        '
        'img_Expert
        '
        Me.img_Expert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.img_Expert.Image = CType(resources.GetObject("img_Expert.Image"), System.Drawing.Image)
        Me.img_Expert.Location = New System.Drawing.Point(1251, 648)
        Me.img_Expert.Name = "img_Expert"
        Me.img_Expert.Size = New System.Drawing.Size(25, 26)
        Me.img_Expert.TabIndex = 64
        Me.img_Expert.TabStop = False
        '
        'Cdr_SectionParametree
        '
        Me.Cdr_SectionParametree.Controls.Add(Me.Btn_Help_Section)
        Me.Cdr_SectionParametree.Controls.Add(Me.Btn_OKDimensions)
        Me.Cdr_SectionParametree.Controls.Add(Me.Grid_Dimensions)
        Me.Cdr_SectionParametree.Controls.Add(Me.Grid_Sections)
        Me.Cdr_SectionParametree.Controls.Add(Me.Img_ParamSection)
        Me.Cdr_SectionParametree.Controls.Add(Me.Lst_DataUnits)
        Me.Cdr_SectionParametree.Controls.Add(Me.Label6)
        Me.Cdr_SectionParametree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cdr_SectionParametree.Location = New System.Drawing.Point(12, 36)
        Me.Cdr_SectionParametree.Name = "Cdr_SectionParametree"
        Me.Cdr_SectionParametree.Size = New System.Drawing.Size(375, 430)
        Me.Cdr_SectionParametree.TabIndex = 47
        Me.Cdr_SectionParametree.TabStop = False
        Me.Cdr_SectionParametree.Text = "Section Paramétrée"
        '
        'Btn_Help_Section
        '
        Me.Btn_Help_Section.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help_Section.Location = New System.Drawing.Point(356, -1)
        Me.Btn_Help_Section.Name = "Btn_Help_Section"
        Me.Btn_Help_Section.Size = New System.Drawing.Size(20, 19)
        Me.Btn_Help_Section.TabIndex = 28
        Me.Btn_Help_Section.Text = "?"
        Me.Btn_Help_Section.UseVisualStyleBackColor = True
        '
        'Img_ParamSection
        '
        Me.Img_ParamSection.BackColor = System.Drawing.Color.White
        Me.Img_ParamSection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Img_ParamSection.Location = New System.Drawing.Point(12, 153)
        Me.Img_ParamSection.Name = "Img_ParamSection"
        Me.Img_ParamSection.Size = New System.Drawing.Size(185, 229)
        Me.Img_ParamSection.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Img_ParamSection.TabIndex = 24
        Me.Img_ParamSection.TabStop = False
        '
        'Frame_DessinSection
        '
        Me.Frame_DessinSection.Controls.Add(Me.Btn_Help_Dessin)
        Me.Frame_DessinSection.Controls.Add(Me.Img_Plot)
        Me.Frame_DessinSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame_DessinSection.Location = New System.Drawing.Point(404, 36)
        Me.Frame_DessinSection.Name = "Frame_DessinSection"
        Me.Frame_DessinSection.Size = New System.Drawing.Size(390, 430)
        Me.Frame_DessinSection.TabIndex = 48
        Me.Frame_DessinSection.TabStop = False
        Me.Frame_DessinSection.Text = "Dessin de la section"
        '
        'Btn_Help_Dessin
        '
        Me.Btn_Help_Dessin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help_Dessin.Location = New System.Drawing.Point(371, -1)
        Me.Btn_Help_Dessin.Name = "Btn_Help_Dessin"
        Me.Btn_Help_Dessin.Size = New System.Drawing.Size(20, 19)
        Me.Btn_Help_Dessin.TabIndex = 2
        Me.Btn_Help_Dessin.Text = "?"
        Me.Btn_Help_Dessin.UseVisualStyleBackColor = True
        '
        'Img_Plot
        '
        Me.Img_Plot.BackColor = System.Drawing.Color.White
        Me.Img_Plot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Img_Plot.Location = New System.Drawing.Point(11, 19)
        Me.Img_Plot.Name = "Img_Plot"
        Me.Img_Plot.Size = New System.Drawing.Size(368, 401)
        Me.Img_Plot.TabIndex = 1
        Me.Img_Plot.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Btn_Help_Contour)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Btn_FichierContour)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(12, 477)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(376, 61)
        Me.GroupBox3.TabIndex = 49
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Section Fichier Contour"
        '
        'Btn_Help_Contour
        '
        Me.Btn_Help_Contour.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help_Contour.Location = New System.Drawing.Point(357, -1)
        Me.Btn_Help_Contour.Name = "Btn_Help_Contour"
        Me.Btn_Help_Contour.Size = New System.Drawing.Size(20, 19)
        Me.Btn_Help_Contour.TabIndex = 29
        Me.Btn_Help_Contour.Text = "?"
        Me.Btn_Help_Contour.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(247, 18)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Chargement d'un Fichier Contour"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Btn_FichierContour
        '
        Me.Btn_FichierContour.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_FichierContour.Location = New System.Drawing.Point(264, 22)
        Me.Btn_FichierContour.Name = "Btn_FichierContour"
        Me.Btn_FichierContour.Size = New System.Drawing.Size(96, 26)
        Me.Btn_FichierContour.TabIndex = 0
        Me.Btn_FichierContour.Text = "Fichier Contour"
        Me.Btn_FichierContour.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Btn_Help_Chemin)
        Me.GroupBox4.Controls.Add(Me.Button1)
        Me.GroupBox4.Controls.Add(Me.Btn_ContourChemin)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(12, 544)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(375, 61)
        Me.GroupBox4.TabIndex = 50
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Section Contour Chemin"
        '
        'Btn_Help_Chemin
        '
        Me.Btn_Help_Chemin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help_Chemin.Location = New System.Drawing.Point(355, 0)
        Me.Btn_Help_Chemin.Name = "Btn_Help_Chemin"
        Me.Btn_Help_Chemin.Size = New System.Drawing.Size(20, 19)
        Me.Btn_Help_Chemin.TabIndex = 30
        Me.Btn_Help_Chemin.Text = "?"
        Me.Btn_Help_Chemin.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(264, 21)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 26)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Contour Chemin"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Btn_ContourChemin
        '
        Me.Btn_ContourChemin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_ContourChemin.Location = New System.Drawing.Point(5, 25)
        Me.Btn_ContourChemin.Name = "Btn_ContourChemin"
        Me.Btn_ContourChemin.Size = New System.Drawing.Size(269, 18)
        Me.Btn_ContourChemin.TabIndex = 2
        Me.Btn_ContourChemin.Text = "Création/chargement/édition d'un Contour Chemin"
        Me.Btn_ContourChemin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Btn_Help_Properties
        '
        Me.Btn_Help_Properties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Help_Properties.Location = New System.Drawing.Point(1256, 32)
        Me.Btn_Help_Properties.Name = "Btn_Help_Properties"
        Me.Btn_Help_Properties.Size = New System.Drawing.Size(20, 19)
        Me.Btn_Help_Properties.TabIndex = 51
        Me.Btn_Help_Properties.Text = "?"
        Me.Btn_Help_Properties.UseVisualStyleBackColor = True
        '
        'Lbl_ForFrmMainAutoSize
        '
        Me.Lbl_ForFrmMainAutoSize.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Lbl_ForFrmMainAutoSize.Location = New System.Drawing.Point(1071, 36)
        Me.Lbl_ForFrmMainAutoSize.Name = "Lbl_ForFrmMainAutoSize"
        Me.Lbl_ForFrmMainAutoSize.Size = New System.Drawing.Size(5, 11)
        Me.Lbl_ForFrmMainAutoSize.TabIndex = 65
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'Lbl_InfoTri
        '
        Me.Lbl_InfoTri.AutoSize = True
        Me.Lbl_InfoTri.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_InfoTri.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_InfoTri.Location = New System.Drawing.Point(1017, 9)
        Me.Lbl_InfoTri.Name = "Lbl_InfoTri"
        Me.Lbl_InfoTri.Size = New System.Drawing.Size(59, 15)
        Me.Lbl_InfoTri.TabIndex = 66
        Me.Lbl_InfoTri.Text = "Lbl_InfoTri"
        Me.Lbl_InfoTri.Visible = False
        '
        'Frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1287, 685)
        Me.Controls.Add(Me.Lbl_InfoTri)
        Me.Controls.Add(Me.img_Expert)
        Me.Controls.Add(Me.Lbl_ForFrmMainAutoSize)
        Me.Controls.Add(Me.Btn_Help_Properties)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Frame_DessinSection)
        Me.Controls.Add(Me.Cdr_SectionParametree)
        Me.Controls.Add(Me.Grp_ParamCalcul)
        Me.Controls.Add(Me.Grp_Infos)
        Me.Controls.Add(Me.Lbl4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Grid_Properties)
        Me.Controls.Add(Me.Btn_InitProperties)
        Me.Controls.Add(Me.Btn_CalculateProperties)
        Me.Controls.Add(Me.BarreDeMenus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.BarreDeMenus
        Me.MaximizeBox = False
        Me.Name = "Frm_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.Grid_Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grid_Dimensions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grid_Sections, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BarreDeMenus.ResumeLayout(False)
        Me.BarreDeMenus.PerformLayout()
        Me.Grp_Infos.ResumeLayout(False)
        Me.Grp_Infos.PerformLayout()
        Me.Grp_ParamCalcul.ResumeLayout(False)
        Me.Grp_ParamCalcul.PerformLayout()
        CType(Me.img_Expert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Cdr_SectionParametree.ResumeLayout(False)
        Me.Cdr_SectionParametree.PerformLayout()
        CType(Me.Img_ParamSection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame_DessinSection.ResumeLayout(False)
        CType(Me.Img_Plot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
