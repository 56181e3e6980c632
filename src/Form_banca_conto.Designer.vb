<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_banca_conto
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_banca_conto))
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.enucleate_TextBox = New System.Windows.Forms.TextBox
        Me.enucleate_Label = New System.Windows.Forms.Label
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
        Me.enucleateToolTip = New System.Windows.Forms.ToolTip(Me.components)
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
        Me.SplitContainer5.Panel1.Controls.Add(Me.enucleate_TextBox)
        Me.SplitContainer5.Panel1.Controls.Add(Me.enucleate_Label)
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
        Me.SplitContainer5.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer5.Panel2.Controls.Add(Me.TabControl)
        Me.SplitContainer5.Size = New System.Drawing.Size(950, 668)
        Me.SplitContainer5.SplitterDistance = 91
        Me.SplitContainer5.TabIndex = 54
        '
        'enucleate_TextBox
        '
        Me.enucleate_TextBox.AllowDrop = True
        Me.enucleate_TextBox.BackColor = System.Drawing.Color.White
        Me.enucleate_TextBox.ForeColor = System.Drawing.Color.Black
        Me.enucleate_TextBox.Location = New System.Drawing.Point(494, 55)
        Me.enucleate_TextBox.Name = "enucleate_TextBox"
        Me.enucleate_TextBox.Size = New System.Drawing.Size(98, 20)
        Me.enucleate_TextBox.TabIndex = 132
        Me.enucleate_TextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'enucleate_Label
        '
        Me.enucleate_Label.AutoSize = True
        Me.enucleate_Label.BackColor = System.Drawing.Color.Transparent
        Me.enucleate_Label.ForeColor = System.Drawing.Color.White
        Me.enucleate_Label.Location = New System.Drawing.Point(363, 59)
        Me.enucleate_Label.Name = "enucleate_Label"
        Me.enucleate_Label.Size = New System.Drawing.Size(116, 13)
        Me.enucleate_Label.TabIndex = 131
        Me.enucleate_Label.Text = "Competenze enucleate"
        Me.enucleate_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'stampa_Button
        '
        Me.stampa_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.stampa_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.stampa_Button.Location = New System.Drawing.Point(787, 5)
        Me.stampa_Button.Name = "stampa_Button"
        Me.stampa_Button.Size = New System.Drawing.Size(136, 23)
        Me.stampa_Button.TabIndex = 126
        Me.stampa_Button.Text = "Stampa"
        Me.stampa_Button.UseVisualStyleBackColor = False
        '
        'NomeConto_Label
        '
        Me.NomeConto_Label.BackColor = System.Drawing.Color.Transparent
        Me.NomeConto_Label.ForeColor = System.Drawing.Color.White
        Me.NomeConto_Label.Location = New System.Drawing.Point(90, 18)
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
        Me.IDconto_Label.Location = New System.Drawing.Point(625, 22)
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
        Me.Label17.Location = New System.Drawing.Point(573, 23)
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
        Me.data_conto_Label.Location = New System.Drawing.Point(443, 22)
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
        Me.Label15.Location = New System.Drawing.Point(362, 22)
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
        Me.Label14.Location = New System.Drawing.Point(16, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 106
        Me.Label14.Text = "Nome conto:"
        '
        'Salva_Button
        '
        Me.Salva_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Salva_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salva_Button.Location = New System.Drawing.Point(787, 33)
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
        Me.Button_OK.Location = New System.Drawing.Point(787, 62)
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
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.movimenti_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.movimenti_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.movimenti_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.movimenti_DataGrid.Location = New System.Drawing.Point(3, 3)
        Me.movimenti_DataGrid.Name = "movimenti_DataGrid"
        Me.movimenti_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.movimenti_DataGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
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
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.scalare_DataGrid.DefaultCellStyle = DataGridViewCellStyle5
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
        Me.capitalizzazioni_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.capitalizzazioni_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capitalizzazioni_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.capitalizzazioni_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capitalizzazioni_DataGrid.DefaultCellStyle = DataGridViewCellStyle7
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
        Me.capital_sintesi_DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.capital_sintesi_DataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capital_sintesi_DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.capital_sintesi_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.capital_sintesi_DataGrid.DefaultCellStyle = DataGridViewCellStyle9
        Me.capital_sintesi_DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.capital_sintesi_DataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.capital_sintesi_DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.capital_sintesi_DataGrid.Name = "capital_sintesi_DataGrid"
        Me.capital_sintesi_DataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.capital_sintesi_DataGrid.Size = New System.Drawing.Size(942, 547)
        Me.capital_sintesi_DataGrid.TabIndex = 44
        '
        'enucleateToolTip
        '
        Me.enucleateToolTip.AutomaticDelay = 1000
        Me.enucleateToolTip.AutoPopDelay = 10000
        Me.enucleateToolTip.InitialDelay = 1000
        Me.enucleateToolTip.ReshowDelay = 1
        '
        'Form_banca_conto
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
        Me.Name = "Form_banca_conto"
        Me.Text = "Visualizzazione dati complessivi calcolo bancario"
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
        Me.ResumeLayout(False)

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
    Friend WithEvents stampa_Button As System.Windows.Forms.Button
    Friend WithEvents enucleate_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents enucleate_Label As System.Windows.Forms.Label
    Friend WithEvents enucleateToolTip As System.Windows.Forms.ToolTip
End Class
