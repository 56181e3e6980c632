<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ricalcolo_conto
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ricalcolo_conto))
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.salva_riepilogo_Button = New System.Windows.Forms.Button
        Me.stampa_riepilogo_Button = New System.Windows.Forms.Button
        Me.dettagli_rimesse_Button = New System.Windows.Forms.Button
        Me.stampa_Button = New System.Windows.Forms.Button
        Me.NomeConto_Label = New System.Windows.Forms.Label
        Me.IDconto_Label = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.data_conto_Label = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Salva_Button = New System.Windows.Forms.Button
        Me.Button_OK = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.movimenti_TabPage = New System.Windows.Forms.TabPage
        Me.griglia_movimenti_Label = New System.Windows.Forms.Label
        Me.movimenti_DataGrid = New System.Windows.Forms.DataGridView
        Me.dummy_Button = New System.Windows.Forms.Button
        Me.scalare_TabPage = New System.Windows.Forms.TabPage
        Me.griglia_scalare_Label = New System.Windows.Forms.Label
        Me.scalare_DataGrid = New System.Windows.Forms.DataGridView
        Me.capitalizzazioni_TabPage = New System.Windows.Forms.TabPage
        Me.griglia_Capital_Label = New System.Windows.Forms.Label
        Me.capitalizzazioni_DataGrid = New System.Windows.Forms.DataGridView
        Me.capital_sintesi_TabPage = New System.Windows.Forms.TabPage
        Me.griglia_Capital_sintesi_Label = New System.Windows.Forms.Label
        Me.capital_sintesi_DataGrid = New System.Windows.Forms.DataGridView
        Me.disponibile_TabPage = New System.Windows.Forms.TabPage
        Me.griglia_disponibile_Label = New System.Windows.Forms.Label
        Me.disponibile_DataGrid = New System.Windows.Forms.DataGridView
        Me.rimesse_TabPage = New System.Windows.Forms.TabPage
        Me.griglia_rimesse_Label = New System.Windows.Forms.Label
        Me.rimesse_DataGrid = New System.Windows.Forms.DataGridView
        Me.creditori_TabPage = New System.Windows.Forms.TabPage
        Me.griglia_creditori_Label = New System.Windows.Forms.Label
        Me.creditori_DataGrid = New System.Windows.Forms.DataGridView
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.movimenti_TabPage.SuspendLayout()
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scalare_TabPage.SuspendLayout()
        CType(Me.scalare_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.capitalizzazioni_TabPage.SuspendLayout()
        CType(Me.capitalizzazioni_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.capital_sintesi_TabPage.SuspendLayout()
        CType(Me.capital_sintesi_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.disponibile_TabPage.SuspendLayout()
        CType(Me.disponibile_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.rimesse_TabPage.SuspendLayout()
        CType(Me.rimesse_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.creditori_TabPage.SuspendLayout()
        CType(Me.creditori_DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer5.Panel1.Controls.Add(Me.salva_riepilogo_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.stampa_riepilogo_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.dettagli_rimesse_Button)
        Me.SplitContainer5.Panel1.Controls.Add(Me.stampa_Button)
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
        Me.SplitContainer5.Panel2.Controls.Add(Me.TabControl)
        Me.SplitContainer5.Size = New System.Drawing.Size(950, 668)
        Me.SplitContainer5.SplitterDistance = 91
        Me.SplitContainer5.TabIndex = 54
        '
        'salva_riepilogo_Button
        '
        Me.salva_riepilogo_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.salva_riepilogo_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.salva_riepilogo_Button.Location = New System.Drawing.Point(577, 34)
        Me.salva_riepilogo_Button.Name = "salva_riepilogo_Button"
        Me.salva_riepilogo_Button.Size = New System.Drawing.Size(136, 23)
        Me.salva_riepilogo_Button.TabIndex = 130
        Me.salva_riepilogo_Button.Text = "Salva riepilogo"
        Me.salva_riepilogo_Button.UseVisualStyleBackColor = False
        '
        'stampa_riepilogo_Button
        '
        Me.stampa_riepilogo_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.stampa_riepilogo_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.stampa_riepilogo_Button.Location = New System.Drawing.Point(577, 5)
        Me.stampa_riepilogo_Button.Name = "stampa_riepilogo_Button"
        Me.stampa_riepilogo_Button.Size = New System.Drawing.Size(136, 23)
        Me.stampa_riepilogo_Button.TabIndex = 129
        Me.stampa_riepilogo_Button.Text = "Stampa riepilogo"
        Me.stampa_riepilogo_Button.UseVisualStyleBackColor = False
        '
        'dettagli_rimesse_Button
        '
        Me.dettagli_rimesse_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.dettagli_rimesse_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.dettagli_rimesse_Button.Location = New System.Drawing.Point(577, 63)
        Me.dettagli_rimesse_Button.Name = "dettagli_rimesse_Button"
        Me.dettagli_rimesse_Button.Size = New System.Drawing.Size(136, 23)
        Me.dettagli_rimesse_Button.TabIndex = 128
        Me.dettagli_rimesse_Button.Text = "Dettagli rimesse"
        Me.dettagli_rimesse_Button.UseVisualStyleBackColor = False
        '
        'stampa_Button
        '
        Me.stampa_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.stampa_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.stampa_Button.Location = New System.Drawing.Point(789, 5)
        Me.stampa_Button.Name = "stampa_Button"
        Me.stampa_Button.Size = New System.Drawing.Size(136, 23)
        Me.stampa_Button.TabIndex = 127
        Me.stampa_Button.Text = "Stampa"
        Me.stampa_Button.UseVisualStyleBackColor = False
        '
        'NomeConto_Label
        '
        Me.NomeConto_Label.BackColor = System.Drawing.Color.Transparent
        Me.NomeConto_Label.ForeColor = System.Drawing.Color.White
        Me.NomeConto_Label.Location = New System.Drawing.Point(93, 18)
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
        Me.IDconto_Label.Location = New System.Drawing.Point(412, 54)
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
        Me.Label17.Location = New System.Drawing.Point(360, 55)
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
        Me.data_conto_Label.Location = New System.Drawing.Point(440, 22)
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
        Me.Label15.Location = New System.Drawing.Point(359, 22)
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
        Me.Label14.Location = New System.Drawing.Point(19, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 106
        Me.Label14.Text = "Nome conto:"
        '
        'Salva_Button
        '
        Me.Salva_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Salva_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salva_Button.Location = New System.Drawing.Point(789, 34)
        Me.Salva_Button.Name = "Salva_Button"
        Me.Salva_Button.Size = New System.Drawing.Size(136, 23)
        Me.Salva_Button.TabIndex = 105
        Me.Salva_Button.Text = "Salva"
        Me.Salva_Button.UseVisualStyleBackColor = False
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.Location = New System.Drawing.Point(789, 63)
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
        Me.TabControl.Controls.Add(Me.capitalizzazioni_TabPage)
        Me.TabControl.Controls.Add(Me.capital_sintesi_TabPage)
        Me.TabControl.Controls.Add(Me.disponibile_TabPage)
        Me.TabControl.Controls.Add(Me.rimesse_TabPage)
        Me.TabControl.Controls.Add(Me.creditori_TabPage)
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
        Me.movimenti_TabPage.Controls.Add(Me.griglia_movimenti_Label)
        Me.movimenti_TabPage.Controls.Add(Me.movimenti_DataGrid)
        Me.movimenti_TabPage.Controls.Add(Me.dummy_Button)
        Me.movimenti_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.movimenti_TabPage.Name = "movimenti_TabPage"
        Me.movimenti_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.movimenti_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.movimenti_TabPage.TabIndex = 2
        Me.movimenti_TabPage.Text = "Conto movimenti"
        '
        'griglia_movimenti_Label
        '
        Me.griglia_movimenti_Label.BackColor = System.Drawing.Color.SlateGray
        Me.griglia_movimenti_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.griglia_movimenti_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_movimenti_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_movimenti_Label.ForeColor = System.Drawing.Color.White
        Me.griglia_movimenti_Label.Location = New System.Drawing.Point(3, 3)
        Me.griglia_movimenti_Label.Name = "griglia_movimenti_Label"
        Me.griglia_movimenti_Label.Size = New System.Drawing.Size(936, 541)
        Me.griglia_movimenti_Label.TabIndex = 43
        Me.griglia_movimenti_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_movimenti_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'movimenti_DataGrid
        '
        Me.movimenti_DataGrid.AllowDrop = True
        Me.movimenti_DataGrid.AllowUserToResizeColumns = False
        Me.movimenti_DataGrid.AllowUserToResizeRows = False
        Me.movimenti_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.movimenti_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.movimenti_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle36.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle36.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle36.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle36.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle36.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle36
        Me.movimenti_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.movimenti_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.movimenti_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.movimenti_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.movimenti_DataGrid.Name = "movimenti_DataGrid"
        Me.movimenti_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.RowsDefaultCellStyle = DataGridViewCellStyle28
        Me.movimenti_DataGrid.Size = New System.Drawing.Size(936, 541)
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
        Me.scalare_TabPage.Controls.Add(Me.griglia_scalare_Label)
        Me.scalare_TabPage.Controls.Add(Me.scalare_DataGrid)
        Me.scalare_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.scalare_TabPage.Name = "scalare_TabPage"
        Me.scalare_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.scalare_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.scalare_TabPage.TabIndex = 0
        Me.scalare_TabPage.Text = "Conto scalare"
        '
        'griglia_scalare_Label
        '
        Me.griglia_scalare_Label.BackColor = System.Drawing.Color.SlateGray
        Me.griglia_scalare_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.griglia_scalare_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_scalare_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_scalare_Label.ForeColor = System.Drawing.Color.White
        Me.griglia_scalare_Label.Location = New System.Drawing.Point(3, 3)
        Me.griglia_scalare_Label.Name = "griglia_scalare_Label"
        Me.griglia_scalare_Label.Size = New System.Drawing.Size(936, 541)
        Me.griglia_scalare_Label.TabIndex = 44
        Me.griglia_scalare_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_scalare_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'scalare_DataGrid
        '
        Me.scalare_DataGrid.AllowDrop = True
        Me.scalare_DataGrid.AllowUserToResizeColumns = False
        Me.scalare_DataGrid.AllowUserToResizeRows = False
        Me.scalare_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.scalare_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.scalare_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle29.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle29.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle29
        Me.scalare_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.DefaultCellStyle = DataGridViewCellStyle37
        Me.scalare_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scalare_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.scalare_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.scalare_DataGrid.Name = "scalare_DataGrid"
        Me.scalare_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.scalare_DataGrid.Size = New System.Drawing.Size(936, 541)
        Me.scalare_DataGrid.TabIndex = 42
        '
        'capitalizzazioni_TabPage
        '
        Me.capitalizzazioni_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.capitalizzazioni_TabPage.Controls.Add(Me.griglia_Capital_Label)
        Me.capitalizzazioni_TabPage.Controls.Add(Me.capitalizzazioni_DataGrid)
        Me.capitalizzazioni_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.capitalizzazioni_TabPage.Name = "capitalizzazioni_TabPage"
        Me.capitalizzazioni_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.capitalizzazioni_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.capitalizzazioni_TabPage.TabIndex = 1
        Me.capitalizzazioni_TabPage.Text = "Capitalizzazioni (dettaglio)"
        '
        'griglia_Capital_Label
        '
        Me.griglia_Capital_Label.BackColor = System.Drawing.Color.SlateGray
        Me.griglia_Capital_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.griglia_Capital_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_Capital_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_Capital_Label.ForeColor = System.Drawing.Color.White
        Me.griglia_Capital_Label.Location = New System.Drawing.Point(3, 3)
        Me.griglia_Capital_Label.Name = "griglia_Capital_Label"
        Me.griglia_Capital_Label.Size = New System.Drawing.Size(936, 541)
        Me.griglia_Capital_Label.TabIndex = 45
        Me.griglia_Capital_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_Capital_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capitalizzazioni_DataGrid
        '
        Me.capitalizzazioni_DataGrid.AllowDrop = True
        Me.capitalizzazioni_DataGrid.AllowUserToResizeColumns = False
        Me.capitalizzazioni_DataGrid.AllowUserToResizeRows = False
        Me.capitalizzazioni_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.capitalizzazioni_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.capitalizzazioni_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle30.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle30.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle30.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle30.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle30.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capitalizzazioni_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle30
        Me.capitalizzazioni_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle31.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle31.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle31.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle31.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle31.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capitalizzazioni_DataGrid.DefaultCellStyle = DataGridViewCellStyle31
        Me.capitalizzazioni_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.capitalizzazioni_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.capitalizzazioni_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.capitalizzazioni_DataGrid.Name = "capitalizzazioni_DataGrid"
        Me.capitalizzazioni_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.capitalizzazioni_DataGrid.Size = New System.Drawing.Size(936, 541)
        Me.capitalizzazioni_DataGrid.TabIndex = 43
        '
        'capital_sintesi_TabPage
        '
        Me.capital_sintesi_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.capital_sintesi_TabPage.Controls.Add(Me.griglia_Capital_sintesi_Label)
        Me.capital_sintesi_TabPage.Controls.Add(Me.capital_sintesi_DataGrid)
        Me.capital_sintesi_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.capital_sintesi_TabPage.Name = "capital_sintesi_TabPage"
        Me.capital_sintesi_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.capital_sintesi_TabPage.TabIndex = 3
        Me.capital_sintesi_TabPage.Text = "Capitalizzazioni (sintesi)"
        '
        'griglia_Capital_sintesi_Label
        '
        Me.griglia_Capital_sintesi_Label.BackColor = System.Drawing.Color.SlateGray
        Me.griglia_Capital_sintesi_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.griglia_Capital_sintesi_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_Capital_sintesi_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_Capital_sintesi_Label.ForeColor = System.Drawing.Color.White
        Me.griglia_Capital_sintesi_Label.Location = New System.Drawing.Point(0, 0)
        Me.griglia_Capital_sintesi_Label.Name = "griglia_Capital_sintesi_Label"
        Me.griglia_Capital_sintesi_Label.Size = New System.Drawing.Size(942, 547)
        Me.griglia_Capital_sintesi_Label.TabIndex = 46
        Me.griglia_Capital_sintesi_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_Capital_sintesi_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'capital_sintesi_DataGrid
        '
        Me.capital_sintesi_DataGrid.AllowDrop = True
        Me.capital_sintesi_DataGrid.AllowUserToResizeColumns = False
        Me.capital_sintesi_DataGrid.AllowUserToResizeRows = False
        Me.capital_sintesi_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.capital_sintesi_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.capital_sintesi_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle32.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle32.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle32.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle32.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capital_sintesi_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle32
        Me.capital_sintesi_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle33.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle33.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle33.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle33.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capital_sintesi_DataGrid.DefaultCellStyle = DataGridViewCellStyle33
        Me.capital_sintesi_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.capital_sintesi_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.capital_sintesi_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.capital_sintesi_DataGrid.Name = "capital_sintesi_DataGrid"
        Me.capital_sintesi_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.capital_sintesi_DataGrid.Size = New System.Drawing.Size(942, 547)
        Me.capital_sintesi_DataGrid.TabIndex = 44
        '
        'disponibile_TabPage
        '
        Me.disponibile_TabPage.Controls.Add(Me.griglia_disponibile_Label)
        Me.disponibile_TabPage.Controls.Add(Me.disponibile_DataGrid)
        Me.disponibile_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.disponibile_TabPage.Name = "disponibile_TabPage"
        Me.disponibile_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.disponibile_TabPage.TabIndex = 5
        Me.disponibile_TabPage.Text = "Saldi disponibili"
        Me.disponibile_TabPage.UseVisualStyleBackColor = True
        '
        'griglia_disponibile_Label
        '
        Me.griglia_disponibile_Label.BackColor = System.Drawing.Color.SlateGray
        Me.griglia_disponibile_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.griglia_disponibile_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_disponibile_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_disponibile_Label.ForeColor = System.Drawing.Color.White
        Me.griglia_disponibile_Label.Location = New System.Drawing.Point(0, 0)
        Me.griglia_disponibile_Label.Name = "griglia_disponibile_Label"
        Me.griglia_disponibile_Label.Size = New System.Drawing.Size(942, 547)
        Me.griglia_disponibile_Label.TabIndex = 45
        Me.griglia_disponibile_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_disponibile_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'disponibile_DataGrid
        '
        Me.disponibile_DataGrid.AllowDrop = True
        Me.disponibile_DataGrid.AllowUserToResizeColumns = False
        Me.disponibile_DataGrid.AllowUserToResizeRows = False
        Me.disponibile_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.disponibile_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.disponibile_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.disponibile_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.disponibile_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.disponibile_DataGrid.DefaultCellStyle = DataGridViewCellStyle34
        Me.disponibile_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.disponibile_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.disponibile_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.disponibile_DataGrid.Name = "disponibile_DataGrid"
        Me.disponibile_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.disponibile_DataGrid.Size = New System.Drawing.Size(942, 547)
        Me.disponibile_DataGrid.TabIndex = 43
        '
        'rimesse_TabPage
        '
        Me.rimesse_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.rimesse_TabPage.Controls.Add(Me.griglia_rimesse_Label)
        Me.rimesse_TabPage.Controls.Add(Me.rimesse_DataGrid)
        Me.rimesse_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.rimesse_TabPage.Name = "rimesse_TabPage"
        Me.rimesse_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.rimesse_TabPage.TabIndex = 4
        Me.rimesse_TabPage.Text = "Rimesse solutorie"
        '
        'griglia_rimesse_Label
        '
        Me.griglia_rimesse_Label.BackColor = System.Drawing.Color.SlateGray
        Me.griglia_rimesse_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.griglia_rimesse_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_rimesse_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_rimesse_Label.ForeColor = System.Drawing.Color.White
        Me.griglia_rimesse_Label.Location = New System.Drawing.Point(0, 0)
        Me.griglia_rimesse_Label.Name = "griglia_rimesse_Label"
        Me.griglia_rimesse_Label.Size = New System.Drawing.Size(942, 547)
        Me.griglia_rimesse_Label.TabIndex = 47
        Me.griglia_rimesse_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_rimesse_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rimesse_DataGrid
        '
        Me.rimesse_DataGrid.AllowDrop = True
        Me.rimesse_DataGrid.AllowUserToResizeColumns = False
        Me.rimesse_DataGrid.AllowUserToResizeRows = False
        Me.rimesse_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.rimesse_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.rimesse_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.rimesse_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.rimesse_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.rimesse_DataGrid.DefaultCellStyle = DataGridViewCellStyle4
        Me.rimesse_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rimesse_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.rimesse_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.rimesse_DataGrid.Name = "rimesse_DataGrid"
        Me.rimesse_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.rimesse_DataGrid.Size = New System.Drawing.Size(942, 547)
        Me.rimesse_DataGrid.TabIndex = 46
        '
        'creditori_TabPage
        '
        Me.creditori_TabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.creditori_TabPage.Controls.Add(Me.griglia_creditori_Label)
        Me.creditori_TabPage.Controls.Add(Me.creditori_DataGrid)
        Me.creditori_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.creditori_TabPage.Name = "creditori_TabPage"
        Me.creditori_TabPage.Size = New System.Drawing.Size(942, 547)
        Me.creditori_TabPage.TabIndex = 6
        Me.creditori_TabPage.Text = "Confronto interessi creditori"
        '
        'griglia_creditori_Label
        '
        Me.griglia_creditori_Label.BackColor = System.Drawing.Color.SlateGray
        Me.griglia_creditori_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.griglia_creditori_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.griglia_creditori_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.griglia_creditori_Label.ForeColor = System.Drawing.Color.White
        Me.griglia_creditori_Label.Location = New System.Drawing.Point(0, 0)
        Me.griglia_creditori_Label.Name = "griglia_creditori_Label"
        Me.griglia_creditori_Label.Size = New System.Drawing.Size(942, 547)
        Me.griglia_creditori_Label.TabIndex = 48
        Me.griglia_creditori_Label.Text = "Cliccare qui per aggiornare la tabella"
        Me.griglia_creditori_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'creditori_DataGrid
        '
        Me.creditori_DataGrid.AllowDrop = True
        Me.creditori_DataGrid.AllowUserToResizeColumns = False
        Me.creditori_DataGrid.AllowUserToResizeRows = False
        Me.creditori_DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.creditori_DataGrid.BackgroundColor = System.Drawing.Color.SlateGray
        Me.creditori_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle35.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle35.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.creditori_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle35
        Me.creditori_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.creditori_DataGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.creditori_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.creditori_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.creditori_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.creditori_DataGrid.Name = "creditori_DataGrid"
        Me.creditori_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.creditori_DataGrid.Size = New System.Drawing.Size(942, 547)
        Me.creditori_DataGrid.TabIndex = 47
        '
        'Form_ricalcolo_conto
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
        Me.Name = "Form_ricalcolo_conto"
        Me.Text = "Visualizzazione dati complessivi ricalcolo"
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.movimenti_TabPage.ResumeLayout(False)
        CType(Me.movimenti_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scalare_TabPage.ResumeLayout(False)
        CType(Me.scalare_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.capitalizzazioni_TabPage.ResumeLayout(False)
        CType(Me.capitalizzazioni_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.capital_sintesi_TabPage.ResumeLayout(False)
        CType(Me.capital_sintesi_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.disponibile_TabPage.ResumeLayout(False)
        CType(Me.disponibile_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.rimesse_TabPage.ResumeLayout(False)
        CType(Me.rimesse_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.creditori_TabPage.ResumeLayout(False)
        CType(Me.creditori_DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents movimenti_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents dummy_Button As System.Windows.Forms.Button
    Friend WithEvents scalare_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents capitalizzazioni_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents NomeConto_Label As System.Windows.Forms.Label
    Friend WithEvents IDconto_Label As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents data_conto_Label As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Salva_Button As System.Windows.Forms.Button
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents scalare_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents movimenti_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents capitalizzazioni_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents griglia_movimenti_Label As System.Windows.Forms.Label
    Friend WithEvents griglia_scalare_Label As System.Windows.Forms.Label
    Friend WithEvents griglia_Capital_Label As System.Windows.Forms.Label
    Friend WithEvents capital_sintesi_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents griglia_Capital_sintesi_Label As System.Windows.Forms.Label
    Friend WithEvents capital_sintesi_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents rimesse_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents griglia_rimesse_Label As System.Windows.Forms.Label
    Friend WithEvents rimesse_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents stampa_Button As System.Windows.Forms.Button
    Friend WithEvents dettagli_rimesse_Button As System.Windows.Forms.Button
    Friend WithEvents disponibile_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents griglia_disponibile_Label As System.Windows.Forms.Label
    Friend WithEvents disponibile_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents stampa_riepilogo_Button As System.Windows.Forms.Button
    Friend WithEvents creditori_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents griglia_creditori_Label As System.Windows.Forms.Label
    Friend WithEvents creditori_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents salva_riepilogo_Button As System.Windows.Forms.Button

End Class
