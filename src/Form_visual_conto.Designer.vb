<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_visual_conto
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
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_visual_conto))
        Me.inizialeToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.postergatiToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.stampa_Button = New System.Windows.Forms.Button
        Me.NomeConto_Label = New System.Windows.Forms.Label
        Me.IDconto_Label = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.data_conto_Label = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Salva_Button = New System.Windows.Forms.Button
        Me.inconsistenteLabel = New System.Windows.Forms.Label
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.movimenti_TabPage = New System.Windows.Forms.TabPage
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer
        Me.numMovimenti_TextBox = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.finale_TextBox = New System.Windows.Forms.TextBox
        Me.finale_Label = New System.Windows.Forms.Label
        Me.iniziale_TextBox = New System.Windows.Forms.TextBox
        Me.iniziale_Label = New System.Windows.Forms.Label
        Me.movimenti_DataGrid = New System.Windows.Forms.DataGridView
        Me.dummy_Button = New System.Windows.Forms.Button
        Me.scalare_TabPage = New System.Windows.Forms.TabPage
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer
        Me.postergati_TextBox = New System.Windows.Forms.TextBox
        Me.postergati_Label = New System.Windows.Forms.Label
        Me.scalare_DataGrid = New System.Windows.Forms.DataGridView
        Me.competenze_TabPage = New System.Windows.Forms.TabPage
        Me.costi_SplitContainer = New System.Windows.Forms.SplitContainer
        Me.sub_costi_SplitContainer_A = New System.Windows.Forms.SplitContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Label5 = New System.Windows.Forms.Label
        Me.tassi_credito_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.Label6 = New System.Windows.Forms.Label
        Me.tassi_debito_DataGrid = New System.Windows.Forms.DataGridView
        Me.sub_costi_SplitContainer_B = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.Label7 = New System.Windows.Forms.Label
        Me.CMS_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.Label1 = New System.Windows.Forms.Label
        Me.cartacee_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.movimenti_TabPage.SuspendLayout()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scalare_TabPage.SuspendLayout()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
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
        Me.SplitContainer5.Panel1.Controls.Add(Me.stampa_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.NomeConto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.IDconto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label17)
        Me.SplitContainer5.Panel1.Controls.Add(Me.data_conto_Label)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label15)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Salva_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.inconsistenteLabel)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Button_OK)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.TabControl)
        Me.SplitContainer5.Size = New System.Drawing.Size(950, 668)
        Me.SplitContainer5.SplitterDistance = 91
        Me.SplitContainer5.TabIndex = 54
        '
        'stampa_Button
        '
        Me.stampa_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.stampa_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.stampa_Button.Location = New System.Drawing.Point(783, 4)
        Me.stampa_Button.Name = "stampa_Button"
        Me.stampa_Button.Size = New System.Drawing.Size(136, 23)
        Me.stampa_Button.TabIndex = 125
        Me.stampa_Button.Text = "Stampa"
        Me.stampa_Button.UseVisualStyleBackColor = False
        '
        'NomeConto_Label
        '
        Me.NomeConto_Label.BackColor = System.Drawing.Color.Transparent
        Me.NomeConto_Label.ForeColor = System.Drawing.Color.White
        Me.NomeConto_Label.Location = New System.Drawing.Point(89, 18)
        Me.NomeConto_Label.Name = "NomeConto_Label"
        Me.NomeConto_Label.Size = New System.Drawing.Size(239, 21)
        Me.NomeConto_Label.TabIndex = 111
        Me.NomeConto_Label.Text = "<non assegnato>"
        Me.NomeConto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.NomeConto_Label.UseCompatibleTextRendering = True
        '
        'IDconto_Label
        '
        Me.IDconto_Label.BackColor = System.Drawing.Color.Transparent
        Me.IDconto_Label.ForeColor = System.Drawing.Color.White
        Me.IDconto_Label.Location = New System.Drawing.Point(613, 22)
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
        Me.Label17.Location = New System.Drawing.Point(561, 23)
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
        Me.data_conto_Label.Location = New System.Drawing.Point(437, 22)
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
        Me.Label15.Location = New System.Drawing.Point(356, 22)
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
        Me.Label14.Location = New System.Drawing.Point(15, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 106
        Me.Label14.Text = "Nome conto:"
        '
        'Salva_Button
        '
        Me.Salva_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Salva_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salva_Button.Location = New System.Drawing.Point(783, 33)
        Me.Salva_Button.Name = "Salva_Button"
        Me.Salva_Button.Size = New System.Drawing.Size(136, 23)
        Me.Salva_Button.TabIndex = 105
        Me.Salva_Button.Text = "Salva"
        Me.Salva_Button.UseVisualStyleBackColor = False
        '
        'inconsistenteLabel
        '
        Me.inconsistenteLabel.BackColor = System.Drawing.Color.Transparent
        Me.inconsistenteLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inconsistenteLabel.ForeColor = System.Drawing.Color.White
        Me.inconsistenteLabel.Location = New System.Drawing.Point(17, 45)
        Me.inconsistenteLabel.Name = "inconsistenteLabel"
        Me.inconsistenteLabel.Size = New System.Drawing.Size(748, 33)
        Me.inconsistenteLabel.TabIndex = 104
        Me.inconsistenteLabel.Text = "Campi non visibili"
        Me.inconsistenteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.Location = New System.Drawing.Point(783, 62)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(136, 23)
        Me.Button_OK.TabIndex = 103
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
        Me.TabControl.Size = New System.Drawing.Size(950, 573)
        Me.TabControl.TabIndex = 58
        '
        'movimenti_TabPage
        '
        Me.movimenti_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.movimenti_TabPage.Controls.Add(Me.SplitContainer7)
        Me.movimenti_TabPage.Controls.Add(Me.dummy_Button)
        Me.movimenti_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.movimenti_TabPage.Name = "movimenti_TabPage"
        Me.movimenti_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.movimenti_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.movimenti_TabPage.TabIndex = 2
        Me.movimenti_TabPage.Text = "Conto movimenti"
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
        Me.SplitContainer7.Panel1.Controls.Add(Me.numMovimenti_TextBox)
        Me.SplitContainer7.Panel1.Controls.Add(Me.Label19)
        Me.SplitContainer7.Panel1.Controls.Add(Me.finale_TextBox)
        Me.SplitContainer7.Panel1.Controls.Add(Me.finale_Label)
        Me.SplitContainer7.Panel1.Controls.Add(Me.iniziale_TextBox)
        Me.SplitContainer7.Panel1.Controls.Add(Me.iniziale_Label)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.movimenti_DataGrid)
        Me.SplitContainer7.Size = New System.Drawing.Size(936, 541)
        Me.SplitContainer7.SplitterDistance = 63
        Me.SplitContainer7.TabIndex = 60
        '
        'numMovimenti_TextBox
        '
        Me.numMovimenti_TextBox.AllowDrop = True
        Me.numMovimenti_TextBox.BackColor = System.Drawing.Color.White
        Me.numMovimenti_TextBox.ForeColor = System.Drawing.Color.Black
        Me.numMovimenti_TextBox.Location = New System.Drawing.Point(570, 27)
        Me.numMovimenti_TextBox.Name = "numMovimenti_TextBox"
        Me.numMovimenti_TextBox.ReadOnly = True
        Me.numMovimenti_TextBox.Size = New System.Drawing.Size(91, 20)
        Me.numMovimenti_TextBox.TabIndex = 86
        Me.numMovimenti_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(567, 12)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(94, 13)
        Me.Label19.TabIndex = 85
        Me.Label19.Text = "Numero movimenti"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'finale_TextBox
        '
        Me.finale_TextBox.AllowDrop = True
        Me.finale_TextBox.BackColor = System.Drawing.Color.White
        Me.finale_TextBox.ForeColor = System.Drawing.Color.Black
        Me.finale_TextBox.Location = New System.Drawing.Point(291, 27)
        Me.finale_TextBox.Name = "finale_TextBox"
        Me.finale_TextBox.Size = New System.Drawing.Size(149, 20)
        Me.finale_TextBox.TabIndex = 57
        Me.finale_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'finale_Label
        '
        Me.finale_Label.AutoSize = True
        Me.finale_Label.ForeColor = System.Drawing.Color.White
        Me.finale_Label.Location = New System.Drawing.Point(288, 12)
        Me.finale_Label.Name = "finale_Label"
        Me.finale_Label.Size = New System.Drawing.Size(62, 13)
        Me.finale_Label.TabIndex = 56
        Me.finale_Label.Text = "Saldo finale"
        Me.finale_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'iniziale_TextBox
        '
        Me.iniziale_TextBox.AllowDrop = True
        Me.iniziale_TextBox.BackColor = System.Drawing.Color.White
        Me.iniziale_TextBox.ForeColor = System.Drawing.Color.Black
        Me.iniziale_TextBox.Location = New System.Drawing.Point(20, 27)
        Me.iniziale_TextBox.Name = "iniziale_TextBox"
        Me.iniziale_TextBox.Size = New System.Drawing.Size(149, 20)
        Me.iniziale_TextBox.TabIndex = 55
        Me.iniziale_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'iniziale_Label
        '
        Me.iniziale_Label.AutoSize = True
        Me.iniziale_Label.ForeColor = System.Drawing.Color.White
        Me.iniziale_Label.Location = New System.Drawing.Point(17, 12)
        Me.iniziale_Label.Name = "iniziale_Label"
        Me.iniziale_Label.Size = New System.Drawing.Size(68, 13)
        Me.iniziale_Label.TabIndex = 54
        Me.iniziale_Label.Text = "Saldo iniziale"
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
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.movimenti_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.DefaultCellStyle = DataGridViewCellStyle7
        Me.movimenti_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.movimenti_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.movimenti_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.movimenti_DataGrid.Name = "movimenti_DataGrid"
        Me.movimenti_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.movimenti_DataGrid.Size = New System.Drawing.Size(936, 474)
        Me.movimenti_DataGrid.TabIndex = 37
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
        'scalare_TabPage
        '
        Me.scalare_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.scalare_TabPage.Controls.Add(Me.SplitContainer6)
        Me.scalare_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.scalare_TabPage.Name = "scalare_TabPage"
        Me.scalare_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.scalare_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.scalare_TabPage.TabIndex = 0
        Me.scalare_TabPage.Text = "Conto scalare"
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
        Me.SplitContainer6.Panel1.Controls.Add(Me.postergati_TextBox)
        Me.SplitContainer6.Panel1.Controls.Add(Me.postergati_Label)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.scalare_DataGrid)
        Me.SplitContainer6.Size = New System.Drawing.Size(936, 541)
        Me.SplitContainer6.SplitterDistance = 59
        Me.SplitContainer6.TabIndex = 48
        '
        'postergati_TextBox
        '
        Me.postergati_TextBox.AllowDrop = True
        Me.postergati_TextBox.BackColor = System.Drawing.Color.White
        Me.postergati_TextBox.ForeColor = System.Drawing.Color.Black
        Me.postergati_TextBox.Location = New System.Drawing.Point(16, 25)
        Me.postergati_TextBox.Name = "postergati_TextBox"
        Me.postergati_TextBox.Size = New System.Drawing.Size(157, 20)
        Me.postergati_TextBox.TabIndex = 49
        Me.postergati_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'postergati_Label
        '
        Me.postergati_Label.AutoSize = True
        Me.postergati_Label.ForeColor = System.Drawing.Color.White
        Me.postergati_Label.Location = New System.Drawing.Point(13, 10)
        Me.postergati_Label.Name = "postergati_Label"
        Me.postergati_Label.Size = New System.Drawing.Size(90, 13)
        Me.postergati_Label.TabIndex = 48
        Me.postergati_Label.Text = "Valuta postergata"
        Me.postergati_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.scalare_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.DefaultCellStyle = DataGridViewCellStyle13
        Me.scalare_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scalare_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.scalare_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.scalare_DataGrid.Name = "scalare_DataGrid"
        Me.scalare_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.scalare_DataGrid.Size = New System.Drawing.Size(936, 478)
        Me.scalare_DataGrid.TabIndex = 42
        '
        'competenze_TabPage
        '
        Me.competenze_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.competenze_TabPage.Controls.Add(Me.costi_SplitContainer)
        Me.competenze_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.competenze_TabPage.Name = "competenze_TabPage"
        Me.competenze_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.competenze_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.competenze_TabPage.TabIndex = 1
        Me.competenze_TabPage.Text = "Elementi competenze"
        '
        'costi_SplitContainer
        '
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
        Me.costi_SplitContainer.Size = New System.Drawing.Size(936, 541)
        Me.costi_SplitContainer.SplitterDistance = 435
        Me.costi_SplitContainer.TabIndex = 54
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
        Me.sub_costi_SplitContainer_A.Size = New System.Drawing.Size(435, 541)
        Me.sub_costi_SplitContainer_A.SplitterDistance = 268
        Me.sub_costi_SplitContainer_A.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tassi_credito_DataGrid)
        Me.SplitContainer1.Size = New System.Drawing.Size(435, 268)
        Me.SplitContainer1.SplitterDistance = 26
        Me.SplitContainer1.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 54
        Me.Label5.Text = "Tassi a credito"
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
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_credito_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.tassi_credito_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_credito_DataGrid.DefaultCellStyle = DataGridViewCellStyle4
        Me.tassi_credito_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tassi_credito_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.tassi_credito_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.tassi_credito_DataGrid.Name = "tassi_credito_DataGrid"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_credito_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.tassi_credito_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.tassi_credito_DataGrid.Size = New System.Drawing.Size(435, 238)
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
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label6)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.tassi_debito_DataGrid)
        Me.SplitContainer2.Size = New System.Drawing.Size(435, 269)
        Me.SplitContainer2.SplitterDistance = 26
        Me.SplitContainer2.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 13)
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
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tassi_debito_DataGrid.DefaultCellStyle = DataGridViewCellStyle12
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
        Me.tassi_debito_DataGrid.Size = New System.Drawing.Size(435, 239)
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
        Me.sub_costi_SplitContainer_B.Size = New System.Drawing.Size(497, 541)
        Me.sub_costi_SplitContainer_B.SplitterDistance = 268
        Me.sub_costi_SplitContainer_B.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label7)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.CMS_DataGrid)
        Me.SplitContainer3.Size = New System.Drawing.Size(497, 268)
        Me.SplitContainer3.SplitterDistance = 26
        Me.SplitContainer3.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(151, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Commissioni massimo scoperto"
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
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.CMS_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGrid.DefaultCellStyle = DataGridViewCellStyle9
        Me.CMS_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CMS_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.CMS_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.CMS_DataGrid.Name = "CMS_DataGrid"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CMS_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.CMS_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.CMS_DataGrid.Size = New System.Drawing.Size(497, 238)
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
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.cartacee_DataGrid)
        Me.SplitContainer4.Size = New System.Drawing.Size(497, 269)
        Me.SplitContainer4.SplitterDistance = 26
        Me.SplitContainer4.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 13)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Riassunto competenze"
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
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cartacee_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.cartacee_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cartacee_DataGrid.DefaultCellStyle = DataGridViewCellStyle15
        Me.cartacee_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cartacee_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.cartacee_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.cartacee_DataGrid.Name = "cartacee_DataGrid"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cartacee_DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.cartacee_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.cartacee_DataGrid.Size = New System.Drawing.Size(497, 239)
        Me.cartacee_DataGrid.TabIndex = 57
        '
        'Form_visual_conto
        '
        Me.AcceptButton = Me.dummy_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(950, 668)
        Me.Controls.Add(Me.SplitContainer5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_visual_conto"
        Me.Text = "Visualizzazione dati conto complessivo"
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.movimenti_TabPage.ResumeLayout(False)
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel1.PerformLayout()
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.ResumeLayout(False)
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scalare_TabPage.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel1.PerformLayout()
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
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

    Friend WithEvents inizialeToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents postergatiToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents movimenti_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents dummy_Button As System.Windows.Forms.Button
    Friend WithEvents scalare_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents competenze_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents costi_SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents sub_costi_SplitContainer_A As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tassi_debito_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tassi_credito_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents sub_costi_SplitContainer_B As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CMS_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cartacee_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents NomeConto_Label As System.Windows.Forms.Label
    Friend WithEvents IDconto_Label As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents data_conto_Label As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Salva_Button As System.Windows.Forms.Button
    Friend WithEvents inconsistenteLabel As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents finale_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents finale_Label As System.Windows.Forms.Label
    Friend WithEvents iniziale_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents iniziale_Label As System.Windows.Forms.Label
    Friend WithEvents movimenti_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents postergati_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents postergati_Label As System.Windows.Forms.Label
    Friend WithEvents scalare_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents stampa_Button As System.Windows.Forms.Button
    Friend WithEvents numMovimenti_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label

End Class
