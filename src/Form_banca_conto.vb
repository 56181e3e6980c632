#Region " Options "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports System.Windows.Forms
Imports System.ComponentModel

#End Region

''' <summary>
''' form per la gestione del calcolo bancario
''' </summary>
Public Class Form_banca_conto

    Inherits System.Windows.Forms.Form

#Region " Private enums "

#End Region

#Region " Private member variables "

    Private m_conto As dati_conto
    Private m_calcolatore_banca As calcolatore_banca
    ''' <summary>
    ''' Created in Form_conto_Load and released in FormClosing. It only exists while the form is
    ''' open.
    ''' </summary>
    Private m_enucleate_TextBox As gestore_valuta_TextBox

#End Region

#Region " Private readonly variables "

#End Region

#Region " Constructors "

    ''' <summary>
    ''' nuova istanza della classe.
    ''' </summary>
    ''' <param name="lcalcolatore_banca">calcolatore bancario</param>
    ''' <param name="lconto">conto bancario</param>
    Sub New(ByVal lcalcolatore_banca As calcolatore_banca, ByVal lconto As dati_conto)

        ' inizializzazione conto
        m_conto = lconto

        ' inizializzazione objcalcolatore_banca
        m_calcolatore_banca = lcalcolatore_banca

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Methods "

#Region " Form methods "

    ''' <summary>
    ''' Inizializza il form
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub Form_conto_Load(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                                Handles Me.Load

        ' se non è stato calcolato si esce
        If Not (m_calcolatore_banca.IsCalcolato) Then
            Me.Close()
            Exit Sub
        End If

        ' intestazione
        Me.Text = "Visualizzazione dati complessivi calcolo bancario" & _
            CalcolaNomeIntestazione(True)

        ' note
        SetNotaTooltip(Me.NomeConto_Label)

        ' inizializzazione gestore di testo valuta
        m_enucleate_TextBox = New gestore_valuta_TextBox(Me.enucleate_TextBox, Me.enucleateToolTip)

        ' inizializza controlli
        Aggiorna_controlli()

        ' mostra il primo
        If (Me.TabControl.TabPages.Count > 1) Then
            ' Selecting the first page before the summary page makes the next assignment change
            ' the index, so SelectedIndexChanged runs and sets the captions and enabled state of
            ' the save and print buttons. When only the summary page is left, it is already
            ' selected, no event fires, and the buttons keep their designer captions.
            Me.TabControl.SelectedTab = Me.TabControl.TabPages(0)
        End If
        ' seleziona la sintesi delle capitalizzazioni
        Me.TabControl.SelectedTab = Me.TabControl.TabPages("capital_sintesi_TabPage")
        RefreshDatagrids(Me, True)

        ' seleziona il dummy button
        Me.dummy_Button.Select()

    End Sub

    ''' <summary>
    ''' Chiude il form
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub Form_conto_FormClosing(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                         Handles Me.FormClosing

        ' rilascia la classe gestore del text box
        m_enucleate_TextBox = Nothing

        ' reinizializza il riferimento a Form_banca_conto nella form principale
        Dim m_owner As Form_principale = TryCast(Me.Owner, Form_principale)
        ' The form must be shown with a Form_principale as Owner; with any other owner TryCast
        ' gives Nothing. This call lets the main form drop its reference to this window, so it
        ' runs on every close path.
        m_owner.reset_banca_conto()

    End Sub

    ''' <summary>
    ''' chiude il form
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub Button_OK_Click(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles Button_OK.Click

        ' Close raises FormClosing, which releases the textbox manager and notifies the owner
        ' form.
        Me.Close()

    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#End Region

#Region " Save buttons "

    ''' <summary>
    ''' esegue il salvataggio dei dati per il conto corrente del
    ''' modulo di calcolo bancario
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub Salva_Button_Click(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles Salva_Button.Click

        ' valuta la tab corrente
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") AndAlso _
            Not (m_calcolatore_banca.Salva_Griglia(Me.SaveFileDialog, Me.scalare_DataGrid)) Then

            ' AndAlso makes Salva_Griglia run only for the selected page. A message appears only
            ' when it returns False, and a successful save shows nothing.
            MsgBox("Il salvataggio dei dati del conto scalare non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") AndAlso _
            Not (m_calcolatore_banca.Salva_Griglia(Me.SaveFileDialog, Me.movimenti_DataGrid)) Then

            MsgBox("Il salvataggio dei dati del conto movimenti non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") AndAlso _
            Not (m_calcolatore_banca.Salva_Griglia(Me.SaveFileDialog, Me.capitalizzazioni_DataGrid)) Then

            MsgBox("Il salvataggio dei dati della lista capitalizzazioni non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") AndAlso _
            Not (m_calcolatore_banca.Salva_Griglia(Me.SaveFileDialog, Me.capital_sintesi_DataGrid)) Then

            MsgBox("Il salvataggio dei dati della lista capitalizzazioni non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)

        End If

    End Sub

    ''' <summary>
    ''' a seconda della tab corrente rappresenta il bottone Salva
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) _
                                                Handles TabControl.SelectedIndexChanged

        ' valuta la tab corrente
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then

            Me.Salva_Button.Visible = True
            Me.Salva_Button.Text = "Salva scalare"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa scalare"
            ' The covering label stays visible until its grid has been loaded. While it is shown
            ' there is nothing to save or print, so both buttons follow its visibility.
            Me.Salva_Button.Enabled = Not (Me.griglia_scalare_Label.Visible)
            Me.stampa_Button.Enabled = Not (Me.griglia_scalare_Label.Visible)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then

            Me.Salva_Button.Visible = True
            Me.Salva_Button.Text = "Salva movimenti"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa movimenti"
            Me.Salva_Button.Enabled = Not (Me.griglia_movimenti_Label.Visible)
            Me.stampa_Button.Enabled = Not (Me.griglia_movimenti_Label.Visible)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then

            Me.Salva_Button.Visible = True
            Me.Salva_Button.Text = "Salva capitalizzazioni"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa capitalizzazioni"
            Me.Salva_Button.Enabled = Not (Me.griglia_Capital_Label.Visible)
            Me.stampa_Button.Enabled = Not (Me.griglia_Capital_Label.Visible)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then

            Me.Salva_Button.Visible = True
            Me.Salva_Button.Text = "Salva capitalizzazioni"
            Me.stampa_Button.Visible = True
            Me.stampa_Button.Text = "Stampa capitalizzazioni"
            Me.Salva_Button.Enabled = Not (Me.griglia_Capital_sintesi_Label.Visible)
            Me.stampa_Button.Enabled = Not (Me.griglia_Capital_sintesi_Label.Visible)

        Else
            ' TabPages(name) returns Nothing for a page that has been removed. The Is comparisons
            ' above therefore only tell apart pages still in the control.
            Me.Salva_Button.Visible = False
            Me.stampa_Button.Visible = False
        End If

        ' aggiorna i dati sulla tab corrente
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
            ' Only the grid on the newly selected page is refreshed.
            RefreshDatagrids(Me.scalare_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
            RefreshDatagrids(Me.movimenti_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
            RefreshDatagrids(Me.capitalizzazioni_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then
            RefreshDatagrids(Me.capital_sintesi_DataGrid, False)
        End If

    End Sub

    ''' <summary>
    ''' permette di stampare la griglia della tab selezionata
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato l'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub stampa_Button_Click(ByVal sender As Object, _
                                                        ByVal e As System.EventArgs) _
                                                        Handles stampa_Button.Click

        ' valuta la tab corrente
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then

            PrintDataGrid(Me.scalare_DataGrid, _
                            "Analisi calcolo banca", _
                            "Conto scalare complessivo", _
                            m_conto, True)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then

            PrintDataGrid(Me.movimenti_DataGrid, _
                            "Analisi calcolo banca", _
                            "Movimenti complessivi", _
                            m_conto, True)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then

            PrintDataGrid(Me.capitalizzazioni_DataGrid, _
                            "Analisi calcolo banca", _
                            "Capitalizzazioni complessive", _
                            m_conto, True)

        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then

            PrintDataGrid(Me.capital_sintesi_DataGrid, _
                            "Analisi calcolo banca", _
                            "Sintesi capitalizzazioni", _
                            m_conto, True)

        End If

    End Sub

#End Region

#Region " griglie click "

    ''' <summary>
    ''' Aggiorna la griglia dei movimenti complessivi
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub griglia_movimenti_Label_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) _
                                            Handles griglia_movimenti_Label.Click

        ' se il calcolatore bancario e' stato inizializzato procede
        If (Not (IsNothing(m_calcolatore_banca))) Then

            ' chiede conferma
            If (MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Ok) Then

                ' nasconde la griglia in modo da causare il 
                ' refresh della visualizzazione quando i dati
                ' sono stati caricati
                Me.griglia_movimenti_Label.Hide()

                ' Aggiorna griglia movimenti complessivi
                m_calcolatore_banca.Aggiorna_Griglia_Movimenti_Complessivi( _
                                                        Me.movimenti_DataGrid, _
                                                        VALUTA_EURO, 1900, 1, _
                                                        2100, 4)

                ' Abilitazione pulsanti
                Me.Salva_Button.Enabled = True
                ' The covering label sits on its own page and can only be clicked while that page
                ' is selected. Enabling the buttons here therefore applies to the grid just
                ' loaded.
                Me.stampa_Button.Enabled = True

                ' aggiorna i dati sulla tab corrente
                If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
                    ' After loading, only the grid on the page currently shown is redrawn.
                    RefreshDatagrids(Me.scalare_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
                    RefreshDatagrids(Me.movimenti_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
                    RefreshDatagrids(Me.capitalizzazioni_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then
                    RefreshDatagrids(Me.capital_sintesi_DataGrid, False)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Aggiorna la griglia dello scalare complessivo
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub griglia_scalare_Label_Click(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles griglia_scalare_Label.Click

        ' se il calcolatore bancario e' stato inizializzato procede
        If (Not (IsNothing(m_calcolatore_banca))) Then

            ' chiede conferma
            If (MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", _
                        MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, _
                        stringhe_messaggi.MSG0x0000) = MsgBoxResult.Ok) Then

                ' nasconde la griglia in modo da causare il 
                ' refresh della visualizzazione quando i dati
                ' sono stati caricati
                Me.griglia_scalare_Label.Hide()

                ' Aggiorna griglia Scalare complessivo
                m_calcolatore_banca.Aggiorna_Griglia_Scalare_Complessivo(Me.scalare_DataGrid, _
                                                      VALUTA_EURO, _
                                                      1900, _
                                                      1, _
                                                      2100, _
                                                      4)

                ' Abilitazione pulsanti
                Me.Salva_Button.Enabled = True
                Me.stampa_Button.Enabled = True

                ' aggiorna i dati sulla tab corrente
                If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
                    RefreshDatagrids(Me.scalare_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
                    RefreshDatagrids(Me.movimenti_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
                    RefreshDatagrids(Me.capitalizzazioni_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then
                    RefreshDatagrids(Me.capital_sintesi_DataGrid, False)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Aggiorna la griglia delle capitalizzazioni (dettaglio)
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub griglia_Capital_Label_Click(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles griglia_Capital_Label.Click

        ' se il calcolatore bancario e' stato inizializzato procede
        If (Not (IsNothing(m_calcolatore_banca))) Then
            ' chiede conferma
            If (MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Ok) Then

                ' nasconde la griglia in modo da causare il 
                ' refresh della visualizzazione quando i dati
                ' sono stati caricati
                Me.griglia_Capital_Label.Hide()
                ' Aggiorna griglia delle capitalizzazioni (dettaglio)
                m_calcolatore_banca.Aggiorna_Griglia_Dettaglio_Capitalizzazioni( _
                                                        Me.capitalizzazioni_DataGrid, _
                                                        tipo_valuta.euro, 1900, 1, _
                                                        2100, 4)

                ' Abilitazione pulsanti
                Me.Salva_Button.Enabled = True
                Me.stampa_Button.Enabled = True

                ' aggiorna i dati sulla tab corrente
                If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
                    RefreshDatagrids(Me.scalare_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
                    RefreshDatagrids(Me.movimenti_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
                    RefreshDatagrids(Me.capitalizzazioni_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then
                    RefreshDatagrids(Me.capital_sintesi_DataGrid, False)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Aggiorna la griglia delle capitalizzazioni (sintesi)
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub griglia_Capital_sintesi_Label_Click(ByVal sender As Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles griglia_Capital_sintesi_Label.Click

        ' se il calcolatore bancario e' stato inizializzato procede
        If (Not (IsNothing(m_calcolatore_banca))) Then
            ' chiede conferma
            If (MsgBox("L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Ok) Then

                ' nasconde la griglia in modo da causare il 
                ' refresh della visualizzazione quando i dati
                ' sono stati caricati
                Me.griglia_Capital_sintesi_Label.Hide()
                ' Aggiorna griglia delle capitalizzazioni (sintesi)
                m_calcolatore_banca.Aggiorna_Griglia_Sintesi_Capitalizzazioni( _
                                                        Me.capital_sintesi_DataGrid, _
                                                        VALUTA_EURO, 1900, 1, _
                                                        2100, 4)

                ' Abilitazione pulsanti
                Me.Salva_Button.Enabled = True
                Me.stampa_Button.Enabled = True

                ' aggiorna i dati sulla tab corrente
                If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
                    RefreshDatagrids(Me.scalare_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
                    RefreshDatagrids(Me.movimenti_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
                    RefreshDatagrids(Me.capitalizzazioni_DataGrid, False)
                ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then
                    RefreshDatagrids(Me.capital_sintesi_DataGrid, False)
                End If

            End If
        End If

    End Sub

#End Region

#Region " Aggiornamento controlli "

    ''' <summary>
    ''' aggiornamento controlli
    ''' </summary>
    Private Sub Aggiorna_controlli()

        Me.NomeConto_Label.Text = m_conto.nome
        Me.data_conto_Label.Text = m_conto.data_creazione.ToString(DTFI.ShortDatePattern)
        Me.IDconto_Label.Text = m_conto.IDstringa

        ' se il conto e' stato calcolato 
        ' in base ai movimenti enucleati 
        ' e' necessario evidenziarne anche 
        ' le competenze
        If m_calcolatore_banca.IsCalcolatoEnucleato Then
            ' m_enucleate_TextBox is created in Form_conto_Load before this method is called.
            ' Calling Aggiorna_controlli earlier would reach Bind through a Nothing reference.
            Me.enucleate_Label.Show()
            Me.enucleate_TextBox.Show()
            ' binding con il gestore del textbox enucleato
            m_enucleate_TextBox.Bind(VALUTA_EURO, True)
            ' The enucleated competences total is shown only when the calculator reports an
            ' enucleated calculation; otherwise the label and textbox stay hidden.
            m_enucleate_TextBox.value = m_calcolatore_banca.competenze_enucleate_totali
        Else
            Me.enucleate_Label.Hide()
            Me.enucleate_TextBox.Hide()
        End If

        ' visualizza la griglia dei movimenti complessivi
        Me.TabControl.Hide()
        ' Every grid is covered again by its label, so after this call each table has to be
        ' reloaded by clicking it.
        Me.griglia_movimenti_Label.Show()
        Me.griglia_scalare_Label.Show()
        Me.griglia_Capital_Label.Show()
        Me.griglia_Capital_sintesi_Label.Show()
        ' verifica opzioni avanzate
        If (ABILITA_NOTIFICHE_SECONDARIE Or ABILITA_OPZIONI_AVANZATE) Then
            ' On a fresh form the designer has already added all four pages, so none of these
            ' checks finds a page missing and the order stays movimenti, scalare,
            ' capitalizzazioni, sintesi.
            If (Me.TabControl.TabPages.IndexOf(Me.TabControl.TabPages("movimenti_TabPage")) < 0) Then
                Me.TabControl.TabPages.Insert(0, Me.TabControl.TabPages("movimenti_TabPage"))
            End If
            If (Me.TabControl.TabPages.IndexOf(Me.TabControl.TabPages("scalare_TabPage")) < 0) Then
                Me.TabControl.TabPages.Insert(1, Me.TabControl.TabPages("scalare_TabPage"))
            End If
            If (Me.TabControl.TabPages.IndexOf(Me.TabControl.TabPages("capitalizzazioni_TabPage")) < 0) Then
                Me.TabControl.TabPages.Insert(2, Me.TabControl.TabPages("capitalizzazioni_TabPage"))
            End If
        Else
            ' Without advanced options, only the summary page stays in the control. That is why
            ' Load can always select capital_sintesi_TabPage by name.
            If (Me.TabControl.TabPages.IndexOf(Me.TabControl.TabPages("movimenti_TabPage")) >= 0) Then
                Me.TabControl.TabPages.Remove(Me.TabControl.TabPages("movimenti_TabPage"))
            End If
            If (Me.TabControl.TabPages.IndexOf(Me.TabControl.TabPages("scalare_TabPage")) >= 0) Then
                Me.TabControl.TabPages.Remove(Me.TabControl.TabPages("scalare_TabPage"))
            End If
            If (Me.TabControl.TabPages.IndexOf(Me.TabControl.TabPages("capitalizzazioni_TabPage")) >= 0) Then
                Me.TabControl.TabPages.Remove(Me.TabControl.TabPages("capitalizzazioni_TabPage"))
            End If
        End If
        Me.TabControl.Show()

        ' aggiorna i dati sulla tab corrente
        If Me.TabControl.SelectedTab Is Me.TabControl.TabPages("scalare_TabPage") Then
            RefreshDatagrids(Me.scalare_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("movimenti_TabPage") Then
            RefreshDatagrids(Me.movimenti_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capitalizzazioni_TabPage") Then
            RefreshDatagrids(Me.capitalizzazioni_DataGrid, False)
        ElseIf Me.TabControl.SelectedTab Is Me.TabControl.TabPages("capital_sintesi_TabPage") Then
            RefreshDatagrids(Me.capital_sintesi_DataGrid, False)
        End If

    End Sub

#End Region

#Region " Validating "

    ''' <summary>
    ''' Formattazione della cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub capital_sintesi_DataGrid_CellFormatting(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
                                                  Handles capital_sintesi_DataGrid.CellFormatting
        ' Called through the class rather than m_calcolatore_banca, so formatting does not depend
        ' on the instance passed to the constructor. The four grids share the same call pattern.
        calcolatore_banca.DataGrid_CellFormatting(Me.capital_sintesi_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    ''' <summary>
    ''' Ingresso del mouse nella cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub capital_sintesi_DataGrid_CellMouseEnter(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                                  Handles capital_sintesi_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.capital_sintesi_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    ''' <summary>
    ''' Formattazione della cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub capitalizzazioni_DataGrid_CellFormatting(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
                                                  Handles capitalizzazioni_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.capitalizzazioni_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    ''' <summary>
    ''' Ingresso del mouse nella cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub capitalizzazioni_DataGrid_CellMouseEnter(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                                  Handles capitalizzazioni_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.capitalizzazioni_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    ''' <summary>
    ''' Formattazione della cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub movimenti_DataGrid_CellFormatting(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
                                                  Handles movimenti_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.movimenti_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    ''' <summary>
    ''' Ingresso del mouse nella cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub movimenti_DataGrid_CellMouseEnter(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                                  Handles movimenti_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.movimenti_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    ''' <summary>
    ''' Formattazione della cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub scalare_DataGrid_CellFormatting(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
                                                  Handles scalare_DataGrid.CellFormatting
        calcolatore_banca.DataGrid_CellFormatting(Me.scalare_DataGrid, VALUTA_EURO, sender, e)
    End Sub

    ''' <summary>
    ''' Ingresso del mouse nella cella
    ''' </summary>
    ''' <param name="sender">oggetto che ha generato il sender</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub scalare_DataGrid_CellMouseEnter(ByVal sender As System.Object, _
                                                  ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                                  Handles scalare_DataGrid.CellMouseEnter
        calcolatore_banca.DataGrid_CellMouseEnter(Me.scalare_DataGrid, VALUTA_EURO, sender, e)
    End Sub

#End Region

#Region " DoubleClick "

    ''' <summary>
    ''' permette la modifica del contenuto della nota
    ''' del conto corrente
    ''' </summary>
    ''' <param name="sender">origine dell'evento</param>
    ''' <param name="e">argomenti dell'evento</param>
    Private Sub NomeConto_Label_DoubleClick(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) _
                                            Handles NomeConto_Label.DoubleClick

        ' The dialog edits the notes of m_conto, the same account object shown in this form.
        Dim nota As Form_nota_conto = New Form_nota_conto(m_conto)
        nota.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        nota.Dispose()

    End Sub

#End Region

#End Region

#Region " Private member functions "
#End Region

End Class
