' Shows, for one account and one quarter (a year plus a quarter from 1 to 4), the results that a
' calcolatore_banca has already computed, spread over tab pages that each hold a grid.
' aggiorna_trimestre is the central routine. It reads year and quarter from the two spinners,
' fetches that quarter from the account, and decides which pages exist and what the labels say. It
' then fills the grids. The spinner handlers call it after adjusting year and quarter, and the
' save, print and tab-change handlers dispatch on the selected page. Every cell formatting and
' mouse-enter handler passes m_tipo_valuta, so grids follow the currency of the quarter being
' shown.
Imports AlvaVik.CGService

Public Class Form_banca_trimestre
    Inherits Form

    ''' <summary>
    ''' Quarter data from m_conto.get_trimestre for the year and quarter shown. Nothing when that
    ''' quarter was never entered, which selects the capitalisation-only branch or the no-data
    ''' branch of aggiorna_trimestre.
    ''' </summary>
    Private m_trimestre As dati_trimestre
    Private m_conto As dati_conto
    Private m_calcolatore_banca As calcolatore_banca
    ''' <summary>
    ''' Start as the constructor values, then are overwritten from the spinners on every
    ''' aggiorna_trimestre. The spinner click handlers compare against them to detect which way the
    ''' user moved.
    ''' </summary>
    Private m_anno As Integer
    Private m_quarto As Byte
    ''' <summary>
    ''' Currency used by every cell formatting and mouse-enter handler. It comes from m_trimestre
    ''' when the quarter exists, otherwise it is inferred by scanning neighbouring quarters.
    ''' </summary>
    Private m_tipo_valuta As Byte
    ''' <summary>
    ''' Wraps enucleate_TextBox. It is created in Load before the first aggiorna_trimestre, which
    ''' binds and fills it, and is released on closing.
    ''' </summary>
    Private m_enucleate_TextBox As gestore_valuta_TextBox
    ''' <summary>
    ''' Pages are held in fields because aggiorna_trimestre removes and reinserts them. Once a page
    ''' is out of the collection, the collection can no longer hand it back by name.
    ''' </summary>
    Private tab_debitori As TabPage, tab_creditori As TabPage, tab_CMS As TabPage, tab_competenze As TabPage, tab_movimenti As TabPage, tab_scalare As TabPage, tab_capital As TabPage, tab_residui As TabPage
    ''' <summary>
    ''' Page to reselect after the pages are rebuilt. It is Nothing when the tab control is hidden
    ''' for lack of data, so the next rebuild falls back to the first page.
    ''' </summary>
    Private old_tab_page As TabPage = Nothing
    ''' <summary>
    ''' Set when the movimenti grid has been filled for the current quarter. aggiorna_trimestre
    ''' clears it so the grid is recomputed only once per quarter.
    ''' </summary>
    Private m_movimenti_updated As Boolean = False
    ''' <summary>
    ''' Same as m_movimenti_updated, for the scalare grid.
    ''' </summary>
    Private m_scalare_updated As Boolean = False

    ''' <summary>
    ''' Year currently shown. After the user navigates it no longer matches the constructor
    ''' argument.
    ''' </summary>
    Public ReadOnly Property anno() As Integer
        Get
            anno = m_anno
        End Get
    End Property
    ''' <summary>
    ''' Quarter currently shown, with the same caveat as anno.
    ''' </summary>
    Public ReadOnly Property quarto() As Byte
        Get
            quarto = m_quarto
        End Get
    End Property
    ''' <summary>
    ''' Only stores the arguments and captures the pages. Loading data waits for Load because
    ''' aggiorna_trimestre needs the owner form and the spinners set up.
    ''' </summary>
    Public Sub New(ByVal l_calcolatore As calcolatore_banca, ByVal lconto As dati_conto, ByVal lanno As Integer, ByVal lquarto As Byte)

        ' Chiamata richiesta da Progettazione Windows Form.
        m_conto = lconto
        m_calcolatore_banca = l_calcolatore
        m_anno = lanno
        m_quarto = lquarto


        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata di InitializeComponent().
        tab_debitori = TabControl.TabPages.Item("interessi_debitori_TabPage")
        ' The lookups by designer name must happen here, while every page is still in the
        ' collection. Later removals would make a name lookup find nothing.
        tab_creditori = TabControl.TabPages.Item("interessi_creditori_TabPage")
        tab_CMS = TabControl.TabPages.Item("CMS_TabPage")
        tab_competenze = TabControl.TabPages.Item("competenze_TabPage")
        tab_capital = TabControl.TabPages.Item("capitalizzazioni_TabPage")
        tab_residui = TabControl.TabPages.Item("residui_TabPage")
        tab_movimenti = TabControl.TabPages.Item("movimenti_TabPage")
        tab_scalare = TabControl.TabPages.Item("scalare_TabPage")

    End Sub

    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a completed calculation there is nothing to display, so the form closes itself
        ' before touching any control.
        If Not m_calcolatore_banca.IsCalcolato Then Close() : Exit Sub

        Me.Text = "Visualizzazione calcolo bancario" & CalcolaNomeIntestazione(True)
        SetNotaTooltip(NomeConto_Label)

        trimestre_NumericUpDown.Value = System.Convert.ToDecimal(m_quarto)
        ' Minimum and Maximum are set before Value, because NumericUpDown throws when Value falls
        ' outside the current range. These bounds also end the currency scans in
        ' aggiorna_trimestre.
        anno_NumericUpDown.Minimum = 1900
        anno_NumericUpDown.Maximum = 2100
        anno_NumericUpDown.Value = System.Convert.ToDecimal(m_anno)

        ' Must exist before aggiorna_trimestre, which calls Bind and sets value on it when
        ' enucleated amounts are available.
        m_enucleate_TextBox = New gestore_valuta_TextBox(enucleate_TextBox, enucleateToolTip)
        aggiorna_trimestre()
        If TabControl.TabPages.IndexOf(tab_creditori) >= 0 Then
            ' Passing through the debitori page before creditori guarantees at least one
            ' SelectedIndexChanged ending on creditori. That handler sets the button captions and
            ' refreshes the grid, even if creditori was already the selected page.
            TabControl.SelectedTab() = tab_debitori
            TabControl.SelectedTab() = tab_creditori
        ElseIf TabControl.TabPages.IndexOf(tab_competenze) >= 0 Then
            TabControl.SelectedTab() = tab_competenze
        End If
        ' The page shows only for a quarter with no entered data; its grid is still filled by
        ' aggiorna_trimestre.
        If Not IsNothing(m_trimestre) Then TabControl.TabPages.Remove(tab_capital)
        RefreshDatagrids(Me, True)
        ' Moves focus to a neutral button, so neither spinner nor any grid starts with the
        ' keyboard focus.
        dummy_Button.Select()
    End Sub

    Private Sub Form_trimestre_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_enucleate_TextBox = Nothing
        ' Requires the owner to be a Form_principale. The owner is told which instance is going
        ' away so it can let go of it.
        Dim myOwner As Form_principale = TryCast(Me.Owner, Form_principale)
        myOwner.dispose_banca_trimestri(Me)
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Close()
    End Sub


    Private Sub trimestre_NumericUpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trimestre_NumericUpDown.Click
        ' The Click fires after the value changed. A quarter equal to m_quarto means the spinner
        ' was pressed at its own limit. When the year also sits at either bound of 1900–2100,
        ' nothing happens and no reload is done.
        If trimestre_NumericUpDown.Value = m_quarto And (anno_NumericUpDown.Value >= anno_NumericUpDown.Maximum Or anno_NumericUpDown.Value <= anno_NumericUpDown.Minimum) Then
            Exit Sub
        End If
        ' Wraps backwards: at quarter 1 with the quarter unchanged, 2005 Q1 becomes 2004 Q4.
        ' Setting Value from code raises no Click, so anno_NumericUpDown_Click does not run as
        ' well.
        If trimestre_NumericUpDown.Value = m_quarto And trimestre_NumericUpDown.Value = 1 Then
            anno_NumericUpDown.Value -= 1
            trimestre_NumericUpDown.Value = 4
        ElseIf trimestre_NumericUpDown.Value = m_quarto And trimestre_NumericUpDown.Value = 4 Then
            anno_NumericUpDown.Value += 1
            trimestre_NumericUpDown.Value = 1
        End If
        ' Reloads even when neither spinner moved, which redoes the whole page layout for the same
        ' quarter.
        aggiorna_trimestre()
    End Sub

    Private Sub anno_NumericUpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles anno_NumericUpDown.Click
        ' m_anno still holds the previous year here, because aggiorna_trimestre has not yet run.
        ' Moving up lands on quarter 1 and moving down on quarter 4, so 2005 Q3 becomes 2006 Q1 or
        ' 2004 Q4. An unchanged year does nothing.
        If anno_NumericUpDown.Value > m_anno Then trimestre_NumericUpDown.Value = 1 : aggiorna_trimestre() : Exit Sub
        If anno_NumericUpDown.Value < m_anno Then trimestre_NumericUpDown.Value = 4 : aggiorna_trimestre() : Exit Sub
    End Sub

    Private Sub Salva_Button_Click( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Salva_Button.Click
        ' Each branch saves only when its page is selected, thanks to AndAlso. A successful save
        ' makes its condition False, so the chain goes on, but the remaining page tests fail and
        ' no second save runs. The message appears only when Salva_Griglia returns False.
        If TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_creditori_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, interessi_creditori_DataGridView) Then
            MsgBox("Il salvataggio dei dati degli interessi creditori non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_debitori_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, interessi_debitori_DataGridView) Then
            MsgBox("Il salvataggio dei dati degli interessi debitori non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("CMS_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, CMS_DataGridView) Then
            MsgBox("Il salvataggio dei dati delle commissioni massimo scoperto non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("competenze_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, competenze_DataGridView) Then
            MsgBox("Il salvataggio dei dati del riassunto competenze non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("capitalizzazioni_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, capitalizzazioni_DataGridView) Then
            MsgBox("Il salvataggio dei dati della lista capitalizzazioni non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("residui_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, residui_DataGridView) Then
            MsgBox("Il salvataggio dei dati dei dettagli competenze non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, scalare_DataGrid) Then
            MsgBox("Il salvataggio dei dati del conto scalare non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") AndAlso Not m_calcolatore_banca.Salva_Griglia(SaveFileDialog, movimenti_DataGrid) Then
            MsgBox("Il salvataggio dei dati del conto movimenti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        End If
    End Sub

    Private Sub TabControl_SelectedIndexChanged( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TabControl.SelectedIndexChanged

        ' Sets the captions of the save and print buttons to match the page. For pages outside
        ' this list the print button is hidden and the save caption keeps its previous text.
        If TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_creditori_TabPage") Then
            Salva_Button.Text = "Salva interessi creditori"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa interessi creditori"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_debitori_TabPage") Then
            Salva_Button.Text = "Salva interessi debitori"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa interessi debitori"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("CMS_TabPage") Then
            Salva_Button.Text = "Salva commissioni massimo scoperto"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa commissioni massimo scoperto"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("competenze_TabPage") Then
            Salva_Button.Text = "Salva riassunto competenze"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa riassunto competenze"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("capitalizzazioni_TabPage") Then
            Salva_Button.Text = "Salva capitalizzazioni"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa capitalizzazioni"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("residui_TabPage") Then
            Salva_Button.Text = "Salva analisi competenze"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa analisi competenze"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then
            Salva_Button.Text = "Salva scalare"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa scalare"
            ' Fills the scalare grid the first time its page is picked for this quarter. Later
            ' visits reuse the grid until aggiorna_trimestre clears the flag.
            If Not m_scalare_updated And Not IsNothing(m_trimestre) Then
                m_calcolatore_banca.Aggiorna_Griglia_Scalare_Trimestre(scalare_DataGrid, m_trimestre.tipo_valuta, m_trimestre)
                m_scalare_updated = True
            End If
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then
            Salva_Button.Text = "Salva movimenti"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa movimenti"
            If Not m_movimenti_updated And Not IsNothing(m_trimestre) Then
                ' Start and end are both this year and quarter, so the overall movements grid
                ' covers exactly one quarter.
                m_calcolatore_banca.Aggiorna_Griglia_Movimenti_Complessivi(movimenti_DataGrid, m_trimestre.tipo_valuta, m_trimestre.anno, m_trimestre.quarto, m_trimestre.anno, m_trimestre.quarto)
                m_movimenti_updated = True
            End If
        Else
            stampa_Button.Visible = False
        End If
        ' Remembered so that aggiorna_trimestre can reselect this page after the next rebuild.
        old_tab_page = TabControl.SelectedTab
        ' Refreshes only the grid on the newly selected page. The same chain closes
        ' aggiorna_trimestre.
        If TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_creditori_TabPage") Then
            RefreshDatagrids(interessi_creditori_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_debitori_TabPage") Then
            RefreshDatagrids(interessi_debitori_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("CMS_TabPage") Then
            RefreshDatagrids(CMS_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("competenze_TabPage") Then
            RefreshDatagrids(competenze_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("capitalizzazioni_TabPage") Then
            RefreshDatagrids(capitalizzazioni_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("residui_TabPage") Then
            RefreshDatagrids(residui_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then
            RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then
            RefreshDatagrids(movimenti_DataGrid, False)
        End If
    End Sub

    Private Sub stampa_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stampa_Button.Click
        If TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_creditori_TabPage") Then
            ' Every page prints with the same heading and account, and only the subtitle changes.
            ' Pages that are not listed print nothing, matching the hidden print button.
            PrintDataGrid(interessi_creditori_DataGridView, "Analisi calcolo banca", "Interessi creditori trimestrali", m_conto, True)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_debitori_TabPage") Then
            PrintDataGrid(interessi_debitori_DataGridView, "Analisi calcolo banca", "Interessi debitori trimestrali", m_conto, True)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("CMS_TabPage") Then
            PrintDataGrid(CMS_DataGridView, "Analisi calcolo banca", "CMS trimestrali", m_conto, True)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("competenze_TabPage") Then
            PrintDataGrid(competenze_DataGridView, "Analisi calcolo banca", "Competenze trimestrali", m_conto, True)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("capitalizzazioni_TabPage") Then
            PrintDataGrid(capitalizzazioni_DataGridView, "Analisi calcolo banca", "Capitalizzazioni trimestrali", m_conto, True)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("residui_TabPage") Then
            PrintDataGrid(residui_DataGridView, "Analisi calcolo banca", "Analisi competenze trimestrali", m_conto, True)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then
            PrintDataGrid(scalare_DataGrid, "Analisi calcolo banca", "Conto scalare trimestrale", m_conto, True)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then
            PrintDataGrid(movimenti_DataGrid, "Analisi calcolo banca", "Movimenti trimestrali", m_conto, True)
        End If
    End Sub

    Private Sub aggiorna_trimestre()
        Dim myOwner As Form_principale
        Dim index As Integer, index2 As Integer
        ' Skipped while the form is not visible, leaving the fields as they were.
        If Not Visible Then Exit Sub
        ' The spinner values are Decimal and convert implicitly to Byte and Integer. The ranges
        ' set in Load keep the year inside Integer.
        m_quarto = trimestre_NumericUpDown.Value
        m_anno = anno_NumericUpDown.Value
        ' Requires the owner to be a Form_principale. It is told the last quarter shown.
        myOwner = TryCast(Owner, Form_principale)
        myOwner.last_anno = m_anno
        myOwner.last_quarto = m_quarto
        ' Nothing means the quarter was never entered for this account, and the branches below
        ' depend on that.
        m_trimestre = m_conto.get_trimestre(m_anno, m_quarto)
        NomeConto_Label.Text = m_conto.nome
        data_conto_Label.Text = m_conto.data_creazione.ToString(DTFI.ShortDatePattern)
        IDconto_Label.Text = m_conto.IDstringa
        ' Everything optional is hidden first, and each branch shows again only what applies. When
        ' no calculation exists, the tab control stays hidden.
        enucleate_Label.Hide() : enucleate_TextBox.Hide()
        TabControl.Hide()
        ' Clearing the flags makes the lazy grids refill for the new quarter. If one of those
        ' pages is already selected, no SelectedIndexChanged will follow, so that grid is filled
        ' here straight away.
        m_scalare_updated = False : m_movimenti_updated = False
        If TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") And Not IsNothing(m_trimestre) Then
            m_calcolatore_banca.Aggiorna_Griglia_Scalare_Trimestre(scalare_DataGrid, m_trimestre.tipo_valuta, m_trimestre)
            m_scalare_updated = True
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") And Not IsNothing(m_trimestre) Then
            m_calcolatore_banca.Aggiorna_Griglia_Movimenti_Complessivi(movimenti_DataGrid, m_trimestre.tipo_valuta, m_trimestre.anno, m_trimestre.quarto, m_trimestre.anno, m_trimestre.quarto)
            m_movimenti_updated = True
        End If
        If IsNothing(m_trimestre) Then
            ' A missing quarter is still shown when the completed calculation capitalised
            ' something in it. Only the capitalisation page is offered then.
            If m_calcolatore_banca.IsCalcolato And m_calcolatore_banca.trimestre_capitalizzato(m_anno, m_quarto) Then
                ' Quarters before 2002 default to lire. The search walks backwards from the
                ' previous quarter and takes the currency of the first entered quarter it meets.
                ' For 1998 Q2 it checks 1998 Q1, then 1997 Q4, and so on.
                If m_anno < 2002 Then
                    m_tipo_valuta = VALUTA_LIRE
                    ' Guards the start at 1900 Q1, where the first decrement would leave the
                    ' range. The Until test runs after the lookup, so 1900 Q1 itself is still
                    ' checked.
                    If m_anno > 1900 Or (m_anno = 1900 And m_quarto > 1) Then
                        index2 = m_quarto : index = m_anno
                        Do
                            index2 -= 1
                            If index2 < 1 Then index2 = 4 : index -= 1
                            If Not IsNothing(m_conto.get_trimestre(index, index2)) Then m_tipo_valuta = m_conto.get_trimestre(index, index2).tipo_valuta : Exit Do
                        Loop Until index = 1900 And index2 = 1
                    End If
                Else
                    ' From 2002 on the default is euro. The search walks forwards, so 2003 Q4
                    ' checks 2004 Q1 first, and it stops at 2100 Q4 inclusive. The guard skips the
                    ' scan when starting at 2100 Q4.
                    m_tipo_valuta = VALUTA_EURO
                    If m_anno < 2100 Or (m_anno = 2100 And m_quarto < 4) Then
                        index2 = m_quarto : index = m_anno
                        Do
                            index2 += 1
                            If index2 > 4 Then index2 = 1 : index += 1
                            If Not IsNothing(m_conto.get_trimestre(index, index2)) Then m_tipo_valuta = m_conto.get_trimestre(index, index2).tipo_valuta : Exit Do
                        Loop Until index = 2100 And index2 = 4
                    End If
                End If
                If m_tipo_valuta = VALUTA_LIRE Then
                    Label_valuta.Text = "Lira"
                Else
                    Label_valuta.Text = "Euro"
                End If
                Label_inserimento.Text = "N/D"
                ' The rate is multiplied by 100 and shown with three decimals, a leading digit, a
                ' minus sign rather than parentheses, and digit grouping, so 0.26 shows as 26 with
                ' three decimals.
                Label_aliquota.Text = FormatNumber(m_conto.get_aliquota_fiscale_trimestre(m_anno, m_quarto) * 100, 3, TriState.True, TriState.False, TriState.True)
                ' Every results page is removed and only the capitalisation page is kept and
                ' selected. That page is then filled with the inferred currency.
                If TabControl.TabPages.IndexOf(tab_creditori) >= 0 Then TabControl.TabPages.Remove(tab_creditori)
                If TabControl.TabPages.IndexOf(tab_debitori) >= 0 Then TabControl.TabPages.Remove(tab_debitori)
                If TabControl.TabPages.IndexOf(tab_CMS) >= 0 Then TabControl.TabPages.Remove(tab_CMS)
                If TabControl.TabPages.IndexOf(tab_competenze) >= 0 Then TabControl.TabPages.Remove(tab_competenze)
                If TabControl.TabPages.IndexOf(tab_residui) >= 0 Then TabControl.TabPages.Remove(tab_residui)
                If TabControl.TabPages.IndexOf(tab_movimenti) >= 0 Then TabControl.TabPages.Remove(tab_movimenti)
                If TabControl.TabPages.IndexOf(tab_scalare) >= 0 Then TabControl.TabPages.Remove(tab_scalare)
                If TabControl.TabPages.IndexOf(tab_capital) < 0 Then TabControl.TabPages.Add(tab_capital)
                TabControl.SelectedTab = tab_capital
                old_tab_page = TabControl.SelectedTab
                m_calcolatore_banca.Aggiorna_Griglia_Capitalizzazioni(capitalizzazioni_DataGridView, m_anno, m_quarto, m_tipo_valuta)
                inconsistenteLabel.Show() : inconsistenteLabel.Text = "I dati di questo trimestre non sono stati inseriti sebbene abbia capitalizzazioni nel periodo."
                nothingLabel.Hide() : TabControl.Show() : movimenti_DataGrid.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
            Else
                Label_valuta.Text = "N/D"
                Label_inserimento.Text = "N/D"
                Label_aliquota.Text = "N/D"
                inconsistenteLabel.Hide()
                nothingLabel.Show()
                TabControl.Hide()
                old_tab_page = Nothing
            End If
        Else
            nothingLabel.Hide()
            If m_trimestre.tipo_inserimento = INS_SCALARE Then
                Label_inserimento.Text = "Conto scalare"
            Else
                Label_inserimento.Text = "Conto movimenti"
            End If
            ' An entered quarter carries its own currency, so no scan is needed.
            m_tipo_valuta = m_trimestre.tipo_valuta
            If m_tipo_valuta = VALUTA_LIRE Then
                Label_valuta.Text = "Lira"
            Else
                Label_valuta.Text = "Euro"
            End If
            Label_aliquota.Text = FormatNumber(m_conto.get_aliquota_fiscale_trimestre(m_anno, m_quarto) * 100, 3, TriState.True, TriState.False, TriState.True)
            If m_calcolatore_banca.IsCalcolato Then
                ' The quarter took part in the calculation, so its result pages can be shown.
                If m_trimestre.competenze_calcolo_banca_valide Then
                    inconsistenteLabel.Hide()
                    If m_calcolatore_banca.IsCalcolatoEnucleato Then
                        enucleate_Label.Show() : enucleate_TextBox.Show()
                        ' The wrapper is bound with this quarter's currency before its value is
                        ' set. The enucleated amount is indexed by the year minus ANNO_OFFSET and
                        ' a zero-based quarter, so quarter 3 reads index 2.
                        m_enucleate_TextBox.Bind(m_tipo_valuta, True)
                        m_enucleate_TextBox.value = m_calcolatore_banca.competenze_enucleate(m_trimestre.anno - ANNO_OFFSET, m_trimestre.quarto - 1)
                    End If
                    If TabControl.TabPages.IndexOf(tab_capital) >= 0 Then TabControl.TabPages.Remove(tab_capital)
                    ' Missing pages are inserted at fixed positions in ascending order, which
                    ' keeps the order creditori, debitori, CMS, competenze, then residui if
                    ' present, then movimenti and scalare. Pages already present keep their place.
                    If TabControl.TabPages.IndexOf(tab_creditori) < 0 Then TabControl.TabPages.Insert(0, tab_creditori)
                    If TabControl.TabPages.IndexOf(tab_debitori) < 0 Then TabControl.TabPages.Insert(1, tab_debitori)
                    If TabControl.TabPages.IndexOf(tab_CMS) < 0 Then TabControl.TabPages.Insert(2, tab_CMS)
                    If TabControl.TabPages.IndexOf(tab_competenze) < 0 Then TabControl.TabPages.Insert(3, tab_competenze)
                    ' The residui page exists only when the credit-line figures were calculated.
                    ' Otherwise movimenti and scalare move up to positions 4 and 5.
                    If m_calcolatore_banca.IsFidiCalcolati Then
                        If TabControl.TabPages.IndexOf(tab_residui) < 0 Then TabControl.TabPages.Insert(4, tab_residui)
                        If TabControl.TabPages.IndexOf(tab_movimenti) < 0 Then TabControl.TabPages.Insert(5, tab_movimenti)
                        If TabControl.TabPages.IndexOf(tab_scalare) < 0 Then TabControl.TabPages.Insert(6, tab_scalare)
                    Else
                        If TabControl.TabPages.IndexOf(tab_residui) >= 0 Then TabControl.TabPages.Remove(tab_residui)
                        If TabControl.TabPages.IndexOf(tab_movimenti) < 0 Then TabControl.TabPages.Insert(4, tab_movimenti)
                        If TabControl.TabPages.IndexOf(tab_scalare) < 0 Then TabControl.TabPages.Insert(5, tab_scalare)
                    End If
                    ' Restores the page selected before the rebuild when it survived it, otherwise
                    ' falls back to the first page.
                    If Not IsNothing(old_tab_page) AndAlso TabControl.TabPages.IndexOf(old_tab_page) >= 0 Then
                        TabControl.SelectedTab() = old_tab_page
                    ElseIf TabControl.TabPages.Count > 0 Then
                        old_tab_page = TabControl.TabPages.Item(0)
                        TabControl.SelectedTab() = old_tab_page
                    End If
                    m_calcolatore_banca.Aggiorna_Griglia_Competenze(interessi_creditori_DataGridView, m_trimestre, tipo_competenza.tasso_credito)
                    m_calcolatore_banca.Aggiorna_Griglia_Competenze(interessi_debitori_DataGridView, m_trimestre, tipo_competenza.tasso_debito)
                    m_calcolatore_banca.Aggiorna_Griglia_Competenze(CMS_DataGridView, m_trimestre, tipo_competenza.CMS)
                    ' The summary grid gets -1 cast to tipo_competenza instead of one of the named
                    ' kinds used for the three grids above.
                    m_calcolatore_banca.Aggiorna_Griglia_Competenze(competenze_DataGridView, m_trimestre, CType(-1, tipo_competenza))
                    If m_calcolatore_banca.IsFidiCalcolati Then m_calcolatore_banca.Aggiorna_Griglia_Residui_Competenze(residui_DataGridView, m_anno, m_quarto, m_tipo_valuta)
                Else
                    ' The quarter was left out of the calculation, so every results page is
                    ' removed and only the explanation is shown.
                    If TabControl.TabPages.IndexOf(tab_creditori) >= 0 Then TabControl.TabPages.Remove(tab_creditori)
                    If TabControl.TabPages.IndexOf(tab_debitori) >= 0 Then TabControl.TabPages.Remove(tab_debitori)
                    If TabControl.TabPages.IndexOf(tab_CMS) >= 0 Then TabControl.TabPages.Remove(tab_CMS)
                    If TabControl.TabPages.IndexOf(tab_competenze) >= 0 Then TabControl.TabPages.Remove(tab_competenze)
                    If TabControl.TabPages.IndexOf(tab_residui) >= 0 Then TabControl.TabPages.Remove(tab_residui)
                    If TabControl.TabPages.IndexOf(tab_movimenti) >= 0 Then TabControl.TabPages.Remove(tab_movimenti)
                    If TabControl.TabPages.IndexOf(tab_scalare) >= 0 Then TabControl.TabPages.Remove(tab_scalare)
                    old_tab_page = TabControl.SelectedTab
                    inconsistenteLabel.Show() : inconsistenteLabel.Text = "I dati di competenza di questo trimestre non sono visibili perché non è stato considerato nel calcolo bancario."
                End If
                ' Filled in both sub-branches, whether or not the capitalisation page is currently
                ' in the control.
                m_calcolatore_banca.Aggiorna_Griglia_Capitalizzazioni(capitalizzazioni_DataGridView, m_anno, m_quarto, m_tipo_valuta)
                TabControl.Show() : movimenti_DataGrid.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
            Else
                ' With no calculation the tab control stays hidden from the step above, and only
                ' this message explains why.
                inconsistenteLabel.Show() : inconsistenteLabel.Text = "I campi non sono visibili perché non è stato ancora effettuato il calcolo bancario."
            End If
        End If
        ' Refreshes the grid of whichever page ended up selected, including the one chosen during
        ' the rebuild, where no SelectedIndexChanged may have fired.
        If TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_creditori_TabPage") Then
            RefreshDatagrids(interessi_creditori_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("interessi_debitori_TabPage") Then
            RefreshDatagrids(interessi_debitori_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("CMS_TabPage") Then
            RefreshDatagrids(CMS_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("competenze_TabPage") Then
            RefreshDatagrids(competenze_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("capitalizzazioni_TabPage") Then
            RefreshDatagrids(capitalizzazioni_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("residui_TabPage") Then
            RefreshDatagrids(residui_DataGridView, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then
            RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then
            RefreshDatagrids(movimenti_DataGrid, False)
        End If
    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub capitalizzazioni_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles capitalizzazioni_DataGridView.CellFormatting
        ' Every grid's formatting is delegated to the shared calcolatore_banca routine together
        ' with the current currency. A change of quarter therefore changes how existing cells are
        ' rendered.
        calcolatore_banca.DataGrid_CellFormatting(capitalizzazioni_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub capitalizzazioni_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles capitalizzazioni_DataGridView.CellMouseEnter
        ' Mouse-enter is delegated the same way, with the grid and currency, for each grid.
        calcolatore_banca.DataGrid_CellMouseEnter(capitalizzazioni_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub CMS_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles CMS_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(CMS_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub CMS_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles CMS_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(CMS_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub competenze_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles competenze_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(competenze_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub competenze_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles competenze_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(competenze_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub interessi_creditori_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles interessi_creditori_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(interessi_creditori_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub interessi_creditori_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles interessi_creditori_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(interessi_creditori_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub interessi_debitori_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles interessi_debitori_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(interessi_debitori_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub interessi_debitori_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles interessi_debitori_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(interessi_debitori_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub residui_DataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles residui_DataGridView.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(residui_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub residui_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles residui_DataGridView.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(residui_DataGridView, m_tipo_valuta, sender, e)
    End Sub

    Private Sub movimenti_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles movimenti_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(movimenti_DataGrid, m_tipo_valuta, sender, e)
    End Sub

    Private Sub movimenti_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles movimenti_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(movimenti_DataGrid, m_tipo_valuta, sender, e)
    End Sub


    Private Sub scalare_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles scalare_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(scalare_DataGrid, m_tipo_valuta, sender, e)
    End Sub

    Private Sub scalare_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles scalare_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(scalare_DataGrid, m_tipo_valuta, sender, e)
    End Sub

    Private Sub NomeConto_Label_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomeConto_Label.DoubleClick
        ' Opens the account note dialog modally. A form shown with ShowDialog is not disposed when
        ' it closes, hence the explicit Dispose.
        Dim myForm As New Form_nota_conto(m_conto)
        myForm.ShowDialog()
        myForm.Dispose()
    End Sub
End Class
