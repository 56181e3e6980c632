Partial Class Form_principale
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_principale))
        Me.Trimestre_GroupBox = New System.Windows.Forms.GroupBox()
        Me.visualizza_trimestre_Button = New System.Windows.Forms.Button()
        Me.Aggiornamento_conto_Button = New System.Windows.Forms.Button()
        Me.Inserisci_trimestre_Button = New System.Windows.Forms.Button()
        Me.visualizzazione_conto_Button = New System.Windows.Forms.Button()
        Me.visualizzazione_ricalcolo_trimestre_Button = New System.Windows.Forms.Button()
        Me.visualizzazione_banca_trimestre_Button = New System.Windows.Forms.Button()
        Me.Ricalcolo_GroupBox = New System.Windows.Forms.GroupBox()
        Me.ricalcolo_parametri_Button = New System.Windows.Forms.Button()
        Me.ricalcolo_Button = New System.Windows.Forms.Button()
        Me.visualizza_ricalcolo_conto_Button = New System.Windows.Forms.Button()
        Me.Usura_Button = New System.Windows.Forms.Button()
        Me.calcolo_banca_parametri_Button = New System.Windows.Forms.Button()
        Me.calcolo_banca_Button = New System.Windows.Forms.Button()
        Me.MenuPrincipale = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuovoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApriToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EsciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatiStoriciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TassoLegaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TassoBOTACreditoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TassoBOTADebitoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SolgieUsuraCMSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.SogliaUsuraContiOrdinariToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SogliaUsuraCordNonAffidatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SogliaUsuraContiAnticipiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.SoglieTEGMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TEGMCordNonAffidatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TEGMContiAnticipiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemStrumenti = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModificaOpzioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RipristinaDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuVerbosa = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbilitaOpzioniAvanzateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbilitaMessaggiInserimentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbilitaTooltipNelleCelleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbilitaNotificheSecondarieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuDescrText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemBancaEnucleato = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.EstrattoCompletoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InviaAStampanteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvaSuFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualizzaGuidaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InformazioniToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeneraCodiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AggiornaLicenzaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RimuoviLicenzaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.InformazioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Banca_GroupBox = New System.Windows.Forms.GroupBox()
        Me.visualizza_banca_conto_Button = New System.Windows.Forms.Button()
        Me.AltreFunzioni_GroupBox = New System.Windows.Forms.GroupBox()
        Me.reset_Button = New System.Windows.Forms.Button()
        Me.save_Button = New System.Windows.Forms.Button()
        Me.open_Button = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Trimestre_GroupBox.SuspendLayout()
        Me.Ricalcolo_GroupBox.SuspendLayout()
        Me.MenuPrincipale.SuspendLayout()
        Me.Banca_GroupBox.SuspendLayout()
        Me.AltreFunzioni_GroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Trimestre_GroupBox
        '
        Me.Trimestre_GroupBox.BackColor = System.Drawing.Color.Transparent
        Me.Trimestre_GroupBox.Controls.Add(Me.visualizza_trimestre_Button)
        Me.Trimestre_GroupBox.Controls.Add(Me.Aggiornamento_conto_Button)
        Me.Trimestre_GroupBox.Controls.Add(Me.Inserisci_trimestre_Button)
        Me.Trimestre_GroupBox.Controls.Add(Me.visualizzazione_conto_Button)
        Me.Trimestre_GroupBox.ForeColor = System.Drawing.Color.White
        Me.Trimestre_GroupBox.Location = New System.Drawing.Point(19, 35)
        Me.Trimestre_GroupBox.Name = "Trimestre_GroupBox"
        Me.Trimestre_GroupBox.Size = New System.Drawing.Size(322, 102)
        Me.Trimestre_GroupBox.TabIndex = 20
        Me.Trimestre_GroupBox.TabStop = False
        Me.Trimestre_GroupBox.Text = "Dati trimestrali"
        '
        'visualizza_trimestre_Button
        '
        Me.visualizza_trimestre_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.visualizza_trimestre_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.visualizza_trimestre_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.visualizza_trimestre_Button.Location = New System.Drawing.Point(168, 21)
        Me.visualizza_trimestre_Button.Name = "visualizza_trimestre_Button"
        Me.visualizza_trimestre_Button.Size = New System.Drawing.Size(135, 25)
        Me.visualizza_trimestre_Button.TabIndex = 21
        Me.visualizza_trimestre_Button.Text = "Visualizza trimestri"
        Me.visualizza_trimestre_Button.UseVisualStyleBackColor = False
        '
        'Aggiornamento_conto_Button
        '
        Me.Aggiornamento_conto_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Aggiornamento_conto_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Aggiornamento_conto_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Aggiornamento_conto_Button.Location = New System.Drawing.Point(18, 61)
        Me.Aggiornamento_conto_Button.Name = "Aggiornamento_conto_Button"
        Me.Aggiornamento_conto_Button.Size = New System.Drawing.Size(135, 25)
        Me.Aggiornamento_conto_Button.TabIndex = 19
        Me.Aggiornamento_conto_Button.Text = "Aggiornamento storico"
        Me.Aggiornamento_conto_Button.UseVisualStyleBackColor = False
        '
        'Inserisci_trimestre_Button
        '
        Me.Inserisci_trimestre_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Inserisci_trimestre_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Inserisci_trimestre_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Inserisci_trimestre_Button.Location = New System.Drawing.Point(18, 21)
        Me.Inserisci_trimestre_Button.Name = "Inserisci_trimestre_Button"
        Me.Inserisci_trimestre_Button.Size = New System.Drawing.Size(135, 25)
        Me.Inserisci_trimestre_Button.TabIndex = 20
        Me.Inserisci_trimestre_Button.Text = "Inserimento trimestri"
        Me.Inserisci_trimestre_Button.UseVisualStyleBackColor = False
        '
        'visualizzazione_conto_Button
        '
        Me.visualizzazione_conto_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.visualizzazione_conto_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.visualizzazione_conto_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.visualizzazione_conto_Button.Location = New System.Drawing.Point(168, 61)
        Me.visualizzazione_conto_Button.Name = "visualizzazione_conto_Button"
        Me.visualizzazione_conto_Button.Size = New System.Drawing.Size(135, 25)
        Me.visualizzazione_conto_Button.TabIndex = 20
        Me.visualizzazione_conto_Button.Text = "Visualizza storico"
        Me.visualizzazione_conto_Button.UseVisualStyleBackColor = False
        '
        'visualizzazione_ricalcolo_trimestre_Button
        '
        Me.visualizzazione_ricalcolo_trimestre_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.visualizzazione_ricalcolo_trimestre_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.visualizzazione_ricalcolo_trimestre_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.visualizzazione_ricalcolo_trimestre_Button.Location = New System.Drawing.Point(168, 21)
        Me.visualizzazione_ricalcolo_trimestre_Button.Name = "visualizzazione_ricalcolo_trimestre_Button"
        Me.visualizzazione_ricalcolo_trimestre_Button.Size = New System.Drawing.Size(135, 25)
        Me.visualizzazione_ricalcolo_trimestre_Button.TabIndex = 23
        Me.visualizzazione_ricalcolo_trimestre_Button.Text = "Visualizza trimestri"
        Me.visualizzazione_ricalcolo_trimestre_Button.UseVisualStyleBackColor = False
        '
        'visualizzazione_banca_trimestre_Button
        '
        Me.visualizzazione_banca_trimestre_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.visualizzazione_banca_trimestre_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.visualizzazione_banca_trimestre_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.visualizzazione_banca_trimestre_Button.Location = New System.Drawing.Point(168, 21)
        Me.visualizzazione_banca_trimestre_Button.Name = "visualizzazione_banca_trimestre_Button"
        Me.visualizzazione_banca_trimestre_Button.Size = New System.Drawing.Size(135, 25)
        Me.visualizzazione_banca_trimestre_Button.TabIndex = 22
        Me.visualizzazione_banca_trimestre_Button.Text = "Visualizza trimestri"
        Me.visualizzazione_banca_trimestre_Button.UseVisualStyleBackColor = False
        '
        'Ricalcolo_GroupBox
        '
        Me.Ricalcolo_GroupBox.BackColor = System.Drawing.Color.Transparent
        Me.Ricalcolo_GroupBox.Controls.Add(Me.ricalcolo_parametri_Button)
        Me.Ricalcolo_GroupBox.Controls.Add(Me.ricalcolo_Button)
        Me.Ricalcolo_GroupBox.Controls.Add(Me.visualizza_ricalcolo_conto_Button)
        Me.Ricalcolo_GroupBox.Controls.Add(Me.visualizzazione_ricalcolo_trimestre_Button)
        Me.Ricalcolo_GroupBox.ForeColor = System.Drawing.Color.White
        Me.Ricalcolo_GroupBox.Location = New System.Drawing.Point(365, 35)
        Me.Ricalcolo_GroupBox.Name = "Ricalcolo_GroupBox"
        Me.Ricalcolo_GroupBox.Size = New System.Drawing.Size(322, 102)
        Me.Ricalcolo_GroupBox.TabIndex = 21
        Me.Ricalcolo_GroupBox.TabStop = False
        Me.Ricalcolo_GroupBox.Text = "Funzioni di ricalcolo"
        '
        'ricalcolo_parametri_Button
        '
        Me.ricalcolo_parametri_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ricalcolo_parametri_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ricalcolo_parametri_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ricalcolo_parametri_Button.Location = New System.Drawing.Point(18, 61)
        Me.ricalcolo_parametri_Button.Name = "ricalcolo_parametri_Button"
        Me.ricalcolo_parametri_Button.Size = New System.Drawing.Size(135, 25)
        Me.ricalcolo_parametri_Button.TabIndex = 22
        Me.ricalcolo_parametri_Button.Text = "Parametri ricalcolo"
        Me.ricalcolo_parametri_Button.UseVisualStyleBackColor = False
        '
        'ricalcolo_Button
        '
        Me.ricalcolo_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ricalcolo_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ricalcolo_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ricalcolo_Button.Location = New System.Drawing.Point(18, 21)
        Me.ricalcolo_Button.Name = "ricalcolo_Button"
        Me.ricalcolo_Button.Size = New System.Drawing.Size(135, 25)
        Me.ricalcolo_Button.TabIndex = 22
        Me.ricalcolo_Button.Text = "Ricalcola competenze"
        Me.ricalcolo_Button.UseVisualStyleBackColor = False
        '
        'visualizza_ricalcolo_conto_Button
        '
        Me.visualizza_ricalcolo_conto_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.visualizza_ricalcolo_conto_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.visualizza_ricalcolo_conto_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.visualizza_ricalcolo_conto_Button.Location = New System.Drawing.Point(168, 61)
        Me.visualizza_ricalcolo_conto_Button.Name = "visualizza_ricalcolo_conto_Button"
        Me.visualizza_ricalcolo_conto_Button.Size = New System.Drawing.Size(135, 25)
        Me.visualizza_ricalcolo_conto_Button.TabIndex = 24
        Me.visualizza_ricalcolo_conto_Button.Text = "Visualizza storico"
        Me.visualizza_ricalcolo_conto_Button.UseVisualStyleBackColor = False
        '
        'Usura_Button
        '
        Me.Usura_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Usura_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Usura_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Usura_Button.Location = New System.Drawing.Point(168, 21)
        Me.Usura_Button.Name = "Usura_Button"
        Me.Usura_Button.Size = New System.Drawing.Size(135, 25)
        Me.Usura_Button.TabIndex = 24
        Me.Usura_Button.Text = "Verifica usura"
        Me.Usura_Button.UseVisualStyleBackColor = False
        '
        'calcolo_banca_parametri_Button
        '
        Me.calcolo_banca_parametri_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.calcolo_banca_parametri_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.calcolo_banca_parametri_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.calcolo_banca_parametri_Button.Location = New System.Drawing.Point(18, 61)
        Me.calcolo_banca_parametri_Button.Name = "calcolo_banca_parametri_Button"
        Me.calcolo_banca_parametri_Button.Size = New System.Drawing.Size(135, 25)
        Me.calcolo_banca_parametri_Button.TabIndex = 23
        Me.calcolo_banca_parametri_Button.Text = "Parametri calcolo"
        Me.calcolo_banca_parametri_Button.UseVisualStyleBackColor = False
        '
        'calcolo_banca_Button
        '
        Me.calcolo_banca_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.calcolo_banca_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.calcolo_banca_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.calcolo_banca_Button.Location = New System.Drawing.Point(18, 21)
        Me.calcolo_banca_Button.Name = "calcolo_banca_Button"
        Me.calcolo_banca_Button.Size = New System.Drawing.Size(135, 25)
        Me.calcolo_banca_Button.TabIndex = 21
        Me.calcolo_banca_Button.Text = "Calcola competenze"
        Me.calcolo_banca_Button.UseVisualStyleBackColor = False
        '
        'MenuPrincipale
        '
        Me.MenuPrincipale.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.DatiStoriciToolStripMenuItem, Me.MenuItemStrumenti, Me.ToolStripMenuItem1})
        Me.MenuPrincipale.Location = New System.Drawing.Point(0, 0)
        Me.MenuPrincipale.Name = "MenuPrincipale"
        Me.MenuPrincipale.Size = New System.Drawing.Size(708, 24)
        Me.MenuPrincipale.TabIndex = 23
        Me.MenuPrincipale.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuovoToolStripMenuItem, Me.ApriToolStripMenuItem, Me.SalvaToolStripMenuItem, Me.ToolStripSeparator1, Me.EsciToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NuovoToolStripMenuItem
        '
        Me.NuovoToolStripMenuItem.Name = "NuovoToolStripMenuItem"
        Me.NuovoToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.NuovoToolStripMenuItem.Text = "Nuovo progetto"
        '
        'ApriToolStripMenuItem
        '
        Me.ApriToolStripMenuItem.Name = "ApriToolStripMenuItem"
        Me.ApriToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.ApriToolStripMenuItem.Text = "Apri progetto"
        '
        'SalvaToolStripMenuItem
        '
        Me.SalvaToolStripMenuItem.Name = "SalvaToolStripMenuItem"
        Me.SalvaToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SalvaToolStripMenuItem.Text = "Salva progetto"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(156, 6)
        '
        'EsciToolStripMenuItem
        '
        Me.EsciToolStripMenuItem.Name = "EsciToolStripMenuItem"
        Me.EsciToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.EsciToolStripMenuItem.Text = "Esci"
        '
        'DatiStoriciToolStripMenuItem
        '
        Me.DatiStoriciToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TassoLegaleToolStripMenuItem, Me.TassoBOTACreditoToolStripMenuItem, Me.TassoBOTADebitoToolStripMenuItem, Me.ToolStripSeparator2, Me.SolgieUsuraCMSToolStripMenuItem, Me.ToolStripSeparator10, Me.SogliaUsuraContiOrdinariToolStripMenuItem, Me.SogliaUsuraCordNonAffidatiToolStripMenuItem, Me.SogliaUsuraContiAnticipiToolStripMenuItem, Me.ToolStripSeparator9, Me.SoglieTEGMToolStripMenuItem, Me.TEGMCordNonAffidatiToolStripMenuItem, Me.TEGMContiAnticipiToolStripMenuItem})
        Me.DatiStoriciToolStripMenuItem.Name = "DatiStoriciToolStripMenuItem"
        Me.DatiStoriciToolStripMenuItem.Size = New System.Drawing.Size(75, 20)
        Me.DatiStoriciToolStripMenuItem.Text = "Dati storici"
        '
        'TassoLegaleToolStripMenuItem
        '
        Me.TassoLegaleToolStripMenuItem.Name = "TassoLegaleToolStripMenuItem"
        Me.TassoLegaleToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.TassoLegaleToolStripMenuItem.Text = "Tassi legali"
        '
        'TassoBOTACreditoToolStripMenuItem
        '
        Me.TassoBOTACreditoToolStripMenuItem.Name = "TassoBOTACreditoToolStripMenuItem"
        Me.TassoBOTACreditoToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.TassoBOTACreditoToolStripMenuItem.Text = "Tassi BOT a credito"
        '
        'TassoBOTADebitoToolStripMenuItem
        '
        Me.TassoBOTADebitoToolStripMenuItem.Name = "TassoBOTADebitoToolStripMenuItem"
        Me.TassoBOTADebitoToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.TassoBOTADebitoToolStripMenuItem.Text = "Tassi BOT a debito"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(234, 6)
        '
        'SolgieUsuraCMSToolStripMenuItem
        '
        Me.SolgieUsuraCMSToolStripMenuItem.Name = "SolgieUsuraCMSToolStripMenuItem"
        Me.SolgieUsuraCMSToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.SolgieUsuraCMSToolStripMenuItem.Text = "Soglie usura CMS"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(234, 6)
        '
        'SogliaUsuraContiOrdinariToolStripMenuItem
        '
        Me.SogliaUsuraContiOrdinariToolStripMenuItem.Name = "SogliaUsuraContiOrdinariToolStripMenuItem"
        Me.SogliaUsuraContiOrdinariToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.SogliaUsuraContiOrdinariToolStripMenuItem.Text = "Soglie usura conti ordinari"
        '
        'SogliaUsuraCordNonAffidatiToolStripMenuItem
        '
        Me.SogliaUsuraCordNonAffidatiToolStripMenuItem.Name = "SogliaUsuraCordNonAffidatiToolStripMenuItem"
        Me.SogliaUsuraCordNonAffidatiToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.SogliaUsuraCordNonAffidatiToolStripMenuItem.Text = "Soglie usura c/ord. non affidati"
        '
        'SogliaUsuraContiAnticipiToolStripMenuItem
        '
        Me.SogliaUsuraContiAnticipiToolStripMenuItem.Name = "SogliaUsuraContiAnticipiToolStripMenuItem"
        Me.SogliaUsuraContiAnticipiToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.SogliaUsuraContiAnticipiToolStripMenuItem.Text = "Soglie usura conti anticipi"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(234, 6)
        '
        'SoglieTEGMToolStripMenuItem
        '
        Me.SoglieTEGMToolStripMenuItem.Name = "SoglieTEGMToolStripMenuItem"
        Me.SoglieTEGMToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.SoglieTEGMToolStripMenuItem.Text = "TEGM conti ordinari"
        '
        'TEGMCordNonAffidatiToolStripMenuItem
        '
        Me.TEGMCordNonAffidatiToolStripMenuItem.Name = "TEGMCordNonAffidatiToolStripMenuItem"
        Me.TEGMCordNonAffidatiToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.TEGMCordNonAffidatiToolStripMenuItem.Text = "TEGM c/ord. non affidati"
        '
        'TEGMContiAnticipiToolStripMenuItem
        '
        Me.TEGMContiAnticipiToolStripMenuItem.Name = "TEGMContiAnticipiToolStripMenuItem"
        Me.TEGMContiAnticipiToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.TEGMContiAnticipiToolStripMenuItem.Text = "TEGM conti anticipi"
        '
        'MenuItemStrumenti
        '
        Me.MenuItemStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5, Me.ToolStripMenuItem4, Me.ToolStripSeparator6, Me.ToolStripMenuVerbosa, Me.ToolStripMenuDescrText, Me.ToolStripSeparator8, Me.MenuItemBancaEnucleato, Me.ToolStripSeparator7, Me.EstrattoCompletoMenuItem})
        Me.MenuItemStrumenti.Name = "MenuItemStrumenti"
        Me.MenuItemStrumenti.Size = New System.Drawing.Size(71, 20)
        Me.MenuItemStrumenti.Text = "Strumenti"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem5.Text = "Modifica nota del conto"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModificaOpzioniToolStripMenuItem, Me.RipristinaDefaultToolStripMenuItem})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem4.Text = "Parametri data disponibilità"
        '
        'ModificaOpzioniToolStripMenuItem
        '
        Me.ModificaOpzioniToolStripMenuItem.Name = "ModificaOpzioniToolStripMenuItem"
        Me.ModificaOpzioniToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ModificaOpzioniToolStripMenuItem.Text = "Modifica opzioni"
        '
        'RipristinaDefaultToolStripMenuItem
        '
        Me.RipristinaDefaultToolStripMenuItem.Name = "RipristinaDefaultToolStripMenuItem"
        Me.RipristinaDefaultToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.RipristinaDefaultToolStripMenuItem.Text = "Ripristina default"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(253, 6)
        '
        'ToolStripMenuVerbosa
        '
        Me.ToolStripMenuVerbosa.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AbilitaOpzioniAvanzateToolStripMenuItem, Me.AbilitaMessaggiInserimentoToolStripMenuItem, Me.AbilitaTooltipNelleCelleToolStripMenuItem, Me.AbilitaNotificheSecondarieToolStripMenuItem})
        Me.ToolStripMenuVerbosa.Name = "ToolStripMenuVerbosa"
        Me.ToolStripMenuVerbosa.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuVerbosa.Text = "Modalità verbosa"
        '
        'AbilitaOpzioniAvanzateToolStripMenuItem
        '
        Me.AbilitaOpzioniAvanzateToolStripMenuItem.Name = "AbilitaOpzioniAvanzateToolStripMenuItem"
        Me.AbilitaOpzioniAvanzateToolStripMenuItem.Size = New System.Drawing.Size(227, 22)
        Me.AbilitaOpzioniAvanzateToolStripMenuItem.Text = "Abilita opzioni avanzate"
        '
        'AbilitaMessaggiInserimentoToolStripMenuItem
        '
        Me.AbilitaMessaggiInserimentoToolStripMenuItem.Name = "AbilitaMessaggiInserimentoToolStripMenuItem"
        Me.AbilitaMessaggiInserimentoToolStripMenuItem.Size = New System.Drawing.Size(227, 22)
        Me.AbilitaMessaggiInserimentoToolStripMenuItem.Text = "Abilita messaggi inserimento"
        '
        'AbilitaTooltipNelleCelleToolStripMenuItem
        '
        Me.AbilitaTooltipNelleCelleToolStripMenuItem.Name = "AbilitaTooltipNelleCelleToolStripMenuItem"
        Me.AbilitaTooltipNelleCelleToolStripMenuItem.Size = New System.Drawing.Size(227, 22)
        Me.AbilitaTooltipNelleCelleToolStripMenuItem.Text = "Abilita tooltip nelle celle"
        '
        'AbilitaNotificheSecondarieToolStripMenuItem
        '
        Me.AbilitaNotificheSecondarieToolStripMenuItem.Name = "AbilitaNotificheSecondarieToolStripMenuItem"
        Me.AbilitaNotificheSecondarieToolStripMenuItem.Size = New System.Drawing.Size(227, 22)
        Me.AbilitaNotificheSecondarieToolStripMenuItem.Text = "Abilita notifiche secondarie"
        '
        'ToolStripMenuDescrText
        '
        Me.ToolStripMenuDescrText.Name = "ToolStripMenuDescrText"
        Me.ToolStripMenuDescrText.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuDescrText.Text = "Inserisci descrizioni numeriche"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(253, 6)
        '
        'MenuItemBancaEnucleato
        '
        Me.MenuItemBancaEnucleato.CheckOnClick = True
        Me.MenuItemBancaEnucleato.Name = "MenuItemBancaEnucleato"
        Me.MenuItemBancaEnucleato.Size = New System.Drawing.Size(256, 22)
        Me.MenuItemBancaEnucleato.Text = "Calcolo banca senza competenze"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(253, 6)
        '
        'EstrattoCompletoMenuItem
        '
        Me.EstrattoCompletoMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InviaAStampanteToolStripMenuItem, Me.SalvaSuFileToolStripMenuItem})
        Me.EstrattoCompletoMenuItem.Name = "EstrattoCompletoMenuItem"
        Me.EstrattoCompletoMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.EstrattoCompletoMenuItem.Text = "Estratto conto rettificato completo"
        '
        'InviaAStampanteToolStripMenuItem
        '
        Me.InviaAStampanteToolStripMenuItem.Name = "InviaAStampanteToolStripMenuItem"
        Me.InviaAStampanteToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.InviaAStampanteToolStripMenuItem.Text = "Invia a stampante"
        '
        'SalvaSuFileToolStripMenuItem
        '
        Me.SalvaSuFileToolStripMenuItem.Name = "SalvaSuFileToolStripMenuItem"
        Me.SalvaSuFileToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SalvaSuFileToolStripMenuItem.Text = "Salva su file di testo"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VisualizzaGuidaToolStripMenuItem, Me.ToolStripSeparator3, Me.ToolStripMenuItem3, Me.ToolStripSeparator5, Me.ToolStripMenuItem2, Me.ToolStripSeparator4, Me.InformazioniToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem1.Text = "?"
        '
        'VisualizzaGuidaToolStripMenuItem
        '
        Me.VisualizzaGuidaToolStripMenuItem.Name = "VisualizzaGuidaToolStripMenuItem"
        Me.VisualizzaGuidaToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.VisualizzaGuidaToolStripMenuItem.Text = "Visualizza guida"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(170, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(173, 22)
        Me.ToolStripMenuItem3.Text = "Vai alla home page"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(170, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InformazioniToolStripMenuItem1, Me.GeneraCodiceToolStripMenuItem, Me.AggiornaLicenzaToolStripMenuItem, Me.RimuoviLicenzaToolStripMenuItem})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(173, 22)
        Me.ToolStripMenuItem2.Text = "Gestione licenza"
        '
        'InformazioniToolStripMenuItem1
        '
        Me.InformazioniToolStripMenuItem1.Name = "InformazioniToolStripMenuItem1"
        Me.InformazioniToolStripMenuItem1.Size = New System.Drawing.Size(162, 22)
        Me.InformazioniToolStripMenuItem1.Text = "Stato attivo"
        '
        'GeneraCodiceToolStripMenuItem
        '
        Me.GeneraCodiceToolStripMenuItem.Name = "GeneraCodiceToolStripMenuItem"
        Me.GeneraCodiceToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.GeneraCodiceToolStripMenuItem.Text = "Genera codici"
        '
        'AggiornaLicenzaToolStripMenuItem
        '
        Me.AggiornaLicenzaToolStripMenuItem.Name = "AggiornaLicenzaToolStripMenuItem"
        Me.AggiornaLicenzaToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.AggiornaLicenzaToolStripMenuItem.Text = "Aggiorna licenza"
        '
        'RimuoviLicenzaToolStripMenuItem
        '
        Me.RimuoviLicenzaToolStripMenuItem.Name = "RimuoviLicenzaToolStripMenuItem"
        Me.RimuoviLicenzaToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.RimuoviLicenzaToolStripMenuItem.Text = "Rimuovi licenza"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(170, 6)
        '
        'InformazioniToolStripMenuItem
        '
        Me.InformazioniToolStripMenuItem.Name = "InformazioniToolStripMenuItem"
        Me.InformazioniToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.InformazioniToolStripMenuItem.Text = "Informazioni"
        '
        'Banca_GroupBox
        '
        Me.Banca_GroupBox.BackColor = System.Drawing.Color.Transparent
        Me.Banca_GroupBox.Controls.Add(Me.visualizzazione_banca_trimestre_Button)
        Me.Banca_GroupBox.Controls.Add(Me.calcolo_banca_Button)
        Me.Banca_GroupBox.Controls.Add(Me.calcolo_banca_parametri_Button)
        Me.Banca_GroupBox.Controls.Add(Me.visualizza_banca_conto_Button)
        Me.Banca_GroupBox.ForeColor = System.Drawing.Color.White
        Me.Banca_GroupBox.Location = New System.Drawing.Point(19, 146)
        Me.Banca_GroupBox.Name = "Banca_GroupBox"
        Me.Banca_GroupBox.Size = New System.Drawing.Size(322, 102)
        Me.Banca_GroupBox.TabIndex = 24
        Me.Banca_GroupBox.TabStop = False
        Me.Banca_GroupBox.Text = "Analisi del calcolo bancario"
        '
        'visualizza_banca_conto_Button
        '
        Me.visualizza_banca_conto_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.visualizza_banca_conto_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.visualizza_banca_conto_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.visualizza_banca_conto_Button.Location = New System.Drawing.Point(168, 61)
        Me.visualizza_banca_conto_Button.Name = "visualizza_banca_conto_Button"
        Me.visualizza_banca_conto_Button.Size = New System.Drawing.Size(135, 25)
        Me.visualizza_banca_conto_Button.TabIndex = 23
        Me.visualizza_banca_conto_Button.Text = "Visualizza storico"
        Me.visualizza_banca_conto_Button.UseVisualStyleBackColor = False
        '
        'AltreFunzioni_GroupBox
        '
        Me.AltreFunzioni_GroupBox.BackColor = System.Drawing.Color.Transparent
        Me.AltreFunzioni_GroupBox.Controls.Add(Me.reset_Button)
        Me.AltreFunzioni_GroupBox.Controls.Add(Me.save_Button)
        Me.AltreFunzioni_GroupBox.Controls.Add(Me.open_Button)
        Me.AltreFunzioni_GroupBox.Controls.Add(Me.Usura_Button)
        Me.AltreFunzioni_GroupBox.ForeColor = System.Drawing.Color.White
        Me.AltreFunzioni_GroupBox.Location = New System.Drawing.Point(365, 146)
        Me.AltreFunzioni_GroupBox.Name = "AltreFunzioni_GroupBox"
        Me.AltreFunzioni_GroupBox.Size = New System.Drawing.Size(322, 102)
        Me.AltreFunzioni_GroupBox.TabIndex = 25
        Me.AltreFunzioni_GroupBox.TabStop = False
        Me.AltreFunzioni_GroupBox.Text = "Altre funzioni"
        '
        'reset_Button
        '
        Me.reset_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.reset_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.reset_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.reset_Button.Location = New System.Drawing.Point(168, 61)
        Me.reset_Button.Name = "reset_Button"
        Me.reset_Button.Size = New System.Drawing.Size(135, 25)
        Me.reset_Button.TabIndex = 27
        Me.reset_Button.Text = "Reset totale"
        Me.reset_Button.UseVisualStyleBackColor = False
        '
        'save_Button
        '
        Me.save_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.save_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.save_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.save_Button.Location = New System.Drawing.Point(18, 61)
        Me.save_Button.Name = "save_Button"
        Me.save_Button.Size = New System.Drawing.Size(135, 25)
        Me.save_Button.TabIndex = 26
        Me.save_Button.Text = "Salva progetto"
        Me.save_Button.UseVisualStyleBackColor = False
        '
        'open_Button
        '
        Me.open_Button.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.open_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.open_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.open_Button.Location = New System.Drawing.Point(18, 21)
        Me.open_Button.Name = "open_Button"
        Me.open_Button.Size = New System.Drawing.Size(135, 25)
        Me.open_Button.TabIndex = 25
        Me.open_Button.Text = "Apri progetto"
        Me.open_Button.UseVisualStyleBackColor = False
        '
        'Form_principale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.principale
        Me.ClientSize = New System.Drawing.Size(708, 266)
        Me.Controls.Add(Me.AltreFunzioni_GroupBox)
        Me.Controls.Add(Me.Banca_GroupBox)
        Me.Controls.Add(Me.Ricalcolo_GroupBox)
        Me.Controls.Add(Me.Trimestre_GroupBox)
        Me.Controls.Add(Me.MenuPrincipale)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_principale"
        Me.Trimestre_GroupBox.ResumeLayout(False)
        Me.Ricalcolo_GroupBox.ResumeLayout(False)
        Me.MenuPrincipale.ResumeLayout(False)
        Me.MenuPrincipale.PerformLayout()
        Me.Banca_GroupBox.ResumeLayout(False)
        Me.AltreFunzioni_GroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
