<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_banca_trimestre
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_banca_trimestre))
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.enucleate_TextBox = New System.Windows.Forms.TextBox
        Me.enucleate_Label = New System.Windows.Forms.Label
        Me.stampa_Button = New System.Windows.Forms.Button
        Me.nothingLabel = New System.Windows.Forms.Label
        Me.NomeConto_Label = New System.Windows.Forms.Label
        Me.IDconto_Label = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.data_conto_Label = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.trimestre_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label_aliquota = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label_valuta = New System.Windows.Forms.Label
        Me.Label_inserimento = New System.Windows.Forms.Label
        Me.Salva_Button = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.inconsistenteLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.anno_NumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.label_B = New System.Windows.Forms.Label
        Me.label_A = New System.Windows.Forms.Label
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.interessi_creditori_TabPage = New System.Windows.Forms.TabPage
        Me.interessi_creditori_DataGridView = New System.Windows.Forms.DataGridView
        Me.dummy_Button = New System.Windows.Forms.Button
        Me.interessi_debitori_TabPage = New System.Windows.Forms.TabPage
        Me.interessi_debitori_DataGridView = New System.Windows.Forms.DataGridView
        Me.CMS_TabPage = New System.Windows.Forms.TabPage
        Me.CMS_DataGridView = New System.Windows.Forms.DataGridView
        Me.competenze_TabPage = New System.Windows.Forms.TabPage
        Me.competenze_DataGridView = New System.Windows.Forms.DataGridView
        Me.residui_TabPage = New System.Windows.Forms.TabPage
        Me.residui_DataGridView = New System.Windows.Forms.DataGridView
        Me.movimenti_TabPage = New System.Windows.Forms.TabPage
        Me.movimenti_DataGrid = New System.Windows.Forms.DataGridView
        Me.scalare_TabPage = New System.Windows.Forms.TabPage
        Me.scalare_DataGrid = New System.Windows.Forms.DataGridView
        Me.capitalizzazioni_TabPage = New System.Windows.Forms.TabPage
        Me.capitalizzazioni_DataGridView = New System.Windows.Forms.DataGridView
        Me.enucleateToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.trimestre_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.anno_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.interessi_creditori_TabPage.SuspendLayout()
        CType(Me.interessi_creditori_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.interessi_debitori_TabPage.SuspendLayout()
        CType(Me.interessi_debitori_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_TabPage.SuspendLayout()
        CType(Me.CMS_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.competenze_TabPage.SuspendLayout()
        CType(Me.competenze_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.residui_TabPage.SuspendLayout()
        CType(Me.residui_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.movimenti_TabPage.SuspendLayout()
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scalare_TabPage.SuspendLayout()
        CType(Me.scalare_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.capitalizzazioni_TabPage.SuspendLayout()
        CType(Me.capitalizzazioni_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.SplitContainer1.Panel1.BackgroundImage = My.Resources.Resources.banner
        Me.SplitContainer1.Panel1.Controls.Add(Me.enucleate_TextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.enucleate_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.stampa_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.nothingLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NomeConto_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.IDconto_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label17)
        Me.SplitContainer1.Panel1.Controls.Add(Me.data_conto_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label15)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer1.Panel1.Controls.Add(Me.trimestre_NumericUpDown)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label_aliquota)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label9)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label_valuta)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label_inserimento)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Salva_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.inconsistenteLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.anno_NumericUpDown)
        Me.SplitContainer1.Panel1.Controls.Add(Me.label_B)
        Me.SplitContainer1.Panel1.Controls.Add(Me.label_A)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_OK)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl)
        Me.SplitContainer1.Size = New System.Drawing.Size(950, 668)
        Me.SplitContainer1.SplitterDistance = 107
        Me.SplitContainer1.TabIndex = 72
        '
        'enucleate_TextBox
        '
        Me.enucleate_TextBox.AllowDrop = True
        Me.enucleate_TextBox.BackColor = System.Drawing.Color.White
        Me.enucleate_TextBox.ForeColor = System.Drawing.Color.Black
        Me.enucleate_TextBox.Location = New System.Drawing.Point(519, 77)
        Me.enucleate_TextBox.Name = "enucleate_TextBox"
        Me.enucleate_TextBox.Size = New System.Drawing.Size(98, 20)
        Me.enucleate_TextBox.TabIndex = 128
        Me.enucleate_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'enucleate_Label
        '
        Me.enucleate_Label.AutoSize = True
        Me.enucleate_Label.BackColor = System.Drawing.Color.Transparent
        Me.enucleate_Label.ForeColor = System.Drawing.Color.White
        Me.enucleate_Label.Location = New System.Drawing.Point(388, 81)
        Me.enucleate_Label.Name = "enucleate_Label"
        Me.enucleate_Label.Size = New System.Drawing.Size(116, 13)
        Me.enucleate_Label.TabIndex = 127
        Me.enucleate_Label.Text = "Competenze enucleate"
        Me.enucleate_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'stampa_Button
        '
        Me.stampa_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.stampa_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.stampa_Button.Location = New System.Drawing.Point(790, 11)
        Me.stampa_Button.Name = "stampa_Button"
        Me.stampa_Button.Size = New System.Drawing.Size(136, 23)
        Me.stampa_Button.TabIndex = 125
        Me.stampa_Button.Text = "Stampa"
        Me.stampa_Button.UseVisualStyleBackColor = False
        '
        'nothingLabel
        '
        Me.nothingLabel.AutoSize = True
        Me.nothingLabel.BackColor = System.Drawing.Color.Transparent
        Me.nothingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nothingLabel.ForeColor = System.Drawing.Color.White
        Me.nothingLabel.Location = New System.Drawing.Point(297, 80)
        Me.nothingLabel.Name = "nothingLabel"
        Me.nothingLabel.Size = New System.Drawing.Size(376, 16)
        Me.nothingLabel.TabIndex = 104
        Me.nothingLabel.Text = "I dati di questo trimestre non sono stati ancora inseriti"
        Me.nothingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NomeConto_Label
        '
        Me.NomeConto_Label.BackColor = System.Drawing.Color.Transparent
        Me.NomeConto_Label.ForeColor = System.Drawing.Color.White
        Me.NomeConto_Label.Location = New System.Drawing.Point(89, 11)
        Me.NomeConto_Label.Name = "NomeConto_Label"
        Me.NomeConto_Label.Size = New System.Drawing.Size(239, 21)
        Me.NomeConto_Label.TabIndex = 102
        Me.NomeConto_Label.Text = "<non assegnato>"
        Me.NomeConto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.NomeConto_Label.UseCompatibleTextRendering = True
        '
        'IDconto_Label
        '
        Me.IDconto_Label.BackColor = System.Drawing.Color.Transparent
        Me.IDconto_Label.ForeColor = System.Drawing.Color.White
        Me.IDconto_Label.Location = New System.Drawing.Point(641, 15)
        Me.IDconto_Label.Name = "IDconto_Label"
        Me.IDconto_Label.Size = New System.Drawing.Size(96, 15)
        Me.IDconto_Label.TabIndex = 101
        Me.IDconto_Label.Text = "AAABCCDDEEFF"
        Me.IDconto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(589, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(51, 13)
        Me.Label17.TabIndex = 100
        Me.Label17.Text = "ID conto:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'data_conto_Label
        '
        Me.data_conto_Label.BackColor = System.Drawing.Color.Transparent
        Me.data_conto_Label.ForeColor = System.Drawing.Color.White
        Me.data_conto_Label.Location = New System.Drawing.Point(469, 15)
        Me.data_conto_Label.Name = "data_conto_Label"
        Me.data_conto_Label.Size = New System.Drawing.Size(71, 15)
        Me.data_conto_Label.TabIndex = 99
        Me.data_conto_Label.Text = "01/01/2000"
        Me.data_conto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(388, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 98
        Me.Label15.Text = "Data creazione:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(15, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 96
        Me.Label14.Text = "Nome conto:"
        '
        'trimestre_NumericUpDown
        '
        Me.trimestre_NumericUpDown.BackColor = System.Drawing.Color.White
        Me.trimestre_NumericUpDown.ForeColor = System.Drawing.Color.Black
        Me.trimestre_NumericUpDown.Location = New System.Drawing.Point(86, 45)
        Me.trimestre_NumericUpDown.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.trimestre_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.trimestre_NumericUpDown.Name = "trimestre_NumericUpDown"
        Me.trimestre_NumericUpDown.Size = New System.Drawing.Size(35, 20)
        Me.trimestre_NumericUpDown.TabIndex = 85
        Me.trimestre_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label_aliquota
        '
        Me.Label_aliquota.BackColor = System.Drawing.Color.Transparent
        Me.Label_aliquota.ForeColor = System.Drawing.Color.White
        Me.Label_aliquota.Location = New System.Drawing.Point(690, 48)
        Me.Label_aliquota.Name = "Label_aliquota"
        Me.Label_aliquota.Size = New System.Drawing.Size(78, 13)
        Me.Label_aliquota.TabIndex = 84
        Me.Label_aliquota.Text = "27%"
        Me.Label_aliquota.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(589, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(101, 13)
        Me.Label9.TabIndex = 83
        Me.Label9.Text = "Aliquota fiscale (%): "
        '
        'Label_valuta
        '
        Me.Label_valuta.BackColor = System.Drawing.Color.Transparent
        Me.Label_valuta.ForeColor = System.Drawing.Color.White
        Me.Label_valuta.Location = New System.Drawing.Point(312, 47)
        Me.Label_valuta.Name = "Label_valuta"
        Me.Label_valuta.Size = New System.Drawing.Size(38, 14)
        Me.Label_valuta.TabIndex = 82
        Me.Label_valuta.Text = "lira..."
        Me.Label_valuta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_inserimento
        '
        Me.Label_inserimento.BackColor = System.Drawing.Color.Transparent
        Me.Label_inserimento.ForeColor = System.Drawing.Color.White
        Me.Label_inserimento.Location = New System.Drawing.Point(451, 47)
        Me.Label_inserimento.Name = "Label_inserimento"
        Me.Label_inserimento.Size = New System.Drawing.Size(126, 15)
        Me.Label_inserimento.TabIndex = 81
        Me.Label_inserimento.Text = "conto..."
        Me.Label_inserimento.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Salva_Button
        '
        Me.Salva_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Salva_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salva_Button.Location = New System.Drawing.Point(790, 43)
        Me.Salva_Button.Name = "Salva_Button"
        Me.Salva_Button.Size = New System.Drawing.Size(136, 23)
        Me.Salva_Button.TabIndex = 80
        Me.Salva_Button.Text = "Salva"
        Me.Salva_Button.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(664, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(0, 13)
        Me.Label10.TabIndex = 79
        '
        'inconsistenteLabel
        '
        Me.inconsistenteLabel.BackColor = System.Drawing.Color.Transparent
        Me.inconsistenteLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inconsistenteLabel.ForeColor = System.Drawing.Color.White
        Me.inconsistenteLabel.Location = New System.Drawing.Point(15, 72)
        Me.inconsistenteLabel.Name = "inconsistenteLabel"
        Me.inconsistenteLabel.Size = New System.Drawing.Size(748, 33)
        Me.inconsistenteLabel.TabIndex = 78
        Me.inconsistenteLabel.Text = "Campi non visibili"
        Me.inconsistenteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Location = New System.Drawing.Point(150, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 77
        Me.Label2.Text = "Anno"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(29, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 76
        Me.Label1.Text = "Trimestre"
        '
        'anno_NumericUpDown
        '
        Me.anno_NumericUpDown.BackColor = System.Drawing.Color.White
        Me.anno_NumericUpDown.ForeColor = System.Drawing.Color.Black
        Me.anno_NumericUpDown.Location = New System.Drawing.Point(186, 45)
        Me.anno_NumericUpDown.Maximum = New Decimal(New Integer() {2999, 0, 0, 0})
        Me.anno_NumericUpDown.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.anno_NumericUpDown.Name = "anno_NumericUpDown"
        Me.anno_NumericUpDown.Size = New System.Drawing.Size(50, 20)
        Me.anno_NumericUpDown.TabIndex = 75
        Me.anno_NumericUpDown.Value = New Decimal(New Integer() {1900, 0, 0, 0})
        '
        'label_B
        '
        Me.label_B.BackColor = System.Drawing.Color.Transparent
        Me.label_B.ForeColor = System.Drawing.Color.White
        Me.label_B.Location = New System.Drawing.Point(388, 46)
        Me.label_B.Name = "label_B"
        Me.label_B.Size = New System.Drawing.Size(68, 16)
        Me.label_B.TabIndex = 74
        Me.label_B.Text = "Inserito per: "
        Me.label_B.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label_A
        '
        Me.label_A.BackColor = System.Drawing.Color.Transparent
        Me.label_A.ForeColor = System.Drawing.Color.White
        Me.label_A.Location = New System.Drawing.Point(273, 46)
        Me.label_A.Name = "label_A"
        Me.label_A.Size = New System.Drawing.Size(99, 16)
        Me.label_A.TabIndex = 73
        Me.label_A.Text = "Valuta: "
        Me.label_A.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.Location = New System.Drawing.Point(790, 75)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(136, 23)
        Me.Button_OK.TabIndex = 72
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = False
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.interessi_creditori_TabPage)
        Me.TabControl.Controls.Add(Me.interessi_debitori_TabPage)
        Me.TabControl.Controls.Add(Me.CMS_TabPage)
        Me.TabControl.Controls.Add(Me.competenze_TabPage)
        Me.TabControl.Controls.Add(Me.residui_TabPage)
        Me.TabControl.Controls.Add(Me.movimenti_TabPage)
        Me.TabControl.Controls.Add(Me.scalare_TabPage)
        Me.TabControl.Controls.Add(Me.capitalizzazioni_TabPage)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(950, 557)
        Me.TabControl.TabIndex = 58
        '
        'interessi_creditori_TabPage
        '
        Me.interessi_creditori_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.interessi_creditori_TabPage.Controls.Add(Me.interessi_creditori_DataGridView)
        Me.interessi_creditori_TabPage.Controls.Add(Me.dummy_Button)
        Me.interessi_creditori_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.interessi_creditori_TabPage.Name = "interessi_creditori_TabPage"
        Me.interessi_creditori_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.interessi_creditori_TabPage.TabIndex = 4
        Me.interessi_creditori_TabPage.Text = "Interessi creditori"
        '
        'interessi_creditori_DataGridView
        '
        Me.interessi_creditori_DataGridView.AllowDrop = True
        Me.interessi_creditori_DataGridView.AllowUserToResizeColumns = False
        Me.interessi_creditori_DataGridView.AllowUserToResizeRows = False
        Me.interessi_creditori_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.interessi_creditori_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.interessi_creditori_DataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.interessi_creditori_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.interessi_creditori_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.interessi_creditori_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.interessi_creditori_DataGridView.DefaultCellStyle = DataGridViewCellStyle8
        Me.interessi_creditori_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.interessi_creditori_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.interessi_creditori_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.interessi_creditori_DataGridView.Name = "interessi_creditori_DataGridView"
        Me.interessi_creditori_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.interessi_creditori_DataGridView.Size = New System.Drawing.Size(942, 531)
        Me.interessi_creditori_DataGridView.TabIndex = 57
        '
        'dummy_Button
        '
        Me.dummy_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.dummy_Button.Location = New System.Drawing.Point(663, 223)
        Me.dummy_Button.Name = "dummy_Button"
        Me.dummy_Button.Size = New System.Drawing.Size(136, 23)
        Me.dummy_Button.TabIndex = 105
        Me.dummy_Button.Text = "dummy"
        Me.dummy_Button.UseVisualStyleBackColor = False
        '
        'interessi_debitori_TabPage
        '
        Me.interessi_debitori_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.interessi_debitori_TabPage.Controls.Add(Me.interessi_debitori_DataGridView)
        Me.interessi_debitori_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.interessi_debitori_TabPage.Name = "interessi_debitori_TabPage"
        Me.interessi_debitori_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.interessi_debitori_TabPage.TabIndex = 5
        Me.interessi_debitori_TabPage.Text = "Interessi debitori"
        '
        'interessi_debitori_DataGridView
        '
        Me.interessi_debitori_DataGridView.AllowDrop = True
        Me.interessi_debitori_DataGridView.AllowUserToResizeColumns = False
        Me.interessi_debitori_DataGridView.AllowUserToResizeRows = False
        Me.interessi_debitori_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.interessi_debitori_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.interessi_debitori_DataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.interessi_debitori_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.interessi_debitori_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.interessi_debitori_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.interessi_debitori_DataGridView.DefaultCellStyle = DataGridViewCellStyle12
        Me.interessi_debitori_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.interessi_debitori_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.interessi_debitori_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.interessi_debitori_DataGridView.Name = "interessi_debitori_DataGridView"
        Me.interessi_debitori_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.interessi_debitori_DataGridView.Size = New System.Drawing.Size(942, 531)
        Me.interessi_debitori_DataGridView.TabIndex = 58
        '
        'CMS_TabPage
        '
        Me.CMS_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.CMS_TabPage.Controls.Add(Me.CMS_DataGridView)
        Me.CMS_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.CMS_TabPage.Name = "CMS_TabPage"
        Me.CMS_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.CMS_TabPage.TabIndex = 6
        Me.CMS_TabPage.Text = "Commissioni massimo scoperto"
        '
        'CMS_DataGridView
        '
        Me.CMS_DataGridView.AllowDrop = True
        Me.CMS_DataGridView.AllowUserToResizeColumns = False
        Me.CMS_DataGridView.AllowUserToResizeRows = False
        Me.CMS_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.CMS_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.CMS_DataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CMS_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.CMS_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGridView.DefaultCellStyle = DataGridViewCellStyle10
        Me.CMS_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CMS_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.CMS_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.CMS_DataGridView.Name = "CMS_DataGridView"
        Me.CMS_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.CMS_DataGridView.Size = New System.Drawing.Size(942, 531)
        Me.CMS_DataGridView.TabIndex = 59
        '
        'competenze_TabPage
        '
        Me.competenze_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.competenze_TabPage.Controls.Add(Me.competenze_DataGridView)
        Me.competenze_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.competenze_TabPage.Name = "competenze_TabPage"
        Me.competenze_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.competenze_TabPage.TabIndex = 3
        Me.competenze_TabPage.Text = "Riassunto competenze"
        '
        'competenze_DataGridView
        '
        Me.competenze_DataGridView.AllowDrop = True
        Me.competenze_DataGridView.AllowUserToResizeColumns = False
        Me.competenze_DataGridView.AllowUserToResizeRows = False
        Me.competenze_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.competenze_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.competenze_DataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.competenze_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.competenze_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.competenze_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.competenze_DataGridView.DefaultCellStyle = DataGridViewCellStyle14
        Me.competenze_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.competenze_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.competenze_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.competenze_DataGridView.Name = "competenze_DataGridView"
        Me.competenze_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.competenze_DataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.competenze_DataGridView.Size = New System.Drawing.Size(942, 531)
        Me.competenze_DataGridView.TabIndex = 60
        '
        'residui_TabPage
        '
        Me.residui_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.residui_TabPage.Controls.Add(Me.residui_DataGridView)
        Me.residui_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.residui_TabPage.Name = "residui_TabPage"
        Me.residui_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.residui_TabPage.TabIndex = 8
        Me.residui_TabPage.Text = "Analisi competenze a debito"
        '
        'residui_DataGridView
        '
        Me.residui_DataGridView.AllowDrop = True
        Me.residui_DataGridView.AllowUserToResizeColumns = False
        Me.residui_DataGridView.AllowUserToResizeRows = False
        Me.residui_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.residui_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.residui_DataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.residui_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.residui_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.residui_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.residui_DataGridView.DefaultCellStyle = DataGridViewCellStyle3
        Me.residui_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.residui_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.residui_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.residui_DataGridView.Name = "residui_DataGridView"
        Me.residui_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.residui_DataGridView.Size = New System.Drawing.Size(942, 531)
        Me.residui_DataGridView.TabIndex = 63
        '
        'movimenti_TabPage
        '
        Me.movimenti_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.movimenti_TabPage.Controls.Add(Me.movimenti_DataGrid)
        Me.movimenti_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.movimenti_TabPage.Name = "movimenti_TabPage"
        Me.movimenti_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.movimenti_TabPage.TabIndex = 9
        Me.movimenti_TabPage.Text = "Movimenti"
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
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.movimenti_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.movimenti_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.movimenti_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.movimenti_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.movimenti_DataGrid.Name = "movimenti_DataGrid"
        Me.movimenti_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.movimenti_DataGrid.Size = New System.Drawing.Size(942, 531)
        Me.movimenti_DataGrid.TabIndex = 45
        '
        'scalare_TabPage
        '
        Me.scalare_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.scalare_TabPage.Controls.Add(Me.scalare_DataGrid)
        Me.scalare_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.scalare_TabPage.Name = "scalare_TabPage"
        Me.scalare_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.scalare_TabPage.TabIndex = 10
        Me.scalare_TabPage.Text = "Conto scalare"
        '
        'scalare_DataGrid
        '
        Me.scalare_DataGrid.AllowDrop = True
        Me.scalare_DataGrid.AllowUserToResizeColumns = False
        Me.scalare_DataGrid.AllowUserToResizeRows = False
        Me.scalare_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.scalare_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.scalare_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.scalare_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.scalare_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.DefaultCellStyle = DataGridViewCellStyle15
        Me.scalare_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scalare_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.scalare_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.scalare_DataGrid.Name = "scalare_DataGrid"
        Me.scalare_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.scalare_DataGrid.Size = New System.Drawing.Size(942, 531)
        Me.scalare_DataGrid.TabIndex = 46
        '
        'capitalizzazioni_TabPage
        '
        Me.capitalizzazioni_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.capitalizzazioni_TabPage.Controls.Add(Me.capitalizzazioni_DataGridView)
        Me.capitalizzazioni_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.capitalizzazioni_TabPage.Name = "capitalizzazioni_TabPage"
        Me.capitalizzazioni_TabPage.Size = New System.Drawing.Size(942, 531)
        Me.capitalizzazioni_TabPage.TabIndex = 7
        Me.capitalizzazioni_TabPage.Text = "Lista capitalizzazioni"
        '
        'capitalizzazioni_DataGridView
        '
        Me.capitalizzazioni_DataGridView.AllowDrop = True
        Me.capitalizzazioni_DataGridView.AllowUserToResizeColumns = False
        Me.capitalizzazioni_DataGridView.AllowUserToResizeRows = False
        Me.capitalizzazioni_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.capitalizzazioni_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.capitalizzazioni_DataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.capitalizzazioni_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capitalizzazioni_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.capitalizzazioni_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capitalizzazioni_DataGridView.DefaultCellStyle = DataGridViewCellStyle17
        Me.capitalizzazioni_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.capitalizzazioni_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.capitalizzazioni_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.capitalizzazioni_DataGridView.Name = "capitalizzazioni_DataGridView"
        Me.capitalizzazioni_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.capitalizzazioni_DataGridView.Size = New System.Drawing.Size(942, 531)
        Me.capitalizzazioni_DataGridView.TabIndex = 62
        '
        'enucleateToolTip
        '
        Me.enucleateToolTip.AutomaticDelay = 1000
        Me.enucleateToolTip.AutoPopDelay = 10000
        Me.enucleateToolTip.InitialDelay = 1000
        Me.enucleateToolTip.ReshowDelay = 1
        '
        'Form_banca_trimestre
        '
        Me.AcceptButton = Me.dummy_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(950, 668)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_banca_trimestre"
        Me.Text = "Visualizzazione calcolo bancario"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.trimestre_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anno_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.interessi_creditori_TabPage.ResumeLayout(False)
        CType(Me.interessi_creditori_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.interessi_debitori_TabPage.ResumeLayout(False)
        CType(Me.interessi_debitori_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_TabPage.ResumeLayout(False)
        CType(Me.CMS_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.competenze_TabPage.ResumeLayout(False)
        CType(Me.competenze_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.residui_TabPage.ResumeLayout(False)
        CType(Me.residui_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.movimenti_TabPage.ResumeLayout(False)
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scalare_TabPage.ResumeLayout(False)
        CType(Me.scalare_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.capitalizzazioni_TabPage.ResumeLayout(False)
        CType(Me.capitalizzazioni_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents trimestre_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_aliquota As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label_valuta As System.Windows.Forms.Label
    Friend WithEvents Label_inserimento As System.Windows.Forms.Label
    Friend WithEvents Salva_Button As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents inconsistenteLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents anno_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents label_B As System.Windows.Forms.Label
    Friend WithEvents label_A As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents interessi_creditori_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents interessi_creditori_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents interessi_debitori_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents interessi_debitori_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents CMS_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents CMS_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents competenze_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents competenze_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents capitalizzazioni_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents capitalizzazioni_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents IDconto_Label As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents data_conto_Label As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents NomeConto_Label As System.Windows.Forms.Label
    Friend WithEvents nothingLabel As System.Windows.Forms.Label
    Friend WithEvents residui_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents residui_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents dummy_Button As System.Windows.Forms.Button
    Friend WithEvents stampa_Button As System.Windows.Forms.Button
    Friend WithEvents enucleate_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents enucleate_Label As System.Windows.Forms.Label
    Friend WithEvents enucleateToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents movimenti_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents scalare_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents movimenti_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents scalare_DataGrid As System.Windows.Forms.DataGridView
End Class
