Partial Class Form_parametri_ricalcolo
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata mediante Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_parametri_ricalcolo))
        Me.Button_Annulla = New System.Windows.Forms.Button
        Me.Button_OK = New System.Windows.Forms.Button
        Me.dummy_Button = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.periodi_TabPage = New System.Windows.Forms.TabPage
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer9 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer11 = New System.Windows.Forms.SplitContainer
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ricalc_capital_var_creditori_CheckBox = New System.Windows.Forms.CheckBox
        Me.ante_creditori_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.soglia_creditori_DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.post_creditori_ComboBox = New System.Windows.Forms.ComboBox
        Me.creditori_Label = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.ricalc_capital_var_CMS_CheckBox = New System.Windows.Forms.CheckBox
        Me.post_CMS_ComboBox = New System.Windows.Forms.ComboBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.post_annuale_RadioButton = New System.Windows.Forms.RadioButton
        Me.post_trimestrale_RadioButton = New System.Windows.Forms.RadioButton
        Me.ante_CMS_ComboBox = New System.Windows.Forms.ComboBox
        Me.data_scalare_Panel = New System.Windows.Forms.Panel
        Me.ante_annuale_RadioButton = New System.Windows.Forms.RadioButton
        Me.ante_trimestrale_RadioButton = New System.Windows.Forms.RadioButton
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.soglia_CMS_DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Label19 = New System.Windows.Forms.Label
        Me.SplitContainer10 = New System.Windows.Forms.SplitContainer
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ricalc_capital_var_debitori_CheckBox = New System.Windows.Forms.CheckBox
        Me.post_debitori_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.ante_debitori_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.soglia_debitori_DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.ricalc_capital_var_spese_CheckBox = New System.Windows.Forms.CheckBox
        Me.post_spese_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.ante_spese_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.soglia_spese_DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Label24 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.griglia_Label = New System.Windows.Forms.Label
        Me.periodicità_DataGridView = New System.Windows.Forms.DataGridView
        Me.costi_TabPage = New System.Windows.Forms.TabPage
        Me.costi_SplitContainer = New System.Windows.Forms.SplitContainer
        Me.sub_costi_SplitContainer_A = New System.Windows.Forms.SplitContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.importa_credito_Legali_Button = New System.Windows.Forms.Button
        Me.importa_credito_BOT_Button = New System.Windows.Forms.Button
        Me.importa_credito_conto_Button = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.creditori_liquidazione_ComboBox = New System.Windows.Forms.ComboBox
        Me.tassi_credito_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.importa_debito_Legali_Button = New System.Windows.Forms.Button
        Me.importa_debito_BOT_Button = New System.Windows.Forms.Button
        Me.importa_debito_Button = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.debitori_liquidazione_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tassi_debito_DataGrid = New System.Windows.Forms.DataGridView
        Me.sub_costi_SplitContainer_B = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.importa_CMS_Button = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.saldi_CMS_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.CMS_liquidazione_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.CMS_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.importa_fidi_griglia_CMS_Button = New System.Windows.Forms.Button
        Me.importa_fidi_griglia_debitori_Button = New System.Windows.Forms.Button
        Me.controlla_fidi_Button = New System.Windows.Forms.Button
        Me.importa_fidi_debitori_Button = New System.Windows.Forms.Button
        Me.importa_fidi_CMS_Button = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.fidi_DataGrid = New System.Windows.Forms.DataGridView
        Me.storni_TabPage = New System.Windows.Forms.TabPage
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer
        Me.applica_rettifiche_CheckBox = New System.Windows.Forms.CheckBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.RipristinoSpeseTrimestrali_Button = New System.Windows.Forms.Button
        Me.AnnullamentoSpeseTrimestrali_Button = New System.Windows.Forms.Button
        Me.storni_DataGrid = New System.Windows.Forms.DataGridView
        Me.condizioni_TabPage = New System.Windows.Forms.TabPage
        Me.pos_extrafido_Label = New System.Windows.Forms.Label
        Me.pos_extrafido_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.scansione_competenze_ComboBox = New System.Windows.Forms.ComboBox
        Me.abilita_rettifiche_CheckBox = New System.Windows.Forms.CheckBox
        Me.ridetermina_fido_inferiore_CheckBox = New System.Windows.Forms.CheckBox
        Me.saldo_disponibile_GroupBox = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.saldo_disp_success_RadioButton = New System.Windows.Forms.RadioButton
        Me.saldo_disp_banca_RadioButton = New System.Windows.Forms.RadioButton
        Me.saldo_disp_rettif_RadioButton = New System.Windows.Forms.RadioButton
        Me.vedi_inserimento_Label = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.ordinamento_disponibili_ComboBox = New System.Windows.Forms.ComboBox
        Me.data_prescrizione_Label = New System.Windows.Forms.Label
        Me.data_prescrizione_Date_TimePicker = New System.Windows.Forms.DateTimePicker
        Me.competenza_GroupBox = New System.Windows.Forms.GroupBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.rimessa_decennio_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.rimessa_prescritto_ComboBox = New System.Windows.Forms.ComboBox
        Me.paga_GroupBox = New System.Windows.Forms.GroupBox
        Me.ricalc_paga_spese_CheckBox = New System.Windows.Forms.CheckBox
        Me.ricalc_paga_deb_CheckBox = New System.Windows.Forms.CheckBox
        Me.ricalc_paga_CMS_CheckBox = New System.Windows.Forms.CheckBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.tipo_rimessa_cred_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.calcolo_creditori_ComboBox = New System.Windows.Forms.ComboBox
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Valuta_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ordinamento_data_ComboBox = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.ricalc_ex_sentenza_CheckBox = New System.Windows.Forms.CheckBox
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer
        Me.cap_annuale_TUB_CheckBox = New System.Windows.Forms.CheckBox
        Me.cap_semplice_2013_CheckBox = New System.Windows.Forms.CheckBox
        Me.aliquota_cred_trimestre_CheckBox = New System.Windows.Forms.CheckBox
        Me.TabControl.SuspendLayout()
        Me.periodi_TabPage.SuspendLayout()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.SplitContainer9.Panel1.SuspendLayout()
        Me.SplitContainer9.Panel2.SuspendLayout()
        Me.SplitContainer9.SuspendLayout()
        Me.SplitContainer11.Panel1.SuspendLayout()
        Me.SplitContainer11.Panel2.SuspendLayout()
        Me.SplitContainer11.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.data_scalare_Panel.SuspendLayout()
        Me.SplitContainer10.Panel1.SuspendLayout()
        Me.SplitContainer10.Panel2.SuspendLayout()
        Me.SplitContainer10.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.periodicità_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.costi_TabPage.SuspendLayout()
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
        CType(Me.fidi_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.storni_TabPage.SuspendLayout()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        CType(Me.storni_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.condizioni_TabPage.SuspendLayout()
        Me.saldo_disponibile_GroupBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.competenza_GroupBox.SuspendLayout()
        Me.paga_GroupBox.SuspendLayout()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Annulla
        '
        Me.Button_Annulla.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_Annulla.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Annulla.Location = New System.Drawing.Point(892, 58)
        Me.Button_Annulla.Name = "Button_Annulla"
        Me.Button_Annulla.Size = New System.Drawing.Size(75, 28)
        Me.Button_Annulla.TabIndex = 22
        Me.Button_Annulla.Text = "Annulla"
        Me.Button_Annulla.UseVisualStyleBackColor = False
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.Location = New System.Drawing.Point(892, 15)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(75, 28)
        Me.Button_OK.TabIndex = 21
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = False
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
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.periodi_TabPage)
        Me.TabControl.Controls.Add(Me.costi_TabPage)
        Me.TabControl.Controls.Add(Me.storni_TabPage)
        Me.TabControl.Controls.Add(Me.condizioni_TabPage)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(990, 560)
        Me.TabControl.TabIndex = 49
        '
        'periodi_TabPage
        '
        Me.periodi_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.periodi_TabPage.Controls.Add(Me.SplitContainer5)
        Me.periodi_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.periodi_TabPage.Name = "periodi_TabPage"
        Me.periodi_TabPage.Size = New System.Drawing.Size(982, 534)
        Me.periodi_TabPage.TabIndex = 3
        Me.periodi_TabPage.Text = "Periodicità"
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
        Me.SplitContainer5.Panel1.Controls.Add(Me.SplitContainer9)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer5.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer5.Size = New System.Drawing.Size(982, 534)
        Me.SplitContainer5.SplitterDistance = 241
        Me.SplitContainer5.TabIndex = 0
        '
        'SplitContainer9
        '
        Me.SplitContainer9.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer9.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer9.Name = "SplitContainer9"
        Me.SplitContainer9.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer9.Panel1
        '
        Me.SplitContainer9.Panel1.Controls.Add(Me.SplitContainer11)
        '
        'SplitContainer9.Panel2
        '
        Me.SplitContainer9.Panel2.Controls.Add(Me.SplitContainer10)
        Me.SplitContainer9.Size = New System.Drawing.Size(982, 241)
        Me.SplitContainer9.SplitterDistance = 138
        Me.SplitContainer9.TabIndex = 0
        '
        'SplitContainer11
        '
        Me.SplitContainer11.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer11.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer11.Name = "SplitContainer11"
        '
        'SplitContainer11.Panel1
        '
        Me.SplitContainer11.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer11.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer11.Panel2
        '
        Me.SplitContainer11.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer11.Panel2.Controls.Add(Me.GroupBox5)
        Me.SplitContainer11.Size = New System.Drawing.Size(982, 138)
        Me.SplitContainer11.SplitterDistance = 475
        Me.SplitContainer11.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ricalc_capital_var_creditori_CheckBox)
        Me.GroupBox3.Controls.Add(Me.ante_creditori_ComboBox)
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.soglia_creditori_DateTimePicker)
        Me.GroupBox3.Controls.Add(Me.Label28)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label27)
        Me.GroupBox3.Controls.Add(Me.post_creditori_ComboBox)
        Me.GroupBox3.Controls.Add(Me.creditori_Label)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(475, 138)
        Me.GroupBox3.TabIndex = 88
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Capitalizzazione interessi creditori"
        '
        'ricalc_capital_var_creditori_CheckBox
        '
        Me.ricalc_capital_var_creditori_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_capital_var_creditori_CheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ricalc_capital_var_creditori_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_capital_var_creditori_CheckBox.Location = New System.Drawing.Point(283, 69)
        Me.ricalc_capital_var_creditori_CheckBox.Name = "ricalc_capital_var_creditori_CheckBox"
        Me.ricalc_capital_var_creditori_CheckBox.Size = New System.Drawing.Size(177, 24)
        Me.ricalc_capital_var_creditori_CheckBox.TabIndex = 85
        Me.ricalc_capital_var_creditori_CheckBox.Text = "Capitalizza subito alla variazione"
        Me.ricalc_capital_var_creditori_CheckBox.UseVisualStyleBackColor = False
        '
        'ante_creditori_ComboBox
        '
        Me.ante_creditori_ComboBox.BackColor = System.Drawing.Color.White
        Me.ante_creditori_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ante_creditori_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.ante_creditori_ComboBox.FormattingEnabled = True
        Me.ante_creditori_ComboBox.Location = New System.Drawing.Point(19, 39)
        Me.ante_creditori_ComboBox.Name = "ante_creditori_ComboBox"
        Me.ante_creditori_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.ante_creditori_ComboBox.TabIndex = 61
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.ForeColor = System.Drawing.Color.White
        Me.Label30.Location = New System.Drawing.Point(139, 116)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(54, 13)
        Me.Label30.TabIndex = 72
        Me.Label30.Text = "trimestrale"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(18, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 13)
        Me.Label16.TabIndex = 62
        Me.Label16.Text = "Capitalizzazione ante soglia"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.Color.White
        Me.Label29.Location = New System.Drawing.Point(139, 74)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(45, 13)
        Me.Label29.TabIndex = 71
        Me.Label29.Text = "annuale"
        '
        'soglia_creditori_DateTimePicker
        '
        Me.soglia_creditori_DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.soglia_creditori_DateTimePicker.Location = New System.Drawing.Point(181, 40)
        Me.soglia_creditori_DateTimePicker.Name = "soglia_creditori_DateTimePicker"
        Me.soglia_creditori_DateTimePicker.Size = New System.Drawing.Size(119, 20)
        Me.soglia_creditori_DateTimePicker.TabIndex = 63
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.White
        Me.Label28.Location = New System.Drawing.Point(18, 116)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(118, 13)
        Me.Label28.TabIndex = 70
        Me.Label28.Text = "Periodicità successiva: "
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(179, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(113, 13)
        Me.Label15.TabIndex = 64
        Me.Label15.Text = "Soglia capitalizzazione"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.Color.White
        Me.Label27.Location = New System.Drawing.Point(18, 74)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(119, 13)
        Me.Label27.TabIndex = 69
        Me.Label27.Text = "Periodicità precedente: "
        '
        'post_creditori_ComboBox
        '
        Me.post_creditori_ComboBox.BackColor = System.Drawing.Color.White
        Me.post_creditori_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.post_creditori_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.post_creditori_ComboBox.FormattingEnabled = True
        Me.post_creditori_ComboBox.Location = New System.Drawing.Point(326, 39)
        Me.post_creditori_ComboBox.Name = "post_creditori_ComboBox"
        Me.post_creditori_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.post_creditori_ComboBox.TabIndex = 65
        '
        'creditori_Label
        '
        Me.creditori_Label.ForeColor = System.Drawing.Color.White
        Me.creditori_Label.Location = New System.Drawing.Point(249, 95)
        Me.creditori_Label.Name = "creditori_Label"
        Me.creditori_Label.Size = New System.Drawing.Size(130, 13)
        Me.creditori_Label.TabIndex = 68
        Me.creditori_Label.Text = "data"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(325, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(135, 13)
        Me.Label14.TabIndex = 66
        Me.Label14.Text = "Capitalizzazione post soglia"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(18, 95)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(224, 13)
        Me.Label26.TabIndex = 67
        Me.Label26.Text = "Soglia periodicità (v. parametri calcolo banca):"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.ricalc_capital_var_CMS_CheckBox)
        Me.GroupBox5.Controls.Add(Me.post_CMS_ComboBox)
        Me.GroupBox5.Controls.Add(Me.Panel4)
        Me.GroupBox5.Controls.Add(Me.ante_CMS_ComboBox)
        Me.GroupBox5.Controls.Add(Me.data_scalare_Panel)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.soglia_CMS_DateTimePicker)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(503, 138)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Capitalizzazione CMS"
        '
        'ricalc_capital_var_CMS_CheckBox
        '
        Me.ricalc_capital_var_CMS_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_capital_var_CMS_CheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ricalc_capital_var_CMS_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_capital_var_CMS_CheckBox.Location = New System.Drawing.Point(162, 90)
        Me.ricalc_capital_var_CMS_CheckBox.Name = "ricalc_capital_var_CMS_CheckBox"
        Me.ricalc_capital_var_CMS_CheckBox.Size = New System.Drawing.Size(177, 24)
        Me.ricalc_capital_var_CMS_CheckBox.TabIndex = 86
        Me.ricalc_capital_var_CMS_CheckBox.Text = "Capitalizza subito alla variazione"
        Me.ricalc_capital_var_CMS_CheckBox.UseVisualStyleBackColor = False
        '
        'post_CMS_ComboBox
        '
        Me.post_CMS_ComboBox.BackColor = System.Drawing.Color.White
        Me.post_CMS_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.post_CMS_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.post_CMS_ComboBox.FormattingEnabled = True
        Me.post_CMS_ComboBox.Location = New System.Drawing.Point(349, 40)
        Me.post_CMS_ComboBox.Name = "post_CMS_ComboBox"
        Me.post_CMS_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.post_CMS_ComboBox.TabIndex = 65
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.post_annuale_RadioButton)
        Me.Panel4.Controls.Add(Me.post_trimestrale_RadioButton)
        Me.Panel4.Location = New System.Drawing.Point(349, 76)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(136, 55)
        Me.Panel4.TabIndex = 68
        '
        'post_annuale_RadioButton
        '
        Me.post_annuale_RadioButton.AutoSize = True
        Me.post_annuale_RadioButton.ForeColor = System.Drawing.Color.White
        Me.post_annuale_RadioButton.Location = New System.Drawing.Point(10, 28)
        Me.post_annuale_RadioButton.Name = "post_annuale_RadioButton"
        Me.post_annuale_RadioButton.Size = New System.Drawing.Size(101, 17)
        Me.post_annuale_RadioButton.TabIndex = 1
        Me.post_annuale_RadioButton.TabStop = True
        Me.post_annuale_RadioButton.Text = "Calcolo annuale"
        Me.post_annuale_RadioButton.UseVisualStyleBackColor = True
        '
        'post_trimestrale_RadioButton
        '
        Me.post_trimestrale_RadioButton.AutoSize = True
        Me.post_trimestrale_RadioButton.ForeColor = System.Drawing.Color.White
        Me.post_trimestrale_RadioButton.Location = New System.Drawing.Point(10, 5)
        Me.post_trimestrale_RadioButton.Name = "post_trimestrale_RadioButton"
        Me.post_trimestrale_RadioButton.Size = New System.Drawing.Size(110, 17)
        Me.post_trimestrale_RadioButton.TabIndex = 0
        Me.post_trimestrale_RadioButton.TabStop = True
        Me.post_trimestrale_RadioButton.Text = "Calcolo trimestrale"
        Me.post_trimestrale_RadioButton.UseVisualStyleBackColor = True
        '
        'ante_CMS_ComboBox
        '
        Me.ante_CMS_ComboBox.BackColor = System.Drawing.Color.White
        Me.ante_CMS_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ante_CMS_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.ante_CMS_ComboBox.FormattingEnabled = True
        Me.ante_CMS_ComboBox.Location = New System.Drawing.Point(20, 39)
        Me.ante_CMS_ComboBox.Name = "ante_CMS_ComboBox"
        Me.ante_CMS_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.ante_CMS_ComboBox.TabIndex = 61
        '
        'data_scalare_Panel
        '
        Me.data_scalare_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.data_scalare_Panel.Controls.Add(Me.ante_annuale_RadioButton)
        Me.data_scalare_Panel.Controls.Add(Me.ante_trimestrale_RadioButton)
        Me.data_scalare_Panel.Location = New System.Drawing.Point(19, 75)
        Me.data_scalare_Panel.Name = "data_scalare_Panel"
        Me.data_scalare_Panel.Size = New System.Drawing.Size(136, 55)
        Me.data_scalare_Panel.TabIndex = 67
        '
        'ante_annuale_RadioButton
        '
        Me.ante_annuale_RadioButton.AutoSize = True
        Me.ante_annuale_RadioButton.ForeColor = System.Drawing.Color.White
        Me.ante_annuale_RadioButton.Location = New System.Drawing.Point(10, 28)
        Me.ante_annuale_RadioButton.Name = "ante_annuale_RadioButton"
        Me.ante_annuale_RadioButton.Size = New System.Drawing.Size(101, 17)
        Me.ante_annuale_RadioButton.TabIndex = 1
        Me.ante_annuale_RadioButton.TabStop = True
        Me.ante_annuale_RadioButton.Text = "Calcolo annuale"
        Me.ante_annuale_RadioButton.UseVisualStyleBackColor = True
        '
        'ante_trimestrale_RadioButton
        '
        Me.ante_trimestrale_RadioButton.AutoSize = True
        Me.ante_trimestrale_RadioButton.ForeColor = System.Drawing.Color.White
        Me.ante_trimestrale_RadioButton.Location = New System.Drawing.Point(10, 5)
        Me.ante_trimestrale_RadioButton.Name = "ante_trimestrale_RadioButton"
        Me.ante_trimestrale_RadioButton.Size = New System.Drawing.Size(110, 17)
        Me.ante_trimestrale_RadioButton.TabIndex = 0
        Me.ante_trimestrale_RadioButton.TabStop = True
        Me.ante_trimestrale_RadioButton.Text = "Calcolo trimestrale"
        Me.ante_trimestrale_RadioButton.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(19, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(136, 13)
        Me.Label20.TabIndex = 62
        Me.Label20.Text = "Capitalizzazione ante soglia"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(346, 25)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(135, 13)
        Me.Label18.TabIndex = 66
        Me.Label18.Text = "Capitalizzazione post soglia"
        '
        'soglia_CMS_DateTimePicker
        '
        Me.soglia_CMS_DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.soglia_CMS_DateTimePicker.Location = New System.Drawing.Point(190, 40)
        Me.soglia_CMS_DateTimePicker.Name = "soglia_CMS_DateTimePicker"
        Me.soglia_CMS_DateTimePicker.Size = New System.Drawing.Size(119, 20)
        Me.soglia_CMS_DateTimePicker.TabIndex = 63
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(188, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(113, 13)
        Me.Label19.TabIndex = 64
        Me.Label19.Text = "Soglia capitalizzazione"
        '
        'SplitContainer10
        '
        Me.SplitContainer10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer10.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer10.Name = "SplitContainer10"
        '
        'SplitContainer10.Panel1
        '
        Me.SplitContainer10.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer10.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer10.Panel2
        '
        Me.SplitContainer10.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer10.Panel2.Controls.Add(Me.GroupBox4)
        Me.SplitContainer10.Size = New System.Drawing.Size(982, 99)
        Me.SplitContainer10.SplitterDistance = 475
        Me.SplitContainer10.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ricalc_capital_var_debitori_CheckBox)
        Me.GroupBox2.Controls.Add(Me.post_debitori_ComboBox)
        Me.GroupBox2.Controls.Add(Me.Label31)
        Me.GroupBox2.Controls.Add(Me.ante_debitori_ComboBox)
        Me.GroupBox2.Controls.Add(Me.Label32)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.soglia_debitori_DateTimePicker)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(475, 99)
        Me.GroupBox2.TabIndex = 87
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Capitalizzazione interessi debitori"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(17, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "Capitalizzazione ante soglia"
        '
        'ricalc_capital_var_debitori_CheckBox
        '
        Me.ricalc_capital_var_debitori_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_capital_var_debitori_CheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ricalc_capital_var_debitori_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_capital_var_debitori_CheckBox.Location = New System.Drawing.Point(282, 68)
        Me.ricalc_capital_var_debitori_CheckBox.Name = "ricalc_capital_var_debitori_CheckBox"
        Me.ricalc_capital_var_debitori_CheckBox.Size = New System.Drawing.Size(177, 24)
        Me.ricalc_capital_var_debitori_CheckBox.TabIndex = 86
        Me.ricalc_capital_var_debitori_CheckBox.Text = "Capitalizza subito alla variazione"
        Me.ricalc_capital_var_debitori_CheckBox.UseVisualStyleBackColor = False
        '
        'post_debitori_ComboBox
        '
        Me.post_debitori_ComboBox.BackColor = System.Drawing.Color.White
        Me.post_debitori_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.post_debitori_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.post_debitori_ComboBox.FormattingEnabled = True
        Me.post_debitori_ComboBox.Location = New System.Drawing.Point(325, 39)
        Me.post_debitori_ComboBox.Name = "post_debitori_ComboBox"
        Me.post_debitori_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.post_debitori_ComboBox.TabIndex = 65
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.ForeColor = System.Drawing.Color.White
        Me.Label31.Location = New System.Drawing.Point(147, 73)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(54, 13)
        Me.Label31.TabIndex = 73
        Me.Label31.Text = "trimestrale"
        '
        'ante_debitori_ComboBox
        '
        Me.ante_debitori_ComboBox.BackColor = System.Drawing.Color.White
        Me.ante_debitori_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ante_debitori_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.ante_debitori_ComboBox.FormattingEnabled = True
        Me.ante_debitori_ComboBox.Location = New System.Drawing.Point(18, 38)
        Me.ante_debitori_ComboBox.Name = "ante_debitori_ComboBox"
        Me.ante_debitori_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.ante_debitori_ComboBox.TabIndex = 61
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.ForeColor = System.Drawing.Color.White
        Me.Label32.Location = New System.Drawing.Point(17, 73)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(127, 13)
        Me.Label32.TabIndex = 72
        Me.Label32.Text = "Periodicità (permanente): "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(324, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 13)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Capitalizzazione post soglia"
        '
        'soglia_debitori_DateTimePicker
        '
        Me.soglia_debitori_DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.soglia_debitori_DateTimePicker.Location = New System.Drawing.Point(180, 39)
        Me.soglia_debitori_DateTimePicker.Name = "soglia_debitori_DateTimePicker"
        Me.soglia_debitori_DateTimePicker.Size = New System.Drawing.Size(119, 20)
        Me.soglia_debitori_DateTimePicker.TabIndex = 63
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(178, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 64
        Me.Label2.Text = "Soglia capitalizzazione"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ricalc_capital_var_spese_CheckBox)
        Me.GroupBox4.Controls.Add(Me.post_spese_ComboBox)
        Me.GroupBox4.Controls.Add(Me.Label33)
        Me.GroupBox4.Controls.Add(Me.ante_spese_ComboBox)
        Me.GroupBox4.Controls.Add(Me.Label34)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.soglia_spese_DateTimePicker)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(503, 99)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Capitalizzazione spese"
        '
        'ricalc_capital_var_spese_CheckBox
        '
        Me.ricalc_capital_var_spese_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_capital_var_spese_CheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ricalc_capital_var_spese_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_capital_var_spese_CheckBox.Location = New System.Drawing.Point(314, 67)
        Me.ricalc_capital_var_spese_CheckBox.Name = "ricalc_capital_var_spese_CheckBox"
        Me.ricalc_capital_var_spese_CheckBox.Size = New System.Drawing.Size(177, 24)
        Me.ricalc_capital_var_spese_CheckBox.TabIndex = 87
        Me.ricalc_capital_var_spese_CheckBox.Text = "Capitalizza subito alla variazione"
        Me.ricalc_capital_var_spese_CheckBox.UseVisualStyleBackColor = False
        '
        'post_spese_ComboBox
        '
        Me.post_spese_ComboBox.BackColor = System.Drawing.Color.White
        Me.post_spese_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.post_spese_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.post_spese_ComboBox.FormattingEnabled = True
        Me.post_spese_ComboBox.Location = New System.Drawing.Point(357, 39)
        Me.post_spese_ComboBox.Name = "post_spese_ComboBox"
        Me.post_spese_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.post_spese_ComboBox.TabIndex = 65
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.ForeColor = System.Drawing.Color.White
        Me.Label33.Location = New System.Drawing.Point(147, 72)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(54, 13)
        Me.Label33.TabIndex = 75
        Me.Label33.Text = "trimestrale"
        '
        'ante_spese_ComboBox
        '
        Me.ante_spese_ComboBox.BackColor = System.Drawing.Color.White
        Me.ante_spese_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ante_spese_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.ante_spese_ComboBox.FormattingEnabled = True
        Me.ante_spese_ComboBox.Location = New System.Drawing.Point(18, 37)
        Me.ante_spese_ComboBox.Name = "ante_spese_ComboBox"
        Me.ante_spese_ComboBox.Size = New System.Drawing.Size(134, 21)
        Me.ante_spese_ComboBox.TabIndex = 61
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.ForeColor = System.Drawing.Color.White
        Me.Label34.Location = New System.Drawing.Point(17, 72)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(127, 13)
        Me.Label34.TabIndex = 74
        Me.Label34.Text = "Periodicità (permanente): "
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(17, 22)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(136, 13)
        Me.Label25.TabIndex = 62
        Me.Label25.Text = "Capitalizzazione ante soglia"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(356, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(135, 13)
        Me.Label23.TabIndex = 66
        Me.Label23.Text = "Capitalizzazione post soglia"
        '
        'soglia_spese_DateTimePicker
        '
        Me.soglia_spese_DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.soglia_spese_DateTimePicker.Location = New System.Drawing.Point(195, 39)
        Me.soglia_spese_DateTimePicker.Name = "soglia_spese_DateTimePicker"
        Me.soglia_spese_DateTimePicker.Size = New System.Drawing.Size(119, 20)
        Me.soglia_spese_DateTimePicker.TabIndex = 63
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(192, 23)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(113, 13)
        Me.Label24.TabIndex = 64
        Me.Label24.Text = "Soglia capitalizzazione"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.griglia_Label)
        Me.GroupBox1.Controls.Add(Me.periodicità_DataGridView)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(982, 289)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tabella periodicità"
        '
        'griglia_Label
        '
        Me.griglia_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_Label.Location = New System.Drawing.Point(3, 16)
        Me.griglia_Label.Name = "griglia_Label"
        Me.griglia_Label.Size = New System.Drawing.Size(976, 270)
        Me.griglia_Label.TabIndex = 42
        Me.griglia_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'periodicità_DataGridView
        '
        Me.periodicità_DataGridView.AllowDrop = True
        Me.periodicità_DataGridView.AllowUserToResizeColumns = False
        Me.periodicità_DataGridView.AllowUserToResizeRows = False
        Me.periodicità_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.periodicità_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.periodicità_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.periodicità_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.periodicità_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.periodicità_DataGridView.DefaultCellStyle = DataGridViewCellStyle20
        Me.periodicità_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.periodicità_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.periodicità_DataGridView.Location = New System.Drawing.Point(3, 16)
        Me.periodicità_DataGridView.Name = "periodicità_DataGridView"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.periodicità_DataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.periodicità_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.periodicità_DataGridView.Size = New System.Drawing.Size(976, 270)
        Me.periodicità_DataGridView.TabIndex = 41
        '
        'costi_TabPage
        '
        Me.costi_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.costi_TabPage.Controls.Add(Me.costi_SplitContainer)
        Me.costi_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.costi_TabPage.Name = "costi_TabPage"
        Me.costi_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.costi_TabPage.Size = New System.Drawing.Size(982, 534)
        Me.costi_TabPage.TabIndex = 1
        Me.costi_TabPage.Text = "Elementi competenze"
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
        Me.costi_SplitContainer.Size = New System.Drawing.Size(976, 528)
        Me.costi_SplitContainer.SplitterDistance = 500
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
        Me.sub_costi_SplitContainer_A.Size = New System.Drawing.Size(500, 528)
        Me.sub_costi_SplitContainer_A.SplitterDistance = 264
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.importa_credito_Legali_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.importa_credito_BOT_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.importa_credito_conto_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.creditori_liquidazione_ComboBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tassi_credito_DataGrid)
        Me.SplitContainer1.Size = New System.Drawing.Size(500, 264)
        Me.SplitContainer1.SplitterDistance = 39
        Me.SplitContainer1.TabIndex = 0
        '
        'importa_credito_Legali_Button
        '
        Me.importa_credito_Legali_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_credito_Legali_Button.Location = New System.Drawing.Point(270, 10)
        Me.importa_credito_Legali_Button.Name = "importa_credito_Legali_Button"
        Me.importa_credito_Legali_Button.Size = New System.Drawing.Size(75, 23)
        Me.importa_credito_Legali_Button.TabIndex = 64
        Me.importa_credito_Legali_Button.Text = "Da Legali"
        Me.importa_credito_Legali_Button.UseVisualStyleBackColor = False
        '
        'importa_credito_BOT_Button
        '
        Me.importa_credito_BOT_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_credito_BOT_Button.Location = New System.Drawing.Point(185, 10)
        Me.importa_credito_BOT_Button.Name = "importa_credito_BOT_Button"
        Me.importa_credito_BOT_Button.Size = New System.Drawing.Size(75, 23)
        Me.importa_credito_BOT_Button.TabIndex = 63
        Me.importa_credito_BOT_Button.Text = "Da BOT"
        Me.importa_credito_BOT_Button.UseVisualStyleBackColor = False
        '
        'importa_credito_conto_Button
        '
        Me.importa_credito_conto_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_credito_conto_Button.Location = New System.Drawing.Point(100, 10)
        Me.importa_credito_conto_Button.Name = "importa_credito_conto_Button"
        Me.importa_credito_conto_Button.Size = New System.Drawing.Size(75, 23)
        Me.importa_credito_conto_Button.TabIndex = 62
        Me.importa_credito_conto_Button.Text = "Da conto"
        Me.importa_credito_conto_Button.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(351, 2)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(148, 13)
        Me.Label10.TabIndex = 60
        Me.Label10.Text = "Liquidazione trimestri antergati"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(3, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 54
        Me.Label5.Text = "Tassi a credito"
        '
        'creditori_liquidazione_ComboBox
        '
        Me.creditori_liquidazione_ComboBox.BackColor = System.Drawing.Color.White
        Me.creditori_liquidazione_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.creditori_liquidazione_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.creditori_liquidazione_ComboBox.FormattingEnabled = True
        Me.creditori_liquidazione_ComboBox.Location = New System.Drawing.Point(353, 17)
        Me.creditori_liquidazione_ComboBox.Name = "creditori_liquidazione_ComboBox"
        Me.creditori_liquidazione_ComboBox.Size = New System.Drawing.Size(146, 21)
        Me.creditori_liquidazione_ComboBox.TabIndex = 57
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
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_credito_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.tassi_credito_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tassi_credito_DataGrid.DefaultCellStyle = DataGridViewCellStyle17
        Me.tassi_credito_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tassi_credito_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.tassi_credito_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.tassi_credito_DataGrid.Name = "tassi_credito_DataGrid"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_credito_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.tassi_credito_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.tassi_credito_DataGrid.Size = New System.Drawing.Size(500, 221)
        Me.tassi_credito_DataGrid.TabIndex = 52
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer2.Panel1.Controls.Add(Me.importa_debito_Legali_Button)
        Me.SplitContainer2.Panel1.Controls.Add(Me.importa_debito_BOT_Button)
        Me.SplitContainer2.Panel1.Controls.Add(Me.importa_debito_Button)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label11)
        Me.SplitContainer2.Panel1.Controls.Add(Me.debitori_liquidazione_ComboBox)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label6)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.tassi_debito_DataGrid)
        Me.SplitContainer2.Size = New System.Drawing.Size(500, 260)
        Me.SplitContainer2.SplitterDistance = 39
        Me.SplitContainer2.TabIndex = 0
        '
        'importa_debito_Legali_Button
        '
        Me.importa_debito_Legali_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_debito_Legali_Button.Location = New System.Drawing.Point(270, 10)
        Me.importa_debito_Legali_Button.Name = "importa_debito_Legali_Button"
        Me.importa_debito_Legali_Button.Size = New System.Drawing.Size(75, 23)
        Me.importa_debito_Legali_Button.TabIndex = 66
        Me.importa_debito_Legali_Button.Text = "Da Legali"
        Me.importa_debito_Legali_Button.UseVisualStyleBackColor = False
        '
        'importa_debito_BOT_Button
        '
        Me.importa_debito_BOT_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_debito_BOT_Button.Location = New System.Drawing.Point(185, 10)
        Me.importa_debito_BOT_Button.Name = "importa_debito_BOT_Button"
        Me.importa_debito_BOT_Button.Size = New System.Drawing.Size(75, 23)
        Me.importa_debito_BOT_Button.TabIndex = 65
        Me.importa_debito_BOT_Button.Text = "Da BOT"
        Me.importa_debito_BOT_Button.UseVisualStyleBackColor = False
        '
        'importa_debito_Button
        '
        Me.importa_debito_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_debito_Button.Location = New System.Drawing.Point(100, 10)
        Me.importa_debito_Button.Name = "importa_debito_Button"
        Me.importa_debito_Button.Size = New System.Drawing.Size(75, 23)
        Me.importa_debito_Button.TabIndex = 61
        Me.importa_debito_Button.Text = "Da conto"
        Me.importa_debito_Button.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(351, 2)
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
        Me.debitori_liquidazione_ComboBox.Location = New System.Drawing.Point(353, 17)
        Me.debitori_liquidazione_ComboBox.Name = "debitori_liquidazione_ComboBox"
        Me.debitori_liquidazione_ComboBox.Size = New System.Drawing.Size(146, 21)
        Me.debitori_liquidazione_ComboBox.TabIndex = 59
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(3, 14)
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
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_debito_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.tassi_debito_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tassi_debito_DataGrid.DefaultCellStyle = DataGridViewCellStyle10
        Me.tassi_debito_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tassi_debito_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.tassi_debito_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.tassi_debito_DataGrid.Name = "tassi_debito_DataGrid"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_debito_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.tassi_debito_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.tassi_debito_DataGrid.Size = New System.Drawing.Size(500, 217)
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
        Me.sub_costi_SplitContainer_B.Size = New System.Drawing.Size(472, 528)
        Me.sub_costi_SplitContainer_B.SplitterDistance = 264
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
        Me.SplitContainer3.Panel1.Controls.Add(Me.importa_CMS_Button)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label13)
        Me.SplitContainer3.Panel1.Controls.Add(Me.saldi_CMS_ComboBox)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label12)
        Me.SplitContainer3.Panel1.Controls.Add(Me.CMS_liquidazione_ComboBox)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label7)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.CMS_DataGrid)
        Me.SplitContainer3.Size = New System.Drawing.Size(472, 264)
        Me.SplitContainer3.SplitterDistance = 39
        Me.SplitContainer3.TabIndex = 0
        '
        'importa_CMS_Button
        '
        Me.importa_CMS_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_CMS_Button.Location = New System.Drawing.Point(123, 10)
        Me.importa_CMS_Button.Name = "importa_CMS_Button"
        Me.importa_CMS_Button.Size = New System.Drawing.Size(75, 23)
        Me.importa_CMS_Button.TabIndex = 52
        Me.importa_CMS_Button.Text = "Da conto"
        Me.importa_CMS_Button.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(211, 2)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(86, 13)
        Me.Label13.TabIndex = 64
        Me.Label13.Text = "Calcolo scoperto"
        '
        'saldi_CMS_ComboBox
        '
        Me.saldi_CMS_ComboBox.BackColor = System.Drawing.Color.White
        Me.saldi_CMS_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.saldi_CMS_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.saldi_CMS_ComboBox.FormattingEnabled = True
        Me.saldi_CMS_ComboBox.Location = New System.Drawing.Point(212, 17)
        Me.saldi_CMS_ComboBox.Name = "saldi_CMS_ComboBox"
        Me.saldi_CMS_ComboBox.Size = New System.Drawing.Size(100, 21)
        Me.saldi_CMS_ComboBox.TabIndex = 63
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(324, 2)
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
        Me.CMS_liquidazione_ComboBox.Location = New System.Drawing.Point(326, 17)
        Me.CMS_liquidazione_ComboBox.Name = "CMS_liquidazione_ComboBox"
        Me.CMS_liquidazione_ComboBox.Size = New System.Drawing.Size(146, 21)
        Me.CMS_liquidazione_ComboBox.TabIndex = 61
        '
        'Label7
        '
        Me.Label7.AutoEllipsis = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(4, 8)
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
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.CMS_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CMS_DataGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.CMS_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CMS_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.CMS_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.CMS_DataGrid.Name = "CMS_DataGrid"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.CMS_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.CMS_DataGrid.Size = New System.Drawing.Size(472, 221)
        Me.CMS_DataGrid.TabIndex = 56
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer4.Panel1.Controls.Add(Me.importa_fidi_griglia_CMS_Button)
        Me.SplitContainer4.Panel1.Controls.Add(Me.importa_fidi_griglia_debitori_Button)
        Me.SplitContainer4.Panel1.Controls.Add(Me.controlla_fidi_Button)
        Me.SplitContainer4.Panel1.Controls.Add(Me.importa_fidi_debitori_Button)
        Me.SplitContainer4.Panel1.Controls.Add(Me.importa_fidi_CMS_Button)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label9)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.fidi_DataGrid)
        Me.SplitContainer4.Size = New System.Drawing.Size(472, 260)
        Me.SplitContainer4.SplitterDistance = 39
        Me.SplitContainer4.TabIndex = 0
        '
        'importa_fidi_griglia_CMS_Button
        '
        Me.importa_fidi_griglia_CMS_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_fidi_griglia_CMS_Button.Location = New System.Drawing.Point(344, 39)
        Me.importa_fidi_griglia_CMS_Button.Name = "importa_fidi_griglia_CMS_Button"
        Me.importa_fidi_griglia_CMS_Button.Size = New System.Drawing.Size(113, 23)
        Me.importa_fidi_griglia_CMS_Button.TabIndex = 67
        Me.importa_fidi_griglia_CMS_Button.Text = "Da tabella (CMS)"
        Me.importa_fidi_griglia_CMS_Button.UseVisualStyleBackColor = False
        Me.importa_fidi_griglia_CMS_Button.Visible = False
        '
        'importa_fidi_griglia_debitori_Button
        '
        Me.importa_fidi_griglia_debitori_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_fidi_griglia_debitori_Button.Location = New System.Drawing.Point(216, 39)
        Me.importa_fidi_griglia_debitori_Button.Name = "importa_fidi_griglia_debitori_Button"
        Me.importa_fidi_griglia_debitori_Button.Size = New System.Drawing.Size(113, 23)
        Me.importa_fidi_griglia_debitori_Button.TabIndex = 66
        Me.importa_fidi_griglia_debitori_Button.Text = "Da tabella (Deb.)"
        Me.importa_fidi_griglia_debitori_Button.UseVisualStyleBackColor = False
        Me.importa_fidi_griglia_debitori_Button.Visible = False
        '
        'controlla_fidi_Button
        '
        Me.controlla_fidi_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.controlla_fidi_Button.Location = New System.Drawing.Point(90, 39)
        Me.controlla_fidi_Button.Name = "controlla_fidi_Button"
        Me.controlla_fidi_Button.Size = New System.Drawing.Size(113, 23)
        Me.controlla_fidi_Button.TabIndex = 65
        Me.controlla_fidi_Button.Text = "Controlla"
        Me.controlla_fidi_Button.UseVisualStyleBackColor = False
        Me.controlla_fidi_Button.Visible = False
        '
        'importa_fidi_debitori_Button
        '
        Me.importa_fidi_debitori_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_fidi_debitori_Button.Location = New System.Drawing.Point(216, 9)
        Me.importa_fidi_debitori_Button.Name = "importa_fidi_debitori_Button"
        Me.importa_fidi_debitori_Button.Size = New System.Drawing.Size(113, 23)
        Me.importa_fidi_debitori_Button.TabIndex = 64
        Me.importa_fidi_debitori_Button.Text = "Da conto (Deb.)"
        Me.importa_fidi_debitori_Button.UseVisualStyleBackColor = False
        '
        'importa_fidi_CMS_Button
        '
        Me.importa_fidi_CMS_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.importa_fidi_CMS_Button.Location = New System.Drawing.Point(345, 9)
        Me.importa_fidi_CMS_Button.Name = "importa_fidi_CMS_Button"
        Me.importa_fidi_CMS_Button.Size = New System.Drawing.Size(112, 23)
        Me.importa_fidi_CMS_Button.TabIndex = 63
        Me.importa_fidi_CMS_Button.Text = "Da conto (CMS)"
        Me.importa_fidi_CMS_Button.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(3, 14)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 13)
        Me.Label9.TabIndex = 53
        Me.Label9.Text = "Limiti di fido"
        '
        'fidi_DataGrid
        '
        Me.fidi_DataGrid.AllowDrop = True
        Me.fidi_DataGrid.AllowUserToResizeColumns = False
        Me.fidi_DataGrid.AllowUserToResizeRows = False
        Me.fidi_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.fidi_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.fidi_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.fidi_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fidi_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.fidi_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fidi_DataGrid.DefaultCellStyle = DataGridViewCellStyle7
        Me.fidi_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fidi_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.fidi_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.fidi_DataGrid.Name = "fidi_DataGrid"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fidi_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.fidi_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.fidi_DataGrid.Size = New System.Drawing.Size(472, 217)
        Me.fidi_DataGrid.TabIndex = 53
        '
        'storni_TabPage
        '
        Me.storni_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.storni_TabPage.Controls.Add(Me.SplitContainer7)
        Me.storni_TabPage.Controls.Add(Me.dummy_Button)
        Me.storni_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.storni_TabPage.Name = "storni_TabPage"
        Me.storni_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.storni_TabPage.Size = New System.Drawing.Size(982, 534)
        Me.storni_TabPage.TabIndex = 2
        Me.storni_TabPage.Text = "Storni e altre correzioni"
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer7.Name = "SplitContainer7"
        Me.SplitContainer7.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.Controls.Add(Me.applica_rettifiche_CheckBox)
        Me.SplitContainer7.Panel1.Controls.Add(Me.Label36)
        Me.SplitContainer7.Panel1.Controls.Add(Me.RipristinoSpeseTrimestrali_Button)
        Me.SplitContainer7.Panel1.Controls.Add(Me.AnnullamentoSpeseTrimestrali_Button)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.storni_DataGrid)
        Me.SplitContainer7.Size = New System.Drawing.Size(976, 528)
        Me.SplitContainer7.SplitterDistance = 39
        Me.SplitContainer7.TabIndex = 41
        '
        'applica_rettifiche_CheckBox
        '
        Me.applica_rettifiche_CheckBox.AutoSize = True
        Me.applica_rettifiche_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.applica_rettifiche_CheckBox.ForeColor = System.Drawing.Color.White
        Me.applica_rettifiche_CheckBox.Location = New System.Drawing.Point(513, 13)
        Me.applica_rettifiche_CheckBox.Name = "applica_rettifiche_CheckBox"
        Me.applica_rettifiche_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.applica_rettifiche_CheckBox.Size = New System.Drawing.Size(104, 17)
        Me.applica_rettifiche_CheckBox.TabIndex = 94
        Me.applica_rettifiche_CheckBox.Text = "Applica rettifiche"
        Me.applica_rettifiche_CheckBox.UseVisualStyleBackColor = False
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(0, 24)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(133, 13)
        Me.Label36.TabIndex = 93
        Me.Label36.Text = "Elenco movimenti di storno"
        '
        'RipristinoSpeseTrimestrali_Button
        '
        Me.RipristinoSpeseTrimestrali_Button.Location = New System.Drawing.Point(829, 3)
        Me.RipristinoSpeseTrimestrali_Button.Name = "RipristinoSpeseTrimestrali_Button"
        Me.RipristinoSpeseTrimestrali_Button.Size = New System.Drawing.Size(120, 34)
        Me.RipristinoSpeseTrimestrali_Button.TabIndex = 92
        Me.RipristinoSpeseTrimestrali_Button.Text = "Ripristino effetto spese trimestrali"
        Me.RipristinoSpeseTrimestrali_Button.UseVisualStyleBackColor = True
        '
        'AnnullamentoSpeseTrimestrali_Button
        '
        Me.AnnullamentoSpeseTrimestrali_Button.Location = New System.Drawing.Point(662, 3)
        Me.AnnullamentoSpeseTrimestrali_Button.Name = "AnnullamentoSpeseTrimestrali_Button"
        Me.AnnullamentoSpeseTrimestrali_Button.Size = New System.Drawing.Size(120, 34)
        Me.AnnullamentoSpeseTrimestrali_Button.TabIndex = 91
        Me.AnnullamentoSpeseTrimestrali_Button.Text = "Annullamento effetto spese trimestrali"
        Me.AnnullamentoSpeseTrimestrali_Button.UseVisualStyleBackColor = True
        '
        'storni_DataGrid
        '
        Me.storni_DataGrid.AllowDrop = True
        Me.storni_DataGrid.AllowUserToResizeColumns = False
        Me.storni_DataGrid.AllowUserToResizeRows = False
        Me.storni_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.storni_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.storni_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.storni_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.storni_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.storni_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.storni_DataGrid.DefaultCellStyle = DataGridViewCellStyle21
        Me.storni_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.storni_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.storni_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.storni_DataGrid.Name = "storni_DataGrid"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.storni_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.storni_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.storni_DataGrid.Size = New System.Drawing.Size(976, 485)
        Me.storni_DataGrid.TabIndex = 41
        '
        'condizioni_TabPage
        '
        Me.condizioni_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.condizioni_TabPage.Controls.Add(Me.pos_extrafido_Label)
        Me.condizioni_TabPage.Controls.Add(Me.pos_extrafido_ComboBox)
        Me.condizioni_TabPage.Controls.Add(Me.Label22)
        Me.condizioni_TabPage.Controls.Add(Me.scansione_competenze_ComboBox)
        Me.condizioni_TabPage.Controls.Add(Me.abilita_rettifiche_CheckBox)
        Me.condizioni_TabPage.Controls.Add(Me.ridetermina_fido_inferiore_CheckBox)
        Me.condizioni_TabPage.Controls.Add(Me.saldo_disponibile_GroupBox)
        Me.condizioni_TabPage.Controls.Add(Me.vedi_inserimento_Label)
        Me.condizioni_TabPage.Controls.Add(Me.Label17)
        Me.condizioni_TabPage.Controls.Add(Me.ordinamento_disponibili_ComboBox)
        Me.condizioni_TabPage.Controls.Add(Me.data_prescrizione_Label)
        Me.condizioni_TabPage.Controls.Add(Me.data_prescrizione_Date_TimePicker)
        Me.condizioni_TabPage.Controls.Add(Me.competenza_GroupBox)
        Me.condizioni_TabPage.Controls.Add(Me.paga_GroupBox)
        Me.condizioni_TabPage.Controls.Add(Me.Label35)
        Me.condizioni_TabPage.Controls.Add(Me.tipo_rimessa_cred_ComboBox)
        Me.condizioni_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.condizioni_TabPage.Name = "condizioni_TabPage"
        Me.condizioni_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.condizioni_TabPage.Size = New System.Drawing.Size(982, 534)
        Me.condizioni_TabPage.TabIndex = 4
        Me.condizioni_TabPage.Text = "Condizioni rimesse"
        '
        'pos_extrafido_Label
        '
        Me.pos_extrafido_Label.ForeColor = System.Drawing.Color.White
        Me.pos_extrafido_Label.Location = New System.Drawing.Point(570, 233)
        Me.pos_extrafido_Label.Name = "pos_extrafido_Label"
        Me.pos_extrafido_Label.Size = New System.Drawing.Size(107, 35)
        Me.pos_extrafido_Label.TabIndex = 93
        Me.pos_extrafido_Label.Text = "Pagamento capitale legittimo extra fido"
        Me.pos_extrafido_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pos_extrafido_ComboBox
        '
        Me.pos_extrafido_ComboBox.BackColor = System.Drawing.Color.White
        Me.pos_extrafido_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pos_extrafido_ComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pos_extrafido_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.pos_extrafido_ComboBox.FormattingEnabled = True
        Me.pos_extrafido_ComboBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pos_extrafido_ComboBox.Location = New System.Drawing.Point(679, 241)
        Me.pos_extrafido_ComboBox.MaxDropDownItems = 4
        Me.pos_extrafido_ComboBox.Name = "pos_extrafido_ComboBox"
        Me.pos_extrafido_ComboBox.Size = New System.Drawing.Size(180, 21)
        Me.pos_extrafido_ComboBox.TabIndex = 92
        '
        'Label22
        '
        Me.Label22.ForeColor = System.Drawing.Color.White
        Me.Label22.Location = New System.Drawing.Point(570, 172)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(107, 35)
        Me.Label22.TabIndex = 91
        Me.Label22.Text = "Scansione elementi pagamento rimesse"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scansione_competenze_ComboBox
        '
        Me.scansione_competenze_ComboBox.BackColor = System.Drawing.Color.White
        Me.scansione_competenze_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.scansione_competenze_ComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scansione_competenze_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.scansione_competenze_ComboBox.FormattingEnabled = True
        Me.scansione_competenze_ComboBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.scansione_competenze_ComboBox.Location = New System.Drawing.Point(679, 180)
        Me.scansione_competenze_ComboBox.MaxDropDownItems = 4
        Me.scansione_competenze_ComboBox.Name = "scansione_competenze_ComboBox"
        Me.scansione_competenze_ComboBox.Size = New System.Drawing.Size(180, 21)
        Me.scansione_competenze_ComboBox.TabIndex = 90
        '
        'abilita_rettifiche_CheckBox
        '
        Me.abilita_rettifiche_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.abilita_rettifiche_CheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.abilita_rettifiche_CheckBox.ForeColor = System.Drawing.Color.White
        Me.abilita_rettifiche_CheckBox.Location = New System.Drawing.Point(8, 502)
        Me.abilita_rettifiche_CheckBox.Name = "abilita_rettifiche_CheckBox"
        Me.abilita_rettifiche_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.abilita_rettifiche_CheckBox.Size = New System.Drawing.Size(286, 24)
        Me.abilita_rettifiche_CheckBox.TabIndex = 89
        Me.abilita_rettifiche_CheckBox.Text = "Abilita controllo rettifiche competenze"
        Me.abilita_rettifiche_CheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.abilita_rettifiche_CheckBox.UseVisualStyleBackColor = False
        Me.abilita_rettifiche_CheckBox.Visible = False
        '
        'ridetermina_fido_inferiore_CheckBox
        '
        Me.ridetermina_fido_inferiore_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ridetermina_fido_inferiore_CheckBox.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ridetermina_fido_inferiore_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ridetermina_fido_inferiore_CheckBox.Location = New System.Drawing.Point(113, 90)
        Me.ridetermina_fido_inferiore_CheckBox.Name = "ridetermina_fido_inferiore_CheckBox"
        Me.ridetermina_fido_inferiore_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ridetermina_fido_inferiore_CheckBox.Size = New System.Drawing.Size(286, 24)
        Me.ridetermina_fido_inferiore_CheckBox.TabIndex = 88
        Me.ridetermina_fido_inferiore_CheckBox.Text = "Ridetermina competenze intra/extra se fido inferiore"
        Me.ridetermina_fido_inferiore_CheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ridetermina_fido_inferiore_CheckBox.UseVisualStyleBackColor = False
        Me.ridetermina_fido_inferiore_CheckBox.Visible = False
        '
        'saldo_disponibile_GroupBox
        '
        Me.saldo_disponibile_GroupBox.Controls.Add(Me.Panel1)
        Me.saldo_disponibile_GroupBox.ForeColor = System.Drawing.Color.White
        Me.saldo_disponibile_GroupBox.Location = New System.Drawing.Point(113, 147)
        Me.saldo_disponibile_GroupBox.Name = "saldo_disponibile_GroupBox"
        Me.saldo_disponibile_GroupBox.Size = New System.Drawing.Size(313, 121)
        Me.saldo_disponibile_GroupBox.TabIndex = 72
        Me.saldo_disponibile_GroupBox.TabStop = False
        Me.saldo_disponibile_GroupBox.Text = "Saldo da verificare"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.saldo_disp_success_RadioButton)
        Me.Panel1.Controls.Add(Me.saldo_disp_banca_RadioButton)
        Me.Panel1.Controls.Add(Me.saldo_disp_rettif_RadioButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(307, 102)
        Me.Panel1.TabIndex = 73
        '
        'saldo_disp_success_RadioButton
        '
        Me.saldo_disp_success_RadioButton.AutoSize = True
        Me.saldo_disp_success_RadioButton.ForeColor = System.Drawing.Color.White
        Me.saldo_disp_success_RadioButton.Location = New System.Drawing.Point(16, 69)
        Me.saldo_disp_success_RadioButton.Name = "saldo_disp_success_RadioButton"
        Me.saldo_disp_success_RadioButton.Size = New System.Drawing.Size(213, 17)
        Me.saldo_disp_success_RadioButton.TabIndex = 2
        Me.saldo_disp_success_RadioButton.TabStop = True
        Me.saldo_disp_success_RadioButton.Text = "Saldo disponibile successivo al ricalcolo"
        Me.saldo_disp_success_RadioButton.UseVisualStyleBackColor = True
        '
        'saldo_disp_banca_RadioButton
        '
        Me.saldo_disp_banca_RadioButton.AutoSize = True
        Me.saldo_disp_banca_RadioButton.ForeColor = System.Drawing.Color.White
        Me.saldo_disp_banca_RadioButton.Location = New System.Drawing.Point(16, 41)
        Me.saldo_disp_banca_RadioButton.Name = "saldo_disp_banca_RadioButton"
        Me.saldo_disp_banca_RadioButton.Size = New System.Drawing.Size(137, 17)
        Me.saldo_disp_banca_RadioButton.TabIndex = 1
        Me.saldo_disp_banca_RadioButton.TabStop = True
        Me.saldo_disp_banca_RadioButton.Text = "Saldo disponibile banca"
        Me.saldo_disp_banca_RadioButton.UseVisualStyleBackColor = True
        '
        'saldo_disp_rettif_RadioButton
        '
        Me.saldo_disp_rettif_RadioButton.AutoSize = True
        Me.saldo_disp_rettif_RadioButton.ForeColor = System.Drawing.Color.White
        Me.saldo_disp_rettif_RadioButton.Location = New System.Drawing.Point(16, 12)
        Me.saldo_disp_rettif_RadioButton.Name = "saldo_disp_rettif_RadioButton"
        Me.saldo_disp_rettif_RadioButton.Size = New System.Drawing.Size(150, 17)
        Me.saldo_disp_rettif_RadioButton.TabIndex = 0
        Me.saldo_disp_rettif_RadioButton.TabStop = True
        Me.saldo_disp_rettif_RadioButton.Text = "Saldo disponibile rettificato"
        Me.saldo_disp_rettif_RadioButton.UseVisualStyleBackColor = True
        '
        'vedi_inserimento_Label
        '
        Me.vedi_inserimento_Label.AutoSize = True
        Me.vedi_inserimento_Label.BackColor = System.Drawing.Color.Transparent
        Me.vedi_inserimento_Label.ForeColor = System.Drawing.Color.White
        Me.vedi_inserimento_Label.Location = New System.Drawing.Point(679, 52)
        Me.vedi_inserimento_Label.Name = "vedi_inserimento_Label"
        Me.vedi_inserimento_Label.Size = New System.Drawing.Size(211, 13)
        Me.vedi_inserimento_Label.TabIndex = 70
        Me.vedi_inserimento_Label.Text = "v. condizioni inserimento movimenti/scalare"
        Me.vedi_inserimento_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(570, 90)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(107, 35)
        Me.Label17.TabIndex = 69
        Me.Label17.Text = "Ordinamento per saldo disponibile"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ordinamento_disponibili_ComboBox
        '
        Me.ordinamento_disponibili_ComboBox.BackColor = System.Drawing.Color.White
        Me.ordinamento_disponibili_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ordinamento_disponibili_ComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ordinamento_disponibili_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.ordinamento_disponibili_ComboBox.FormattingEnabled = True
        Me.ordinamento_disponibili_ComboBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ordinamento_disponibili_ComboBox.Location = New System.Drawing.Point(679, 98)
        Me.ordinamento_disponibili_ComboBox.MaxDropDownItems = 4
        Me.ordinamento_disponibili_ComboBox.Name = "ordinamento_disponibili_ComboBox"
        Me.ordinamento_disponibili_ComboBox.Size = New System.Drawing.Size(180, 21)
        Me.ordinamento_disponibili_ComboBox.TabIndex = 68
        '
        'data_prescrizione_Label
        '
        Me.data_prescrizione_Label.ForeColor = System.Drawing.Color.White
        Me.data_prescrizione_Label.Location = New System.Drawing.Point(110, 35)
        Me.data_prescrizione_Label.Name = "data_prescrizione_Label"
        Me.data_prescrizione_Label.Size = New System.Drawing.Size(86, 27)
        Me.data_prescrizione_Label.TabIndex = 66
        Me.data_prescrizione_Label.Text = "Data iniziale ultimo decennio"
        Me.data_prescrizione_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'data_prescrizione_Date_TimePicker
        '
        Me.data_prescrizione_Date_TimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.data_prescrizione_Date_TimePicker.Location = New System.Drawing.Point(200, 38)
        Me.data_prescrizione_Date_TimePicker.Name = "data_prescrizione_Date_TimePicker"
        Me.data_prescrizione_Date_TimePicker.Size = New System.Drawing.Size(132, 20)
        Me.data_prescrizione_Date_TimePicker.TabIndex = 65
        '
        'competenza_GroupBox
        '
        Me.competenza_GroupBox.Controls.Add(Me.Label38)
        Me.competenza_GroupBox.Controls.Add(Me.rimessa_decennio_ComboBox)
        Me.competenza_GroupBox.Controls.Add(Me.Label37)
        Me.competenza_GroupBox.Controls.Add(Me.rimessa_prescritto_ComboBox)
        Me.competenza_GroupBox.ForeColor = System.Drawing.Color.White
        Me.competenza_GroupBox.Location = New System.Drawing.Point(113, 321)
        Me.competenza_GroupBox.Name = "competenza_GroupBox"
        Me.competenza_GroupBox.Size = New System.Drawing.Size(313, 155)
        Me.competenza_GroupBox.TabIndex = 2
        Me.competenza_GroupBox.TabStop = False
        Me.competenza_GroupBox.Text = "Competenze da pagare nei periodi"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.ForeColor = System.Drawing.Color.White
        Me.Label38.Location = New System.Drawing.Point(47, 83)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(83, 13)
        Me.Label38.TabIndex = 70
        Me.Label38.Text = "Ultimo decennio"
        '
        'rimessa_decennio_ComboBox
        '
        Me.rimessa_decennio_ComboBox.BackColor = System.Drawing.Color.White
        Me.rimessa_decennio_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.rimessa_decennio_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.rimessa_decennio_ComboBox.FormattingEnabled = True
        Me.rimessa_decennio_ComboBox.Location = New System.Drawing.Point(50, 99)
        Me.rimessa_decennio_ComboBox.Name = "rimessa_decennio_ComboBox"
        Me.rimessa_decennio_ComboBox.Size = New System.Drawing.Size(180, 21)
        Me.rimessa_decennio_ComboBox.TabIndex = 69
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.ForeColor = System.Drawing.Color.White
        Me.Label37.Location = New System.Drawing.Point(47, 26)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(89, 13)
        Me.Label37.TabIndex = 68
        Me.Label37.Text = "Periodo prescritto"
        '
        'rimessa_prescritto_ComboBox
        '
        Me.rimessa_prescritto_ComboBox.BackColor = System.Drawing.Color.White
        Me.rimessa_prescritto_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.rimessa_prescritto_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.rimessa_prescritto_ComboBox.FormattingEnabled = True
        Me.rimessa_prescritto_ComboBox.Location = New System.Drawing.Point(50, 42)
        Me.rimessa_prescritto_ComboBox.Name = "rimessa_prescritto_ComboBox"
        Me.rimessa_prescritto_ComboBox.Size = New System.Drawing.Size(180, 21)
        Me.rimessa_prescritto_ComboBox.TabIndex = 67
        '
        'paga_GroupBox
        '
        Me.paga_GroupBox.Controls.Add(Me.ricalc_paga_spese_CheckBox)
        Me.paga_GroupBox.Controls.Add(Me.ricalc_paga_deb_CheckBox)
        Me.paga_GroupBox.Controls.Add(Me.ricalc_paga_CMS_CheckBox)
        Me.paga_GroupBox.ForeColor = System.Drawing.Color.White
        Me.paga_GroupBox.Location = New System.Drawing.Point(609, 321)
        Me.paga_GroupBox.Name = "paga_GroupBox"
        Me.paga_GroupBox.Size = New System.Drawing.Size(250, 155)
        Me.paga_GroupBox.TabIndex = 1
        Me.paga_GroupBox.TabStop = False
        Me.paga_GroupBox.Text = "Competenze pagate"
        '
        'ricalc_paga_spese_CheckBox
        '
        Me.ricalc_paga_spese_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_paga_spese_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_paga_spese_CheckBox.Location = New System.Drawing.Point(28, 102)
        Me.ricalc_paga_spese_CheckBox.Name = "ricalc_paga_spese_CheckBox"
        Me.ricalc_paga_spese_CheckBox.Size = New System.Drawing.Size(198, 24)
        Me.ricalc_paga_spese_CheckBox.TabIndex = 89
        Me.ricalc_paga_spese_CheckBox.Text = "Spese"
        Me.ricalc_paga_spese_CheckBox.UseVisualStyleBackColor = False
        '
        'ricalc_paga_deb_CheckBox
        '
        Me.ricalc_paga_deb_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_paga_deb_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_paga_deb_CheckBox.Location = New System.Drawing.Point(28, 35)
        Me.ricalc_paga_deb_CheckBox.Name = "ricalc_paga_deb_CheckBox"
        Me.ricalc_paga_deb_CheckBox.Size = New System.Drawing.Size(198, 24)
        Me.ricalc_paga_deb_CheckBox.TabIndex = 88
        Me.ricalc_paga_deb_CheckBox.Text = "Interessi debitori"
        Me.ricalc_paga_deb_CheckBox.UseVisualStyleBackColor = False
        '
        'ricalc_paga_CMS_CheckBox
        '
        Me.ricalc_paga_CMS_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_paga_CMS_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_paga_CMS_CheckBox.Location = New System.Drawing.Point(28, 69)
        Me.ricalc_paga_CMS_CheckBox.Name = "ricalc_paga_CMS_CheckBox"
        Me.ricalc_paga_CMS_CheckBox.Size = New System.Drawing.Size(198, 24)
        Me.ricalc_paga_CMS_CheckBox.TabIndex = 87
        Me.ricalc_paga_CMS_CheckBox.Text = "CMS"
        Me.ricalc_paga_CMS_CheckBox.UseVisualStyleBackColor = False
        '
        'Label35
        '
        Me.Label35.ForeColor = System.Drawing.Color.White
        Me.Label35.Location = New System.Drawing.Point(570, 35)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(107, 35)
        Me.Label35.TabIndex = 64
        Me.Label35.Text = "Condizione rimessa su interessi creditori"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tipo_rimessa_cred_ComboBox
        '
        Me.tipo_rimessa_cred_ComboBox.BackColor = System.Drawing.Color.White
        Me.tipo_rimessa_cred_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tipo_rimessa_cred_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.tipo_rimessa_cred_ComboBox.FormattingEnabled = True
        Me.tipo_rimessa_cred_ComboBox.Location = New System.Drawing.Point(679, 42)
        Me.tipo_rimessa_cred_ComboBox.Name = "tipo_rimessa_cred_ComboBox"
        Me.tipo_rimessa_cred_ComboBox.Size = New System.Drawing.Size(180, 21)
        Me.tipo_rimessa_cred_ComboBox.TabIndex = 63
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(306, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(123, 13)
        Me.Label8.TabIndex = 68
        Me.Label8.Text = "Calcolo interessi creditori"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'calcolo_creditori_ComboBox
        '
        Me.calcolo_creditori_ComboBox.BackColor = System.Drawing.Color.White
        Me.calcolo_creditori_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcolo_creditori_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.calcolo_creditori_ComboBox.FormattingEnabled = True
        Me.calcolo_creditori_ComboBox.Location = New System.Drawing.Point(434, 52)
        Me.calcolo_creditori_ComboBox.Name = "calcolo_creditori_ComboBox"
        Me.calcolo_creditori_ComboBox.Size = New System.Drawing.Size(165, 21)
        Me.calcolo_creditori_ComboBox.TabIndex = 67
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
        Me.Valuta_ComboBox.Location = New System.Drawing.Point(208, 16)
        Me.Valuta_ComboBox.MaxDropDownItems = 4
        Me.Valuta_ComboBox.Name = "Valuta_ComboBox"
        Me.Valuta_ComboBox.Size = New System.Drawing.Size(54, 21)
        Me.Valuta_ComboBox.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.AutoEllipsis = True
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(87, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "Valuta parametri inseriti"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ordinamento_data_ComboBox
        '
        Me.ordinamento_data_ComboBox.BackColor = System.Drawing.Color.White
        Me.ordinamento_data_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ordinamento_data_ComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ordinamento_data_ComboBox.ForeColor = System.Drawing.Color.Black
        Me.ordinamento_data_ComboBox.FormattingEnabled = True
        Me.ordinamento_data_ComboBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ordinamento_data_ComboBox.Location = New System.Drawing.Point(434, 16)
        Me.ordinamento_data_ComboBox.MaxDropDownItems = 4
        Me.ordinamento_data_ComboBox.Name = "ordinamento_data_ComboBox"
        Me.ordinamento_data_ComboBox.Size = New System.Drawing.Size(165, 21)
        Me.ordinamento_data_ComboBox.TabIndex = 53
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(306, 19)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(117, 13)
        Me.Label21.TabIndex = 52
        Me.Label21.Text = "Ordinamento movimenti"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ricalc_ex_sentenza_CheckBox
        '
        Me.ricalc_ex_sentenza_CheckBox.AutoSize = True
        Me.ricalc_ex_sentenza_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ricalc_ex_sentenza_CheckBox.ForeColor = System.Drawing.Color.White
        Me.ricalc_ex_sentenza_CheckBox.Location = New System.Drawing.Point(673, 19)
        Me.ricalc_ex_sentenza_CheckBox.Name = "ricalc_ex_sentenza_CheckBox"
        Me.ricalc_ex_sentenza_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ricalc_ex_sentenza_CheckBox.Size = New System.Drawing.Size(180, 17)
        Me.ricalc_ex_sentenza_CheckBox.TabIndex = 87
        Me.ricalc_ex_sentenza_CheckBox.Text = "Ricalcolo ex sentenza 24418/10"
        Me.ricalc_ex_sentenza_CheckBox.UseVisualStyleBackColor = False
        '
        'SplitContainer6
        '
        Me.SplitContainer6.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        Me.SplitContainer6.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.BackgroundImage = Global.AlvaVik.My.Resources.Resources.banner
        Me.SplitContainer6.Panel1.Controls.Add(Me.cap_annuale_TUB_CheckBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.cap_semplice_2013_CheckBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.aliquota_cred_trimestre_CheckBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Button_Annulla)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label8)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Button_OK)
        Me.SplitContainer6.Panel1.Controls.Add(Me.calcolo_creditori_ComboBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer6.Panel1.Controls.Add(Me.ricalc_ex_sentenza_CheckBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Valuta_ComboBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.ordinamento_data_ComboBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label21)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer6.Panel2.Controls.Add(Me.TabControl)
        Me.SplitContainer6.Size = New System.Drawing.Size(990, 668)
        Me.SplitContainer6.SplitterDistance = 104
        Me.SplitContainer6.TabIndex = 88
        '
        'cap_annuale_TUB_CheckBox
        '
        Me.cap_annuale_TUB_CheckBox.AutoSize = True
        Me.cap_annuale_TUB_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.cap_annuale_TUB_CheckBox.ForeColor = System.Drawing.Color.White
        Me.cap_annuale_TUB_CheckBox.Location = New System.Drawing.Point(19, 79)
        Me.cap_annuale_TUB_CheckBox.Name = "cap_annuale_TUB_CheckBox"
        Me.cap_annuale_TUB_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cap_annuale_TUB_CheckBox.Size = New System.Drawing.Size(245, 17)
        Me.cap_annuale_TUB_CheckBox.TabIndex = 90
        Me.cap_annuale_TUB_CheckBox.Text = "Capit. annuale da riforma art. 120 TUB 4/2016"
        Me.cap_annuale_TUB_CheckBox.UseVisualStyleBackColor = False
        '
        'cap_semplice_2013_CheckBox
        '
        Me.cap_semplice_2013_CheckBox.AutoSize = True
        Me.cap_semplice_2013_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.cap_semplice_2013_CheckBox.ForeColor = System.Drawing.Color.White
        Me.cap_semplice_2013_CheckBox.Location = New System.Drawing.Point(36, 52)
        Me.cap_semplice_2013_CheckBox.Name = "cap_semplice_2013_CheckBox"
        Me.cap_semplice_2013_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cap_semplice_2013_CheckBox.Size = New System.Drawing.Size(228, 17)
        Me.cap_semplice_2013_CheckBox.TabIndex = 89
        Me.cap_semplice_2013_CheckBox.Text = "Capitalizazione semplice dopo 31/12/2013"
        Me.cap_semplice_2013_CheckBox.UseVisualStyleBackColor = False
        '
        'aliquota_cred_trimestre_CheckBox
        '
        Me.aliquota_cred_trimestre_CheckBox.AutoSize = True
        Me.aliquota_cred_trimestre_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.aliquota_cred_trimestre_CheckBox.ForeColor = System.Drawing.Color.White
        Me.aliquota_cred_trimestre_CheckBox.Location = New System.Drawing.Point(642, 52)
        Me.aliquota_cred_trimestre_CheckBox.Name = "aliquota_cred_trimestre_CheckBox"
        Me.aliquota_cred_trimestre_CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.aliquota_cred_trimestre_CheckBox.Size = New System.Drawing.Size(211, 17)
        Me.aliquota_cred_trimestre_CheckBox.TabIndex = 88
        Me.aliquota_cred_trimestre_CheckBox.Text = "Aliquota creditori dal trimestre di calcolo"
        Me.aliquota_cred_trimestre_CheckBox.UseVisualStyleBackColor = False
        '
        'Form_parametri_ricalcolo
        '
        Me.AcceptButton = Me.dummy_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(990, 668)
        Me.Controls.Add(Me.SplitContainer6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_parametri_ricalcolo"
        Me.Text = "Parametri di ricalcolo"
        Me.TabControl.ResumeLayout(False)
        Me.periodi_TabPage.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.SplitContainer9.Panel1.ResumeLayout(False)
        Me.SplitContainer9.Panel2.ResumeLayout(False)
        Me.SplitContainer9.ResumeLayout(False)
        Me.SplitContainer11.Panel1.ResumeLayout(False)
        Me.SplitContainer11.Panel2.ResumeLayout(False)
        Me.SplitContainer11.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.data_scalare_Panel.ResumeLayout(False)
        Me.data_scalare_Panel.PerformLayout()
        Me.SplitContainer10.Panel1.ResumeLayout(False)
        Me.SplitContainer10.Panel2.ResumeLayout(False)
        Me.SplitContainer10.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.periodicità_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.costi_TabPage.ResumeLayout(False)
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
        CType(Me.fidi_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.storni_TabPage.ResumeLayout(False)
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel1.PerformLayout()
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.ResumeLayout(False)
        CType(Me.storni_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.condizioni_TabPage.ResumeLayout(False)
        Me.condizioni_TabPage.PerformLayout()
        Me.saldo_disponibile_GroupBox.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.competenza_GroupBox.ResumeLayout(False)
        Me.competenza_GroupBox.PerformLayout()
        Me.paga_GroupBox.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel1.PerformLayout()
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
