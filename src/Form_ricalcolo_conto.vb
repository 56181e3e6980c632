''' <summary>
''' Shows the combined recalculation of one account across seven tabs. Each grid starts hidden
''' behind a "click here" label and is filled only when that label is clicked, because loading can
''' take minutes. Save and print always act on the grid of the selected tab.
''' </summary>
Public Class Form_ricalcolo_conto

    Private m_conto As dati_conto                    'conto principale su cui verranno calcolati i conti del ricalcolo composito
    Private m_calcolatore_banca As calcolatore_banca 'questo è il calcolatore bancario del conto principale da ricalcolare
    Private m_ricalcolatore As ricalcolatore         'questo è l'oggetto che effettuerà il ricalcolo
    Private m_Main_Form As Form_principale           'questa è una variabile riferita alla Form del programma principale
    ''' <summary>
    ''' This stays Nothing until the rimesse grid is loaded; only that load fills it, and it is
    ''' cleared and set back to Nothing on close.
    ''' </summary>
    Private m_indici_rimesse As List(Of Integer)     'lista con gli indici delle rimesse rilevate nel ricalcolo (serve per recuperare i calcoli fatti)

    'Parametri: - l_ricalcolatore     : il ricalcolatore utilizzato per ricalcolare
    '           - l_calcolatore_banca : il calcolatore bancario associato al conto dati
    '           - lconto              : il conto dati da visualizzare
    '           - lmainform           : la form principale del programma
    'Descr.: costruttore della classe
    Public Sub New(ByVal lricalcolatore As ricalcolatore, ByVal lcalcolatore_banca As calcolatore_banca, ByVal lconto As dati_conto, ByVal lmainform As Form_principale)

        m_conto = lconto
        m_calcolatore_banca = lcalcolatore_banca
        m_ricalcolatore = lricalcolatore
        m_Main_Form = lmainform
        ' It starts as Nothing, so the details button stays disabled until rimesse have been
        ' computed.
        m_indici_rimesse = Nothing

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub

    'Descr: procedura che viene lanciata al caricamento della form. Fa partire il ricalcolo e visualizza i messaggi di errore
    '       che sono stati generati durante il caricamento. Se non viene effettuato il caricamento con successo chiude la form
    Private Sub Form_conto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only a recalculation that reports IsCalcolato is shown; any other is closed as soon as
        ' the form loads.
        If Not m_ricalcolatore.IsCalcolato Then
            Me.Close()
            Exit Sub
        End If

        'stampigliamo il nuovo nome della form con eventuale *
        Me.Text = "Visualizzazione dati complessivi ricalcolo" & CalcolaNomeIntestazione(True)
        Call Funzioni_generali.SetNotaTooltip(NomeConto_Label)

        'aggiorniamo tutti i controlli
        Call Aggiorna_controlli()
        ' The designer selects movimenti at index 0, so this change raises SelectedIndexChanged.
        ' That handler sets the captions and enabled state of the save, print and details buttons
        ' for the opening tab.
        TabControl.SelectedTab = TabControl.TabPages("scalare_TabPage")

        'facciamo il refresh di tutte le datagrid
        Call Funzioni_generali.RefreshDatagrids(Me, True) 'forziamo il sort iniziale
        ' dummy_Button is the form's AcceptButton, and giving it focus keeps Enter away from OK
        ' and from the save and print buttons.
        Me.dummy_Button.Select()

    End Sub

    'Descr: procedura che viene chiamata quando si chiude la form
    Private Sub Form_conto_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The form must be shown with a Form_principale as Owner. TryCast gives Nothing for any
        ' other owner, and the call below then fails.
        Dim loc_mainform As Form_principale
        loc_mainform = TryCast(Me.Owner, Form_principale)
        Call loc_mainform.reset_ricalcolo_conto()

        'liberiamo la lista delle rimesse
        If Not IsNothing(m_indici_rimesse) Then
            Call m_indici_rimesse.Clear()
            m_indici_rimesse = Nothing
        End If
    End Sub

    'Descr: questo evento gestisce la pressione del tasto OK per uscire dalla form
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        'non bisogna fare asolutamente nulla perchè la scalare stessa
        'è collegata alla sottostante tabella     
        Call Me.Close()
    End Sub

    'Descr: tasto che gestisce l'evento di salvataggio delle informazioni su file
    Private Sub Salva_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salva_Button.Click

        ' Each save targets the grid of the selected tab. A failed or refused save only shows a
        ' message and leaves the grid as it is.
        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            'salviamo conto scalare
            If Not m_ricalcolatore.Salva_Griglia(SaveFileDialog, scalare_datagrid) Then
                MsgBox("Il salvataggio dei dati del conto scalare non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            'salviamo conto movimenti
            If Not m_ricalcolatore.Salva_Griglia(SaveFileDialog, movimenti_datagrid) Then
                MsgBox("Il salvataggio dei dati del conto movimenti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            'salviamo i dettagli delle capitalizzazioni
            If Not m_ricalcolatore.Salva_Griglia(SaveFileDialog, capitalizzazioni_datagrid) Then
                MsgBox("Il salvataggio dei dati della lista capitalizzazioni non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            'salviamo la sintesi delle capitalizzazioni
            If Not m_ricalcolatore.Salva_Griglia(SaveFileDialog, capital_sintesi_datagrid) Then
                MsgBox("Il salvataggio dei dati della lista capitalizzazioni non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            'salviamo le rimesse
            If Not m_ricalcolatore.Salva_Griglia(SaveFileDialog, rimesse_datagrid) Then
                MsgBox("Il salvataggio dei dati delle rimesse solutorie non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            'salviamo disponibile
            If Not m_ricalcolatore.Salva_Griglia(SaveFileDialog, disponibile_datagrid) Then
                MsgBox("Il salvataggio dei dati dei saldi disponibili non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            'salviamo confronto interessi creditori
            If Not m_ricalcolatore.Salva_Griglia(SaveFileDialog, creditori_datagrid) Then
                MsgBox("Il salvataggio dei dati del confronto interessi creditori non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        End If
    End Sub

    'Descr: evento che gestisce il click sul TabControl
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva scalare"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa scalare"
            ' The "click here" label stays visible until its grid has been filled, so save and
            ' print are enabled only on a loaded grid.
            Salva_Button.Enabled = Not griglia_scalare_Label.Visible
            stampa_Button.Enabled = Not griglia_scalare_Label.Visible
            dettagli_rimesse_Button.Visible = False

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva movimenti"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa movimenti"
            Salva_Button.Enabled = Not griglia_movimenti_Label.Visible
            stampa_Button.Enabled = Not griglia_movimenti_Label.Visible
            dettagli_rimesse_Button.Visible = False

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva capitalizzazioni"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa capitalizzazioni"
            ' Both capitalization tabs share the same captions, but each follows the state of its
            ' own label.
            Salva_Button.Enabled = Not griglia_Capital_sintesi_Label.Visible
            stampa_Button.Enabled = Not griglia_Capital_sintesi_Label.Visible
            dettagli_rimesse_Button.Visible = False

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva capitalizzazioni"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa capitalizzazioni"
            Salva_Button.Enabled = Not griglia_Capital_Label.Visible
            stampa_Button.Enabled = Not griglia_Capital_Label.Visible
            dettagli_rimesse_Button.Visible = False

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva disponibile"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa disponibile"
            Salva_Button.Enabled = Not griglia_disponibile_Label.Visible
            stampa_Button.Enabled = Not griglia_disponibile_Label.Visible
            dettagli_rimesse_Button.Visible = False

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva creditori"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa creditori"
            Salva_Button.Enabled = Not griglia_creditori_Label.Visible
            stampa_Button.Enabled = Not griglia_creditori_Label.Visible
            dettagli_rimesse_Button.Visible = False

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva rimesse"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa rimesse"
            Salva_Button.Enabled = Not griglia_rimesse_Label.Visible
            stampa_Button.Enabled = Not griglia_rimesse_Label.Visible
            ' The details button appears only on the rimesse tab.
            dettagli_rimesse_Button.Visible = True
            ' Nothing and an empty list both mean no rimesse are available. The button stays
            ' disabled until the rimesse grid has been loaded and has found at least one.
            If IsNothing(m_indici_rimesse) OrElse m_indici_rimesse.Count = 0 Then
                dettagli_rimesse_Button.Enabled = False
            Else
                dettagli_rimesse_Button.Enabled = True
            End If

        Else
            ' Any page not listed above hides all three buttons rather than keeping the captions
            ' of the previous tab.
            Salva_Button.Visible = False
            stampa_Button.Visible = False
            dettagli_rimesse_Button.Visible = False

        End If

        'eseguiamo il refresh della datagrid nella tab che è stata selezionata
        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            ' Only the grid of the newly selected page is refreshed; each other grid is refreshed
            ' when its own tab is opened.
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

    'Descr: evento che gestisce il click per stampare il conto
    Private Sub stampa_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stampa_Button.Click

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            'stampiamo conto scalare
            Call Funzioni_generali.PrintDataGrid(scalare_datagrid, "Analisi ricalcolo", "Conto scalare complessivo", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            'stampiamo conto movimenti
            Call Funzioni_generali.PrintDataGrid(movimenti_datagrid, "Analisi ricalcolo", "Movimenti complessivi", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            'stampiamo i dettagli delle capitalizzazioni
            Call Funzioni_generali.PrintDataGrid(capitalizzazioni_datagrid, "Analisi ricalcolo", "Capitalizzazioni complessive", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            'stampiamo la sintesi delle capitalizzazioni
            Call Funzioni_generali.PrintDataGrid(capital_sintesi_datagrid, "Analisi ricalcolo", "Sintesi capitalizzazioni", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            'stampiamo disponibile
            Call Funzioni_generali.PrintDataGrid(disponibile_datagrid, "Analisi ricalcolo", "Saldi disponibili complessivi", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            'stampiamo rimesse
            Call Funzioni_generali.PrintDataGrid(rimesse_datagrid, "Analisi ricalcolo", "Rimesse solutorie complessive", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            'stampiamo confronto interessi creditori
            Call Funzioni_generali.PrintDataGrid(creditori_datagrid, "Analisi ricalcolo", "Confronto interessi creditori", m_conto, True)

        End If
    End Sub

    'Descr: Questo evento si occupa di riempire la datagrid mostrando una progress-bar per indicare lo stato di avanzamento
    Private Sub griglia_movimenti_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles griglia_movimenti_Label.Click

        'se il ricalcolatore non è stato ancora istanziato, esce subito. Accade in condizioni normali???
        If IsNothing(m_ricalcolatore) Then Exit Sub

        'aggiorniamo la griglia mostrando un messaggio a video
        If MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) <> MsgBoxResult.Ok Then
            ' Cancelling leaves the label in place, so the table can still be loaded later.
            Exit Sub
        End If
        ' Hiding the label uncovers the docked grid underneath. The tab-change handler reads this
        ' same visibility to decide whether save and print are enabled.
        griglia_movimenti_Label.Hide()

        Call m_ricalcolatore.Aggiorna_Griglia_Movimenti_Complessivi(movimenti_DataGrid, VALUTA_EURO, 1900, 1, 2100, 4)
        ' The label sits on the selected page, so the buttons enabled here are the ones for the
        ' tab being loaded.
        Salva_Button.Enabled = True
        stampa_Button.Enabled = True

        ' Only the label on the selected page can be clicked, so in practice only the movimenti
        ' branch of this chain runs. The same holds for each loader below with its own branch.
        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

    'Descr: Questo evento si occupa di riempire la datagrid mostrando una progress-bar per indicare lo stato di avanzamento
    Private Sub griglia_scalare_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles griglia_scalare_Label.Click

        'se il ricalcolatore non è stato ancora istanziato, esce subito. Accade in condizioni normali???
        If IsNothing(m_ricalcolatore) Then Exit Sub

        'aggiorniamo la griglia mostrando un messaggio a video
        If MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        griglia_scalare_Label.Hide()

        Call m_ricalcolatore.Aggiorna_Griglia_Scalare_Complessivo(scalare_DataGrid, VALUTA_EURO, 1900, 1, 2100, 4)
        Salva_Button.Enabled = True
        stampa_Button.Enabled = True

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

    'Descr: Questo evento si occupa di riempire la datagrid mostrando una progress-bar per indicare lo stato di avanzamento
    Private Sub griglia_Capital_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles griglia_Capital_Label.Click

        'se il ricalcolatore non è stato ancora istanziato, esce subito. Accade in condizioni normali???
        If IsNothing(m_ricalcolatore) Then Exit Sub

        'aggiorniamo la griglia mostrando un messaggio a video
        If MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        griglia_Capital_Label.Hide()

        Call m_ricalcolatore.Aggiorna_Griglia_Dettaglio_Capitalizzazioni(capitalizzazioni_DataGrid, VALUTA_EURO, 1900, 1, 2100, 4)
        Salva_Button.Enabled = True
        stampa_Button.Enabled = True

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

    'Descr: Questo evento si occupa di riempire la datagrid mostrando una progress-bar per indicare lo stato di avanzamento
    Private Sub griglia_Capital_sintesi_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles griglia_Capital_sintesi_Label.Click

        'se il ricalcolatore non è stato ancora istanziato, esce subito. Accade in condizioni normali???
        If IsNothing(m_ricalcolatore) Then Exit Sub

        'aggiorniamo la griglia mostrando un messaggio a video
        If MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        griglia_Capital_sintesi_Label.Hide()

        Call m_ricalcolatore.Aggiorna_Griglia_Sintesi_Capitalizzazioni(capital_sintesi_DataGrid, VALUTA_EURO, 1900, 1, 2100, 4)
        Salva_Button.Enabled = True
        stampa_Button.Enabled = True

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

    'Descr: Questo evento si occupa di riempire la datagrid mostrando una progress-bar per indicare lo stato di avanzamento
    Private Sub griglia_disponibile_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles griglia_disponibile_Label.Click

        'se il ricalcolatore non è stato ancora istanziato, esce subito. Accade in condizioni normali???
        If IsNothing(m_ricalcolatore) Then Exit Sub

        'aggiorniamo la griglia mostrando un messaggio a video
        If MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        griglia_disponibile_Label.Hide()
        Call m_ricalcolatore.Aggiorna_Griglia_Disponibile_Complessivo(disponibile_DataGrid, VALUTA_EURO, 1900, 1, 2100, 4)
        Salva_Button.Enabled = True
        stampa_Button.Enabled = True

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

    'Descr: Questo evento si occupa di riempire la datagrid mostrando una progress-bar per indicare lo stato di avanzamento
    Private Sub griglia_rimesse_Label_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles griglia_rimesse_Label.Click

        'se il ricalcolatore non è stato ancora istanziato, esce subito. Accade in condizioni normali???
        If IsNothing(m_ricalcolatore) Then Exit Sub

        'aggiorniamo la griglia mostrando un messaggio a video
        If MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        ' The button state set below depends on the list that the following call leaves in
        ' m_indici_rimesse.
        griglia_rimesse_Label.Hide()

        'cacoliamo anche gli indici delle rimesse che iniziatizzerà la variabile membro rimesse
        Call m_ricalcolatore.Aggiorna_Griglia_Rimesse_Solutorie(rimesse_DataGrid, VALUTA_EURO, m_indici_rimesse, 0, 0)
        'abilitiamo o disabilitiamo sulla base del fatto che sono state rilevate rimesse o meno
        If IsNothing(m_indici_rimesse) OrElse m_indici_rimesse.Count = 0 Then
            ' With no rimesse found, the details form would have nothing to show. The tab-change
            ' handler applies the same test when the tab is reopened.
            dettagli_rimesse_Button.Enabled = False
        Else
            dettagli_rimesse_Button.Enabled = True
        End If

        Salva_Button.Enabled = True
        stampa_Button.Enabled = True

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

    'Descr: Questo evento si occupa di riempire la datagrid mostrando una progress-bar per indicare lo stato di avanzamento
    Private Sub griglia_creditori_Label_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles griglia_creditori_Label.Click

        'se il ricalcolatore o il calcolatore bancario non sono stati ancora istanziati, esce subito. Accade in condizioni normali???
        If IsNothing(m_ricalcolatore) OrElse IsNothing(m_calcolatore_banca) Then Exit Sub

        'aggiorniamo la griglia mostrando un messaggio a video
        If MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) <> MsgBoxResult.Ok Then
            Exit Sub
        End If

        'se il calcolo bancario non è mai stato fatto o se è stato enucleato lo rifacciamo in silente
        If Not m_calcolatore_banca.IsCalcolato OrElse m_calcolatore_banca.IsCalcolatoEnucleato Then
            'controllo sullo user se vuole proseguire con il calcolo.
            'In caso contrario non viene effettuato nemmeno il ricalcolo
            If MsgBox("Per effettuare il confronto degli interessi creditori è necessario effettuare ora il calcolo bancario. Vuoi proseguire?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                'esce senza cambiare nulla
                Exit Sub
            End If

            ' A False result leaves before the label is hidden, so the grid stays unloaded and the
            ' click can be retried.
            If Not m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
                'esce senza far nulla
                Exit Sub
            End If
        End If

        ' The label is hidden only after the bank calculation has succeeded. Hiding it is what
        ' marks this grid as loaded for the save and print state.
        griglia_creditori_Label.Hide()
        ' dettagli_creditori and credito_imposta are read from the bank calculator. This is why
        ' its calculation must be done, and not in the enucleato state, before this call.
        Call m_ricalcolatore.Aggiorna_Griglia_Confronto_Creditori(creditori_datagrid, VALUTA_EURO, m_calcolatore_banca.dettagli_creditori, m_calcolatore_banca.credito_imposta, 1900, 1, 2100, 4)
        Salva_Button.Enabled = True
        stampa_Button.Enabled = True

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

        'viene fatta ripassare la sirena per aggiornare la form
        Application.DoEvents()

        'Se i creditori sono mantenuti nel conto banca prima del calcolo bancario
        'bisogna apportare qualche precisazione
        If m_ricalcolatore.parametri.calcolo_creditori = tipo_calcolo_creditori.banca_mantenuti Then
            ' This message is shown after the grid refresh and DoEvents, so the filled table is
            ' already painted behind it.
            MsgBox("ATTENZIONE: poiché il ricalcolo è stato effettuato utilizzando l'opzione degli interessi creditori mantenuti nel conto banca, i dettagli visualizzati in questa tabella sono relativi agli interessi creditori rilevati dall'estratto conto cartaceo nonostante nel ricalcolo NON sono determinate competenze e capitalizzazioni relative agli interessi creditori.", MsgBoxStyle.Information, MSG0x0000)
        End If

    End Sub

    'Descr: la pressione di questo tasto fa aprire la form di visualizzazione dei dettagli delle rimesse
    Private Sub dettagli_rimesse_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dettagli_rimesse_Button.Click
        Dim loc_form_dettagli_rimesse As Form_dettagli_rimesse

        ' m_indici_rimesse is non-empty here, because the button is enabled only when at least one
        ' rimessa was found.
        loc_form_dettagli_rimesse = New Form_dettagli_rimesse(m_ricalcolatore, m_indici_rimesse, m_conto, 0, 0)
        ' Passing Me as owner keeps the dialog modal over this window.
        Call loc_form_dettagli_rimesse.ShowDialog(Me)
        Call loc_form_dettagli_rimesse.Dispose() 'questo è il modo corretto di disallocare le form

    End Sub

    'Descr: Questa procedura ha lo scopo di aggiornare il tutto
    Private Sub Aggiorna_controlli()

        ' This is called from Load before the initial tab selection, so the button state is set
        ' afterwards by SelectedIndexChanged.
        NomeConto_Label.Text = m_conto.nome
        data_conto_Label.Text = m_conto.data_creazione.ToString(DTFI.ShortDatePattern)
        IDconto_Label.Text = m_conto.IDstringa

        'nasconde la tabella
        Call Me.TabControl.Hide()

        'mette le etichette
        Call griglia_movimenti_Label.Show()
        ' Every grid is put back in the "not loaded" state, so save and print stay disabled on
        ' each tab until its table is loaded.
        Call griglia_scalare_Label.Show()
        Call griglia_Capital_Label.Show()
        Call griglia_Capital_sintesi_Label.Show()
        Call griglia_disponibile_Label.Show()
        Call griglia_rimesse_Label.Show()
        Call griglia_creditori_Label.Show()

        'se non eseguito il calcolo con modifiche a rimesse e competenze facciamo apparire le pagine rimesse e disponibile
        'con il messaggio
        Dim loc_disponibile_page As TabPage
        Dim loc_rimesse_page As TabPage
        ' Both pages are looked up by name, so this works only while they are still in the
        ' collection. After Remove, TabPages(name) returns Nothing, and every branch elsewhere
        ' that tests those pages simply never matches.
        loc_disponibile_page = TabControl.TabPages("disponibile_TabPage")
        loc_rimesse_page = TabControl.TabPages("rimesse_TabPage")
        ' The Saldi disponibili and Rimesse solutorie pages exist only for an ex sentenza
        ' recalculation; otherwise both are taken out of the tab control.
        If m_ricalcolatore.parametri.ricalcolo_ex_sentenza Then

            'aggiungiamo
            If TabControl.TabPages.IndexOf(loc_disponibile_page) < 0 Then
                ' The designer order is movimenti 0, scalare 1, capitalizzazioni 2,
                ' capital_sintesi 3, disponibile 4, rimesse 5, creditori 6. Inserting disponibile
                ' at 4 and then rimesse at 5 restores that order.
                TabControl.TabPages.Insert(4, loc_disponibile_page)
            End If
            If TabControl.TabPages.IndexOf(loc_rimesse_page) < 0 Then
                ' Index 5 is right only once disponibile is back at 4. If rimesse went first into
                ' the five remaining pages, it would land after creditori, and disponibile at 4
                ' would then sit before creditori instead.
                TabControl.TabPages.Insert(5, loc_rimesse_page)
            End If

        Else
            If TabControl.TabPages.IndexOf(loc_disponibile_page) >= 0 Then
                TabControl.TabPages.Remove(loc_disponibile_page)
            End If
            If TabControl.TabPages.IndexOf(loc_rimesse_page) >= 0 Then
                TabControl.TabPages.Remove(loc_rimesse_page)
            End If

        End If

        'rivisualizza la tabella
        Call Me.TabControl.Show()

        'Aggiorna con la pagina che l'utente ha appena visto
        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capitalizzazioni_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capitalizzazioni_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("capital_sintesi_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(capital_sintesi_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("disponibile_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(disponibile_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("rimesse_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(rimesse_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("creditori_TabPage") Then
            Call Funzioni_generali.RefreshDatagrids(creditori_DataGrid, False)
        End If

    End Sub

#Region "GESTIONE BACKCOLOR COLORI GRIGLIE"

    ''' <summary>
    ''' All seven grids send formatting and hover to the same shared calcolatore_banca handlers with
    ''' the same second argument, so colouring follows one rule across every tab.
    ''' </summary>
    Private Sub capital_sintesi_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles capital_sintesi_DataGrid.CellFormatting
        Call calcolatore_banca.DataGrid_CellFormatting(capital_sintesi_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub capital_sintesi_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles capital_sintesi_DataGrid.CellMouseEnter
        Call calcolatore_banca.DataGrid_CellMouseEnter(capital_sintesi_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub capitalizzazioni_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles capitalizzazioni_datagrid.CellFormatting
        Call calcolatore_banca.DataGrid_CellFormatting(capitalizzazioni_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub capitalizzazioni_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles capitalizzazioni_DataGrid.CellMouseEnter
        Call calcolatore_banca.DataGrid_CellMouseEnter(capitalizzazioni_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub movimenti_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles movimenti_datagrid.CellFormatting
        Call calcolatore_banca.DataGrid_CellFormatting(movimenti_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub movimenti_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles movimenti_DataGrid.CellMouseEnter
        Call calcolatore_banca.DataGrid_CellMouseEnter(movimenti_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub scalare_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles scalare_datagrid.CellFormatting
        Call calcolatore_banca.DataGrid_CellFormatting(scalare_DataGrid, VALUTA_EURO, sender, e)  'il parametro di ingresso non è necessariamente uno ma vale tutta la riga
    End Sub

    Private Sub scalare_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles scalare_DataGrid.CellMouseEnter
        Call calcolatore_banca.DataGrid_CellMouseEnter(scalare_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub disponibile_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles disponibile_datagrid.CellFormatting
        Call calcolatore_banca.DataGrid_CellFormatting(disponibile_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub disponibile_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles disponibile_DataGrid.CellMouseEnter
        Call calcolatore_banca.DataGrid_CellMouseEnter(disponibile_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub rimesse_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles rimesse_DataGrid.CellFormatting
        Call calcolatore_banca.DataGrid_CellFormatting(rimesse_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub rimesse_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles rimesse_DataGrid.CellMouseEnter
        Call calcolatore_banca.DataGrid_CellMouseEnter(rimesse_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub creditori_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles creditori_DataGrid.CellFormatting
        Call calcolatore_banca.DataGrid_CellFormatting(creditori_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    Private Sub creditori_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles creditori_DataGrid.CellMouseEnter
        Call calcolatore_banca.DataGrid_CellMouseEnter(creditori_DataGrid, VALUTA_EURO, sender, e)
    End Sub

#End Region 'GESTIONE BACKCOLOR COLORI GRIGLIE

    'Intercetta il doppio click sul nome del conto e fa apparire la form con la nota associata
    Private Sub NomeConto_Label_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomeConto_Label.DoubleClick

        Dim loc_form_nota_conto As Form_nota_conto

        loc_form_nota_conto = New Form_nota_conto(m_conto)
        Call loc_form_nota_conto.ShowDialog()
        Call loc_form_nota_conto.Dispose() 'questo è il modo corretto di disallocare le form

    End Sub

    'Descr: premendo questo tasto va a causare la stampa del riepilogo
    Private Sub stampa_riepilogo_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles stampa_riepilogo_Button.Click
        ' Summary print and save go through the main form passed to the constructor, not through
        ' Owner as FormClosing does. Both are expected to be the same Form_principale.
        Me.m_Main_Form.Stampa_Riepilogo()
    End Sub

    'Descr: premendo questo tasto va a causare il salvataggio del riepilogo
    Private Sub salva_riepilogo_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles salva_riepilogo_Button.Click
        Me.m_Main_Form.Salva_Riepilogo()
    End Sub
End Class
