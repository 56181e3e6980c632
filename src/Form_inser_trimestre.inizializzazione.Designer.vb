Partial Class Form_inser_trimestre
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_inser_trimestre))
        Me.inizialeToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.postergatiToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.aliquotaToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.Saldi_Iniziali_Button = New System.Windows.Forms.Button
        Me.IDconto_Label = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.data_conto_Label = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.NomeConto_TextBox = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.trimestre_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Salva_Button = New System.Windows.Forms.Button
        Me.Carica_Button = New System.Windows.Forms.Button
        Me.Button_Reset = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.anno_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.tipo_inserimento_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Valuta_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button_Annulla = New System.Windows.Forms.Button
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.movimenti_TabPage = New System.Windows.Forms.TabPage
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer
        Me.iniziale_controllo_Label = New System.Windows.Forms.Label
        Me.saldo_finale_Button = New System.Windows.Forms.Button
        Me.usura_CheckBox = New System.Windows.Forms.CheckBox
        Me.rimessa_globale_Button = New System.Windows.Forms.Button
        Me.Label35 = New System.Windows.Forms.Label
        Me.tipo_rimessa_globale_ComboBox = New System.Windows.Forms.ComboBox
        Me.iniziale_TextBox = New System.Windows.Forms.TextBox
        Me.iniziale_Label = New System.Windows.Forms.Label
        Me.movimenti_DataGrid = New System.Windows.Forms.DataGridView
        Me.dummy_Button = New System.Windows.Forms.Button
        Me.scalare_TabPage = New System.Windows.Forms.TabPage
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer
        Me.LabelConvenzioneRimessa = New System.Windows.Forms.Label
        Me.tipo_rimessa_scalare_ComboBox = New System.Windows.Forms.ComboBox
        Me.rettifiche_coincidenti_Panel = New System.Windows.Forms.Panel
        Me.rettifiche_additive_RadioButton = New System.Windows.Forms.RadioButton
        Me.rettifiche_incrementali_RadioButton = New System.Windows.Forms.RadioButton
        Me.rettifiche_coincidenti_Label = New System.Windows.Forms.Label
        Me.postergati_TextBox = New System.Windows.Forms.TextBox
        Me.postergati_Label = New System.Windows.Forms.Label
        Me.disponibilità_scalare_Panel = New System.Windows.Forms.Panel
        Me.disp_operazione_scalare_RadioButton = New System.Windows.Forms.RadioButton
        Me.disp_valuta_scalare_RadioButton = New System.Windows.Forms.RadioButton
        Me.Convenzione_disponibilità_Label = New System.Windows.Forms.Label
        Me.Convenzione_operazione_Label = New System.Windows.Forms.Label
        Me.data_scalare_Panel = New System.Windows.Forms.Panel
        Me.data_valuta_RadioButton = New System.Windows.Forms.RadioButton
        Me.DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.specifica_data_scalare_RadioButton = New System.Windows.Forms.RadioButton
        Me.centro_trimestre_data_scalare_RadioButton = New System.Windows.Forms.RadioButton
        Me.inizio_trimestre_data_scalare_RadioButton = New System.Windows.Forms.RadioButton
        Me.scalare_DataGrid = New System.Windows.Forms.DataGridView
        Me.competenze_TabPage = New System.Windows.Forms.TabPage
        Me.costi_SplitContainer = New System.Windows.Forms.SplitContainer
        Me.sub_costi_SplitContainer_A = New System.Windows.Forms.SplitContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Label10 = New System.Windows.Forms.Label
        Me.creditori_liquidazione_ComboBox = New System.Windows.Forms.ComboBox
        Me.aliquota_TextBox = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.tassi_credito_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.Label11 = New System.Windows.Forms.Label
        Me.debitori_liquidazione_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tassi_debito_DataGrid = New System.Windows.Forms.DataGridView
        Me.sub_costi_SplitContainer_B = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.Label13 = New System.Windows.Forms.Label
        Me.saldi_CMS_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.CMS_liquidazione_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.CMS_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.speseUsura_TextBox = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.tot_cartacee_TextBox = New System.Windows.Forms.TextBox
        Me.tot_spese_TextBox = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.speseNoRicalc_TextBox = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.cartacee_DataGrid = New System.Windows.Forms.DataGridView
        Me.speseToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.usuraMovToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.usuraScalToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tot_spese_ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tot_cartacee_ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.trimestre_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.anno_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.movimenti_TabPage.SuspendLayout()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scalare_TabPage.SuspendLayout()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        Me.rettifiche_coincidenti_Panel.SuspendLayout()
        Me.disponibilità_scalare_Panel.SuspendLayout()
        Me.data_scalare_Panel.SuspendLayout()
        CType(Me.scalare_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.competenze_TabPage.SuspendLayout()
        Me.costi_SplitContainer.Panel1.SuspendLayout()
        Me.costi_SplitContainer.Panel2.SuspendLayout()
        Me.costi_SplitContainer.SuspendLayout()
        Me.sub_costi_SplitContainer_A.Panel1.SuspendLayout()
        Me.sub_costi_SplitContainer_A.Panel2.SuspendLayout()
        Me.sub_costi_SplitContainer_A.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.tassi_credito_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.tassi_debito_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sub_costi_SplitContainer_B.Panel1.SuspendLayout()
        Me.sub_costi_SplitContainer_B.Panel2.SuspendLayout()
        Me.sub_costi_SplitContainer_B.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.CMS_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.cartacee_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'inizialeToolTip
        '
        Me.inizialeToolTip.AutomaticDelay = 1000
        Me.inizialeToolTip.AutoPopDelay = 10000
        Me.inizialeToolTip.InitialDelay = 1000
        Me.inizialeToolTip.ReshowDelay = 1
        '
        'postergatiToolTip
        '
        Me.postergatiToolTip.AutomaticDelay = 1000
        Me.postergatiToolTip.AutoPopDelay = 10000
        Me.postergatiToolTip.InitialDelay = 1000
        Me.postergatiToolTip.ReshowDelay = 1
        '
        'aliquotaToolTip
        '
        Me.aliquotaToolTip.AutomaticDelay = 1000
        Me.aliquotaToolTip.AutoPopDelay = 10000
        Me.aliquotaToolTip.InitialDelay = 1000
        Me.aliquotaToolTip.ReshowDelay = 1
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
        Me.SplitContainer5.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer5.Panel1.BackgroundImage = My.Resources.Resources.banner
        Me.SplitContainer5.Panel1.Controls.Add(Me.Saldi_Iniziali_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.IDconto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label17)
        Me.SplitContainer5.Panel1.Controls.Add(Me.data_conto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label15)
        Me.SplitContainer5.Panel1.Controls.Add(Me.NomeConto_TextBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer5.Panel1.Controls.Add(Me.trimestre_NumericUpDown)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Salva_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Carica_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Button_Reset)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer5.Panel1.Controls.Add(Me.anno_NumericUpDown)
        Me.SplitContainer5.Panel1.Controls.Add(Me.tipo_inserimento_ComboBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Valuta_ComboBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Button_Annulla)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Button_OK)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer5.Panel2.Controls.Add(Me.TabControl)
        Me.SplitContainer5.Size = New System.Drawing.Size(950, 697)
        Me.SplitContainer5.SplitterDistance = 88
        Me.SplitContainer5.TabIndex = 77
        '
        'Saldi_Iniziali_Button
        '
        Me.Saldi_Iniziali_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Saldi_Iniziali_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Saldi_Iniziali_Button.Location = New System.Drawing.Point(682, 61)
        Me.Saldi_Iniziali_Button.Name = "Saldi_Iniziali_Button"
        Me.Saldi_Iniziali_Button.Size = New System.Drawing.Size(136, 23)
        Me.Saldi_Iniziali_Button.TabIndex = 96
        Me.Saldi_Iniziali_Button.Text = "Aggiorna saldi iniziali"
        Me.Saldi_Iniziali_Button.UseVisualStyleBackColor = False
        '
        'IDconto_Label
        '
        Me.IDconto_Label.BackColor = System.Drawing.Color.Transparent
        Me.IDconto_Label.ForeColor = System.Drawing.Color.White
        Me.IDconto_Label.Location = New System.Drawing.Point(563, 13)
        Me.IDconto_Label.Name = "IDconto_Label"
        Me.IDconto_Label.Size = New System.Drawing.Size(96, 15)
        Me.IDconto_Label.TabIndex = 95
        Me.IDconto_Label.Text = "AAABCCDDEEFF"
        Me.IDconto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(511, 14)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(51, 13)
        Me.Label17.TabIndex = 94
        Me.Label17.Text = "ID conto:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'data_conto_Label
        '
        Me.data_conto_Label.BackColor = System.Drawing.Color.Transparent
        Me.data_conto_Label.ForeColor = System.Drawing.Color.White
        Me.data_conto_Label.Location = New System.Drawing.Point(435, 13)
        Me.data_conto_Label.Name = "data_conto_Label"
        Me.data_conto_Label.Size = New System.Drawing.Size(71, 15)
        Me.data_conto_Label.TabIndex = 93
        Me.data_conto_Label.Text = "01/01/2000"
        Me.data_conto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(354, 13)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 92
        Me.Label15.Text = "Data creazione:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NomeConto_TextBox
        '
        Me.NomeConto_TextBox.BackColor = System.Drawing.Color.White
        Me.NomeConto_TextBox.ForeColor = System.Drawing.Color.Black
        Me.NomeConto_TextBox.Location = New System.Drawing.Point(85, 10)
        Me.NomeConto_TextBox.Name = "NomeConto_TextBox"
        Me.NomeConto_TextBox.Size = New System.Drawing.Size(232, 20)
        Me.NomeConto_TextBox.TabIndex = 91
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(14, 13)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 13)
        Me.Label14.TabIndex = 90
        Me.Label14.Text = "Nome conto"
        '
        'trimestre_NumericUpDown
        '
        Me.trimestre_NumericUpDown.BackColor = System.Drawing.Color.White
        Me.trimestre_NumericUpDown.ForeColor = System.Drawing.Color.Black
        Me.trimestre_NumericUpDown.Location = New System.Drawing.Point(85, 45)
        Me.trimestre_NumericUpDown.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.trimestre_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.trimestre_NumericUpDown.Name = "trimestre_NumericUpDown"
        Me.trimestre_NumericUpDown.Size = New System.Drawing.Size(35, 20)
        Me.trimestre_NumericUpDown.TabIndex = 89
        Me.trimestre_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Salva_Button
        '
        Me.Salva_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Salva_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salva_Button.Location = New System.Drawing.Point(681, 32)
        Me.Salva_Button.Name = "Salva_Button"
        Me.Salva_Button.Size = New System.Drawing.Size(136, 23)
        Me.Salva_Button.TabIndex = 88
        Me.Salva_Button.Text = "Salva"
        Me.Salva_Button.UseVisualStyleBackColor = False
        '
        'Carica_Button
        '
        Me.Carica_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Carica_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Carica_Button.Location = New System.Drawing.Point(681, 3)
        Me.Carica_Button.Name = "Carica_Button"
        Me.Carica_Button.Size = New System.Drawing.Size(136, 23)
        Me.Carica_Button.TabIndex = 87
        Me.Carica_Button.Text = "Carica"
        Me.Carica_Button.UseVisualStyleBackColor = False
        '
        'Button_Reset
        '
        Me.Button_Reset.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_Reset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Reset.Location = New System.Drawing.Point(848, 61)
        Me.Button_Reset.Name = "Button_Reset"
        Me.Button_Reset.Size = New System.Drawing.Size(75, 23)
        Me.Button_Reset.TabIndex = 86
        Me.Button_Reset.Text = "Reset"
        Me.Button_Reset.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(131, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 85
        Me.Label2.Text = "Anno"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(32, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 84
        Me.Label1.Text = "Trimestre"
        '
        'anno_NumericUpDown
        '
        Me.anno_NumericUpDown.BackColor = System.Drawing.Color.White
        Me.anno_NumericUpDown.ForeColor = System.Drawing.Color.Black
        Me.anno_NumericUpDown.Location = New System.Drawing.Point(165, 45)
        Me.anno_NumericUpDown.Maximum = New Decimal(New Integer() {2999, 0, 0, 0})
        Me.anno_NumericUpDown.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.anno_NumericUpDown.Name = "anno_NumericUpDown"
        Me.anno_NumericUpDown.Size = New System.Drawing.Size(50, 20)
        Me.anno_NumericUpDown.TabIndex = 83
        Me.anno_NumericUpDown.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'tipo_inserimento_ComboBox
        '
        Me.tipo_inserimento_ComboBox.BackColor = System.Drawing.Color.White
        Me.tipo_inserimento_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tipo_inserimento_ComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.tipo_inserimento_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.tipo_inserimento_ComboBox.FormattingEnabled = True
        Me.tipo_inserimento_ComboBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tipo_inserimento_ComboBox.Items.AddRange(New Object() {"Conto movimenti", "Conto scalare"})
        Me.tipo_inserimento_ComboBox.Location = New System.Drawing.Point(421, 44)
        Me.tipo_inserimento_ComboBox.MaxDropDownItems = 4
        Me.tipo_inserimento_ComboBox.Name = "tipo_inserimento_ComboBox"
        Me.tipo_inserimento_ComboBox.Size = New System.Drawing.Size(138, 21)
        Me.tipo_inserimento_ComboBox.TabIndex = 82
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(354, 47)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 81
        Me.Label4.Text = "Inserisci per"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Valuta_ComboBox
        '
        Me.Valuta_ComboBox.BackColor = System.Drawing.Color.White
        Me.Valuta_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Valuta_ComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Valuta_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.Valuta_ComboBox.FormattingEnabled = True
        Me.Valuta_ComboBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Valuta_ComboBox.Items.AddRange(New Object() {"Lira", "Euro"})
        Me.Valuta_ComboBox.Location = New System.Drawing.Point(263, 44)
        Me.Valuta_ComboBox.MaxDropDownItems = 4
        Me.Valuta_ComboBox.Name = "Valuta_ComboBox"
        Me.Valuta_ComboBox.Size = New System.Drawing.Size(54, 21)
        Me.Valuta_ComboBox.TabIndex = 80
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(226, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "Valuta"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button_Annulla
        '
        Me.Button_Annulla.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_Annulla.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Annulla.Location = New System.Drawing.Point(848, 32)
        Me.Button_Annulla.Name = "Button_Annulla"
        Me.Button_Annulla.Size = New System.Drawing.Size(75, 23)
        Me.Button_Annulla.TabIndex = 78
        Me.Button_Annulla.Text = "Annulla"
        Me.Button_Annulla.UseVisualStyleBackColor = False
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.Location = New System.Drawing.Point(848, 3)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(75, 23)
        Me.Button_OK.TabIndex = 77
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = False
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.movimenti_TabPage)
        Me.TabControl.Controls.Add(Me.scalare_TabPage)
        Me.TabControl.Controls.Add(Me.competenze_TabPage)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(950, 605)
        Me.TabControl.TabIndex = 50
        '
        'movimenti_TabPage
        '
        Me.movimenti_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.movimenti_TabPage.Controls.Add(Me.SplitContainer6)
        Me.movimenti_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.movimenti_TabPage.Name = "movimenti_TabPage"
        Me.movimenti_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.movimenti_TabPage.Size = New System.Drawing.Size(942, 579)
        Me.movimenti_TabPage.TabIndex = 2
        Me.movimenti_TabPage.Text = "Conto movimenti"
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer6.Name = "SplitContainer6"
        Me.SplitContainer6.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer6.Panel1.Controls.Add(Me.iniziale_controllo_Label)
        Me.SplitContainer6.Panel1.Controls.Add(Me.saldo_finale_Button)
        Me.SplitContainer6.Panel1.Controls.Add(Me.usura_CheckBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.rimessa_globale_Button)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label35)
        Me.SplitContainer6.Panel1.Controls.Add(Me.tipo_rimessa_globale_ComboBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.iniziale_TextBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.iniziale_Label)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.movimenti_DataGrid)
        Me.SplitContainer6.Panel2.Controls.Add(Me.dummy_Button)
        Me.SplitContainer6.Size = New System.Drawing.Size(936, 573)
        Me.SplitContainer6.SplitterDistance = 46
        Me.SplitContainer6.TabIndex = 50
        '
        'iniziale_controllo_Label
        '
        Me.iniziale_controllo_Label.AutoSize = True
        Me.iniziale_controllo_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.iniziale_controllo_Label.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.iniziale_controllo_Label.Location = New System.Drawing.Point(156, 24)
        Me.iniziale_controllo_Label.Name = "iniziale_controllo_Label"
        Me.iniziale_controllo_Label.Size = New System.Drawing.Size(113, 13)
        Me.iniziale_controllo_Label.TabIndex = 89
        Me.iniziale_controllo_Label.Text = "(solo per controllo)"
        Me.iniziale_controllo_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'saldo_finale_Button
        '
        Me.saldo_finale_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.saldo_finale_Button.Location = New System.Drawing.Point(291, 15)
        Me.saldo_finale_Button.Name = "saldo_finale_Button"
        Me.saldo_finale_Button.Size = New System.Drawing.Size(136, 23)
        Me.saldo_finale_Button.TabIndex = 88
        Me.saldo_finale_Button.Text = "Controllo saldo finale"
        Me.saldo_finale_Button.UseVisualStyleBackColor = False
        '
        'usura_CheckBox
        '
        Me.usura_CheckBox.AutoSize = True
        Me.usura_CheckBox.ForeColor = System.Drawing.Color.White
        Me.usura_CheckBox.Location = New System.Drawing.Point(465, 18)
        Me.usura_CheckBox.Name = "usura_CheckBox"
        Me.usura_CheckBox.Size = New System.Drawing.Size(178, 17)
        Me.usura_CheckBox.TabIndex = 81
        Me.usura_CheckBox.Text = "Considera ""Altre spese"" in usura"
        Me.usura_CheckBox.UseVisualStyleBackColor = True
        '
        'rimessa_globale_Button
        '
        Me.rimessa_globale_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.rimessa_globale_Button.Location = New System.Drawing.Point(841, 15)
        Me.rimessa_globale_Button.Name = "rimessa_globale_Button"
        Me.rimessa_globale_Button.Size = New System.Drawing.Size(75, 23)
        Me.rimessa_globale_Button.TabIndex = 78
        Me.rimessa_globale_Button.Text = "Modifica"
        Me.rimessa_globale_Button.UseVisualStyleBackColor = False
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.ForeColor = System.Drawing.Color.White
        Me.Label35.Location = New System.Drawing.Point(670, 3)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(141, 13)
        Me.Label35.TabIndex = 66
        Me.Label35.Text = "Condizione rimessa generale"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tipo_rimessa_globale_ComboBox
        '
        Me.tipo_rimessa_globale_ComboBox.BackColor = System.Drawing.Color.White
        Me.tipo_rimessa_globale_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tipo_rimessa_globale_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.tipo_rimessa_globale_ComboBox.FormattingEnabled = True
        Me.tipo_rimessa_globale_ComboBox.Location = New System.Drawing.Point(673, 17)
        Me.tipo_rimessa_globale_ComboBox.Name = "tipo_rimessa_globale_ComboBox"
        Me.tipo_rimessa_globale_ComboBox.Size = New System.Drawing.Size(157, 21)
        Me.tipo_rimessa_globale_ComboBox.TabIndex = 65
        '
        'iniziale_TextBox
        '
        Me.iniziale_TextBox.AllowDrop = True
        Me.iniziale_TextBox.BackColor = System.Drawing.Color.White
        Me.iniziale_TextBox.ForeColor = System.Drawing.Color.Black
        Me.iniziale_TextBox.Location = New System.Drawing.Point(19, 18)
        Me.iniziale_TextBox.Name = "iniziale_TextBox"
        Me.iniziale_TextBox.Size = New System.Drawing.Size(137, 20)
        Me.iniziale_TextBox.TabIndex = 51
        Me.iniziale_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'iniziale_Label
        '
        Me.iniziale_Label.AutoSize = True
        Me.iniziale_Label.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.iniziale_Label.Location = New System.Drawing.Point(16, 3)
        Me.iniziale_Label.Name = "iniziale_Label"
        Me.iniziale_Label.Size = New System.Drawing.Size(140, 13)
        Me.iniziale_Label.TabIndex = 50
        Me.iniziale_Label.Text = "Saldo iniziale al 31/12/2999"
        Me.iniziale_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'movimenti_DataGrid
        '
        Me.movimenti_DataGrid.AllowDrop = True
        Me.movimenti_DataGrid.AllowUserToResizeColumns = False
        Me.movimenti_DataGrid.AllowUserToResizeRows = False
        Me.movimenti_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.movimenti_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.movimenti_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.movimenti_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle
        Me.movimenti_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.movimenti_DataGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.movimenti_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.movimenti_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.movimenti_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.movimenti_DataGrid.Name = "movimenti_DataGrid"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.movimenti_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.movimenti_DataGrid.Size = New System.Drawing.Size(936, 523)
        Me.movimenti_DataGrid.TabIndex = 37
        '
        'dummy_Button
        '
        Me.dummy_Button.Location = New System.Drawing.Point(314, 38)
        Me.dummy_Button.Name = "dummy_Button"
        Me.dummy_Button.Size = New System.Drawing.Size(91, 40)
        Me.dummy_Button.TabIndex = 39
        Me.dummy_Button.Text = "dummy_Button"
        Me.dummy_Button.UseVisualStyleBackColor = True
        '
        'scalare_TabPage
        '
        Me.scalare_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.scalare_TabPage.Controls.Add(Me.SplitContainer7)
        Me.scalare_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.scalare_TabPage.Name = "scalare_TabPage"
        Me.scalare_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.scalare_TabPage.Size = New System.Drawing.Size(942, 579)
        Me.scalare_TabPage.TabIndex = 0
        Me.scalare_TabPage.Text = "Conto scalare"
        '
        'SplitContainer7
        '
        Me.SplitContainer7.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer7.Name = "SplitContainer7"
        Me.SplitContainer7.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer7.Panel1.Controls.Add(Me.LabelConvenzioneRimessa)
        Me.SplitContainer7.Panel1.Controls.Add(Me.tipo_rimessa_scalare_ComboBox)
        Me.SplitContainer7.Panel1.Controls.Add(Me.rettifiche_coincidenti_Panel)
        Me.SplitContainer7.Panel1.Controls.Add(Me.rettifiche_coincidenti_Label)
        Me.SplitContainer7.Panel1.Controls.Add(Me.postergati_TextBox)
        Me.SplitContainer7.Panel1.Controls.Add(Me.postergati_Label)
        Me.SplitContainer7.Panel1.Controls.Add(Me.disponibilità_scalare_Panel)
        Me.SplitContainer7.Panel1.Controls.Add(Me.Convenzione_disponibilità_Label)
        Me.SplitContainer7.Panel1.Controls.Add(Me.Convenzione_operazione_Label)
        Me.SplitContainer7.Panel1.Controls.Add(Me.data_scalare_Panel)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.scalare_DataGrid)
        Me.SplitContainer7.Size = New System.Drawing.Size(936, 573)
        Me.SplitContainer7.SplitterDistance = 95
        Me.SplitContainer7.TabIndex = 50
        '
        'LabelConvenzioneRimessa
        '
        Me.LabelConvenzioneRimessa.AutoSize = True
        Me.LabelConvenzioneRimessa.ForeColor = System.Drawing.Color.White
        Me.LabelConvenzioneRimessa.Location = New System.Drawing.Point(30, 45)
        Me.LabelConvenzioneRimessa.Name = "LabelConvenzioneRimessa"
        Me.LabelConvenzioneRimessa.Size = New System.Drawing.Size(161, 13)
        Me.LabelConvenzioneRimessa.TabIndex = 66
        Me.LabelConvenzioneRimessa.Text = "Convenzione condizione rimessa"
        Me.LabelConvenzioneRimessa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tipo_rimessa_scalare_ComboBox
        '
        Me.tipo_rimessa_scalare_ComboBox.BackColor = System.Drawing.Color.White
        Me.tipo_rimessa_scalare_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tipo_rimessa_scalare_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.tipo_rimessa_scalare_ComboBox.FormattingEnabled = True
        Me.tipo_rimessa_scalare_ComboBox.Location = New System.Drawing.Point(32, 60)
        Me.tipo_rimessa_scalare_ComboBox.Name = "tipo_rimessa_scalare_ComboBox"
        Me.tipo_rimessa_scalare_ComboBox.Size = New System.Drawing.Size(167, 21)
        Me.tipo_rimessa_scalare_ComboBox.TabIndex = 65
        '
        'rettifiche_coincidenti_Panel
        '
        Me.rettifiche_coincidenti_Panel.BackColor = System.Drawing.SystemColors.Control
        Me.rettifiche_coincidenti_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.rettifiche_coincidenti_Panel.Controls.Add(Me.rettifiche_additive_RadioButton)
        Me.rettifiche_coincidenti_Panel.Controls.Add(Me.rettifiche_incrementali_RadioButton)
        Me.rettifiche_coincidenti_Panel.Location = New System.Drawing.Point(767, 21)
        Me.rettifiche_coincidenti_Panel.Name = "rettifiche_coincidenti_Panel"
        Me.rettifiche_coincidenti_Panel.Size = New System.Drawing.Size(135, 60)
        Me.rettifiche_coincidenti_Panel.TabIndex = 57
        '
        'rettifiche_additive_RadioButton
        '
        Me.rettifiche_additive_RadioButton.AutoSize = True
        Me.rettifiche_additive_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rettifiche_additive_RadioButton.Location = New System.Drawing.Point(3, 31)
        Me.rettifiche_additive_RadioButton.Name = "rettifiche_additive_RadioButton"
        Me.rettifiche_additive_RadioButton.Size = New System.Drawing.Size(63, 17)
        Me.rettifiche_additive_RadioButton.TabIndex = 1
        Me.rettifiche_additive_RadioButton.TabStop = True
        Me.rettifiche_additive_RadioButton.Text = "Additive"
        Me.rettifiche_additive_RadioButton.UseVisualStyleBackColor = True
        '
        'rettifiche_incrementali_RadioButton
        '
        Me.rettifiche_incrementali_RadioButton.AutoSize = True
        Me.rettifiche_incrementali_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rettifiche_incrementali_RadioButton.Location = New System.Drawing.Point(3, 4)
        Me.rettifiche_incrementali_RadioButton.Name = "rettifiche_incrementali_RadioButton"
        Me.rettifiche_incrementali_RadioButton.Size = New System.Drawing.Size(74, 17)
        Me.rettifiche_incrementali_RadioButton.TabIndex = 0
        Me.rettifiche_incrementali_RadioButton.TabStop = True
        Me.rettifiche_incrementali_RadioButton.Text = "Sostitutive"
        Me.rettifiche_incrementali_RadioButton.UseVisualStyleBackColor = True
        '
        'rettifiche_coincidenti_Label
        '
        Me.rettifiche_coincidenti_Label.AutoSize = True
        Me.rettifiche_coincidenti_Label.ForeColor = System.Drawing.Color.White
        Me.rettifiche_coincidenti_Label.Location = New System.Drawing.Point(765, 6)
        Me.rettifiche_coincidenti_Label.Name = "rettifiche_coincidenti_Label"
        Me.rettifiche_coincidenti_Label.Size = New System.Drawing.Size(138, 13)
        Me.rettifiche_coincidenti_Label.TabIndex = 56
        Me.rettifiche_coincidenti_Label.Text = "Rettifiche valute coincidenti"
        '
        'postergati_TextBox
        '
        Me.postergati_TextBox.AllowDrop = True
        Me.postergati_TextBox.BackColor = System.Drawing.Color.White
        Me.postergati_TextBox.ForeColor = System.Drawing.Color.Black
        Me.postergati_TextBox.Location = New System.Drawing.Point(32, 22)
        Me.postergati_TextBox.Name = "postergati_TextBox"
        Me.postergati_TextBox.Size = New System.Drawing.Size(167, 20)
        Me.postergati_TextBox.TabIndex = 55
        Me.postergati_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'postergati_Label
        '
        Me.postergati_Label.AutoSize = True
        Me.postergati_Label.ForeColor = System.Drawing.Color.White
        Me.postergati_Label.Location = New System.Drawing.Point(30, 6)
        Me.postergati_Label.Name = "postergati_Label"
        Me.postergati_Label.Size = New System.Drawing.Size(90, 13)
        Me.postergati_Label.TabIndex = 54
        Me.postergati_Label.Text = "Valuta postergata"
        Me.postergati_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'disponibilità_scalare_Panel
        '
        Me.disponibilità_scalare_Panel.BackColor = System.Drawing.SystemColors.Control
        Me.disponibilità_scalare_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.disponibilità_scalare_Panel.Controls.Add(Me.disp_operazione_scalare_RadioButton)
        Me.disponibilità_scalare_Panel.Controls.Add(Me.disp_valuta_scalare_RadioButton)
        Me.disponibilità_scalare_Panel.Location = New System.Drawing.Point(566, 21)
        Me.disponibilità_scalare_Panel.Name = "disponibilità_scalare_Panel"
        Me.disponibilità_scalare_Panel.Size = New System.Drawing.Size(145, 60)
        Me.disponibilità_scalare_Panel.TabIndex = 53
        '
        'disp_operazione_scalare_RadioButton
        '
        Me.disp_operazione_scalare_RadioButton.AutoSize = True
        Me.disp_operazione_scalare_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.disp_operazione_scalare_RadioButton.Location = New System.Drawing.Point(3, 32)
        Me.disp_operazione_scalare_RadioButton.Name = "disp_operazione_scalare_RadioButton"
        Me.disp_operazione_scalare_RadioButton.Size = New System.Drawing.Size(103, 17)
        Me.disp_operazione_scalare_RadioButton.TabIndex = 1
        Me.disp_operazione_scalare_RadioButton.Text = "Data operazione"
        Me.disp_operazione_scalare_RadioButton.UseVisualStyleBackColor = True
        '
        'disp_valuta_scalare_RadioButton
        '
        Me.disp_valuta_scalare_RadioButton.AutoSize = True
        Me.disp_valuta_scalare_RadioButton.Checked = True
        Me.disp_valuta_scalare_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.disp_valuta_scalare_RadioButton.Location = New System.Drawing.Point(3, 4)
        Me.disp_valuta_scalare_RadioButton.Name = "disp_valuta_scalare_RadioButton"
        Me.disp_valuta_scalare_RadioButton.Size = New System.Drawing.Size(80, 17)
        Me.disp_valuta_scalare_RadioButton.TabIndex = 0
        Me.disp_valuta_scalare_RadioButton.TabStop = True
        Me.disp_valuta_scalare_RadioButton.Text = "Data valuta"
        Me.disp_valuta_scalare_RadioButton.UseVisualStyleBackColor = True
        '
        'Convenzione_disponibilità_Label
        '
        Me.Convenzione_disponibilità_Label.AutoSize = True
        Me.Convenzione_disponibilità_Label.ForeColor = System.Drawing.Color.White
        Me.Convenzione_disponibilità_Label.Location = New System.Drawing.Point(564, 5)
        Me.Convenzione_disponibilità_Label.Name = "Convenzione_disponibilità_Label"
        Me.Convenzione_disponibilità_Label.Size = New System.Drawing.Size(150, 13)
        Me.Convenzione_disponibilità_Label.TabIndex = 52
        Me.Convenzione_disponibilità_Label.Text = "Convenzione data disponibilità"
        '
        'Convenzione_operazione_Label
        '
        Me.Convenzione_operazione_Label.AutoSize = True
        Me.Convenzione_operazione_Label.ForeColor = System.Drawing.Color.White
        Me.Convenzione_operazione_Label.Location = New System.Drawing.Point(252, 6)
        Me.Convenzione_operazione_Label.Name = "Convenzione_operazione_Label"
        Me.Convenzione_operazione_Label.Size = New System.Drawing.Size(148, 13)
        Me.Convenzione_operazione_Label.TabIndex = 51
        Me.Convenzione_operazione_Label.Text = "Convenzione data operazione"
        '
        'data_scalare_Panel
        '
        Me.data_scalare_Panel.BackColor = System.Drawing.SystemColors.Control
        Me.data_scalare_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.data_scalare_Panel.Controls.Add(Me.data_valuta_RadioButton)
        Me.data_scalare_Panel.Controls.Add(Me.DateTimePicker)
        Me.data_scalare_Panel.Controls.Add(Me.specifica_data_scalare_RadioButton)
        Me.data_scalare_Panel.Controls.Add(Me.centro_trimestre_data_scalare_RadioButton)
        Me.data_scalare_Panel.Controls.Add(Me.inizio_trimestre_data_scalare_RadioButton)
        Me.data_scalare_Panel.Location = New System.Drawing.Point(254, 21)
        Me.data_scalare_Panel.Name = "data_scalare_Panel"
        Me.data_scalare_Panel.Size = New System.Drawing.Size(260, 60)
        Me.data_scalare_Panel.TabIndex = 50
        '
        'data_valuta_RadioButton
        '
        Me.data_valuta_RadioButton.AutoSize = True
        Me.data_valuta_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.data_valuta_RadioButton.Location = New System.Drawing.Point(126, 5)
        Me.data_valuta_RadioButton.Name = "data_valuta_RadioButton"
        Me.data_valuta_RadioButton.Size = New System.Drawing.Size(80, 17)
        Me.data_valuta_RadioButton.TabIndex = 4
        Me.data_valuta_RadioButton.Text = "Data valuta"
        Me.data_valuta_RadioButton.UseVisualStyleBackColor = True
        '
        'DateTimePicker
        '
        Me.DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker.Location = New System.Drawing.Point(146, 32)
        Me.DateTimePicker.Name = "DateTimePicker"
        Me.DateTimePicker.Size = New System.Drawing.Size(103, 20)
        Me.DateTimePicker.TabIndex = 3
        '
        'specifica_data_scalare_RadioButton
        '
        Me.specifica_data_scalare_RadioButton.AutoSize = True
        Me.specifica_data_scalare_RadioButton.Location = New System.Drawing.Point(126, 34)
        Me.specifica_data_scalare_RadioButton.Name = "specifica_data_scalare_RadioButton"
        Me.specifica_data_scalare_RadioButton.Size = New System.Drawing.Size(14, 13)
        Me.specifica_data_scalare_RadioButton.TabIndex = 2
        Me.specifica_data_scalare_RadioButton.UseVisualStyleBackColor = True
        '
        'centro_trimestre_data_scalare_RadioButton
        '
        Me.centro_trimestre_data_scalare_RadioButton.AutoSize = True
        Me.centro_trimestre_data_scalare_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.centro_trimestre_data_scalare_RadioButton.Location = New System.Drawing.Point(4, 32)
        Me.centro_trimestre_data_scalare_RadioButton.Name = "centro_trimestre_data_scalare_RadioButton"
        Me.centro_trimestre_data_scalare_RadioButton.Size = New System.Drawing.Size(98, 17)
        Me.centro_trimestre_data_scalare_RadioButton.TabIndex = 1
        Me.centro_trimestre_data_scalare_RadioButton.Text = "Centro trimestre"
        Me.centro_trimestre_data_scalare_RadioButton.UseVisualStyleBackColor = True
        '
        'inizio_trimestre_data_scalare_RadioButton
        '
        Me.inizio_trimestre_data_scalare_RadioButton.AutoSize = True
        Me.inizio_trimestre_data_scalare_RadioButton.Checked = True
        Me.inizio_trimestre_data_scalare_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.inizio_trimestre_data_scalare_RadioButton.Location = New System.Drawing.Point(4, 5)
        Me.inizio_trimestre_data_scalare_RadioButton.Name = "inizio_trimestre_data_scalare_RadioButton"
        Me.inizio_trimestre_data_scalare_RadioButton.Size = New System.Drawing.Size(91, 17)
        Me.inizio_trimestre_data_scalare_RadioButton.TabIndex = 0
        Me.inizio_trimestre_data_scalare_RadioButton.TabStop = True
        Me.inizio_trimestre_data_scalare_RadioButton.Text = "Inizio trimestre"
        Me.inizio_trimestre_data_scalare_RadioButton.UseVisualStyleBackColor = True
        '
        'scalare_DataGrid
        '
        Me.scalare_DataGrid.AllowDrop = True
        Me.scalare_DataGrid.AllowUserToResizeRows = False
        Me.scalare_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.scalare_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.scalare_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.scalare_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.scalare_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.scalare_DataGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.scalare_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scalare_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.scalare_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.scalare_DataGrid.Name = "scalare_DataGrid"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.scalare_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.scalare_DataGrid.Size = New System.Drawing.Size(936, 474)
        Me.scalare_DataGrid.TabIndex = 42
        '
        'competenze_TabPage
        '
        Me.competenze_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.competenze_TabPage.Controls.Add(Me.costi_SplitContainer)
        Me.competenze_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.competenze_TabPage.Name = "competenze_TabPage"
        Me.competenze_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.competenze_TabPage.Size = New System.Drawing.Size(942, 579)
        Me.competenze_TabPage.TabIndex = 1
        Me.competenze_TabPage.Text = "Elementi competenze"
        '
        'costi_SplitContainer
        '
        Me.costi_SplitContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.costi_SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.costi_SplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.costi_SplitContainer.Name = "costi_SplitContainer"
        '
        'costi_SplitContainer.Panel1
        '
        Me.costi_SplitContainer.Panel1.Controls.Add(Me.sub_costi_SplitContainer_A)
        '
        'costi_SplitContainer.Panel2
        '
        Me.costi_SplitContainer.Panel2.Controls.Add(Me.sub_costi_SplitContainer_B)
        Me.costi_SplitContainer.Size = New System.Drawing.Size(936, 573)
        Me.costi_SplitContainer.SplitterDistance = 465
        Me.costi_SplitContainer.TabIndex = 53
        '
        'sub_costi_SplitContainer_A
        '
        Me.sub_costi_SplitContainer_A.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sub_costi_SplitContainer_A.Location = New System.Drawing.Point(0, 0)
        Me.sub_costi_SplitContainer_A.Name = "sub_costi_SplitContainer_A"
        Me.sub_costi_SplitContainer_A.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sub_costi_SplitContainer_A.Panel1
        '
        Me.sub_costi_SplitContainer_A.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'sub_costi_SplitContainer_A.Panel2
        '
        Me.sub_costi_SplitContainer_A.Panel2.Controls.Add(Me.SplitContainer2)
        Me.sub_costi_SplitContainer_A.Size = New System.Drawing.Size(465, 573)
        Me.sub_costi_SplitContainer_A.SplitterDistance = 270
        Me.sub_costi_SplitContainer_A.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.creditori_liquidazione_ComboBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.aliquota_TextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label9)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tassi_credito_DataGrid)
        Me.SplitContainer1.Size = New System.Drawing.Size(465, 270)
        Me.SplitContainer1.SplitterDistance = 40
        Me.SplitContainer1.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(313, 3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(148, 13)
        Me.Label10.TabIndex = 60
        Me.Label10.Text = "Liquidazione trimestri antergati"
        '
        'creditori_liquidazione_ComboBox
        '
        Me.creditori_liquidazione_ComboBox.BackColor = System.Drawing.Color.White
        Me.creditori_liquidazione_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.creditori_liquidazione_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.creditori_liquidazione_ComboBox.FormattingEnabled = True
        Me.creditori_liquidazione_ComboBox.Location = New System.Drawing.Point(315, 18)
        Me.creditori_liquidazione_ComboBox.Name = "creditori_liquidazione_ComboBox"
        Me.creditori_liquidazione_ComboBox.Size = New System.Drawing.Size(146, 21)
        Me.creditori_liquidazione_ComboBox.TabIndex = 57
        '
        'aliquota_TextBox
        '
        Me.aliquota_TextBox.AllowDrop = True
        Me.aliquota_TextBox.BackColor = System.Drawing.Color.White
        Me.aliquota_TextBox.ForeColor = System.Drawing.Color.Black
        Me.aliquota_TextBox.Location = New System.Drawing.Point(175, 18)
        Me.aliquota_TextBox.Name = "aliquota_TextBox"
        Me.aliquota_TextBox.Size = New System.Drawing.Size(91, 20)
        Me.aliquota_TextBox.TabIndex = 55
        Me.aliquota_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(2, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 54
        Me.Label5.Text = "Tassi a credito"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(172, 3)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(95, 13)
        Me.Label9.TabIndex = 54
        Me.Label9.Text = "Aliquota fiscale (%)"
        '
        'tassi_credito_DataGrid
        '
        Me.tassi_credito_DataGrid.AllowDrop = True
        Me.tassi_credito_DataGrid.AllowUserToResizeColumns = False
        Me.tassi_credito_DataGrid.AllowUserToResizeRows = False
        Me.tassi_credito_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tassi_credito_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.tassi_credito_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tassi_credito_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_credito_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.tassi_credito_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tassi_credito_DataGrid.DefaultCellStyle = DataGridViewCellStyle8
        Me.tassi_credito_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tassi_credito_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.tassi_credito_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.tassi_credito_DataGrid.Name = "tassi_credito_DataGrid"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_credito_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.tassi_credito_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.tassi_credito_DataGrid.Size = New System.Drawing.Size(465, 226)
        Me.tassi_credito_DataGrid.TabIndex = 52
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label11)
        Me.SplitContainer2.Panel1.Controls.Add(Me.debitori_liquidazione_ComboBox)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label6)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.tassi_debito_DataGrid)
        Me.SplitContainer2.Size = New System.Drawing.Size(465, 299)
        Me.SplitContainer2.SplitterDistance = 69
        Me.SplitContainer2.TabIndex = 0
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(313, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(148, 13)
        Me.Label11.TabIndex = 58
        Me.Label11.Text = "Liquidazione trimestri antergati"
        '
        'debitori_liquidazione_ComboBox
        '
        Me.debitori_liquidazione_ComboBox.BackColor = System.Drawing.Color.White
        Me.debitori_liquidazione_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.debitori_liquidazione_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.debitori_liquidazione_ComboBox.FormattingEnabled = True
        Me.debitori_liquidazione_ComboBox.Location = New System.Drawing.Point(315, 19)
        Me.debitori_liquidazione_ComboBox.Name = "debitori_liquidazione_ComboBox"
        Me.debitori_liquidazione_ComboBox.Size = New System.Drawing.Size(146, 21)
        Me.debitori_liquidazione_ComboBox.TabIndex = 59
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(2, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 52
        Me.Label6.Text = "Tassi a debito"
        '
        'tassi_debito_DataGrid
        '
        Me.tassi_debito_DataGrid.AllowDrop = True
        Me.tassi_debito_DataGrid.AllowUserToResizeColumns = False
        Me.tassi_debito_DataGrid.AllowUserToResizeRows = False
        Me.tassi_debito_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tassi_debito_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.tassi_debito_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tassi_debito_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_debito_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.tassi_debito_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tassi_debito_DataGrid.DefaultCellStyle = DataGridViewCellStyle11
        Me.tassi_debito_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tassi_debito_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.tassi_debito_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.tassi_debito_DataGrid.Name = "tassi_debito_DataGrid"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_debito_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.tassi_debito_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.tassi_debito_DataGrid.Size = New System.Drawing.Size(465, 226)
        Me.tassi_debito_DataGrid.TabIndex = 48
        '
        'sub_costi_SplitContainer_B
        '
        Me.sub_costi_SplitContainer_B.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sub_costi_SplitContainer_B.Location = New System.Drawing.Point(0, 0)
        Me.sub_costi_SplitContainer_B.Name = "sub_costi_SplitContainer_B"
        Me.sub_costi_SplitContainer_B.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sub_costi_SplitContainer_B.Panel1
        '
        Me.sub_costi_SplitContainer_B.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'sub_costi_SplitContainer_B.Panel2
        '
        Me.sub_costi_SplitContainer_B.Panel2.Controls.Add(Me.SplitContainer4)
        Me.sub_costi_SplitContainer_B.Size = New System.Drawing.Size(467, 573)
        Me.sub_costi_SplitContainer_B.SplitterDistance = 270
        Me.sub_costi_SplitContainer_B.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label13)
        Me.SplitContainer3.Panel1.Controls.Add(Me.saldi_CMS_ComboBox)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label12)
        Me.SplitContainer3.Panel1.Controls.Add(Me.CMS_liquidazione_ComboBox)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label7)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.CMS_DataGrid)
        Me.SplitContainer3.Size = New System.Drawing.Size(467, 270)
        Me.SplitContainer3.SplitterDistance = 40
        Me.SplitContainer3.TabIndex = 0
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(168, 3)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(86, 13)
        Me.Label13.TabIndex = 64
        Me.Label13.Text = "Calcolo scoperto"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'saldi_CMS_ComboBox
        '
        Me.saldi_CMS_ComboBox.BackColor = System.Drawing.Color.White
        Me.saldi_CMS_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.saldi_CMS_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.saldi_CMS_ComboBox.FormattingEnabled = True
        Me.saldi_CMS_ComboBox.Location = New System.Drawing.Point(170, 18)
        Me.saldi_CMS_ComboBox.Name = "saldi_CMS_ComboBox"
        Me.saldi_CMS_ComboBox.Size = New System.Drawing.Size(100, 21)
        Me.saldi_CMS_ComboBox.TabIndex = 63
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(313, 3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(148, 13)
        Me.Label12.TabIndex = 62
        Me.Label12.Text = "Liquidazione trimestri antergati"
        '
        'CMS_liquidazione_ComboBox
        '
        Me.CMS_liquidazione_ComboBox.BackColor = System.Drawing.Color.White
        Me.CMS_liquidazione_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMS_liquidazione_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.CMS_liquidazione_ComboBox.FormattingEnabled = True
        Me.CMS_liquidazione_ComboBox.Location = New System.Drawing.Point(315, 18)
        Me.CMS_liquidazione_ComboBox.Name = "CMS_liquidazione_ComboBox"
        Me.CMS_liquidazione_ComboBox.Size = New System.Drawing.Size(146, 21)
        Me.CMS_liquidazione_ComboBox.TabIndex = 61
        '
        'Label7
        '
        Me.Label7.AutoEllipsis = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(2, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(116, 25)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Commissioni massimo scoperto"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label7.UseCompatibleTextRendering = True
        '
        'CMS_DataGrid
        '
        Me.CMS_DataGrid.AllowDrop = True
        Me.CMS_DataGrid.AllowUserToResizeColumns = False
        Me.CMS_DataGrid.AllowUserToResizeRows = False
        Me.CMS_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.CMS_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.CMS_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CMS_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.CMS_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CMS_DataGrid.DefaultCellStyle = DataGridViewCellStyle14
        Me.CMS_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CMS_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.CMS_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.CMS_DataGrid.Name = "CMS_DataGrid"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.CMS_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.CMS_DataGrid.Size = New System.Drawing.Size(467, 226)
        Me.CMS_DataGrid.TabIndex = 56
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer4.Panel1.Controls.Add(Me.speseUsura_TextBox)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label18)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label8)
        Me.SplitContainer4.Panel1.Controls.Add(Me.tot_cartacee_TextBox)
        Me.SplitContainer4.Panel1.Controls.Add(Me.tot_spese_TextBox)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label21)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label20)
        Me.SplitContainer4.Panel1.Controls.Add(Me.speseNoRicalc_TextBox)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label16)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.cartacee_DataGrid)
        Me.SplitContainer4.Size = New System.Drawing.Size(467, 299)
        Me.SplitContainer4.SplitterDistance = 69
        Me.SplitContainer4.TabIndex = 0
        '
        'speseUsura_TextBox
        '
        Me.speseUsura_TextBox.AllowDrop = True
        Me.speseUsura_TextBox.BackColor = System.Drawing.Color.White
        Me.speseUsura_TextBox.ForeColor = System.Drawing.Color.Black
        Me.speseUsura_TextBox.Location = New System.Drawing.Point(362, 43)
        Me.speseUsura_TextBox.Name = "speseUsura_TextBox"
        Me.speseUsura_TextBox.Size = New System.Drawing.Size(100, 20)
        Me.speseUsura_TextBox.TabIndex = 77
        Me.speseUsura_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoEllipsis = True
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label18.Location = New System.Drawing.Point(289, 37)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(73, 33)
        Me.Label18.TabIndex = 76
        Me.Label18.Text = "Spese per verifica usura"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoEllipsis = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(2, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 35)
        Me.Label8.TabIndex = 75
        Me.Label8.Text = "Riassunto competenze"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label8.UseCompatibleTextRendering = True
        '
        'tot_cartacee_TextBox
        '
        Me.tot_cartacee_TextBox.AllowDrop = True
        Me.tot_cartacee_TextBox.BackColor = System.Drawing.Color.White
        Me.tot_cartacee_TextBox.ForeColor = System.Drawing.Color.Black
        Me.tot_cartacee_TextBox.Location = New System.Drawing.Point(183, 9)
        Me.tot_cartacee_TextBox.Name = "tot_cartacee_TextBox"
        Me.tot_cartacee_TextBox.Size = New System.Drawing.Size(100, 20)
        Me.tot_cartacee_TextBox.TabIndex = 73
        Me.tot_cartacee_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tot_spese_TextBox
        '
        Me.tot_spese_TextBox.AllowDrop = True
        Me.tot_spese_TextBox.BackColor = System.Drawing.Color.White
        Me.tot_spese_TextBox.ForeColor = System.Drawing.Color.Black
        Me.tot_spese_TextBox.Location = New System.Drawing.Point(362, 9)
        Me.tot_spese_TextBox.Name = "tot_spese_TextBox"
        Me.tot_spese_TextBox.Size = New System.Drawing.Size(100, 20)
        Me.tot_spese_TextBox.TabIndex = 72
        Me.tot_spese_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoEllipsis = True
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label21.Location = New System.Drawing.Point(289, 3)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(73, 35)
        Me.Label21.TabIndex = 71
        Me.Label21.Text = "Spese/storni a debito"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label20.Location = New System.Drawing.Point(85, 12)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(78, 13)
        Me.Label20.TabIndex = 70
        Me.Label20.Text = "Totale a debito"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'speseNoRicalc_TextBox
        '
        Me.speseNoRicalc_TextBox.AllowDrop = True
        Me.speseNoRicalc_TextBox.BackColor = System.Drawing.Color.White
        Me.speseNoRicalc_TextBox.ForeColor = System.Drawing.Color.Black
        Me.speseNoRicalc_TextBox.Location = New System.Drawing.Point(183, 43)
        Me.speseNoRicalc_TextBox.Name = "speseNoRicalc_TextBox"
        Me.speseNoRicalc_TextBox.Size = New System.Drawing.Size(100, 20)
        Me.speseNoRicalc_TextBox.TabIndex = 69
        Me.speseNoRicalc_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoEllipsis = True
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label16.Location = New System.Drawing.Point(85, 40)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 26)
        Me.Label16.TabIndex = 68
        Me.Label16.Text = "Spese da stornare in ricalcolo"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cartacee_DataGrid
        '
        Me.cartacee_DataGrid.AllowDrop = True
        Me.cartacee_DataGrid.AllowUserToResizeColumns = False
        Me.cartacee_DataGrid.AllowUserToResizeRows = False
        Me.cartacee_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.cartacee_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.cartacee_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cartacee_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cartacee_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.cartacee_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.cartacee_DataGrid.DefaultCellStyle = DataGridViewCellStyle17
        Me.cartacee_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cartacee_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.cartacee_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.cartacee_DataGrid.Name = "cartacee_DataGrid"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cartacee_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.cartacee_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.cartacee_DataGrid.Size = New System.Drawing.Size(467, 226)
        Me.cartacee_DataGrid.TabIndex = 57
        '
        'speseToolTip
        '
        Me.speseToolTip.AutomaticDelay = 1000
        Me.speseToolTip.AutoPopDelay = 10000
        Me.speseToolTip.InitialDelay = 1000
        Me.speseToolTip.ReshowDelay = 1
        '
        'usuraMovToolTip
        '
        Me.usuraMovToolTip.AutomaticDelay = 1000
        Me.usuraMovToolTip.AutoPopDelay = 10000
        Me.usuraMovToolTip.InitialDelay = 1000
        Me.usuraMovToolTip.ReshowDelay = 1
        '
        'usuraScalToolTip
        '
        Me.usuraScalToolTip.AutomaticDelay = 1000
        Me.usuraScalToolTip.AutoPopDelay = 10000
        Me.usuraScalToolTip.InitialDelay = 1000
        Me.usuraScalToolTip.ReshowDelay = 1
        '
        'tot_spese_ToolTip
        '
        Me.tot_spese_ToolTip.AutomaticDelay = 1000
        Me.tot_spese_ToolTip.AutoPopDelay = 10000
        Me.tot_spese_ToolTip.InitialDelay = 1000
        Me.tot_spese_ToolTip.ReshowDelay = 1
        '
        'tot_cartacee_ToolTip
        '
        Me.tot_cartacee_ToolTip.AutomaticDelay = 1000
        Me.tot_cartacee_ToolTip.AutoPopDelay = 10000
        Me.tot_cartacee_ToolTip.InitialDelay = 1000
        Me.tot_cartacee_ToolTip.ReshowDelay = 1
        '
        'Form_inser_trimestre
        '
        Me.AcceptButton = Me.dummy_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(950, 697)
        Me.Controls.Add(Me.SplitContainer5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_inser_trimestre"
        Me.Text = "Inserimento dati trimestre"
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.trimestre_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anno_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.movimenti_TabPage.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel1.PerformLayout()
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scalare_TabPage.ResumeLayout(False)
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel1.PerformLayout()
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.ResumeLayout(False)
        Me.rettifiche_coincidenti_Panel.ResumeLayout(False)
        Me.rettifiche_coincidenti_Panel.PerformLayout()
        Me.disponibilità_scalare_Panel.ResumeLayout(False)
        Me.disponibilità_scalare_Panel.PerformLayout()
        Me.data_scalare_Panel.ResumeLayout(False)
        Me.data_scalare_Panel.PerformLayout()
        CType(Me.scalare_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.competenze_TabPage.ResumeLayout(False)
        Me.costi_SplitContainer.Panel1.ResumeLayout(False)
        Me.costi_SplitContainer.Panel2.ResumeLayout(False)
        Me.costi_SplitContainer.ResumeLayout(False)
        Me.sub_costi_SplitContainer_A.Panel1.ResumeLayout(False)
        Me.sub_costi_SplitContainer_A.Panel2.ResumeLayout(False)
        Me.sub_costi_SplitContainer_A.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.tassi_credito_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.tassi_debito_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sub_costi_SplitContainer_B.Panel1.ResumeLayout(False)
        Me.sub_costi_SplitContainer_B.Panel2.ResumeLayout(False)
        Me.sub_costi_SplitContainer_B.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.CMS_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        CType(Me.cartacee_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
