''' <summary>
''' Shows the recalculated results for one quarter of an account in a set of tabbed grids, lets the
''' user step to neighbouring quarters, and saves or prints the grid on the selected tab. The
''' constructor keeps a reference to every TabPage so that aggiorna_trimestre can remove pages and
''' put them back. Which pages appear depends on whether the quarter has entered data, whether the
''' recalculation has run and covered it, and the ricalcolo_ex_sentenza parameter.
''' aggiorna_trimestre is the central refresh: it reads year and quarter from the spin boxes,
''' fetches the quarter from m_conto, rebuilds the pages, fills the grids through m_ricalcolatore
''' and reports the pair to the owner form. The scalare, movimenti and disponibile grids are filled
''' lazily, at most once per shown quarter, under three flags that each refresh resets. Every grid's
''' cell formatting goes through calcolatore_banca with m_tipo_valuta, so that field must hold the
''' quarter's currency before the grids paint.
''' </summary>
Public Class Form_ricalcolo_trimestre

    ''' <summary>
    ''' Quarter currently shown, as returned by m_conto.get_trimestre. It is Nothing when the
    ''' quarter has no entered data, which selects the capitalisation-only or empty layout in
    ''' aggiorna_trimestre and blocks the lazy grid fills in TabControl_SelectedIndexChanged.
    ''' </summary>
    Private m_trimestre As dati_trimestre
    Private m_conto As dati_conto
    Private m_ricalcolatore As ricalcolatore
    ''' <summary>
    ''' m_anno and m_quarto start from the constructor arguments and are overwritten from the spin
    ''' boxes on each aggiorna_trimestre. The spin box click handlers compare the new values with
    ''' them to tell which way the user moved.
    ''' </summary>
    Private m_anno As Integer
    Private m_quarto As Byte
    ''' <summary>
    ''' Currency code handed to every CellFormatting and CellMouseEnter delegate. It comes from
    ''' m_trimestre when the quarter has data, and is otherwise inferred from the nearest quarter
    ''' that has data.
    ''' </summary>
    Private m_tipo_valuta As Byte
    ''' <summary>
    ''' The pages are held here rather than looked up by name, because TabPages("name") finds
    ''' nothing once a page has been removed, and these references are what lets aggiorna_trimestre
    ''' insert the pages again.
    ''' </summary>
    Private tab_debitori, tab_creditori, tab_CMS, tab_competenze, tab_residui, tab_movimenti, tab_scalare, tab_disponibile, tab_rimesse, tab_capital As TabPage
    ''' <summary>
    ''' Page last selected. aggiorna_trimestre reselects it after rebuilding the pages, so moving to
    ''' another quarter keeps the user on the same kind of tab when that page still exists.
    ''' </summary>
    Private old_tab_page As TabPage = Nothing
    ''' <summary>
    ''' Each flag is True once its grid holds data for the current m_trimestre. aggiorna_trimestre
    ''' clears all three, and the first selection of the matching tab fills the grid and sets the
    ''' flag.
    ''' </summary>
    Private m_movimenti_updated As Boolean = False
    Private m_scalare_updated As Boolean = False
    Private m_disponibile_updated As Boolean = False
    ''' <summary>
    ''' Index list handed to Aggiorna_Griglia_Rimesse_Solutorie and then to Form_dettagli_rimesse. A
    ''' Nothing or empty list disables dettagli_rimesse_Button.
    ''' </summary>
    Private m_indici_rimesse As System.Collections.Generic.List(Of Integer)

    ''' <summary>
    ''' Year of the quarter currently shown. It changes as the user navigates, so it can differ from
    ''' the year the form was built with.
    ''' </summary>
    Public ReadOnly Property anno() As Integer
        Get
            anno = m_anno
        End Get
    End Property
    Public ReadOnly Property quarto() As Byte
        Get
            quarto = m_quarto
        End Get
    End Property
    ''' <summary>
    ''' Stores the arguments before InitializeComponent, and resolves the pages only after it,
    ''' because the TabControl and its pages exist only once InitializeComponent has run. No data is
    ''' loaded here; that happens in Load through aggiorna_trimestre.
    ''' </summary>
    Public Sub New(ByVal l_ricalcolatore As ricalcolatore, ByVal lconto As dati_conto, ByVal lanno As Integer, ByVal lquarto As Byte)
        m_conto = lconto
        m_ricalcolatore = l_ricalcolatore
        m_anno = lanno
        m_quarto = lquarto
        m_indici_rimesse = Nothing
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The lookup by name succeeds here only because no page has been removed yet; later code
        ' must use these fields instead.
        tab_debitori = Me.TabControl.TabPages("interessi_debitori_TabPage")
        tab_creditori = Me.TabControl.TabPages("interessi_creditori_TabPage")
        tab_CMS = Me.TabControl.TabPages("CMS_TabPage")
        tab_competenze = Me.TabControl.TabPages("competenze_TabPage")
        tab_residui = Me.TabControl.TabPages("residui_TabPage")
        tab_movimenti = Me.TabControl.TabPages("movimenti_TabPage")
        tab_scalare = Me.TabControl.TabPages("scalare_TabPage")
        tab_disponibile = Me.TabControl.TabPages("disponibile_TabPage")
        tab_rimesse = Me.TabControl.TabPages("rimesse_TabPage")
        tab_capital = Me.TabControl.TabPages("capitalizzazioni_TabPage")
    End Sub

    ''' <summary>
    ''' Closes at once when the recalculation has not been done, since none of the grids can be
    ''' filled without it. Otherwise it sets up the spin boxes, runs the first refresh and chooses
    ''' the first tab.
    ''' </summary>
    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not m_ricalcolatore.IsCalcolato Then
            Me.Close()
            Exit Sub
        End If
        Me.Text = "Visualizzazione ricalcolo trimestre" & funzioni_generali.CalcolaNomeIntestazione(True)
        ' Setting Value from code does not raise the Click events the navigation handlers listen
        ' to, so these assignments do not start a refresh of their own.
        Me.trimestre_NumericUpDown.Value = m_quarto
        ' The year bounds are set before the year value, because NumericUpDown throws when Value
        ' is set outside its current Minimum and Maximum. The bounds 1900 and 2100 are also the
        ' limits of the currency search in aggiorna_trimestre.
        Me.anno_NumericUpDown.Minimum = 1900
        Me.anno_NumericUpDown.Maximum = 2100
        Me.anno_NumericUpDown.Value = m_anno

        ' Prepares NomeConto_Label, which also opens the account note form on double-click.
        funzioni_generali.SetNotaTooltip(Me.NomeConto_Label)

        ' First fill of labels, pages and grids for the quarter given to the constructor.
        aggiorna_trimestre()
        ' Selecting debitori first makes the move to creditori a real index change.
        ' SelectedIndexChanged then fires and sets the button captions for creditori, even when
        ' creditori was already the selected page.
        If TabControl.TabPages.IndexOf(tab_creditori) >= 0 Then
            Me.TabControl.SelectedTab = tab_debitori
            Me.TabControl.SelectedTab = tab_creditori
        ElseIf TabControl.TabPages.IndexOf(tab_competenze) >= 0 Then
            Me.TabControl.SelectedTab = tab_competenze
        End If
        ' Removed only after aggiorna_trimestre has filled the capitalisation grid, and kept for a
        ' quarter with no entered data, where it is the page shown.
        If Not IsNothing(m_trimestre) Then TabControl.TabPages.Remove(tab_capital)
        funzioni_generali.RefreshDatagrids(Me, True)
        Me.dummy_Button.Select()
    End Sub

    ''' <summary>
    ''' The owner must be a Form_principale, because the closing is reported through the cast
    ''' result. The index list is then emptied and released.
    ''' </summary>
    Private Sub Form_trimestre_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim temp As Form_principale = TryCast(Me.Owner, Form_principale)

        temp.dispose_ricalcolo_trimestri(Me)
        If Not IsNothing(m_indici_rimesse) Then
            'E' stato allocata una lista di indici della variabile dinamica, cancelliamola.
            m_indici_rimesse.Clear()
            m_indici_rimesse = Nothing
        End If
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Navigates by quarter. When a click leaves the value equal to m_quarto, the control did not
    ''' move, and a value of 1 or 4 wraps into the neighbouring year. Example: while 2005 Q4 is
    ''' shown, clicking up when the value stays at 4 moves to 2006 Q1. A click that does change the
    ''' value just refreshes with it.
    ''' </summary>
    Private Sub trimestre_NumericUpDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trimestre_NumericUpDown.Click

        ' When the year is already at either bound, a click that does not move the quarter is
        ' ignored in both directions, so no wrap is attempted from 1900 or 2100.
        If trimestre_NumericUpDown.Value = m_quarto And _
        (anno_NumericUpDown.Value >= anno_NumericUpDown.Maximum Or _
        anno_NumericUpDown.Value <= anno_NumericUpDown.Minimum) Then
            'Non possiamo visualizzare nulla del trimestre relativo al quarto passato (non esiste)
            'o presente (non sono arrivato al trimestre successivo).
            Exit Sub
        End If

        ' Example: while 2003 Q1 is shown, a click that leaves 1 sets the year to 2002 and the
        ' quarter to 4. Setting both Value properties here raises no Click, so aggiorna_trimestre
        ' runs once, below.
        If trimestre_NumericUpDown.Value = m_quarto And trimestre_NumericUpDown.Value = 1 Then
            anno_NumericUpDown.Value -= 1
            trimestre_NumericUpDown.Value = 4
        ElseIf trimestre_NumericUpDown.Value = m_quarto And trimestre_NumericUpDown.Value = 4 Then
            anno_NumericUpDown.Value += 1
            trimestre_NumericUpDown.Value = 1
        End If

        aggiorna_trimestre()
    End Sub

    ''' <summary>
    ''' Navigates by year. A move forward lands on Q1 and a move back lands on Q4, so the quarter
    ''' shown stays next to the previous one. Example: 2005 Q3 with the year stepped to 2006 shows
    ''' 2006 Q1. The comparison is with m_anno, which changes only in aggiorna_trimestre.
    ''' </summary>
    Private Sub anno_NumericUpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles anno_NumericUpDown.Click
        If anno_NumericUpDown.Value > m_anno Then
            trimestre_NumericUpDown.Value = 1
        ElseIf anno_NumericUpDown.Value < m_anno Then
            trimestre_NumericUpDown.Value = 4
        Else
            Exit Sub
        End If

        aggiorna_trimestre()
    End Sub

    ''' <summary>
    ''' Saves the grid on the selected page through Salva_Griglia with the shared SaveFileDialog.
    ''' AndAlso makes Salva_Griglia run only when the tab test before it succeeds, and a message box
    ''' appears only when the save returns False.
    ''' </summary>
    Private Sub Salva_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salva_Button.Click
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_creditori_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.interessi_creditori_DataGridView) Then
            MsgBox("Il salvataggio dei dati degli interessi creditori non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_debitori_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.interessi_debitori_DataGridView) Then
            MsgBox("Il salvataggio dei dati degli interessi debitori non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("CMS_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.CMS_DataGridView) Then
            MsgBox("Il salvataggio dei dati delle commissioni massimo scoperto non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("competenze_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.competenze_DataGridView) Then
            MsgBox("Il salvataggio dei dati del riassunto competenze non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.capitalizzazioni_DataGridView) Then
            MsgBox("Il salvataggio dei dati della lista capitalizzazioni non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("residui_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.residui_DataGridView) Then
            MsgBox("Il salvataggio dei dati dei dettagli/residui competenze non è andato a buon fine", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("rimesse_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.rimesse_DataGridView) Then
            MsgBox("Il salvataggio dei dati delle rimesse solutorie non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.scalare_DataGrid) Then
            MsgBox("Il salvataggio dei dati del conto scalare non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("disponibile_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.disponibile_DataGrid) Then
            MsgBox("Il salvataggio dei dati dei saldi disponibili non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") AndAlso Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, Me.movimenti_DataGrid) Then
            MsgBox("Il salvataggio dei dati del conto movimenti non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the Salva and stampa captions, and the visibility of the rimesse details button, in
    ''' line with the selected page. It fills the lazy grids on first view, records the page for the
    ''' next refresh and refreshes only the visible grid.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged

        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_creditori_TabPage") Then
            Me.Salva_Button.Text = "Salva interessi creditori"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa interessi creditori"
            Me.dettagli_rimesse_Button.Visible = False

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_debitori_TabPage") Then
            Me.Salva_Button.Text = "Salva interessi debitori"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa interessi debitori"
            Me.dettagli_rimesse_Button.Visible = False

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("CMS_TabPage") Then
            Me.Salva_Button.Text = "Salva commissioni massimo scoperto"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa commissioni massimo scoperto"
            Me.dettagli_rimesse_Button.Visible = False

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("competenze_TabPage") Then
            Me.Salva_Button.Text = "Salva riassunto competenze"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa riassunto competenze"
            Me.dettagli_rimesse_Button.Visible = False

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
            Me.Salva_Button.Text = "Salva capitalizzazioni"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa capitalizzazioni"
            Me.dettagli_rimesse_Button.Visible = False

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("residui_TabPage") Then
            Me.Salva_Button.Text = "Salva analisi competenze"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa analisi competenze"
            Me.dettagli_rimesse_Button.Visible = False

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("rimesse_TabPage") Then
            Me.Salva_Button.Text = "Salva rimesse"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa rimesse"
            ' The details button appears only on the rimesse page, and is enabled only when the
            ' last fill produced at least one index.
            Me.dettagli_rimesse_Button.Visible = True
            If IsNothing(m_indici_rimesse) OrElse m_indici_rimesse.Count = 0 Then
                Me.dettagli_rimesse_Button.Enabled = False
            Else
                Me.dettagli_rimesse_Button.Enabled = True
            End If
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
            Me.Salva_Button.Text = "Salva scalare"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa scalare"
            Me.dettagli_rimesse_Button.Visible = False
            ' Filled only on the first view after aggiorna_trimestre cleared the flag. Later views
            ' reuse the filled grid, and with no quarter data nothing is filled.
            If Not m_scalare_updated And Not IsNothing(m_trimestre) Then
                m_ricalcolatore.Aggiorna_Griglia_Scalare_Trimestre(Me.scalare_DataGrid, m_trimestre.tipo_valuta, m_trimestre)
                m_scalare_updated = True
            End If
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("disponibile_TabPage") Then
            Me.Salva_Button.Text = "Salva disponibile"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa disponibile"
            Me.dettagli_rimesse_Button.Visible = False
            If Not m_disponibile_updated And Not IsNothing(m_trimestre) Then
                ' The same year and quarter are passed as start and end, so the grid covers this
                ' quarter alone. The movimenti call below works the same way.
                m_ricalcolatore.Aggiorna_Griglia_Disponibile_Complessivo(Me.disponibile_DataGrid, m_trimestre.tipo_valuta, m_trimestre.anno, m_trimestre.quarto, m_trimestre.anno, m_trimestre.quarto)
                m_disponibile_updated = True
            End If
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
            Me.Salva_Button.Text = "Salva movimenti"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa movimenti"
            Me.dettagli_rimesse_Button.Visible = False
            If Not m_movimenti_updated And Not IsNothing(m_trimestre) Then
                m_ricalcolatore.Aggiorna_Griglia_Movimenti_Complessivi(Me.movimenti_DataGrid, m_trimestre.tipo_valuta, m_trimestre.anno, m_trimestre.quarto, m_trimestre.anno, m_trimestre.quarto)
                m_movimenti_updated = True
            End If
        Else
            Me.dettagli_rimesse_Button.Visible = False
            Me.stampa_Button.Visible = False
        End If

        ' Recorded on every change so that aggiorna_trimestre can restore this page after
        ' switching quarter.
        old_tab_page = Me.TabControl.SelectedTab

        ' Only the grid on the selected page is refreshed; the others are refreshed when their
        ' page is selected.
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_creditori_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.interessi_creditori_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_debitori_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.interessi_debitori_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("CMS_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.CMS_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("competenze_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.competenze_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.capitalizzazioni_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("residui_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.residui_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("rimesse_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.rimesse_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.scalare_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("disponibile_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.disponibile_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.movimenti_DataGrid, False)
        End If
    End Sub

    ''' <summary>
    ''' Prints the grid on the selected page with a title for that page and m_conto for the header.
    ''' A page with no branch here prints nothing.
    ''' </summary>
    Private Sub stampa_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stampa_Button.Click
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_creditori_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.interessi_creditori_DataGridView, "Analisi ricalcolo", "Interessi creditori trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_debitori_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.interessi_debitori_DataGridView, "Analisi ricalcolo", "Interessi debitori trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("CMS_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.CMS_DataGridView, "Analisi ricalcolo", "CMS trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("competenze_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.competenze_DataGridView, "Analisi ricalcolo", "Competenze trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.capitalizzazioni_DataGridView, "Analisi ricalcolo", "Capitalizzazioni trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("residui_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.residui_DataGridView, "Analisi ricalcolo", "Analisi competenze trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("rimesse_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.rimesse_DataGridView, "Analisi ricalcolo", "Rimesse solutorie trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.scalare_DataGrid, "Analisi ricalcolo", "Conto scalare trimestrale", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("disponibile_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.disponibile_DataGrid, "Analisi ricalcolo", "Saldi disponibili trimestrali", m_conto, True)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
            funzioni_generali.PrintDataGrid(Me.movimenti_DataGrid, "Analisi ricalcolo", "Movimenti trimestrali", m_conto, True)
        End If
    End Sub

    ''' <summary>
    ''' Opens the remittance details for the current quarter as a modal dialog. It is disposed after
    ''' ShowDialog returns, because a form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub dettagli_rimesse_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dettagli_rimesse_Button.Click
        Dim temp As New Form_dettagli_rimesse(m_ricalcolatore, m_indici_rimesse, m_conto, m_anno, m_quarto)
        temp.ShowDialog(Me)
        temp.Dispose()
    End Sub

    ''' <summary>
    ''' Central refresh with three outcomes. With no entered data but capitalisations, only the
    ''' capitalisation page is shown. With no entered data and no capitalisations, the empty message
    ''' is shown. With data, the pages follow the recalculation state and parameters.
    ''' </summary>
    Private Sub aggiorna_trimestre()
        Dim anno_temp As Integer
        Dim quarto_temp As Integer
        Dim temp As Form_principale

        ' Nothing happens while the form is hidden, which is also why the constructor leaves
        ' loading to Load.
        If Not Me.Visible Then
            'Non serve effettuare nulla
            Exit Sub
        End If

        'Aggiorniamo le variabili dei dati correnti.
        m_quarto = trimestre_NumericUpDown.Value
        ' The spin box values become the current quarter. They are also stored on the owner as
        ' last_anno and last_quarto.
        m_anno = anno_NumericUpDown.Value
        temp = TryCast(Me.Owner, Form_principale)
        temp.last_anno = m_anno
        temp.last_quarto = m_quarto

        ' get_trimestre returns Nothing for a quarter without entered data, and every later branch
        ' tests for that.
        m_trimestre = m_conto.get_trimestre(m_anno, m_quarto)
        Me.NomeConto_Label.Text = m_conto.nome
        Me.data_conto_Label.Text = m_conto.data_creazione.ToString(variabili_globali.DTFI.ShortDatePattern)
        Me.IDconto_Label.Text = m_conto.IDstringa

        ' The TabControl stays hidden while pages are rebuilt. Only the branches with something to
        ' show call Show again, so the empty and not-recalculated cases leave it hidden.
        Me.TabControl.Hide()

        ' Cleared so that grids filled for the previous quarter are refilled on their next view.
        m_scalare_updated = False
        m_movimenti_updated = False
        m_disponibile_updated = False

        ' The lazy grid on the page already selected is filled now, because selecting the same
        ' page again raises no SelectedIndexChanged.
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") And Not IsNothing(m_trimestre) Then
            m_ricalcolatore.Aggiorna_Griglia_Scalare_Trimestre(Me.scalare_DataGrid, m_trimestre.tipo_valuta, m_trimestre)
            m_scalare_updated = True
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") And Not IsNothing(m_trimestre) Then
            m_ricalcolatore.Aggiorna_Griglia_Movimenti_Complessivi(Me.movimenti_DataGrid, m_trimestre.tipo_valuta, m_trimestre.anno, m_trimestre.quarto, m_trimestre.anno, m_trimestre.quarto)
            m_movimenti_updated = True
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("disponibile_TabPage") And Not IsNothing(m_trimestre) Then
            m_ricalcolatore.Aggiorna_Griglia_Disponibile_Complessivo(Me.disponibile_DataGrid, m_trimestre.tipo_valuta, m_trimestre.anno, m_trimestre.quarto, m_trimestre.anno, m_trimestre.quarto)
            m_disponibile_updated = True
        End If

        ' No entered data: capitalisations can still exist for the quarter, and then their grid is
        ' the only one shown.
        If IsNothing(m_trimestre) Then
            If m_ricalcolatore.IsCalcolato And m_ricalcolatore.trimestre_capitalizzato(m_anno, m_quarto) Then
                ' Without quarter data the currency is inferred. Before 2002 it defaults to
                ' VALUTA_LIRE and takes the currency of the nearest earlier quarter that has data.
                ' From 2002 on it defaults to VALUTA_EURO and searches later quarters. Example:
                ' for 2001 Q1 the search checks 2000 Q4, then 2000 Q3, and stops at the first hit
                ' or after 1900 Q1.
                If m_anno < 2002 Then
                    m_tipo_valuta = VALUTA_LIRE
                    ' Skips the search when 1900 Q1 itself is shown, since no earlier quarter lies
                    ' within the year bounds. Example: for 1900 Q2 one step reaches 1900 Q1, which
                    ' is checked before the loop ends.
                    If m_anno > 1900 Or (m_anno = 1900 And m_quarto > 1) Then
                        quarto_temp = m_quarto
                        anno_temp = m_anno
                        While True
                            ' The quarter is decremented before the lookup, so the quarter being
                            ' shown is never checked against itself. Below 1 it wraps to Q4 of the
                            ' previous year.
                            quarto_temp -= 1
                            If quarto_temp < 1 Then
                                quarto_temp = 4
                                anno_temp -= 1
                            End If
                            If Not IsNothing(m_conto.get_trimestre(anno_temp, quarto_temp)) Then
                                m_tipo_valuta = m_conto.get_trimestre(anno_temp, quarto_temp).tipo_valuta
                                Exit While
                            End If
                            ' The end test comes after the lookup, so 1900 Q1 is still examined
                            ' before the loop stops.
                            If anno_temp = 1900 And quarto_temp = 1 Then Exit While
                        End While
                    End If
                Else
                    m_tipo_valuta = VALUTA_EURO
                    ' Mirror of the backward search. It steps forward with wrap from Q4 to Q1 of
                    ' the next year, and stops after examining 2100 Q4 or at the first quarter
                    ' with data.
                    If m_anno < 2100 Or (m_anno = 2100 And m_quarto < 4) Then
                        quarto_temp = m_quarto
                        anno_temp = m_anno
                        While True
                            quarto_temp += 1
                            If quarto_temp > 4 Then
                                quarto_temp = 1
                                anno_temp += 1
                            End If
                            If Not IsNothing(m_conto.get_trimestre(anno_temp, quarto_temp)) Then
                                m_tipo_valuta = m_conto.get_trimestre(anno_temp, quarto_temp).tipo_valuta
                                Exit While
                            End If
                            If anno_temp = 2100 And quarto_temp = 4 Then Exit While
                        End While
                    End If
                End If
                If m_tipo_valuta = VALUTA_LIRE Then
                    Me.Label_valuta.Text = "Lira"
                Else
                    Me.Label_valuta.Text = "Euro"
                End If
                ' No entry type exists without entered data. The tax rate is still read for this
                ' year and quarter.
                Label_inserimento.Text = "N/D"
                ' The rate is shown as a percentage with three decimals, leading zero and digit
                ' grouping, and without parentheses for negatives. Example: 0.27 becomes 27
                ' followed by three decimal zeros, with the locale's separators.
                Me.Label_aliquota.Text = FormatNumber(m_conto.get_aliquota_fiscale_trimestre(m_anno, m_quarto) * 100.0, 3, TriState.True, TriState.False, TriState.True)
                ' Every page except tab_capital is removed; tab_capital is added again if absent and
                ' selected.
                If TabControl.TabPages.IndexOf(tab_creditori) >= 0 Then TabControl.TabPages.Remove(tab_creditori)
                If TabControl.TabPages.IndexOf(tab_debitori) >= 0 Then TabControl.TabPages.Remove(tab_debitori)
                If TabControl.TabPages.IndexOf(tab_CMS) >= 0 Then TabControl.TabPages.Remove(tab_CMS)
                If TabControl.TabPages.IndexOf(tab_competenze) >= 0 Then TabControl.TabPages.Remove(tab_competenze)
                If TabControl.TabPages.IndexOf(tab_residui) >= 0 Then TabControl.TabPages.Remove(tab_residui)
                If TabControl.TabPages.IndexOf(tab_movimenti) >= 0 Then TabControl.TabPages.Remove(tab_movimenti)
                If TabControl.TabPages.IndexOf(tab_scalare) >= 0 Then TabControl.TabPages.Remove(tab_scalare)
                If TabControl.TabPages.IndexOf(tab_disponibile) >= 0 Then TabControl.TabPages.Remove(tab_disponibile)
                If TabControl.TabPages.IndexOf(tab_rimesse) >= 0 Then TabControl.TabPages.Remove(tab_rimesse)
                ' After the removals above, Add leaves tab_capital as the only page, so selecting
                ' it is always possible.
                If TabControl.TabPages.IndexOf(tab_capital) < 0 Then TabControl.TabPages.Add(tab_capital)
                TabControl.SelectedTab = tab_capital
                ' Recording tab_capital here means that, once a quarter with data is shown, its
                ' removal leaves old_tab_page absent and the first page is selected.
                old_tab_page = TabControl.SelectedTab
                m_ricalcolatore.Aggiorna_Griglia_Capitalizzazioni(capitalizzazioni_DataGridView, m_anno, m_quarto, m_tipo_valuta)
                Me.inconsistenteLabel.Show()
                Me.inconsistenteLabel.Text = "I dati di questo trimestre non sono stati inseriti sebbene abbia capitalizzazioni nel periodo."
                Me.nothingLabel.Hide()
                Me.TabControl.Show()
                ' Rows are sized to the cells now displayed, including on grids whose pages are
                ' currently removed.
                Me.residui_DataGridView.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
                Me.movimenti_DataGrid.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
                Me.capitalizzazioni_DataGridView.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
            Else
                ' Neither data nor capitalisations: every label reads N/D and only nothingLabel is
                ' shown. The pages are left as they were, hidden with the TabControl.
                Me.Label_valuta.Text = "N/D"
                Label_inserimento.Text = "N/D"
                Me.Label_aliquota.Text = "N/D"
                Me.inconsistenteLabel.Hide()
                Me.nothingLabel.Show()
                Me.TabControl.Hide()
            End If
            ' Hidden in both no-data outcomes, because no rimesse page is present or shown in
            ' either.
            Me.dettagli_rimesse_Button.Visible = False
        Else
            Me.nothingLabel.Hide()
            ' INS_SCALARE selects the conto scalare caption; any other entry type is shown as
            ' conto movimenti.
            If m_trimestre.tipo_inserimento = INS_SCALARE Then
                Me.Label_inserimento.Text = "Conto scalare"
            Else
                Me.Label_inserimento.Text = "Conto movimenti"
            End If

            m_tipo_valuta = m_trimestre.tipo_valuta
            If m_tipo_valuta = VALUTA_LIRE Then
                Me.Label_valuta.Text = "Lira"
            Else
                Me.Label_valuta.Text = "Euro"
            End If
            Me.Label_aliquota.Text = FormatNumber(m_conto.get_aliquota_fiscale_trimestre(m_anno, m_quarto) * 100.0, 3, TriState.True, TriState.False, TriState.True)

            ' Load already closes the form when the recalculation has not run, so the Else branch
            ' matters only if IsCalcolato turns false while the form is open.
            If m_ricalcolatore.IsCalcolato Then
                ' competenze_ricalcolo_valide tells whether the recalculation covered this
                ' quarter. If not, every result page is removed and only the message remains.
                If m_trimestre.competenze_ricalcolo_valide Then
                    Me.inconsistenteLabel.Hide()
                    ' The inserts run in ascending index order. Each index is valid only because
                    ' the pages before it are already present, and this keeps the tabs in a fixed
                    ' sequence. tab_capital is shown only for a quarter with no entered data.
                    If TabControl.TabPages.IndexOf(tab_capital) >= 0 Then TabControl.TabPages.Remove(tab_capital)
                    If TabControl.TabPages.IndexOf(tab_creditori) < 0 Then TabControl.TabPages.Insert(0, tab_creditori)
                    If TabControl.TabPages.IndexOf(tab_debitori) < 0 Then TabControl.TabPages.Insert(1, tab_debitori)
                    If TabControl.TabPages.IndexOf(tab_CMS) < 0 Then TabControl.TabPages.Insert(2, tab_CMS)
                    If TabControl.TabPages.IndexOf(tab_competenze) < 0 Then TabControl.TabPages.Insert(3, tab_competenze)
                    ' With ricalcolo_ex_sentenza the order is creditori, debitori, CMS,
                    ' competenze, residui, movimenti, scalare, disponibile, rimesse at indices 0
                    ' to 8. Without it, residui, disponibile and rimesse are dropped, and
                    ' movimenti and scalare take indices 4 and 5.
                    If m_ricalcolatore.parametri.ricalcolo_ex_sentenza Then
                        If TabControl.TabPages.IndexOf(tab_residui) < 0 Then TabControl.TabPages.Insert(4, tab_residui)
                        If TabControl.TabPages.IndexOf(tab_movimenti) < 0 Then TabControl.TabPages.Insert(5, tab_movimenti)
                        If TabControl.TabPages.IndexOf(tab_scalare) < 0 Then TabControl.TabPages.Insert(6, tab_scalare)
                        If TabControl.TabPages.IndexOf(tab_disponibile) < 0 Then TabControl.TabPages.Insert(7, tab_disponibile)
                        If TabControl.TabPages.IndexOf(tab_rimesse) < 0 Then TabControl.TabPages.Insert(8, tab_rimesse)
                    Else
                        If TabControl.TabPages.IndexOf(tab_residui) >= 0 Then TabControl.TabPages.Remove(tab_residui)
                        If TabControl.TabPages.IndexOf(tab_movimenti) < 0 Then TabControl.TabPages.Insert(4, tab_movimenti)
                        If TabControl.TabPages.IndexOf(tab_scalare) < 0 Then TabControl.TabPages.Insert(5, tab_scalare)
                        If TabControl.TabPages.IndexOf(tab_disponibile) >= 0 Then TabControl.TabPages.Remove(tab_disponibile)
                        If TabControl.TabPages.IndexOf(tab_rimesse) >= 0 Then TabControl.TabPages.Remove(tab_rimesse)
                    End If
                    ' Restores the page the user was on if it survived the rebuild, otherwise
                    ' falls back to the first page. A change of selection raises
                    ' SelectedIndexChanged, which updates the captions and may fill a lazy grid.
                    If Not IsNothing(old_tab_page) AndAlso TabControl.TabPages.IndexOf(old_tab_page) >= 0 Then
                        TabControl.SelectedTab = old_tab_page
                    ElseIf TabControl.TabPages.Count > 0 Then
                        old_tab_page = TabControl.TabPages(0)
                        TabControl.SelectedTab = old_tab_page
                    End If

                    'Aggiorniamo le usuali griglie.
                    m_ricalcolatore.Aggiorna_Griglia_Competenze(interessi_creditori_DataGridView, m_trimestre, tipo_competenza.tasso_credito)
                    ' The warning label appears only when creditori interest is kept from the bank
                    ' account. It states that this grid then shows bank-statement figures that the
                    ' recalculation itself does not use.
                    If m_ricalcolatore.parametri.calcolo_creditori = tipo_calcolo_creditori.banca_mantenuti Then
                        Me.Label_mantenuti.Visible = True
                        Me.Label_mantenuti.Text = "ATTENZIONE: poiché il ricalcolo è stato effettuato utilizzando l'opzione degli interessi creditori mantenuti nel conto banca, i dettagli visualizzati in questa tabella sono relativi agli interessi creditori rilevati dall'estratto conto cartaceo nonostante nel ricalcolo NON sono determinate competenze e capitalizzazioni relative agli interessi creditori."
                    Else
                        Me.Label_mantenuti.Visible = False
                    End If
                    m_ricalcolatore.Aggiorna_Griglia_Competenze(interessi_debitori_DataGridView, m_trimestre, tipo_competenza.tasso_debito)
                    m_ricalcolatore.Aggiorna_Griglia_Competenze(CMS_DataGridView, m_trimestre, tipo_competenza.CMS)
                    m_ricalcolatore.Aggiorna_Griglia_Competenze(competenze_DataGridView, m_trimestre, -1)
                    If m_ricalcolatore.parametri.ricalcolo_ex_sentenza Then
                        ' Residui and rimesse are filled only when their pages were inserted
                        ' above. m_indici_rimesse is passed along, and its contents after the call
                        ' decide whether the details button is enabled.
                        m_ricalcolatore.Aggiorna_Griglia_Residui_Competenze(residui_DataGridView, m_anno, m_quarto, m_tipo_valuta)
                        m_ricalcolatore.Aggiorna_Griglia_Rimesse_Solutorie(rimesse_DataGridView, m_trimestre.tipo_valuta, m_indici_rimesse, m_anno, m_quarto)
                        ' The button is made visible only when the rimesse page is selected. On
                        ' any other page SelectedIndexChanged keeps it hidden.
                        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("rimesse_TabPage") Then
                            Me.dettagli_rimesse_Button.Visible = True
                        End If
                        If IsNothing(m_indici_rimesse) OrElse m_indici_rimesse.Count = 0 Then
                            Me.dettagli_rimesse_Button.Enabled = False
                        Else
                            Me.dettagli_rimesse_Button.Enabled = True
                        End If
                    End If
                Else
                    ' The quarter was not covered by the recalculation, so every result page is
                    ' removed. tab_capital is not touched, so it stays present or absent as
                    ' before.
                    If TabControl.TabPages.IndexOf(tab_creditori) >= 0 Then TabControl.TabPages.Remove(tab_creditori)
                    If TabControl.TabPages.IndexOf(tab_debitori) >= 0 Then TabControl.TabPages.Remove(tab_debitori)
                    If TabControl.TabPages.IndexOf(tab_CMS) >= 0 Then TabControl.TabPages.Remove(tab_CMS)
                    If TabControl.TabPages.IndexOf(tab_competenze) >= 0 Then TabControl.TabPages.Remove(tab_competenze)
                    If TabControl.TabPages.IndexOf(tab_residui) >= 0 Then TabControl.TabPages.Remove(tab_residui)
                    If TabControl.TabPages.IndexOf(tab_movimenti) >= 0 Then TabControl.TabPages.Remove(tab_movimenti)
                    If TabControl.TabPages.IndexOf(tab_scalare) >= 0 Then TabControl.TabPages.Remove(tab_scalare)
                    If TabControl.TabPages.IndexOf(tab_disponibile) >= 0 Then TabControl.TabPages.Remove(tab_disponibile)
                    If TabControl.TabPages.IndexOf(tab_rimesse) >= 0 Then TabControl.TabPages.Remove(tab_rimesse)
                    ' Records whatever selection is left after the removals, so the next refresh
                    ' starts from it.
                    old_tab_page = TabControl.SelectedTab
                    Me.inconsistenteLabel.Show()
                    Me.inconsistenteLabel.Text = "I dati di competenza di questo trimestre non sono visibili perché non è stato considerato nel ricalcolo."
                End If
                ' The capitalisation grid is refilled whenever the recalculation has run, whether
                ' or not this quarter's results are valid.
                m_ricalcolatore.Aggiorna_Griglia_Capitalizzazioni(capitalizzazioni_DataGridView, m_anno, m_quarto, m_tipo_valuta)
                Me.TabControl.Show()
                Me.residui_DataGridView.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
                Me.movimenti_DataGrid.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
                Me.capitalizzazioni_DataGridView.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
            Else
                ' Results cannot be shown before the recalculation, so only the message is shown
                ' and the TabControl stays hidden from the start of the refresh.
                Me.inconsistenteLabel.Show()
                Me.inconsistenteLabel.Text = "I campi non sono visibili perché non è stato ancora effettuato il ricalcolo."
            End If
        End If

        ' Refreshes the grid on the selected page here too, because a rebuild that keeps the same
        ' selection raises no SelectedIndexChanged to do it.
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_creditori_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.interessi_creditori_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("interessi_debitori_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.interessi_debitori_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("CMS_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.CMS_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("competenze_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.competenze_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.capitalizzazioni_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("residui_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.residui_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("rimesse_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.rimesse_DataGridView, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.scalare_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("disponibile_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.disponibile_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
            funzioni_generali.RefreshDatagrids(Me.movimenti_DataGrid, False)
        End If
    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Every grid hands formatting and mouse-enter to calcolatore_banca with m_tipo_valuta. These
    ''' handlers read the field when they run, so a currency change in aggiorna_trimestre takes
    ''' effect on the next repaint.
    ''' </summary>
    Private Sub capitalizzazioni_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles capitalizzazioni_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.capitalizzazioni_DataGridView, m_tipo_valuta, sender, e)
    End Sub
    ''' <summary>
    ''' Same delegation for mouse-enter, with the grid, currency and event data passed through
    ''' unchanged.
    ''' </summary>
    Private Sub capitalizzazioni_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles capitalizzazioni_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.capitalizzazioni_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    ''' <summary>
    ''' CMS grid, with the same delegation as the capitalisation grid.
    ''' </summary>
    Private Sub CMS_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles CMS_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.CMS_DataGridView, m_tipo_valuta, sender, e)
    End Sub
    Private Sub CMS_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles CMS_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.CMS_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub competenze_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles competenze_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.competenze_DataGridView, m_tipo_valuta, sender, e)
    End Sub
    Private Sub competenze_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles competenze_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.competenze_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub interessi_creditori_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles interessi_creditori_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.interessi_creditori_DataGridView, m_tipo_valuta, sender, e)
    End Sub
    Private Sub interessi_creditori_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles interessi_creditori_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.interessi_creditori_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub interessi_debitori_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles interessi_debitori_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.interessi_debitori_DataGridView, m_tipo_valuta, sender, e)
    End Sub
    Private Sub interessi_debitori_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles interessi_debitori_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.interessi_debitori_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub residui_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles residui_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.residui_DataGridView, m_tipo_valuta, sender, e)
    End Sub
    Private Sub residui_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles residui_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.residui_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    ''' <summary>
    ''' The movimenti, scalare and disponibile controls handle DataGridView cell events and take
    ''' AutoResizeRows, so they are DataGridView controls despite their names.
    ''' </summary>
    Private Sub movimenti_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles movimenti_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.movimenti_DataGrid, m_tipo_valuta, sender, e)
    End Sub
    Private Sub movimenti_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles movimenti_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.movimenti_DataGrid, m_tipo_valuta, sender, e)
    End Sub

    Private Sub scalare_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles scalare_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.scalare_DataGrid, m_tipo_valuta, sender, e)
    End Sub
    Private Sub scalare_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles scalare_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.scalare_DataGrid, m_tipo_valuta, sender, e)
    End Sub

    Private Sub disponibile_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles disponibile_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.disponibile_DataGrid, m_tipo_valuta, sender, e)
    End Sub
    Private Sub disponibile_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles disponibile_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.disponibile_DataGrid, m_tipo_valuta, sender, e)
    End Sub

    Private Sub rimesse_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles rimesse_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.rimesse_DataGridView, m_tipo_valuta, sender, e)
    End Sub
    Private Sub rimesse_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles rimesse_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.rimesse_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    ''' <summary>
    ''' Double-clicking the account name opens that account's note form as a modal dialog with no
    ''' owner, and disposes it after it closes.
    ''' </summary>
    Private Sub NomeConto_Label_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomeConto_Label.DoubleClick
        Dim temp As New Form_nota_conto(m_conto)
        temp.ShowDialog()
        temp.Dispose()
    End Sub
End Class
