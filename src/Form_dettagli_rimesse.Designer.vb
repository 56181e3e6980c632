<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_dettagli_rimesse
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_dettagli_rimesse))
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.selezione_Label = New System.Windows.Forms.Label
        Me.next_Button = New System.Windows.Forms.Button
        Me.prev_Button = New System.Windows.Forms.Button
        Me.quarto_Label = New System.Windows.Forms.Label
        Me.anno_Label = New System.Windows.Forms.Label
        Me.stampa_Button = New System.Windows.Forms.Button
        Me.NomeConto_Label = New System.Windows.Forms.Label
        Me.IDconto_Label = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.data_conto_Label = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label_aliquota = New System.Windows.Forms.Label
        Me.aliquota_name_Label = New System.Windows.Forms.Label
        Me.Label_valuta = New System.Windows.Forms.Label
        Me.Label_inserimento = New System.Windows.Forms.Label
        Me.Salva_Button = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Anno_name_Label = New System.Windows.Forms.Label
        Me.quarto_name_Label = New System.Windows.Forms.Label
        Me.inserimento_name_label = New System.Windows.Forms.Label
        Me.valuta_name_label = New System.Windows.Forms.Label
        Me.Button_OK = New System.Windows.Forms.Button
        Me.storica_Label = New System.Windows.Forms.Label
        Me.nothing_Label = New System.Windows.Forms.Label
        Me.dettagli_DataGridView = New System.Windows.Forms.DataGridView
        Me.dummy_Button = New System.Windows.Forms.Button
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dettagli_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.selezione_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.next_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.prev_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.quarto_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.anno_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.stampa_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NomeConto_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.IDconto_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label17)
        Me.SplitContainer1.Panel1.Controls.Add(Me.data_conto_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label15)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label_aliquota)
        Me.SplitContainer1.Panel1.Controls.Add(Me.aliquota_name_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label_valuta)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label_inserimento)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Salva_Button)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Anno_name_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.quarto_name_Label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.inserimento_name_label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.valuta_name_label)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_OK)
        Me.SplitContainer1.Panel1.Controls.Add(Me.storica_Label)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.SplitContainer1.Panel2.Controls.Add(Me.nothing_Label)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dettagli_DataGridView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dummy_Button)
        Me.SplitContainer1.Size = New System.Drawing.Size(950, 668)
        Me.SplitContainer1.SplitterDistance = 105
        Me.SplitContainer1.TabIndex = 72
        '
        'selezione_Label
        '
        Me.selezione_Label.AutoSize = True
        Me.selezione_Label.BackColor = System.Drawing.Color.Transparent
        Me.selezione_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.selezione_Label.ForeColor = System.Drawing.Color.White
        Me.selezione_Label.Location = New System.Drawing.Point(392, 75)
        Me.selezione_Label.Name = "selezione_Label"
        Me.selezione_Label.Size = New System.Drawing.Size(108, 13)
        Me.selezione_Label.TabIndex = 131
        Me.selezione_Label.Text = "Selezione rimessa"
        Me.selezione_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'next_Button
        '
        Me.next_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.next_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.next_Button.Location = New System.Drawing.Point(522, 71)
        Me.next_Button.Name = "next_Button"
        Me.next_Button.Size = New System.Drawing.Size(92, 23)
        Me.next_Button.TabIndex = 130
        Me.next_Button.Text = "Succ.  --->"
        Me.next_Button.UseVisualStyleBackColor = False
        '
        'prev_Button
        '
        Me.prev_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.prev_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.prev_Button.Location = New System.Drawing.Point(284, 71)
        Me.prev_Button.Name = "prev_Button"
        Me.prev_Button.Size = New System.Drawing.Size(92, 23)
        Me.prev_Button.TabIndex = 129
        Me.prev_Button.Text = "Prec.  <---"
        Me.prev_Button.UseVisualStyleBackColor = False
        '
        'quarto_Label
        '
        Me.quarto_Label.BackColor = System.Drawing.Color.Transparent
        Me.quarto_Label.ForeColor = System.Drawing.Color.White
        Me.quarto_Label.Location = New System.Drawing.Point(81, 39)
        Me.quarto_Label.Name = "quarto_Label"
        Me.quarto_Label.Size = New System.Drawing.Size(38, 14)
        Me.quarto_Label.TabIndex = 128
        Me.quarto_Label.Text = "1"
        Me.quarto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'anno_Label
        '
        Me.anno_Label.BackColor = System.Drawing.Color.Transparent
        Me.anno_Label.ForeColor = System.Drawing.Color.White
        Me.anno_Label.Location = New System.Drawing.Point(178, 39)
        Me.anno_Label.Name = "anno_Label"
        Me.anno_Label.Size = New System.Drawing.Size(43, 14)
        Me.anno_Label.TabIndex = 127
        Me.anno_Label.Text = "2000"
        Me.anno_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stampa_Button
        '
        Me.stampa_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.stampa_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.stampa_Button.Location = New System.Drawing.Point(778, 9)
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
        Me.NomeConto_Label.Location = New System.Drawing.Point(102, 9)
        Me.NomeConto_Label.Name = "NomeConto_Label"
        Me.NomeConto_Label.Size = New System.Drawing.Size(239, 21)
        Me.NomeConto_Label.TabIndex = 122
        Me.NomeConto_Label.Text = "<non assegnato>"
        Me.NomeConto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.NomeConto_Label.UseCompatibleTextRendering = True
        '
        'IDconto_Label
        '
        Me.IDconto_Label.BackColor = System.Drawing.Color.Transparent
        Me.IDconto_Label.ForeColor = System.Drawing.Color.White
        Me.IDconto_Label.Location = New System.Drawing.Point(633, 13)
        Me.IDconto_Label.Name = "IDconto_Label"
        Me.IDconto_Label.Size = New System.Drawing.Size(96, 15)
        Me.IDconto_Label.TabIndex = 121
        Me.IDconto_Label.Text = "AAABCCDDEEFF"
        Me.IDconto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(581, 14)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(51, 13)
        Me.Label17.TabIndex = 120
        Me.Label17.Text = "ID conto:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'data_conto_Label
        '
        Me.data_conto_Label.BackColor = System.Drawing.Color.Transparent
        Me.data_conto_Label.ForeColor = System.Drawing.Color.White
        Me.data_conto_Label.Location = New System.Drawing.Point(473, 13)
        Me.data_conto_Label.Name = "data_conto_Label"
        Me.data_conto_Label.Size = New System.Drawing.Size(71, 15)
        Me.data_conto_Label.TabIndex = 119
        Me.data_conto_Label.Text = "01/01/2000"
        Me.data_conto_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(392, 13)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 118
        Me.Label15.Text = "Data creazione:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(28, 13)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 117
        Me.Label14.Text = "Nome conto:"
        '
        'Label_aliquota
        '
        Me.Label_aliquota.BackColor = System.Drawing.Color.Transparent
        Me.Label_aliquota.ForeColor = System.Drawing.Color.White
        Me.Label_aliquota.Location = New System.Drawing.Point(682, 40)
        Me.Label_aliquota.Name = "Label_aliquota"
        Me.Label_aliquota.Size = New System.Drawing.Size(78, 13)
        Me.Label_aliquota.TabIndex = 115
        Me.Label_aliquota.Text = "27%"
        Me.Label_aliquota.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'aliquota_name_Label
        '
        Me.aliquota_name_Label.AutoSize = True
        Me.aliquota_name_Label.BackColor = System.Drawing.Color.Transparent
        Me.aliquota_name_Label.ForeColor = System.Drawing.Color.White
        Me.aliquota_name_Label.Location = New System.Drawing.Point(581, 40)
        Me.aliquota_name_Label.Name = "aliquota_name_Label"
        Me.aliquota_name_Label.Size = New System.Drawing.Size(101, 13)
        Me.aliquota_name_Label.TabIndex = 114
        Me.aliquota_name_Label.Text = "Aliquota fiscale (%): "
        '
        'Label_valuta
        '
        Me.Label_valuta.BackColor = System.Drawing.Color.Transparent
        Me.Label_valuta.ForeColor = System.Drawing.Color.White
        Me.Label_valuta.Location = New System.Drawing.Point(303, 39)
        Me.Label_valuta.Name = "Label_valuta"
        Me.Label_valuta.Size = New System.Drawing.Size(38, 14)
        Me.Label_valuta.TabIndex = 113
        Me.Label_valuta.Text = "lira..."
        Me.Label_valuta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_inserimento
        '
        Me.Label_inserimento.BackColor = System.Drawing.Color.Transparent
        Me.Label_inserimento.ForeColor = System.Drawing.Color.White
        Me.Label_inserimento.Location = New System.Drawing.Point(456, 39)
        Me.Label_inserimento.Name = "Label_inserimento"
        Me.Label_inserimento.Size = New System.Drawing.Size(126, 15)
        Me.Label_inserimento.TabIndex = 112
        Me.Label_inserimento.Text = "conto..."
        Me.Label_inserimento.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Salva_Button
        '
        Me.Salva_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Salva_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salva_Button.Location = New System.Drawing.Point(778, 40)
        Me.Salva_Button.Name = "Salva_Button"
        Me.Salva_Button.Size = New System.Drawing.Size(136, 23)
        Me.Salva_Button.TabIndex = 111
        Me.Salva_Button.Text = "Salva"
        Me.Salva_Button.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(668, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(0, 13)
        Me.Label10.TabIndex = 110
        '
        'Anno_name_Label
        '
        Me.Anno_name_Label.AutoSize = True
        Me.Anno_name_Label.BackColor = System.Drawing.Color.Transparent
        Me.Anno_name_Label.ForeColor = System.Drawing.Color.White
        Me.Anno_name_Label.Location = New System.Drawing.Point(143, 40)
        Me.Anno_name_Label.Name = "Anno_name_Label"
        Me.Anno_name_Label.Size = New System.Drawing.Size(35, 13)
        Me.Anno_name_Label.TabIndex = 108
        Me.Anno_name_Label.Text = "Anno:"
        Me.Anno_name_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'quarto_name_Label
        '
        Me.quarto_name_Label.AutoSize = True
        Me.quarto_name_Label.BackColor = System.Drawing.Color.Transparent
        Me.quarto_name_Label.ForeColor = System.Drawing.Color.White
        Me.quarto_name_Label.Location = New System.Drawing.Point(28, 40)
        Me.quarto_name_Label.Name = "quarto_name_Label"
        Me.quarto_name_Label.Size = New System.Drawing.Size(53, 13)
        Me.quarto_name_Label.TabIndex = 107
        Me.quarto_name_Label.Text = "Trimestre:"
        '
        'inserimento_name_label
        '
        Me.inserimento_name_label.AutoSize = True
        Me.inserimento_name_label.BackColor = System.Drawing.Color.Transparent
        Me.inserimento_name_label.ForeColor = System.Drawing.Color.White
        Me.inserimento_name_label.Location = New System.Drawing.Point(392, 40)
        Me.inserimento_name_label.Name = "inserimento_name_label"
        Me.inserimento_name_label.Size = New System.Drawing.Size(65, 13)
        Me.inserimento_name_label.TabIndex = 105
        Me.inserimento_name_label.Text = "Inserito per: "
        Me.inserimento_name_label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'valuta_name_label
        '
        Me.valuta_name_label.AutoSize = True
        Me.valuta_name_label.BackColor = System.Drawing.Color.Transparent
        Me.valuta_name_label.ForeColor = System.Drawing.Color.White
        Me.valuta_name_label.Location = New System.Drawing.Point(263, 40)
        Me.valuta_name_label.Name = "valuta_name_label"
        Me.valuta_name_label.Size = New System.Drawing.Size(43, 13)
        Me.valuta_name_label.TabIndex = 104
        Me.valuta_name_label.Text = "Valuta: "
        Me.valuta_name_label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.Location = New System.Drawing.Point(778, 73)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(136, 23)
        Me.Button_OK.TabIndex = 103
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = False
        '
        'storica_Label
        '
        Me.storica_Label.AutoSize = True
        Me.storica_Label.BackColor = System.Drawing.Color.Transparent
        Me.storica_Label.ForeColor = System.Drawing.Color.White
        Me.storica_Label.Location = New System.Drawing.Point(28, 40)
        Me.storica_Label.Name = "storica_Label"
        Me.storica_Label.Size = New System.Drawing.Size(171, 13)
        Me.storica_Label.TabIndex = 132
        Me.storica_Label.Text = "Lista complessiva del conto storico"
        '
        'nothing_Label
        '
        Me.nothing_Label.BackColor = System.Drawing.Color.SlateGray
        Me.nothing_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nothing_Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nothing_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nothing_Label.ForeColor = System.Drawing.Color.White
        Me.nothing_Label.Location = New System.Drawing.Point(0, 0)
        Me.nothing_Label.Name = "nothing_Label"
        Me.nothing_Label.Size = New System.Drawing.Size(950, 559)
        Me.nothing_Label.TabIndex = 124
        Me.nothing_Label.Text = "Nessuna rimessa solutoria per questo trimestre"
        Me.nothing_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dettagli_DataGridView
        '
        Me.dettagli_DataGridView.AllowDrop = True
        Me.dettagli_DataGridView.AllowUserToResizeColumns = False
        Me.dettagli_DataGridView.AllowUserToResizeRows = False
        Me.dettagli_DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dettagli_DataGridView.BackgroundColor = System.Drawing.Color.SlateGray
        Me.dettagli_DataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dettagli_DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dettagli_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dettagli_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dettagli_DataGridView.DefaultCellStyle = DataGridViewCellStyle6
        Me.dettagli_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dettagli_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.dettagli_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.dettagli_DataGridView.Name = "dettagli_DataGridView"
        Me.dettagli_DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dettagli_DataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dettagli_DataGridView.Size = New System.Drawing.Size(950, 559)
        Me.dettagli_DataGridView.TabIndex = 57
        '
        'dummy_Button
        '
        Me.dummy_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.dummy_Button.Location = New System.Drawing.Point(217, 205)
        Me.dummy_Button.Name = "dummy_Button"
        Me.dummy_Button.Size = New System.Drawing.Size(136, 23)
        Me.dummy_Button.TabIndex = 123
        Me.dummy_Button.Text = "dummy"
        Me.dummy_Button.UseVisualStyleBackColor = False
        '
        'Form_dettagli_rimesse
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
        Me.Name = "Form_dettagli_rimesse"
        Me.Text = "Visualizzazione dettagli rimesse"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dettagli_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents NomeConto_Label As System.Windows.Forms.Label
    Friend WithEvents IDconto_Label As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents data_conto_Label As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label_aliquota As System.Windows.Forms.Label
    Friend WithEvents aliquota_name_Label As System.Windows.Forms.Label
    Friend WithEvents Label_valuta As System.Windows.Forms.Label
    Friend WithEvents Label_inserimento As System.Windows.Forms.Label
    Friend WithEvents Salva_Button As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Anno_name_Label As System.Windows.Forms.Label
    Friend WithEvents quarto_name_Label As System.Windows.Forms.Label
    Friend WithEvents inserimento_name_label As System.Windows.Forms.Label
    Friend WithEvents valuta_name_label As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents stampa_Button As System.Windows.Forms.Button
    Friend WithEvents quarto_Label As System.Windows.Forms.Label
    Friend WithEvents anno_Label As System.Windows.Forms.Label
    Friend WithEvents dettagli_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents dummy_Button As System.Windows.Forms.Button
    Friend WithEvents selezione_Label As System.Windows.Forms.Label
    Friend WithEvents next_Button As System.Windows.Forms.Button
    Friend WithEvents prev_Button As System.Windows.Forms.Button
    Friend WithEvents nothing_Label As System.Windows.Forms.Label
    Friend WithEvents storica_Label As System.Windows.Forms.Label
End Class
