Partial Class Form_banca_usura
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle62 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle70 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle73 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle74 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle75 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle71 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle72 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_banca_usura))
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.soglie_modificate_Label = New System.Windows.Forms.Label
        Me.soglie_modificate_CheckBox = New System.Windows.Forms.CheckBox
        Me.rettifiche_coerenti_Label = New System.Windows.Forms.Label
        Me.Label_rettifica = New System.Windows.Forms.Label
        Me.rettifica_ricalcolo_Button = New System.Windows.Forms.Button
        Me.rettifiche_coerenti_CheckBox = New System.Windows.Forms.CheckBox
        Me.rettifica_reset_Button = New System.Windows.Forms.Button
        Me.rettifica_diretta_Button = New System.Windows.Forms.Button
        Me.rettifica_competenze_Label = New System.Windows.Forms.Label
        Me.rettifica_competenze_ComboBox = New System.Windows.Forms.ComboBox
        Me.formula_rettifiche_Label = New System.Windows.Forms.Label
        Me.formula_rettifiche_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.caricamento_competenze_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.caricamento_numeri_ComboBox = New System.Windows.Forms.ComboBox
        Me.stampa_Button = New System.Windows.Forms.Button
        Me.Label35 = New System.Windows.Forms.Label
        Me.conto_usura_ComboBox = New System.Windows.Forms.ComboBox
        Me.NomeConto_Label = New System.Windows.Forms.Label
        Me.IDconto_Label = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.data_conto_Label = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Salva_Button = New System.Windows.Forms.Button
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.usura1int_TabPage = New System.Windows.Forms.TabPage
        Me.usura1int_DataGrid = New System.Windows.Forms.DataGridView
        Me.dummy_Button = New System.Windows.Forms.Button
        Me.usura1one_TabPage = New System.Windows.Forms.TabPage
        Me.usura1one_DataGrid = New System.Windows.Forms.DataGridView
        Me.usura2_TabPage = New System.Windows.Forms.TabPage
        Me.usura2_DataGrid = New System.Windows.Forms.DataGridView
        Me.usura3_TabPage = New System.Windows.Forms.TabPage
        Me.usura3_DataGrid = New System.Windows.Forms.DataGridView
        Me.usura4_TabPage = New System.Windows.Forms.TabPage
        Me.usura4_DataGrid = New System.Windows.Forms.DataGridView
        Me.usura5_TabPage = New System.Windows.Forms.TabPage
        Me.usura5_DataGrid = New System.Windows.Forms.DataGridView
        Me.usura6_TabPage = New System.Windows.Forms.TabPage
        Me.usura6_DataGrid = New System.Windows.Forms.DataGridView
        Me.usura7_TabPage = New System.Windows.Forms.TabPage
        Me.usura7_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.usura1int_TabPage.SuspendLayout()
        CType(Me.usura1int_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.usura1one_TabPage.SuspendLayout()
        CType(Me.usura1one_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.usura2_TabPage.SuspendLayout()
        CType(Me.usura2_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.usura3_TabPage.SuspendLayout()
        CType(Me.usura3_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.usura4_TabPage.SuspendLayout()
        CType(Me.usura4_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.usura5_TabPage.SuspendLayout()
        CType(Me.usura5_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.usura6_TabPage.SuspendLayout()
        CType(Me.usura6_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.usura7_TabPage.SuspendLayout()
        CType(Me.usura7_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer5
        '
        Me.SplitContainer5.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.BackgroundImage = My.Resources.Resources.banner
        Me.SplitContainer5.Panel1.Controls.Add(Me.soglie_modificate_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.soglie_modificate_CheckBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.rettifiche_coerenti_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label_rettifica)
        Me.SplitContainer5.Panel1.Controls.Add(Me.rettifica_ricalcolo_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.rettifiche_coerenti_CheckBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.rettifica_reset_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.rettifica_diretta_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.rettifica_competenze_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.rettifica_competenze_ComboBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.formula_rettifiche_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.formula_rettifiche_ComboBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer5.Panel1.Controls.Add(Me.caricamento_competenze_ComboBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer5.Panel1.Controls.Add(Me.caricamento_numeri_ComboBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.stampa_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label35)
        Me.SplitContainer5.Panel1.Controls.Add(Me.conto_usura_ComboBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.NomeConto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.IDconto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label17)
        Me.SplitContainer5.Panel1.Controls.Add(Me.data_conto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label15)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Salva_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Button_OK)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer5.Panel2.Controls.Add(Me.TabControl)
        Me.SplitContainer5.Size = New System.Drawing.Size(1060, 747)
        Me.SplitContainer5.SplitterDistance = 118
        Me.SplitContainer5.TabIndex = 54
        '
        'soglie_modificate_Label
        '
        Me.soglie_modificate_Label.AutoSize = True
        Me.soglie_modificate_Label.BackColor = System.Drawing.Color.Transparent
        Me.soglie_modificate_Label.ForeColor = System.Drawing.Color.White
        Me.soglie_modificate_Label.Location = New System.Drawing.Point(380, 10)
        Me.soglie_modificate_Label.Name = "soglie_modificate_Label"
        Me.soglie_modificate_Label.Size = New System.Drawing.Size(174, 13)
        Me.soglie_modificate_Label.TabIndex = 143
        Me.soglie_modificate_Label.Text = "Accordato e soglie da tabelle iniziali"
        Me.soglie_modificate_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'soglie_modificate_CheckBox
        '
        Me.soglie_modificate_CheckBox.AutoSize = True
        Me.soglie_modificate_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.soglie_modificate_CheckBox.Enabled = False
        Me.soglie_modificate_CheckBox.ForeColor = System.Drawing.Color.White
        Me.soglie_modificate_CheckBox.Location = New System.Drawing.Point(560, 11)
        Me.soglie_modificate_CheckBox.Name = "soglie_modificate_CheckBox"
        Me.soglie_modificate_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.soglie_modificate_CheckBox.Size = New System.Drawing.Size(15, 14)
        Me.soglie_modificate_CheckBox.TabIndex = 142
        Me.soglie_modificate_CheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.soglie_modificate_CheckBox.UseVisualStyleBackColor = False
        '
        'rettifiche_coerenti_Label
        '
        Me.rettifiche_coerenti_Label.AutoSize = True
        Me.rettifiche_coerenti_Label.BackColor = System.Drawing.Color.Transparent
        Me.rettifiche_coerenti_Label.ForeColor = System.Drawing.Color.White
        Me.rettifiche_coerenti_Label.Location = New System.Drawing.Point(732, 10)
        Me.rettifiche_coerenti_Label.Name = "rettifiche_coerenti_Label"
        Me.rettifiche_coerenti_Label.Size = New System.Drawing.Size(147, 13)
        Me.rettifiche_coerenti_Label.TabIndex = 141
        Me.rettifiche_coerenti_Label.Text = "Rettifiche ricalcolo aggiornate"
        Me.rettifiche_coerenti_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_rettifica
        '
        Me.Label_rettifica.AutoSize = True
        Me.Label_rettifica.BackColor = System.Drawing.Color.Transparent
        Me.Label_rettifica.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_rettifica.ForeColor = System.Drawing.Color.White
        Me.Label_rettifica.Location = New System.Drawing.Point(13, 97)
        Me.Label_rettifica.Name = "Label_rettifica"
        Me.Label_rettifica.Size = New System.Drawing.Size(191, 13)
        Me.Label_rettifica.TabIndex = 136
        Me.Label_rettifica.Text = "Rettifica trimestre 30/06/2000..."
        Me.Label_rettifica.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label_rettifica.Visible = False
        '
        'rettifica_ricalcolo_Button
        '
        Me.rettifica_ricalcolo_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.rettifica_ricalcolo_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rettifica_ricalcolo_Button.Location = New System.Drawing.Point(605, 89)
        Me.rettifica_ricalcolo_Button.Name = "rettifica_ricalcolo_Button"
        Me.rettifica_ricalcolo_Button.Size = New System.Drawing.Size(99, 23)
        Me.rettifica_ricalcolo_Button.TabIndex = 140
        Me.rettifica_ricalcolo_Button.Text = "Rettifica ricalcolo"
        Me.rettifica_ricalcolo_Button.UseVisualStyleBackColor = False
        Me.rettifica_ricalcolo_Button.Visible = False
        '
        'rettifiche_coerenti_CheckBox
        '
        Me.rettifiche_coerenti_CheckBox.AutoSize = True
        Me.rettifiche_coerenti_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.rettifiche_coerenti_CheckBox.Enabled = False
        Me.rettifiche_coerenti_CheckBox.ForeColor = System.Drawing.Color.White
        Me.rettifiche_coerenti_CheckBox.Location = New System.Drawing.Point(882, 11)
        Me.rettifiche_coerenti_CheckBox.Name = "rettifiche_coerenti_CheckBox"
        Me.rettifiche_coerenti_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.rettifiche_coerenti_CheckBox.Size = New System.Drawing.Size(15, 14)
        Me.rettifiche_coerenti_CheckBox.TabIndex = 139
        Me.rettifiche_coerenti_CheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rettifiche_coerenti_CheckBox.UseVisualStyleBackColor = False
        '
        'rettifica_reset_Button
        '
        Me.rettifica_reset_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.rettifica_reset_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rettifica_reset_Button.Location = New System.Drawing.Point(605, 54)
        Me.rettifica_reset_Button.Name = "rettifica_reset_Button"
        Me.rettifica_reset_Button.Size = New System.Drawing.Size(99, 23)
        Me.rettifica_reset_Button.TabIndex = 138
        Me.rettifica_reset_Button.Text = "Azzera rettifiche"
        Me.rettifica_reset_Button.UseVisualStyleBackColor = False
        '
        'rettifica_diretta_Button
        '
        Me.rettifica_diretta_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.rettifica_diretta_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rettifica_diretta_Button.Location = New System.Drawing.Point(605, 19)
        Me.rettifica_diretta_Button.Name = "rettifica_diretta_Button"
        Me.rettifica_diretta_Button.Size = New System.Drawing.Size(99, 23)
        Me.rettifica_diretta_Button.TabIndex = 137
        Me.rettifica_diretta_Button.Text = "Stima debordi"
        Me.rettifica_diretta_Button.UseVisualStyleBackColor = False
        '
        'rettifica_competenze_Label
        '
        Me.rettifica_competenze_Label.AutoSize = True
        Me.rettifica_competenze_Label.BackColor = System.Drawing.Color.Transparent
        Me.rettifica_competenze_Label.ForeColor = System.Drawing.Color.White
        Me.rettifica_competenze_Label.Location = New System.Drawing.Point(732, 75)
        Me.rettifica_competenze_Label.Name = "rettifica_competenze_Label"
        Me.rettifica_competenze_Label.Size = New System.Drawing.Size(189, 13)
        Me.rettifica_competenze_Label.TabIndex = 135
        Me.rettifica_competenze_Label.Text = "Criterio generale riduzione competenze"
        Me.rettifica_competenze_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rettifica_competenze_ComboBox
        '
        Me.rettifica_competenze_ComboBox.BackColor = System.Drawing.Color.White
        Me.rettifica_competenze_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.rettifica_competenze_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.rettifica_competenze_ComboBox.FormattingEnabled = True
        Me.rettifica_competenze_ComboBox.Location = New System.Drawing.Point(734, 90)
        Me.rettifica_competenze_ComboBox.Name = "rettifica_competenze_ComboBox"
        Me.rettifica_competenze_ComboBox.Size = New System.Drawing.Size(193, 21)
        Me.rettifica_competenze_ComboBox.TabIndex = 134
        '
        'formula_rettifiche_Label
        '
        Me.formula_rettifiche_Label.AutoSize = True
        Me.formula_rettifiche_Label.BackColor = System.Drawing.Color.Transparent
        Me.formula_rettifiche_Label.ForeColor = System.Drawing.Color.White
        Me.formula_rettifiche_Label.Location = New System.Drawing.Point(732, 34)
        Me.formula_rettifiche_Label.Name = "formula_rettifiche_Label"
        Me.formula_rettifiche_Label.Size = New System.Drawing.Size(166, 13)
        Me.formula_rettifiche_Label.TabIndex = 133
        Me.formula_rettifiche_Label.Text = "Formula per verifica rispetto soglia"
        Me.formula_rettifiche_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'formula_rettifiche_ComboBox
        '
        Me.formula_rettifiche_ComboBox.BackColor = System.Drawing.Color.White
        Me.formula_rettifiche_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.formula_rettifiche_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.formula_rettifiche_ComboBox.FormattingEnabled = True
        Me.formula_rettifiche_ComboBox.Location = New System.Drawing.Point(734, 49)
        Me.formula_rettifiche_ComboBox.Name = "formula_rettifiche_ComboBox"
        Me.formula_rettifiche_ComboBox.Size = New System.Drawing.Size(193, 21)
        Me.formula_rettifiche_ComboBox.TabIndex = 132
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(380, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 13)
        Me.Label2.TabIndex = 131
        Me.Label2.Text = "Origine interessi, CMS e spese"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'caricamento_competenze_ComboBox
        '
        Me.caricamento_competenze_ComboBox.BackColor = System.Drawing.Color.White
        Me.caricamento_competenze_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.caricamento_competenze_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.caricamento_competenze_ComboBox.FormattingEnabled = True
        Me.caricamento_competenze_ComboBox.Location = New System.Drawing.Point(382, 90)
        Me.caricamento_competenze_ComboBox.Name = "caricamento_competenze_ComboBox"
        Me.caricamento_competenze_ComboBox.Size = New System.Drawing.Size(193, 21)
        Me.caricamento_competenze_ComboBox.TabIndex = 130
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(380, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 13)
        Me.Label1.TabIndex = 129
        Me.Label1.Text = "Origine numeri debitori e max scoperto"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'caricamento_numeri_ComboBox
        '
        Me.caricamento_numeri_ComboBox.BackColor = System.Drawing.Color.White
        Me.caricamento_numeri_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.caricamento_numeri_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.caricamento_numeri_ComboBox.FormattingEnabled = True
        Me.caricamento_numeri_ComboBox.Location = New System.Drawing.Point(382, 49)
        Me.caricamento_numeri_ComboBox.Name = "caricamento_numeri_ComboBox"
        Me.caricamento_numeri_ComboBox.Size = New System.Drawing.Size(193, 21)
        Me.caricamento_numeri_ComboBox.TabIndex = 128
        '
        'stampa_Button
        '
        Me.stampa_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.stampa_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.stampa_Button.Location = New System.Drawing.Point(956, 19)
        Me.stampa_Button.Name = "stampa_Button"
        Me.stampa_Button.Size = New System.Drawing.Size(86, 23)
        Me.stampa_Button.TabIndex = 127
        Me.stampa_Button.Text = "Stampa"
        Me.stampa_Button.UseVisualStyleBackColor = False
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.ForeColor = System.Drawing.Color.White
        Me.Label35.Location = New System.Drawing.Point(205, 34)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(141, 13)
        Me.Label35.TabIndex = 113
        Me.Label35.Text = "Tipologia generale del conto"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'conto_usura_ComboBox
        '
        Me.conto_usura_ComboBox.BackColor = System.Drawing.Color.White
        Me.conto_usura_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.conto_usura_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.conto_usura_ComboBox.FormattingEnabled = True
        Me.conto_usura_ComboBox.Location = New System.Drawing.Point(209, 49)
        Me.conto_usura_ComboBox.Name = "conto_usura_ComboBox"
        Me.conto_usura_ComboBox.Size = New System.Drawing.Size(140, 21)
        Me.conto_usura_ComboBox.TabIndex = 112
        '
        'NomeConto_Label
        '
        Me.NomeConto_Label.BackColor = System.Drawing.Color.Transparent
        Me.NomeConto_Label.ForeColor = System.Drawing.Color.White
        Me.NomeConto_Label.Location = New System.Drawing.Point(86, 6)
        Me.NomeConto_Label.Name = "NomeConto_Label"
        Me.NomeConto_Label.Size = New System.Drawing.Size(292, 21)
        Me.NomeConto_Label.TabIndex = 111
        Me.NomeConto_Label.Text = "<non assegnato>"
        Me.NomeConto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.NomeConto_Label.UseCompatibleTextRendering = True
        '
        'IDconto_Label
        '
        Me.IDconto_Label.BackColor = System.Drawing.Color.Transparent
        Me.IDconto_Label.ForeColor = System.Drawing.Color.White
        Me.IDconto_Label.Location = New System.Drawing.Point(65, 34)
        Me.IDconto_Label.Name = "IDconto_Label"
        Me.IDconto_Label.Size = New System.Drawing.Size(96, 15)
        Me.IDconto_Label.TabIndex = 110
        Me.IDconto_Label.Text = "AAABCCDDEEFF"
        Me.IDconto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(13, 35)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(51, 13)
        Me.Label17.TabIndex = 109
        Me.Label17.Text = "ID conto:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'data_conto_Label
        '
        Me.data_conto_Label.BackColor = System.Drawing.Color.Transparent
        Me.data_conto_Label.ForeColor = System.Drawing.Color.White
        Me.data_conto_Label.Location = New System.Drawing.Point(96, 59)
        Me.data_conto_Label.Name = "data_conto_Label"
        Me.data_conto_Label.Size = New System.Drawing.Size(71, 15)
        Me.data_conto_Label.TabIndex = 108
        Me.data_conto_Label.Text = "01/01/2000"
        Me.data_conto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(13, 59)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 107
        Me.Label15.Text = "Data creazione:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(13, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 106
        Me.Label14.Text = "Nome conto:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Salva_Button
        '
        Me.Salva_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Salva_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salva_Button.Location = New System.Drawing.Point(956, 54)
        Me.Salva_Button.Name = "Salva_Button"
        Me.Salva_Button.Size = New System.Drawing.Size(86, 23)
        Me.Salva_Button.TabIndex = 105
        Me.Salva_Button.Text = "Salva"
        Me.Salva_Button.UseVisualStyleBackColor = False
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.Location = New System.Drawing.Point(956, 89)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(86, 23)
        Me.Button_OK.TabIndex = 103
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = False
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.usura1int_TabPage)
        Me.TabControl.Controls.Add(Me.usura1one_TabPage)
        Me.TabControl.Controls.Add(Me.usura2_TabPage)
        Me.TabControl.Controls.Add(Me.usura3_TabPage)
        Me.TabControl.Controls.Add(Me.usura4_TabPage)
        Me.TabControl.Controls.Add(Me.usura5_TabPage)
        Me.TabControl.Controls.Add(Me.usura6_TabPage)
        Me.TabControl.Controls.Add(Me.usura7_TabPage)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.ItemSize = New System.Drawing.Size(209, 24)
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Multiline = True
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(1060, 625)
        Me.TabControl.TabIndex = 58
        '
        'usura1int_TabPage
        '
        Me.usura1int_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura1int_TabPage.Controls.Add(Me.usura1int_DataGrid)
        Me.usura1int_TabPage.Controls.Add(Me.dummy_Button)
        Me.usura1int_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura1int_TabPage.Name = "usura1int_TabPage"
        Me.usura1int_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura1int_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura1int_TabPage.TabIndex = 2
        Me.usura1int_TabPage.Text = "Banca d'Italia 2002 (CMS assimilate Interessi)"
        '
        'usura1int_DataGrid
        '
        Me.usura1int_DataGrid.AllowDrop = True
        Me.usura1int_DataGrid.AllowUserToResizeColumns = False
        Me.usura1int_DataGrid.AllowUserToResizeRows = False
        Me.usura1int_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura1int_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura1int_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura1int_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.usura1int_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle62.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle62.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle62.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle62.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle62.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle62.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle62.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura1int_DataGrid.DefaultCellStyle = DataGridViewCellStyle62
        Me.usura1int_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura1int_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura1int_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura1int_DataGrid.Name = "usura1int_DataGrid"
        Me.usura1int_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle70.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura1int_DataGrid.RowsDefaultCellStyle = DataGridViewCellStyle70
        Me.usura1int_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura1int_DataGrid.TabIndex = 37
        '
        'dummy_Button
        '
        Me.dummy_Button.Location = New System.Drawing.Point(715, 347)
        Me.dummy_Button.Name = "dummy_Button"
        Me.dummy_Button.Size = New System.Drawing.Size(91, 40)
        Me.dummy_Button.TabIndex = 39
        Me.dummy_Button.Text = "dummy_Button"
        Me.dummy_Button.UseVisualStyleBackColor = True
        '
        'usura1one_TabPage
        '
        Me.usura1one_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura1one_TabPage.Controls.Add(Me.usura1one_DataGrid)
        Me.usura1one_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura1one_TabPage.Name = "usura1one_TabPage"
        Me.usura1one_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura1one_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura1one_TabPage.TabIndex = 3
        Me.usura1one_TabPage.Text = "Banca d'Italia 2002 (CMS assimilate Oneri)"
        '
        'usura1one_DataGrid
        '
        Me.usura1one_DataGrid.AllowDrop = True
        Me.usura1one_DataGrid.AllowUserToResizeColumns = False
        Me.usura1one_DataGrid.AllowUserToResizeRows = False
        Me.usura1one_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura1one_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura1one_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle73.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle73.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle73.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle73.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle73.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle73.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle73.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura1one_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle73
        Me.usura1one_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle74.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle74.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle74.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle74.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle74.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle74.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle74.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura1one_DataGrid.DefaultCellStyle = DataGridViewCellStyle74
        Me.usura1one_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura1one_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura1one_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura1one_DataGrid.Name = "usura1one_DataGrid"
        Me.usura1one_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle75.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura1one_DataGrid.RowsDefaultCellStyle = DataGridViewCellStyle75
        Me.usura1one_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura1one_DataGrid.TabIndex = 38
        '
        'usura2_TabPage
        '
        Me.usura2_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura2_TabPage.Controls.Add(Me.usura2_DataGrid)
        Me.usura2_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura2_TabPage.Name = "usura2_TabPage"
        Me.usura2_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura2_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura2_TabPage.TabIndex = 0
        Me.usura2_TabPage.Text = "Circolare 12/2005"
        '
        'usura2_DataGrid
        '
        Me.usura2_DataGrid.AllowDrop = True
        Me.usura2_DataGrid.AllowUserToResizeColumns = False
        Me.usura2_DataGrid.AllowUserToResizeRows = False
        Me.usura2_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura2_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura2_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle71.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle71.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle71.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle71.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle71.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle71.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle71.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura2_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle71
        Me.usura2_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle72.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle72.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle72.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle72.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle72.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle72.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle72.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura2_DataGrid.DefaultCellStyle = DataGridViewCellStyle72
        Me.usura2_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura2_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura2_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura2_DataGrid.Name = "usura2_DataGrid"
        Me.usura2_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.usura2_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura2_DataGrid.TabIndex = 42
        '
        'usura3_TabPage
        '
        Me.usura3_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura3_TabPage.Controls.Add(Me.usura3_DataGrid)
        Me.usura3_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura3_TabPage.Name = "usura3_TabPage"
        Me.usura3_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura3_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura3_TabPage.TabIndex = 1
        Me.usura3_TabPage.Text = "Banca d'Italia 2009"
        '
        'usura3_DataGrid
        '
        Me.usura3_DataGrid.AllowDrop = True
        Me.usura3_DataGrid.AllowUserToResizeColumns = False
        Me.usura3_DataGrid.AllowUserToResizeRows = False
        Me.usura3_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura3_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura3_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura3_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.usura3_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura3_DataGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.usura3_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura3_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura3_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura3_DataGrid.Name = "usura3_DataGrid"
        Me.usura3_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.usura3_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura3_DataGrid.TabIndex = 43
        '
        'usura4_TabPage
        '
        Me.usura4_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura4_TabPage.Controls.Add(Me.usura4_DataGrid)
        Me.usura4_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura4_TabPage.Name = "usura4_TabPage"
        Me.usura4_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura4_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura4_TabPage.TabIndex = 4
        Me.usura4_TabPage.Text = "T.A.E.G."
        '
        'usura4_DataGrid
        '
        Me.usura4_DataGrid.AllowDrop = True
        Me.usura4_DataGrid.AllowUserToResizeColumns = False
        Me.usura4_DataGrid.AllowUserToResizeRows = False
        Me.usura4_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura4_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura4_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura4_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.usura4_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura4_DataGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.usura4_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura4_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura4_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura4_DataGrid.Name = "usura4_DataGrid"
        Me.usura4_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.usura4_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura4_DataGrid.TabIndex = 44
        '
        'usura5_TabPage
        '
        Me.usura5_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura5_TabPage.Controls.Add(Me.usura5_DataGrid)
        Me.usura5_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura5_TabPage.Name = "usura5_TabPage"
        Me.usura5_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura5_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura5_TabPage.TabIndex = 5
        Me.usura5_TabPage.Text = "Banca d'Italia 2016"
        '
        'usura5_DataGrid
        '
        Me.usura5_DataGrid.AllowDrop = True
        Me.usura5_DataGrid.AllowUserToResizeColumns = False
        Me.usura5_DataGrid.AllowUserToResizeRows = False
        Me.usura5_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura5_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura5_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura5_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.usura5_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura5_DataGrid.DefaultCellStyle = DataGridViewCellStyle7
        Me.usura5_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura5_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura5_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura5_DataGrid.Name = "usura5_DataGrid"
        Me.usura5_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.usura5_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura5_DataGrid.TabIndex = 44
        '
        'usura6_TabPage
        '
        Me.usura6_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura6_TabPage.Controls.Add(Me.usura6_DataGrid)
        Me.usura6_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura6_TabPage.Name = "usura6_TabPage"
        Me.usura6_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura6_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura6_TabPage.TabIndex = 6
        Me.usura6_TabPage.Text = "Banca d'Italia tempo vigente"
        '
        'usura6_DataGrid
        '
        Me.usura6_DataGrid.AllowDrop = True
        Me.usura6_DataGrid.AllowUserToResizeColumns = False
        Me.usura6_DataGrid.AllowUserToResizeRows = False
        Me.usura6_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura6_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura6_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura6_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.usura6_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura6_DataGrid.DefaultCellStyle = DataGridViewCellStyle10
        Me.usura6_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura6_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura6_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura6_DataGrid.Name = "usura6_DataGrid"
        Me.usura6_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.usura6_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura6_DataGrid.TabIndex = 45
        '
        'usura7_TabPage
        '
        Me.usura7_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.usura7_TabPage.Controls.Add(Me.usura7_DataGrid)
        Me.usura7_TabPage.Location = New System.Drawing.Point(4, 28)
        Me.usura7_TabPage.Name = "usura7_TabPage"
        Me.usura7_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.usura7_TabPage.Size = New System.Drawing.Size(1052, 593)
        Me.usura7_TabPage.TabIndex = 7
        Me.usura7_TabPage.Text = "Cass. SU 16303/18"
        '
        'usura7_DataGrid
        '
        Me.usura7_DataGrid.AllowDrop = True
        Me.usura7_DataGrid.AllowUserToResizeColumns = False
        Me.usura7_DataGrid.AllowUserToResizeRows = False
        Me.usura7_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.usura7_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.usura7_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura7_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.usura7_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.usura7_DataGrid.DefaultCellStyle = DataGridViewCellStyle12
        Me.usura7_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.usura7_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.usura7_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.usura7_DataGrid.Name = "usura7_DataGrid"
        Me.usura7_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.usura7_DataGrid.Size = New System.Drawing.Size(1046, 587)
        Me.usura7_DataGrid.TabIndex = 45
        '
        'Form_banca_usura
        '
        Me.AcceptButton = Me.dummy_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1060, 747)
        Me.Controls.Add(Me.SplitContainer5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_banca_usura"
        Me.Text = "Visualizzazione dati usura"
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.usura1int_TabPage.ResumeLayout(False)
        CType(Me.usura1int_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.usura1one_TabPage.ResumeLayout(False)
        CType(Me.usura1one_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.usura2_TabPage.ResumeLayout(False)
        CType(Me.usura2_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.usura3_TabPage.ResumeLayout(False)
        CType(Me.usura3_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.usura4_TabPage.ResumeLayout(False)
        CType(Me.usura4_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.usura5_TabPage.ResumeLayout(False)
        CType(Me.usura5_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.usura6_TabPage.ResumeLayout(False)
        CType(Me.usura6_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.usura7_TabPage.ResumeLayout(False)
        CType(Me.usura7_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
